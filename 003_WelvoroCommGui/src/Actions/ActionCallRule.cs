/*
 * Matches every command and runs the rule named after this action through the application's
 * "Rules" system. First it loads the context with this node, each command data item, and the
 * target when that target is a view spec.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using Base;
    using Commands;
    using Context;
    using Extensions;
    using Gui.Interfaces;


    public class ActionCallRule : ActionPathPropertyApply
    {
        public override bool IsMatch(CommandEventArgs args)
        {
            return true;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            var context = args.Context;
            context.CurrentNode = this;
            if (args.Data != null)
            {
                foreach (var key in args.Data.Keys)
                {
                    context.AddDataItem(key, args.Data[key]);
                }
            }

            var target = GetTarget(args);
            if (target is IViewSpec)
            {
                context.AddObjectItem("TargetViewSpec", target);
            }

            // Unlike ActionCallEventRule, the command name is only passed to RunRule and is not
            // added as a data item.
            var ruleset = context.CurrentApplication["Rules"] as IRuleSpecSystem;
            ruleset.RunRule(this, Name, args.CommandName, context);
        }
    }
}
