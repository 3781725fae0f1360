/*
 * Wraps a job upload model and view in a DirectEditDialog. The constructor joins the pair through
 * a Controller and subscribes to the view's close. On close, the dialog removes itself from the
 * dialog system using the model's context. Invalidate refreshes the model and focuses the view,
 * while CloseOut closes the view and drops it.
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
    class JobUpload : DirectEditDialog
    {
        #region Properties        
        public JobUploadModel Model { get; set; }

        public JobUploadView View { get; set; }
        #endregion Properties

        #region Constructors
        public JobUpload(ICommContext context)
        {
            this.Model = new JobUploadModel(context);
            this.View = new JobUploadView(context);
            var controller = new Controller(this.Model, this.View);
            controller.AttachEvents();

            // Without this subscription, closing the view would leave this dialog registered in
            // the dialog system.
            this.View.OnViewClosed += new ViewClosedHandler(view_OnViewClosed);
        }
        #endregion Constructors

        #region Methods
        public void Load()
        {
            this.Model.Load();
        }

        public override void Invalidate()
        {
            this.Model.RefreshData();
            this.View.Focus();
        }

        public override void CloseOut(ICommContext context)
        {
            this.View.Close();
            this.View = null;
        }

        private void view_OnViewClosed()
        {
            // The context comes from the model because this wrapper keeps none of its own.
            base.RemoveFromDialogSystem(this, this.Model.Context);
            this.View = null;
        }
        #endregion Methods
    }

}
