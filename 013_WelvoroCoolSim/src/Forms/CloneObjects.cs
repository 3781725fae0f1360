namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;

    /// <summary>
    /// Pairs the clone model and view for the selected objects; Load drives the view.
    /// </summary>
    public class CloneObjects
    {
        public CloneObjectsModel Model { set; get; }
        public CloneObjectsView View { set; get; }

        public CloneObjects(ICommContext context)
        {
            this.Model = new CloneObjectsModel(context);
            this.View = new CloneObjectsView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }
    }
}
