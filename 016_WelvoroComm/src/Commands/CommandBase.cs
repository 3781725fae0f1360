/*
 * Base class for commands: it holds the command's persisted settings, keeps a lazily created
 * "Args" child container, and routes command events. RaiseEvent sends an event up through a parent
 * that is itself a command handler, or to the session's command hub when there is none.
 * HandleCommandEvent passes incoming events on to the handlers this command has registered. Run
 * invokes the overridable run hook and then, unless the command is asynchronous, Completed, which
 * invokes the completed hook. The getArgs and buildTarget helpers build the event arguments these
 * commands send, filling the data from the properties named in DataArgPropertyNames.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Commands
{
    /// <summary>
    /// Subclasses usually set CommandKey in their constructor and override run and completed rather
    /// than Run and Completed.
    /// </summary>
    public abstract class CommandBase : DocumentComm, ICommandBase
    {
        protected string m_commandKey;
        /// <summary>
        /// Defaults to 100 and is the value PushReporter hands to the session reporter's PushLevel.
        /// </summary>
        protected double m_progressPercent = 100;
        protected bool m_isAvailable = true;
				protected bool m_isPrimaryCommand = true;

        protected string m_resultData;
        protected int m_progressStart;
        protected string m_dataPath;
        protected string m_inputDataPath;
        protected string m_outputDataPath;
        protected bool m_isAsync;
        /// <summary>
        /// A comma-separated list of property or atom names. getArgs copies the value of each one
        /// into the event data under the same name.
        /// </summary>
        protected string m_dataArgPropertyNames;

        /// <summary>
        /// Handlers registered through AddEventHandler. Each appears at most once, and
        /// HandleCommandEvent walks them in the order they were added.
        /// </summary>
        private List<IBasicCommandHandler> m_eventHandlers;
        /// <summary>
        /// Backs EventHandlingDepth. Dispatchers raise it before calling this handler and lower it
        /// afterwards, so it shows how deeply the handler is nested in event handling.
        /// </summary>
        private int m_eventDepth;

        [StateProperty(FieldTypes.String50)]
        public string CommandKey
        {
            get { return m_commandKey; }
            set { m_commandKey = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        public bool IsAsync
        {
            get { return m_isAsync; }
            set { m_isAsync = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        public bool IsPrimaryCommand {
            get { return m_isPrimaryCommand; }
            set { m_isPrimaryCommand = value; }
        }

        [StateProperty(FieldTypes.Double)]
        public double ProgressPercent
        {
            get { return m_progressPercent; }
            set { m_progressPercent = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("CommandBase")]
        [Description("")]
        public virtual bool IsAvailable
        {
            get { return m_isAvailable; }
            set { m_isAvailable = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("CommandBase")]
        [Description("")]
        public virtual string DataPath
        {
            get { return m_dataPath; }
            set { m_dataPath = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("CommandBase")]
        [Description("")]
        public virtual string ResultData
        {
            get { return m_resultData; }
            set { m_resultData = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("CommandBase")]
        [Description("")]
        public virtual string DataArgPropertyNames
        {
            get { return m_dataArgPropertyNames; }
            set { m_dataArgPropertyNames = value; }
        }

        public virtual IContainerComm Args
        {
            get
            {
                // The container is created the first time Args is read, so reading Args on a fresh
                // command never returns null.
                if (!Contains("Args"))
                {
                    Add("Args", new SimpleContainerComm());
                }

                return (IContainerComm)this["Args"];
            }
        }

        #region Event Properties

        [Category("Command")]
        [Description("The depth of event handling calls.")]
        public virtual int EventHandlingDepth
        {
            get { return m_eventDepth; }
            set { m_eventDepth = value; }
        }

        #endregion Event Properties

        #region Inherited Properties

        public override Context.ICommContext CurrentContext
        {
            get
            {
                ICommContext context = base.CurrentContext;
                // The command registers itself as "CurrentCommand" each time the context is read,
                // so code that receives this context can reach the running command.
                context.AddObjectItem("CurrentCommand", this);
                return context;
            }
            set
            {
                base.CurrentContext = value;
            }
        }

        #endregion Inherited Properties

        #region Constructor

        public CommandBase()
		{
            m_eventHandlers = new List<IBasicCommandHandler>();
            // The cache field list may already have been created by a base class, so it is created
            // here only when missing, and "CommandKey" is added only if it is not already listed.
            if (m_cacheFields == null)
            {
                m_cacheFields = new List<string>();
            }
            if (!m_cacheFields.Contains("CommandKey"))
            {
                m_cacheFields.Add("CommandKey");
            }
		}
        #endregion Constructor

        #region Data Accessors

        #region Collection/Container/Cache Overrides

        public override bool CanAddObject(ICommBase itemComm)
        {
            // The first child named InputPropertyUpdater, OutputPropertyUpdater or Args is
            // accepted whatever its type. Any other child, or a second child with one of those
            // names, is accepted only if it is a command.
            if (!((itemComm.Name == "InputPropertyUpdater") && (!Contains("InputPropertyUpdater"))))
            {
                if (!((itemComm.Name == "OutputPropertyUpdater") && (!Contains("OutputPropertyUpdater"))))
                {
                    if (!((itemComm.Name == "Args") && (!Contains("Args"))))
                    {
                        return itemComm is ICommandBase;
                    }
                }
            }
            return true;
        }
        #endregion Collection/Container Overrides

        #endregion Data Accessors

        #region Internal Methods

        /// <summary>
        /// The reporter level is pushed with this command's ProgressPercent. Each call should be
        /// matched by PopReporter with the same context, or the reporter's levels stay unbalanced.
        /// </summary>
        public virtual void PushReporter(ICommContext context)
        {
            context.CurrentApplication.Session.Reporter.PushLevel(this.ProgressPercent);
        }

        public virtual void PopReporter(ICommContext context)
        {
            context.CurrentApplication.Session.Reporter.PopLevel();
        }

        #endregion Internal Methods

        #region ICommandHandler Members

        #region Handler Methods

        /// <summary>
        /// A command matches an event only when the event's CommandName equals its CommandKey
        /// exactly. For example, "CopyProperty" matches a CopyPropertyCommand, and subclasses may
        /// widen the rule.
        /// </summary>
        public virtual bool IsMatch(CommandEventArgs args)
        {
            if (args.CommandName == this.CommandKey)
            {
                return true;
            }
            return false;
        }

        public virtual void AddEventHandler(IBasicCommandHandler handler)
        {
            // Adding a handler that is already registered does nothing, so each handler is called
            // at most once per event.
            if (!m_eventHandlers.Contains(handler))
            {
                m_eventHandlers.Add(handler);
            }
        }

        public virtual void RemoveEventHandler(IBasicCommandHandler handler)
        {
            m_eventHandlers.Remove(handler);
        }

        public virtual void RaiseEvent(ICommBase sender, ICommContext context)
        {
            // Builds the arguments from this command's key and its DataArgPropertyNames, in
            // Targeted mode.
            this.RaiseEvent(sender, getArgs(context));
        }

        public virtual void RaiseEvent(ICommBase sender, CommandEventArgs args)
        {
            // Events bubble up to the nearest parent that handles commands. Only a command with no
            // such parent hands the event to the session's command hub.
            if (Parent is ICommandHandler)
            {
                ((ICommandHandler)Parent).RaiseEvent(sender, args);
            }
            else
            {
                args.Context.CurrentApplication.Session.Commands.SendCommandEvent(sender, args);
            }
        }

        /// <summary>
        /// Targeted and Isolated events are not passed to registered handlers; only broadcast and groups
        /// fan out. The loop reads Count on each pass, so handlers added during dispatch are also
        /// called.
        /// </summary>
        public virtual void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.Mode != CommandMode.Targeted && args.Mode != CommandMode.Isolated)
            {
                for (int index = 0; index < m_eventHandlers.Count; index++)
                {
                    m_eventHandlers[index].EventHandlingDepth++;
                    m_eventHandlers[index].HandleCommandEvent(sender, args);
                    m_eventHandlers[index].EventHandlingDepth--;
                }
            }
        }
        #endregion Handler Methods

        #endregion ICommandHandler Members

        #region ICommand Members

        #region Command Methods
        public virtual void Run(ICommBase caller, CommandEventArgs args)
        {
            // The run hook does the work. A synchronous command is completed as soon as run
            // returns; for an asynchronous one, Completed is left to whatever finishes the work.
            run(caller, args);

            if (!IsAsync)
            {
                Completed(args.Context);
            }
        }

        public virtual void Completed(ICommContext context)
        {
            completed(context);
        }

        #endregion Command Methods

        #endregion ICommand Members

        #region Overridable Functions

        /// <summary>
        /// Lets an indexer lookup of "Args" that finds no child fall back to the lazily created
        /// Args container.
        /// </summary>
        protected override ICommBase getWhenNullAccessAttemptToStringIndexer(string index)
        {
            if (index == "Args")
            {
                return Args;
            }

            return null;
        }

        protected virtual void run(ICommBase caller, CommandEventArgs args)
        {

        }

        protected virtual void runChildrenRun(ICommBase sender, CommandEventArgs args)
        {
            runChildrenRun("", sender, args);
        }

        protected virtual void runChildrenRun(string filter, ICommBase sender, CommandEventArgs args)
        {
            // Each child command runs with the same sender and arguments, one after another.
            foreach (var child in this.GetCommChildren<ICommandBase>(false))
            {
                child.Run(sender, args);
            }
        }

        protected virtual void completed(ICommContext context)
        {

        }

        protected virtual void fireStartLongOperationEvent(ICommContext context)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            // Start and end notices are Targeted events with empty data, named by fixed keys and
            // aimed at the target buildTarget computes for those keys.
            CommandEventArgs args = new CommandEventArgs("StartLongOperation", buildTarget("StartLongOperation", context), context, data, "", CommandMode.Targeted);
            context.CurrentApplication.Session.Commands.SendCommandEvent(this, args);
        }

        protected virtual void fireEndLongOperationEvent(ICommContext context)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            CommandEventArgs args = new CommandEventArgs("EndLongOperation", buildTarget("EndLongOperation", context), context, data, "", CommandMode.Targeted);
            context.CurrentApplication.Session.Commands.SendCommandEvent(this, args);            
        }

        protected virtual CommandEventArgs getArgs(ICommContext context, CommandMode mode)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            // With DataArgPropertyNames set to "A,B", the data holds A and B with their current
            // values. An empty or null list gives empty data.
            if (!string.IsNullOrEmpty(DataArgPropertyNames))
            {
                List<string> propnames = StringUtilities.SplitByComma(DataArgPropertyNames);
                foreach (string propName in propnames)
                {
                    data[propName] = this.GetPropertyOrAtomValue(propName);
                }
            }

            // The event takes this command's key as its name and an empty group.
            return (new CommandEventArgs(CommandKey, buildTarget(CommandKey, context), context, data, "", mode));
        }

        protected virtual CommandEventArgs getArgs(ICommContext context)
        {
            return getArgs(context, CommandMode.Targeted);
        }

        protected string buildTarget(string key, ICommContext context)
        {
            // The target returned is the path CommUtilities.BuildTarget produces for this command,
            // key and context.
            string guidPath = CommUtilities.BuildTarget(this, key, context);
            string originalPath = GUID;

            string dataItems = context.CurrentApplication.GetDataSystem(context).GetDataItems(key, context);
            if (!string.IsNullOrEmpty(dataItems))
            {
                if (dataItems.IndexOf(originalPath) == -1)
                {
                    originalPath = originalPath + "," + dataItems;
                }
                else if (!string.IsNullOrEmpty(dataItems))
                {
                    originalPath = dataItems;
                }
            }

            return guidPath;
        }

        #endregion Overridable Functions

		#region IEnumerable members

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			// Enumerating the command walks its stored children.
			return m_dataList.GetEnumerator();
		}

        #endregion IEnumerable members

    
    }
}
