/*
 * Matches commands named "ActivateSpec". Running one activates the resolved target in the
 * command's context when that target is a view spec.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using Base;
    using Commands;
    using Context;
    using Gui.Interfaces;


    public class ActionActivateSpec : ActionPathPropertyApply
    {
        public ActionActivateSpec()
        {
            CommandKey = "ActivateSpec";
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            return args.CommandName == CommandKey;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            var target = GetTarget(args);
            // Any other target, null included, is ignored without error.
            if (target is IViewSpec)
            {
                (target as IViewSpec).Activate(args.Context, true);
            }
        }
    }
}
