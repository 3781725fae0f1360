/*
 * Velocity inlets editor dialog built on DirectEditDialog that pairs the inlets model with a
 * VelocityInletOutletEditorView. Invalidate refreshes the model and focuses the view, and CloseOut
 * closes the view.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;

    internal class VelocityInletsEditor : DirectEditDialog
    {
        public VelocityInletsEditorModel Model { set; get; }
        public VelocityInletOutletEditorView View { set; get; }

        public VelocityInletsEditor(ICommContext context)
        {
            this.Model = new VelocityInletsEditorModel(context);
            this.View = new VelocityInletOutletEditorView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();

            // Subscribed after the Controller wiring. When the view closes, the handler removes
            // this dialog from the dialog system, and View keeps its reference.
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
        }

        /// <summary>
        /// Handles the OnViewClosed event of the View comm.
        /// </summary>
        private void view_OnViewClosed()
        {
            //remove it from the DialogSystem, since it is the owner of this instance...
            this.RemoveFromDialogSystem(this, this.Model.Context);
        }
    }
}
