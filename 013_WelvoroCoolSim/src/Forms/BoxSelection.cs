/*
 * Creates the internal box-selection form: a model and view over the same context, joined by a
 * controller attached during construction, with Load simply forwarding to the model.
 */
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Forms
{
    class BoxSelection
    {
        public BoxSelectionModel Model { get; set; }
        public BoxSelectionView View { get; set; }

        public BoxSelection(ICommContext context)
        {
            Model = new BoxSelectionModel(context);
            View = new BoxSelectionView(context);

            Controller c = new Controller(Model, View);
            c.AttachEvents();
        }

        public void Load()
        {
            Model.Load();
        }
    }
}
