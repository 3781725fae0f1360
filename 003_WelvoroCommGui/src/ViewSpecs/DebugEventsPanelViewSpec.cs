/*
 * Debug panel that records command events. AttachRecorder and DetachRecorder register it with the
 * current application's command session. Each recorded event is numbered, and when the control
 * implements IEventInfoHandler, the event is added to it with the command name, the local time and
 * the text of the arguments.
 */
using System;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class DebugEventsPanelViewSpec : PanelViewSpec, IRecorderComm
	{
		public DebugEventsPanelViewSpec()
			: base()
		{
			m_type = ControlTypes.DebugEventsPanel;
		}

		#region recorder
		public virtual void AttachRecorder()
		{
            // CurrentContext must be set before attaching, because it supplies the application
            // whose session is used.
            this.CurrentContext.CurrentApplication.Session.Commands.AttachCommandRecorder(this);
		}

        public virtual void DetachRecorder()
        {
            this.CurrentContext.CurrentApplication.Session.Commands.DetachCommandRecorder(this);
        }

        int m_eventCounter;

        public void RecordCommandEvent(ICommBase sender, CommandEventArgs args, bool islocalized)
        {
            m_eventCounter++;

            // info
            System.Collections.Generic.Dictionary<string, object> info = new System.Collections.Generic.Dictionary<string, object>()
			{
				 { "EventId", m_eventCounter.ToString() }
			};

            info["Time"] = DateTime.Now.ToUniversalTime();
            info["LongTime"] = DateTime.Now.ToBinary().ToString();

            // If the control does not implement IEventInfoHandler, the event is only counted.
            if (this.ControlProxy is IEventInfoHandler)
            {
                ((IEventInfoHandler)this.ControlProxy).AddEvent(args.CommandName, DateTime.Now, args.ToString());
            }
        }
		#endregion

	}
}
