/*
 * Runs the duct designer dialog. A Controller links its model and view. Load starts the model.
 * Invalidate refreshes the model and refocuses the view. CloseOut closes the view. Once the view
 * reports OnViewClosed, RemoveFromDialogSystem takes the designer out of its parent, if it has
 * one.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;

    internal class DuctDesigner : DirectEditDialog
    {
        public DuctDesignerModel Model { set; get; }
        public DuctDesignerView View { set; get; }

        public DuctDesigner(ICommContext context)
        {
            this.Model = new DuctDesignerModel(context);
            this.View = new DuctDesignerView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();

            // This subscription is what removes the designer from its parent when the view closes.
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
