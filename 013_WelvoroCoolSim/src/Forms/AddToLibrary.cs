/*
 * Sets up the add-to-library form: model and view share the given context, a controller joins them
 * and attaches its events once, and Load is passed straight to the model.
 */
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Forms
{
    public class AddToLibrary
    {
        public AddToLibraryModel Model { get; set; }
        public AddToLibraryView View { get; set; }

        public AddToLibrary(ICommContext context)
        {
            Model = new AddToLibraryModel(context);
            View = new AddToLibraryView(context);

            Controller c = new Controller(Model, View);
            c.AttachEvents();
        }

        public void Load()
        {
            Model.Load();
        }
    }
}
