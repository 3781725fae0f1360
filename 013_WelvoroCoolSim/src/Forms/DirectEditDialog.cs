namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Context;

    /// <summary>
    /// Base of the editors that EditObjectCommand opens on one object. The editor is a comm held in
    /// the "DirectEditDialogs" container of the "Dialogs" system, its Tag the object it edits; the
    /// container's children are closed with CloseOut when a project closes.
    /// </summary>
    public class DirectEditDialog : CommBase
    {
        /// <summary>
        /// Takes the dialog out of Dialogs[0]["DirectEditDialogs"], once its view has closed.
        /// </summary>
        protected void RemoveFromDialogSystem(ICommBase dialog, ICommContext context)
        {
            // The dialog system is the editor's parent once EditObjectCommand has added it.
            if (dialog.Parent != null)
            {
                dialog.Parent.Remove(dialog);
            }
        }
    }
}
