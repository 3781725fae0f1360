/*
 * Builds the AHU editor by creating a model and a view over one shared communication context and
 * joining them with a controller whose events are attached at construction; Load hands off to the
 * model.
 */
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Forms
{
    public class AHUEditor
    {
        public AHUEditorModel Model { get; set; }
        public AHUEditorView View { get; set; }

        public AHUEditor(ICommContext context)
        {
            Model = new AHUEditorModel(context);
            View = new AHUEditorView(context);

            Controller c = new Controller(Model, View);
            c.AttachEvents();
        }

        public void Load()
        {
            Model.Load();
        }
    }
}
