/*
 * A trigger that matches a "Dropped" command whose data carries a "DraggedFrom" entry. When run,
 * it passes the caller and the arguments to each ICommandBase child in turn.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Triggers
{
    public class ActionDroppedTrigger : Welvoro.Comm.Gui.Actions.ActionGuiCommand, IActionDroppedTrigger
    {
        #region Overrides
        public override bool IsMatch(CommandEventArgs args)
        {
            // Null Data is tested first, so ContainsKey is never called on null. Only the key's
            // presence counts; its value is not examined.
            if (args.CommandName == "Dropped" && args.Data != null && args.Data.ContainsKey("DraggedFrom"))
            {
                return true;
            }

            return false;
        }
        public override void Run(ICommBase caller, CommandEventArgs args)
        {
            IEnumerable<ICommandBase> children = GetCommChildren<ICommandBase>();
            foreach (ICommandBase child in children)
            {
                child.Run(caller, args);
            }
        }
        #endregion Overrides
    }
}
