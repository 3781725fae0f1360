/*
 * A trigger that matches any command named "EndLongOperation", whatever its data, and runs each
 * ICommandBase child with the same caller and arguments.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Actions;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Triggers
{
    public class EndLongOperationTrigger: ActionGuiCommand
    {
        #region Contructor
        public EndLongOperationTrigger()
        {
            CommandKey = "EndLongOperation";
        }
        #endregion Contructor

        #region Overrides
        public override bool IsMatch(CommandEventArgs args)
        {
            // The name is compared against CommandKey, so changing the key in the constructor
            // changes what matches.
            if (args.CommandName == CommandKey)
            {
                return true;
            }

            return false;
        }
        public override void Run(ICommBase caller, CommandEventArgs args)
        {
            // Children run one after another; with no children, running does nothing.
            IEnumerable<ICommandBase> children = GetCommChildren<ICommandBase>();
            foreach (ICommandBase child in children)
            {
                child.Run(caller, args);
            }
        }
        #endregion Overrides
    }
}
