/*
 * Derives from DirectEditDialog and joins a pump editor model and view through a Controller.
 * Unlike JobUpload, it overrides neither Invalidate nor CloseOut and does not subscribe to the
 * view's close. Load forwards to the model.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using System.Windows.Forms;

namespace  Welvoro.CoolSim.Forms
{
    class PumpEditor : DirectEditDialog
    {
        #region Properties        
        public PumpEditorModel Model { get; set; }

        public PumpEditorView View { get; set; }
        #endregion Properties

        #region Constructors
        public PumpEditor(ICommContext context)
        {
            this.Model = new PumpEditorModel(context);
            this.View = new PumpEditorView(context);
            var controller = new Controller(this.Model, this.View);
            controller.AttachEvents();
        }
        #endregion Constructors

        #region Methods
        public void Load()
        {
            this.Model.Load();
        }
        #endregion Methods
    }

}
