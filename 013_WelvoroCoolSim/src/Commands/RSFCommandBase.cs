/*
 * Base for commands that work with the simulation facility. It holds a job status and captures the
 * dispatcher and synchronization context of the constructing thread, so worker-thread results can
 * be posted back to that thread. Sign-in exceptions are turned into a message dialog that stays on
 * top.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using System;
using System.Threading;
using System.Windows.Threading;

namespace Welvoro.CoolSim.Commands
{
	public class RSFCommandBase : ModelCommand
	{
		#region Job Status
		public enum JobStatus
		{
			Idle = 0,
			Start = 1,
			Verified = 2,
			TemplateDone = 3,
			SentToRSF = 4,
			Failed = 5,
			Cancelled = 6,
			Done = 7
		}
		#endregion

		#region Delegates
		public delegate void RSFCompletionHandler(bool success, string jobName);
		public delegate void RSFExceptionHandler(CoolSimRSF.RSFLoginException e);
		public delegate void RSFStatusHandler(int status, string jobName);
		#endregion

		#region Fields
		protected JobStatus m_currentStatus;
		protected Dispatcher m_dispatcher;
		private SynchronizationContext m_uiContext;
		protected ApplicationViewSpec m_appSpec;
		protected ICommContext m_context;
		#endregion
		#region Constructor
		/// <summary>
		/// The command must be constructed on the UI thread, because the dispatcher and context
		/// captured here are what post later targets.
		/// </summary>
		public RSFCommandBase()
		{
			m_currentStatus = JobStatus.Idle;
			m_dispatcher = Dispatcher.CurrentDispatcher;
			m_uiContext = SynchronizationContext.Current;
		}

		#endregion

		#region Properties
		public JobStatus Status
		{
			get {return m_currentStatus;}
			set {m_currentStatus = value;}
		}

		public Dispatcher ThreadDispatcher
		{
			get {return m_dispatcher;}
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Hands a worker-thread result to the UI thread (see UiThread).
		/// </summary>
		protected void post(Delegate handler, object[] args)
		{
			Extensions.UiThread.Post(m_uiContext, ThreadDispatcher, handler, args);
		}

		/// <summary>
		/// To be overidden by derived commands to hook into CS3's commstatus form mechanism
		/// </summary>
		public virtual void EndLongOperation() { }

		/// <summary>
		/// EndLongOperation runs first, so a derived command can close its progress view before the
		/// dialog opens. m_appSpec and m_context must already be set by the derived command.
		/// </summary>
		public void HandleRSFException(CoolSimRSF.RSFLoginException e)
		{
			EndLongOperation();
			string msg = string.Empty;
			// A status not listed here leaves the message empty, and the dialog still opens.
			switch (e.Status)
			{
				case CoolSimRSF.RSFStatus.OK:
					msg = "Connected to the CoolSim Simulation Facility.";
					break;
				case CoolSimRSF.RSFStatus.Unknown:
					msg = "Something went wrong at the CoolSim Simulation Facility.\nTry again in a few minutes. If it keeps happening, contact support@helpdesk.example.";
					break;
				case CoolSimRSF.RSFStatus.CheckSessionError:
					msg = "Your CoolSim Simulation Facility session couldn't be verified.\nCheck your user name and password under Edit > Options > Account, then try again.";
					break;
				case CoolSimRSF.RSFStatus.ConnectionError:
					msg = "CoolSim couldn't connect to the CoolSim Simulation Facility.\nCheck your internet connection, then try again.";
					break;
				case CoolSimRSF.RSFStatus.LoginError:
					msg = "Sign-in to the CoolSim Simulation Facility failed.\nCheck your user name and password under Edit > Options > Account, then try again.";
					break;

			}
			IStandardFormView f = GuiSpecManager.Instance.GetNewMessageDialog(msg, "CoolSim", StandardFormType.NoIcon, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
			f.FormButtonType = StandardFormButtonType.OKOnly;
			f.IsTopMost = true;
			m_appSpec.OpenDialog(f, m_context);
		}
		#endregion
	}
}
