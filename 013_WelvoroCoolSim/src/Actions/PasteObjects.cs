/*
 * Pastes objects by reading the clipboard text and passing it to a PasteCopiedObjectsCommand as
 * its data path. CopyObjectsToClipboard writes its ids to the clipboard as a comma-joined list.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Commands;
using Microsoft.VisualBasic;
using System.Windows.Forms;


namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   PasteObjects
    // ----------------------------------------------------------------------------------------
    // Pastes the objects whose ids are on the clipboard.
    // --------------------------------------------------
    //   PasteObjects
    // --------------------------------------------------
    public class PasteObjects : ActionGuiCommand
    {
        // Constructor
        public PasteObjects()
        {
            m_commandKey = "PasteObjects";
        }
        public override bool IsMatch(CommandEventArgs args)
        {
            // Match the command name
            if (args.CommandName == "PasteObjects")
                return true;
            // No Match
            return false;
        }
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // Clipboard.GetText returns an empty string when the clipboard holds no text. Like
            // other Clipboard calls, it needs an STA thread.
            var ids = Clipboard.GetText();
            var pasteThing = new PasteCopiedObjectsCommand();
            pasteThing.IsPrimaryCommand = false;
            pasteThing.DataPath = ids;

            // The inner command is first added as a child of this action. It is then run with the
            // same sender and args, and finally closed out with the same context, in that order.
            this.Add(pasteThing);
            pasteThing.Run(sender, args);
            pasteThing.CloseOut(args.Context);
        }
    }
}
