/*
 * Tile leakage form. The constructor creates the model and view for a context and wires them
 * through a Controller, and Load forwards to the model's Load.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;

    public class TileLeakage
    {
        public TileLeakageModel Model { set; get; }
        public TileLeakageView View { set; get; }

        public TileLeakage(ICommContext context)
        {
            this.Model = new TileLeakageModel(context);
            this.View = new TileLeakageView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }
    }
}
