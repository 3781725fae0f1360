/*
 * Opens the model tree model and view, joined through a Controller, with at most one tracked
 * instance at a time. Open reuses the stored instance while its view is not disposed, raising that
 * window instead of building another. Otherwise it creates and records a new instance, clears the
 * record when that view closes, and loads the model.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms
{
    class ModelTree
    {
        #region Properties        
        public ModelTreeStructureModel Model { get; set; }

        public ModelTreeStructureView View { get; set; }
        #endregion Properties

        #region Constructors
        public ModelTree(ICommContext context)
        {
            this.Model = new ModelTreeStructureModel(context);
            this.View = new ModelTreeStructureView(context);
            var controller = new Controller(this.Model, this.View);
            controller.AttachEvents();
        }
        
        public void Load()
        {
            this.Model.Load();
        }

        // Model Tree multi-open 방지
        private static ModelTree s_open;
        public static void Open(ICommContext context)
        {
            // Checking IsDisposed as well as null lets a stale entry be replaced even if its close
            // handler never cleared it.
            if (s_open != null && !s_open.View.IsDisposed)
            {
                // Activate alone raises no window under Mono.
                s_open.View.BringToFront();
                s_open.View.Activate();
                return;
            }
            var launcher = new ModelTree(context);
            s_open = launcher;
            // Clears the record only if it still points to this instance, so closing an older
            // window cannot forget a newer one.
            launcher.View.FormClosed += delegate { if (s_open == launcher) s_open = null; };
            launcher.Load();
        }
        
        #endregion Constructors
    }

}
