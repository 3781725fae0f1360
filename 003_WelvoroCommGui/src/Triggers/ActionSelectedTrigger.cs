/*
 * A trigger that matches a "Selected" command whose data holds a "Selected" entry. When run, it
 * passes the caller and the arguments to each ICommandBase child in turn.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Triggers
{
    public class ActionSelectedTrigger : Welvoro.Comm.Gui.Actions.ActionGuiCommand, IActionSelectedTrigger
    {
        #region Overrides
        public override bool IsMatch(CommandEventArgs args)
        {
            // A "Selected" command with no data, or with data lacking the key, does not match. The
            // entry's value is never read.
            if (args.CommandName == "Selected" && args.Data != null && args.Data.ContainsKey("Selected"))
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
