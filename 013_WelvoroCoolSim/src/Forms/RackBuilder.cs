/*
 * Pairs a rack builder model and view for a context and wires them through a Controller in the
 * constructor. Load forwards to the model. Applied reads the model's Applied flag on every access,
 * so it always gives the model's current state.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;

    public class RackBuilder
    {
        public RackBuilderModel Model { set; get; }
        public RackBuilderView View { set; get; }
        
        public bool Applied
        {
            get
            {
                return this.Model.Applied;
            }
        }

        public RackBuilder(ICommContext context)
        {
            this.Model = new RackBuilderModel(context);
            this.View = new RackBuilderView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }
    }
}
