/*
 * Debug view that records command events as an IRecorderComm and stops refreshing its control
 * while a document is opening. AttachRecorder and DetachRecorder register it with the command
 * session of the application that is SpecSystem's parent. Each recorded event increments a counter
 * and is passed to any EventHook subscribers. Activate builds the control on first use and, like
 * ApplyValues, looks up the comms at DataPath in the current document.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class DebugDialogViewSpec : StringViewSpec, IRecorderComm
	{
		#region debug texts
		/// <summary>
		/// The constructor creates this list empty; this class reads and writes it only through
		/// DebugOut.
		/// </summary>
		List<string> m_debugOut;
		public List<string> DebugOut
		{
			get { return m_debugOut; }
			set { m_debugOut = value; }
		}
		#endregion

		#region update constraints
		/// <summary>
		/// True between OpenStart and OpenEnd statuses; while it is true, HandleCommandEvent skips
		/// ControlProxy.Refresh.
		/// </summary>
		bool m_noTextUpdates;
		public virtual bool NoTextUpdates
		{
			get	{ return m_noTextUpdates; }
			set	{ m_noTextUpdates = value; }
		}
		#endregion

		public event Welvoro.Comm.Gui.ViewSpecs.EventInfo EventHook;

		public DebugDialogViewSpec()
			: base()
		{
			m_type = ControlTypes.DebugView;

			m_debugOut = new List<string>();
			m_profilePackets = new List<CommMethodProfilePacket>();
			m_methodCounter = new Dictionary<string, int>();

			m_eventCounter = 0;
		}

		#region for the viewspec, to select comms to view
		List<ICommBase> m_comms;
		#endregion

		#region activate
		public override void Activate(ICommContext context, bool recurse)
		{
			// With no control yet, the spec is rebuilt and initialized recursively before the base
			// activation, so Activate can be the first call made on it.
			if (null == ControlProxy)
			{
				// rebuild and initialize
				Rebuild(context, true);
				InitializeSpec(context, true);
			}
			
			base.Activate(context, recurse);

			IDocumentComm document = context.CurrentDocument;
			// An empty DataPath leaves m_comms as it was.
			if (!string.IsNullOrEmpty(DataPath))
			{
				m_comms = document.PathSearch(DataPath);
			}
		}
		#endregion

		#region handlecommandevent
		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			Dictionary<string, object> extras = args.Data;

			if (args.CommandName == "DebugView")
			{
				base.HandleCommandEvent(sender, args);
			}
			else if (extras != null && extras.ContainsKey("OpenStatus"))
			{
				// Statuses other than OpenStart and OpenEnd leave the flag unchanged.
				switch ((OpenStatus)extras["OpenStatus"])
				{
					case OpenStatus.OpenStart:
						m_noTextUpdates = true;
						break;

					case OpenStatus.OpenEnd:
						m_noTextUpdates = false;
						break;
				}
			}
			// Runs for every command, including DebugView commands and commands without an
			// OpenStatus, unless updates are suppressed or no control exists.
			if (!NoTextUpdates && ControlProxy != null)
			{
				ControlProxy.Refresh();
			}
		}
		#endregion

		#region Play
		public override void Play(ICommContext context, bool recurse)
		{
			base.Play(context, recurse);
		}
		#endregion

		#region Rebuild
		public override void Rebuild(ICommContext context, bool recurse)
		{
			base.Rebuild(context, recurse);
		}
		#endregion

		#region ApplyValues
		public override void ApplyValues(ICommContext context, bool recurse)
		{
			IDocumentComm document = context.CurrentDocument;
			IPackageComm package = context.CurrentPackage;

			// Unlike Activate, this searches even when DataPath is empty. ControlProxy must
			// already exist, as it is used without a check.
			m_comms = document.PathSearch(DataPath);

            ControlProxy.UpdateValues();
		}
		#endregion

		#region profiling
		private List<CommMethodProfilePacket> m_profilePackets;
		#endregion

		#region method counter
		private Dictionary<string, int> m_methodCounter;
		#endregion

		#region recorder
		public virtual void AttachRecorder()
		{
			((IApplicationComm)SpecSystem.Parent).Session.Commands.AttachCommandRecorder(this);
		}

		public virtual void DetachRecorder()
		{
			((IApplicationComm)SpecSystem.Parent).Session.Commands.DetachCommandRecorder(this);
		}

		int m_eventCounter;

		public void RecordCommandEvent(ICommBase sender, CommandEventArgs args, bool islocalized)
		{
			// The counter starts at 0, so the first recorded event gets EventId "1".
			m_eventCounter++;

			// info
			Dictionary<string, object> info = new Dictionary<string, object>()
			{
				 { "EventId", m_eventCounter.ToString() }
			};

			info["Time"] = DateTime.Now.ToUniversalTime();
			info["LongTime"] = DateTime.Now.ToBinary().ToString();

			// Nothing is raised when no handler is subscribed to EventHook.
			Welvoro.Comm.Gui.ViewSpecs.EventInfo hook = this.EventHook;
			// Copying the event to a local first means that a handler removed between the check
			// and the call cannot cause a null invocation.
			if (hook != null)
			{
				hook(sender, args);
			}
		}

		#endregion
	}
}
