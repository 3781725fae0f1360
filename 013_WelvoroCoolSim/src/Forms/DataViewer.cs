namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;

    /// <summary>
    /// The details sheet of one component type ("ComponentType" in the context). Load shows it
    /// modally; getEndType then tells whether an edit was applied.
    /// </summary>
    public class DataViewer
    {
        public DataViewerModel Model { set; get; }
        public DataViewerView View { set; get; }

        public DataViewer(ICommContext context)
        {
            this.Model = new DataViewerModel(context);
            this.View = new DataViewerView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }

        public EndType getEndType()
        {
            return this.Model.ExitType;
        }
    }
}
