/*
 * Matches "Activate" commands whose first resolved target is this action's parent. When run, it
 * performs the inherited step, then runs every child command with the same sender and arguments.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using System.Linq;
    using Base;
    using Commands;
    using Context;


    public class ActionActivateTrigger : ActionPathPropertyApply
    {
        public ActionActivateTrigger()
        {
            CommandKey = "Activate";
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            // A command that resolves no targets gives null here and does not match.
            return args.CommandName == CommandKey && args.ResolveTargets().FirstOrDefault() == Parent;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // The children run only after the inherited step finishes, one at a time in child
            // order.
            base.run(sender, args);
            foreach (var action in GetCommChildren<ICommandBase>())
            {
                action.Run(sender, args);
            }
        }
    }
}
