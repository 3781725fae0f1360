/*
 * A trigger that matches any command named "ExecutionRunFinished", whatever its data, and runs
 * each ICommandBase child with the same caller and arguments.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Triggers
{
    public class ExecutionRunFinishedTrigger: ActionGuiCommand
    {
        #region Constructor
        public ExecutionRunFinishedTrigger()
        {
            CommandKey = "ExecutionRunFinished";
        }
        #endregion Constructor

        #region Overrides
        public override bool IsMatch(CommandEventArgs args)
        {
            // This compares the literal name, not CommandKey, so changing CommandKey alone would
            // not change what this trigger matches.
            if (args.CommandName == "ExecutionRunFinished")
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
