/*
 * Builds the ceiling leakage model and view over one context and wires them with a controller.
 * Load asks the model to load, and the view responds through the attached events.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;

    /// <summary>
    /// Pairs the ceiling leakage model and view; Load drives the view.
    /// </summary>
    public class CeilingLeakage
    {
        public CeilingLeakageModel Model { set; get; }
        public CeilingLeakageView View { set; get; }

        public CeilingLeakage(ICommContext context)
        {
            this.Model = new CeilingLeakageModel(context);
            this.View = new CeilingLeakageView(context);

            // The wiring happens in the constructor, so it is in place before any Load call.
            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }
    }
}
