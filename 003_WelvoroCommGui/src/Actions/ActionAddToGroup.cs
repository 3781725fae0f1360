/*
 * Matches commands named "AddToGroup". Running one activates the resolved target in the command's
 * context when that target is a view spec, and ignores any other target.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using Base;
    using Commands;
    using Gui.Interfaces;


    public class ActionAddToGroup : ActionPathPropertyApply
    {
        public ActionAddToGroup()
        {
            CommandKey = "AddToGroup";
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            return args.CommandName == CommandKey;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            var target = GetTarget(args);
            if (target is IViewSpec)
            {
                (target as IViewSpec).Activate(args.Context, true);
            }
        }
    }
}
