/*
 * A trigger with a stored EventName. Its IsMatch returns false for any args, so by itself it never
 * matches an event.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Commands
{
    public class EventTrigger : TriggerBase
    {
        private string m_eventName;
        [StateProperty(Welvoro.Comm.Base.FieldTypes.String50)]
        [System.ComponentModel.Category("EventTrigger")]
        [System.ComponentModel.Description("The event name.")]
        public string EventName
        {
            get { return m_eventName; }
            set { m_eventName = value; }
        }

        public EventTrigger()
            : base()
        {
            this.CommandKey = "EventTrigger";
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            return false;
        }
    }
}
