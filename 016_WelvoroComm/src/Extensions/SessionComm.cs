/*
 * Per-session document that supplies context, authentication, progress reporting and command
 * tracking for its parent application. Authentication, Reporter and ScreenManager are children
 * that are created and registered on first read. The reporter's progress updates are rounded,
 * capped at 100 and forwarded as targeted ProgressReport command events. Without an explicitly set
 * context, every CurrentContext read builds a fresh one from the application tree, the last
 * package and root document, and this session's authentication and reporter.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public class SessionComm : DocumentComm, ISessionComm
    {
        private ICommContext m_context = null;
        private CommandManager m_commandManager = null;
        protected IScreenManagerComm m_screenManager = null;        
        /// <summary>
        /// Created and added as a child by the constructor; PushRunCommand and PopRunCommand report
        /// a command's start and its end to it.
        /// </summary>
        protected ICommandDescriptorContainerComm m_storedCommands;

        [System.ComponentModel.Browsable(false)]
        public ICommandDescriptorContainerComm StoredCommands
        {
            get { return m_storedCommands; }
        }

        /// <summary>
        /// Authentication object that gets provided on session open.
        /// This object interacts with the system to do authentications.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public AuthenticatorComm Authentication
        {
            get
            {
                // The first read creates and adds the authenticator, so later reads return that
                // same child.
                if (!this.Contains("Authentication"))
                {
                    this.Add("Authentication", new AuthenticatorComm());
                }
                return (AuthenticatorComm)this["Authentication"];
            }
            set
            {
                this["Authentication"] = value;
            }
        }

        /// <summary>
        /// Reporter object
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public IReporter Reporter
        {
            get
            {
                if (!this.Contains("Reporter"))
                {
                    // Only a reporter created here is subscribed to the progress handler; one
                    // assigned through the setter is not.
                    this.Add("Reporter", new ReporterComm());
                    ((IReporter)this["Reporter"]).OnReporterUpdate +=
                        new ReporterUpdate(SessionComm_OnReporterUpdate);
                    // The Id comes from the parent's name, so the first read needs a parent; the
                    // nested Reporter read finds the new child and does not recurse further.
                    this.Reporter.Id = this.Parent.Name;
                }
                return (IReporter)this["Reporter"];
            }
            set
            {
                this["Reporter"] = value;
            }
        }

        [System.ComponentModel.Browsable(false)]
        public IScreenManagerComm ScreenManager
        {
            get
            {
                if (!this.Contains("ScreenManager"))
                {
                    // The screen manager comes from the factory by interface name, which must
                    // yield an IScreenManagerComm or the cast throws.
                    this.Add("ScreenManager", GetNewScreenManager(this.CurrentContext));
                    ((IScreenManagerComm)this["ScreenManager"]).
                        OnScreenManagerConfigurationChanged +=
                        new ScreenManagerConfigurationChanged(
                        SessionComm_OnScreenManagerConfigurationChanged);
                    // This also reads Reporter, which creates and subscribes it if it did not
                    // exist yet.
                    this.Reporter.Id = this.Parent.Name;
                }
                return (IScreenManagerComm)this["ScreenManager"];
            }
            set
            {
                this["ScreenManager"] = value;
            }
        }

        [System.ComponentModel.Browsable(false)]
        public CommandManager Commands
        {
            get { return this.m_commandManager; }
        }



        public SessionComm()
        {
            m_commandManager = new CommandManager();

            m_storedCommands = new CommandDescriptorContainerComm();
            m_storedCommands.Name = "Stored Commands";
            this.Add(m_storedCommands);
        }

        private void SessionComm_OnScreenManagerConfigurationChanged()
        {

        }

        public virtual void RecordCommandEvent(
            ICommBase sender,
            CommandEventArgs args,
            bool isLocalized)
        { }

        public virtual void PushRunCommand(ICommandBase command, ICommContext context)
        {
            this.StoredCommands.DoCommandStart(command, context);
        }

        public virtual void PopRunCommand(ICommandBase command, ICommContext context)
        {
            this.StoredCommands.DoCommandEnd(command, context);
        }

        public virtual IScreenManagerComm GetNewScreenManager(ICommContext context)
        {
            return (IScreenManagerComm)CommFactory.GetComm("IScreenManagerComm");
        }

        public override ICommContext CurrentContext
        {
            get
            {
                // No context is cached here, so each read builds a new default context and changes
                // made to it are not kept; ResetContext or the setter store one.
                if (m_context == null)
                {
                    return GetDefaultContext();
                }
                return m_context;
            }
            set
            {
                m_context = value;
            }
        }

        public virtual void RefreshScreens(ICommContext context)
        {
            m_screenManager.RefreshScreens(context);
        }


        /// <summary>
        /// The last progress value sent, starting at 0; it lets a value of 100 be sent only once in
        /// a row.
        /// </summary>
        int m_lastValue = 0;
        /// <summary>
        /// The handler is detached so the reporter stops calling into a closed session. When the
        /// session closes as a container its children, the reporter among them, are closed and
        /// removed first, so there is then nothing left to detach.
        /// </summary>
        protected override void closeOut(ICommContext context)
        {
            // The indexer is used instead of the Reporter property, so closing does not create a
            // reporter just to detach from it.
            IReporter reporter = this["Reporter"] as IReporter;
            if (reporter != null)
                reporter.OnReporterUpdate -= new ReporterUpdate(SessionComm_OnReporterUpdate);
            base.closeOut(context);
        }

        private void SessionComm_OnReporterUpdate(string id)
        {
            // Values above 100 are capped, then rounded to the nearest integer with ties going to
            // the even one, so 42.5 gives 42.
            int reportedValue =
                (int)System.Math.Round(this.Reporter.PercentValue < 100 ?
                this.Reporter.PercentValue : 100);
            // Example: 99.6 rounds to 100 and is sent; a following 100 is skipped because the last
            // sent value was 100; a later 40 is sent and clears the check.
            if (m_lastValue != 100 || reportedValue != 100)
            {
                m_lastValue = reportedValue;
                Dictionary<string, object> args = new Dictionary<string, object>();
                args["ProgressId"] = id;
                args["ProgressMinimum"] = 0;
                args["ProgressMaximum"] = 100;
                args["ProgressValue"] = reportedValue;
                // The event is addressed to an Application.ProgressReport target built relative to
                // this session.
                string target = CommUtilities.BuildTarget(
                    this,
                    "Application.ProgressReport",
                    this.CurrentContext);
                CommandEventArgs cea =
                    new CommandEventArgs(
                        "ProgressReport",
                        target,
                        CurrentContext,
                        args,
                        "",
                        CommandMode.Targeted);
                this.Commands.SendCommandEvent(this, cea);
            }
        }

        /// <summary>
        /// gets the current context of a system.
        /// </summary>
        /// <returns>The context used when calling.</returns>
        [Base.LaunchableMethod("System")]
        public virtual ICommContext GetContext()
        {
            return CurrentContext;
        }

        /// <summary>
        /// Resets context to default context setup, that is context
        /// applies from where it came from and set to first available attributes
        /// </summary>
        [Base.LaunchableMethod("System")]
        public virtual void ResetContext()
        {
            // Stores a newly built default context, so later CurrentContext reads share it until
            // the setter or this method replaces it.
            this.m_context = GetDefaultContext();
        }


        /// <summary>
        /// updates current context to all appropriate levels produce during
        /// thread independant configuration.
        /// </summary>
        /// <param name="context">Context to update</param>
        /// <returns>The updated context.</returns>
        [Base.LaunchableMethod("System")]
        public virtual ICommContext UpdateContext(ICommContext context)
        {
            // A main application found by the thread lookup wins; otherwise the parent is used
            // when it is a main application.
            IApplicationComm app = ApplicationManager.Instance.GetApplicationByThreadId(null);

            if (app is IMainApplicationComm)
            {
                context.CurrentMainApplication = (IMainApplicationComm)app;
            }
            else if (Parent is IMainApplicationComm)
            {
                context.CurrentMainApplication = (IMainApplicationComm)this.Parent;
            }

            // The parent must be an IApplicationComm, or this cast throws.
            context.CurrentApplication = (IApplicationComm)this.Parent;
            List<IPackageComm> packages = context.CurrentApplication.
                            GetCommChildren<IPackageComm>(false);
            if (packages.Count > 0)
            {
                // The last package and, inside it, the last root document in child order become
                // current; with no packages neither is set.
                context.CurrentPackage = packages[packages.Count - 1];
                List<IRootDocumentComm> documents =
                    context.CurrentPackage.
                    GetCommChildren<IRootDocumentComm>(false);
                if (documents.Count > 0)
                {
                    IRootDocumentComm doc = context.CurrentRootDocument =
                        documents[documents.Count - 1];
                    context.CurrentDocument = doc;
                }
            }
            // Reading these properties creates the authenticator and reporter if they are missing.
            context.CurrentAuthentication = this.Authentication;
            context.CurrentReporter = this.Reporter;
            return context;
        }

        /// <summary>
        /// gets the default context in this document.
        /// </summary>
        /// <returns>The default context to use.</returns>
        [Base.LaunchableMethod("System")]
        public virtual ICommContext GetDefaultContext()
        {
            // Each call starts from a new CommContext.
            return UpdateContext(new CommContext());
        }


    }
}
