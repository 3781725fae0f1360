using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using System.Linq;

namespace Welvoro.Comm.Gui.Actions {
    public class ActionRunTrigger : ActionPathPropertyApply {
        public ActionRunTrigger() {
            CommandKey = "Play";
        }

        /// <summary>
        /// Matches only when the first resolved target is this action's parent; the target is null
        /// if no targets resolve.
        /// </summary>
        public override bool IsMatch(CommandEventArgs args) {
            var comm = args.ResolveTargets().FirstOrDefault();
            var isMatch1 = comm == this.Parent;
            var isMatch2 = args.CommandName == CommandKey;
            return isMatch1 && isMatch2;
        }

        /// <summary>
        /// Runs every direct command child with the same sender and arguments, in child order.
        /// </summary>
        protected override void run(ICommBase sender, CommandEventArgs args) {
            var commands = this.GetCommChildren<ICommandBase>(false);
            foreach(var command in commands) {
                command.Run(sender, args);
            }
        }
    }
}
