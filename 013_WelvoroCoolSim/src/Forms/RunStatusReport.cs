/*
 * Run status report dialog built on DirectEditDialog. It creates its model and view, wires them
 * through a Controller and listens for the view closing. Invalidate refreshes the model's data and
 * focuses the view, and CloseOut closes the view and drops the reference to it.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;

    internal class RunStatusReport : DirectEditDialog
    {
        public RunStatusReportModel Model { set; get; }
        public RunStatusReportView View { set; get; }

        public RunStatusReport(ICommContext context)
        {
            this.Model = new RunStatusReportModel(context);
            this.View = new RunStatusReportView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();

            // When the view closes, the handler removes this dialog from the dialog system and
            // clears View. View is therefore null after the window closes, whether through this
            // handler or through CloseOut.
            this.View.OnViewClosed += this.view_OnViewClosed;
        }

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

        /// <summary>
        /// Handles the OnViewClosed event of the View comm.
        /// </summary>
        private void view_OnViewClosed()
        {
            //remove it from the DialogSystem, since it is the owner of this instance...
            this.RemoveFromDialogSystem(this, this.Model.Context);

            this.View = null;
        }      

       

    }
}
