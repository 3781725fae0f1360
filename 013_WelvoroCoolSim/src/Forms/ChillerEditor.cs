namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;

    internal class ChillerEditor : DirectEditDialog
    {
        public ChillerEditorModel Model { set; get; }
        public ChillerEditorView View { set; get; }

        public ChillerEditor(ICommContext context)
        {
            this.Model = new ChillerEditorModel(context);
            this.View = new ChillerEditorView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();

            // The dialog system owns this instance, so the close handler removes it from the
            // dialog system.
            this.View.OnViewClosed += this.view_OnViewClosed;
        }

        public void Load()
        {
            this.Model.Load();
        }

        public override void Invalidate()
        {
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
