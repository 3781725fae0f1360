/*
 * Forwards matching commands to each child command in order. EventNames is a comma-separated list
 * of command names: an empty value matches every command, and otherwise the command name must
 * equal one entry exactly.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using System.ComponentModel;
    using System.Linq;
    using Welvoro.Comm.Utils;
    using Base;
    using Commands;
    using Context;


    public class ActionHandleEventTrigger : ActionPathPropertyApply
    {
        private string m_eventNames = string.Empty;

        public ActionHandleEventTrigger()
        {
            CommandKey = "HandleEvent";
        }

        [StateProperty(FieldTypes.Text)]
        [Category("ActionHandleEventTrigger")]
        [Description(".")]
        public virtual string EventNames
        {
            get
            {
                return m_eventNames;
            }

            set
            {
                m_eventNames = value;
            }
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            // Example: EventNames "Click,Checked" matches "Checked" but not "check", because
            // Contains compares whole strings.
            return string.IsNullOrEmpty(EventNames) || StringUtilities.SplitByComma(EventNames).Contains(args.CommandName);
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // Unlike other actions here, no inherited step runs before the children.
            foreach (var child in GetCommChildren<ICommandBase>())
            {
                child.Run(sender, args);
            }
        }
    }
}
