/*
 * A trigger keyed "ApplyValues" that matches only when the command's first resolved target is this
 * trigger's Parent. It then forwards the sender and the arguments to each ICommandBase child.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Actions;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.Comm.Gui.Triggers
{
    public class ApplyValuesTrigger: ActionPathPropertyApply
    {
        #region Constructor
        public ApplyValuesTrigger()
        {

            CommandKey = "ApplyValues";
        }
        #endregion Constructor

        #region Overrides
        public override bool IsMatch(CommandEventArgs args)
        {
            // FirstOrDefault() yields null when ResolveTargets yields nothing, so a command with no
            // resolved target does not match.
            return (args.CommandName == CommandKey && args.ResolveTargets().FirstOrDefault() == Parent);
        }
        /// <summary>
        /// This overrides the protected run hook rather than Run. Children run in the order
        /// GetCommChildren yields them, and an exception in one stops the rest.
        /// </summary>
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            IEnumerable<ICommandBase> children = GetCommChildren<ICommandBase>();
            foreach (ICommandBase child in children)
            {
                child.Run(sender, args);
            }
        }
        #endregion Overrides
    }
}
