/*
 * Passes any command to the application's rule system and matches every command without checks.
 * Before the rule runs, the context receives this action as its current node, the command data
 * items, the target as "TargetViewSpec" when it is a view spec, and the command name as
 * "CommandName".
 */
namespace Welvoro.Comm.Gui.Actions
{
    using Base;
    using Commands;
    using Context;
    using Extensions;
    using Gui.Interfaces;


    public class ActionCallEventRule : ActionCallRule
    {
        public override bool IsMatch(CommandEventArgs args)
        {
            return true;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            var context = args.Context;
            context.CurrentNode = this;
            // Copies every command data item into the context before the rule runs.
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

            context.AddDataItem("CommandName", args.CommandName);
            // The rule is selected by this action's Name together with the command name.
            var ruleset = context.CurrentApplication["Rules"] as IRuleSpecSystem;
            ruleset.RunRule(this, Name, args.CommandName, context);
        }
    }
}
