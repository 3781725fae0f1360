namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;

    /// <summary>
    /// Pairs the external flow settings model (the room's "ExternalFlowUtils" in the context) and
    /// view; Load drives the view.
    /// </summary>
    public class ExternalFlowSettingController
    {
        public ExternalFlowSettingModel Model { set; get; }
        public ExternalFlowSettingView View { set; get; }

        public ExternalFlowSettingController(ICommContext context)
        {
            this.Model = new ExternalFlowSettingModel(context);
            this.View = new ExternalFlowSettingView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }
    }
}
