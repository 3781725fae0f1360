/*
 * Runs a guarded set of actions for one object type. Run checks the caller and any ForObjectType
 * argument against CanRunType, then evaluates the optional Expression child, then runs either the
 * PassedActions or the FailedActions children depending on the result. When either copy flag is
 * set, Run records a RunResultComm under Runs. That record is linked to the enclosing container's
 * run through the "Run" entry in the shared args data, and duplicated actions may be played from
 * it instead of the originals. Nested containers then run with the same args, and the rules named
 * in Rules run for "FinishedRun". Initialize registers child commands with the enclosing spec
 * system and recurses into nested containers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;

using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Guids;

namespace Welvoro.Comm.Commands
{
    public abstract class ExecutionContainer : CommandBase, IExecutionContainer
    {
        private string m_objectType;
        private int m_weight;
        private bool m_playActionsOnRun;
        /// <summary>
        /// True by default, so a new container records a run whenever its expression passes.
        /// </summary>
        private bool m_copyToRunOnPass = true;
        private bool m_copyToRunOnFailure;
        protected string m_rules;
        protected string m_ruleKeys;
        /// <summary>
        /// Maps a GUID to a child name; entries are written only through AddGuidToCache and are
        /// overwritten on a repeated GUID.
        /// </summary>
        private Dictionary<string, string> m_guidCache;
        private string m_excludeObjectTypes;

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
        [Category("ExecutionContainer")]
        [Description("")]
        public virtual bool PlayActionsOnRun
        {
            get { return m_playActionsOnRun; }
            set { m_playActionsOnRun = value; }
        }
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
        [Category("ExecutionContainer")]
        [Description("")]
        public virtual bool CopyToRunOnPass
        {
            get { return m_copyToRunOnPass; }
            set { m_copyToRunOnPass = value; }
        }
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
        [Category("ExecutionContainer")]
        [Description("")]
        public virtual bool CopyToRunOnFailure
        {
            get { return m_copyToRunOnFailure; }
            set { m_copyToRunOnFailure = value; }
        }
        [StateProperty(Welvoro.Comm.Base.FieldTypes.String255)]
        [Category("ExecutionContainer")]
        [Description("object for which this container is valid")]
        public virtual string ForObjectType
        {
            get { return m_objectType; }
            set { m_objectType = value; }
        }
        [StateProperty(Welvoro.Comm.Base.FieldTypes.String255)]
        [Category("ExecutionContainer")]
        [Description("dont include these types")]
        public virtual string ExcludeObjectTypes
        {
            get { return m_excludeObjectTypes; }
            set { m_excludeObjectTypes = value; }
        }
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Integer)]
        [Category("ExecutionContainer")]
        [Description("weight value used in sorting")]
        public virtual int PriorityWeight
        {
            get { return m_weight; }
            set { m_weight = value; }
        }
        /// <summary>
        /// Kept as a child named "Expression" rather than in a field; reading it returns null when
        /// no such child exists, and Run then treats the check as passed.
        /// </summary>
        public IExpressionBase Expression
        {
            get
            {
                if (!this.Contains("Expression"))
                    return null;
                return (IExpressionBase)this["Expression"];
            }
            set
            {
                this["Expression"] = value;
            }
        }
        /// <summary>
        /// Reading this property creates an empty SimpleContainerComm child on first access, so
        /// callers get a container rather than null; Runs and FailedActions behave the same way.
        /// </summary>
        public IContainerComm PassedActions
        {
            get
            {
                if (!this.Contains("PassedActions"))
                    this.Add("PassedActions", new SimpleContainerComm());
                return (IContainerComm)this["PassedActions"];
            }
        }
        public IContainerComm Runs
        {
            get
            {
                if (!this.Contains("Runs"))
                    this.Add("Runs", new SimpleContainerComm());
                return (IContainerComm)this["Runs"];
            }
        }

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [Category("ExecutionContainer")]
        [Description("Paths to rules.")]
        public virtual string Rules
        {
            get { return m_rules; }
            set { m_rules = value; }
        }

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [Category("NodeViewSpec")]
        [Description("Keys to use to locate rules.")]
        public virtual string RuleKeys
        {
            get { return m_ruleKeys; }
            set { m_ruleKeys = value; }
        }
        public IContainerComm FailedActions
        {
            get
            {
                if (!this.Contains("FailedActions"))
                    this.Add("FailedActions", new SimpleContainerComm());
                return (IContainerComm)this["FailedActions"];
            }
        }

        public ExecutionContainer()
            : base()
        {
            m_guidCache = new Dictionary<string, string>();
        }

        public virtual void AddGuidToCache(string guid, string childName)
        {
            m_guidCache[guid] = childName;
        }

        /// <summary>
        /// Each action is duplicated with the context, so the run holds its own copies. Each copy
        /// is named after the source action's Type and gets the data path after it has been added
        /// to the run.
        /// </summary>
        public virtual void CopyToRun(IRunResultComm run, List<ICommandBase> actions, string dataPath, ICommContext context)
        {
            foreach (ICommandBase action in actions)
            {
                ICommandBase item = (ICommandBase)action.Duplicate(context);
                item.Name = action.Type;
                run.Add(item);
                item.DataPath = dataPath;
            }
        }

        /// <summary>
        /// Runs only the run's direct command children, in their order, with this container as the
        /// caller rather than the run.
        /// </summary>
        public virtual void PlayRun(IRunResultComm run, CommandEventArgs args)
        {
            foreach (ICommandBase action in run.GetCommChildren<ICommandBase>(false))
            {
                action.Run(this, args);
            }
        }

        /// <summary>
        /// Accepts nested containers and expressions. It accepts a container named Runs,
        /// PassedActions or FailedActions only when that container has no child of the same name;
        /// everything else is left to the base rule.
        /// </summary>
        public override bool CanAddObject(ICommBase itemComm)
        {
            if (itemComm is IExecutionContainer ||
                itemComm is IExpressionBase ||
                (itemComm is IContainerComm &&
                ((itemComm.Name == "Runs" && !((IContainerComm)itemComm).Contains("Runs")) ||
                (itemComm.Name == "PassedActions" && !((IContainerComm)itemComm).Contains("PassedActions")) ||
                (itemComm.Name == "FailedActions" && !((IContainerComm)itemComm).Contains("FailedActions")))))
                return true;
            else
                return base.CanAddObject(itemComm);
        }

        /// <summary>
        /// Adds an "ExecutionContainerFinished" data item keyed by this GUID. It then registers
        /// each direct command child, except SimpleCommandContainer instances, as an event handler
        /// with the nearest ISpecSystem ancestor. The spec is used without a null check, so such an
        /// ancestor is expected here.
        /// </summary>
        public virtual void Initialize(ICommContext context)
        {
            context.CurrentApplication.GetDataSystem(context).AddDataItem("ExecutionContainerFinished", "ExecutionContainer", GUID, context);

            foreach (ICommandBase comm in GetCommChildren<ICommandBase>(false))
            {
                if (!(comm is SimpleCommandContainer))
                {
                    if (comm != null)
                    {
                        Welvoro.Comm.Containers.ISpecSystem spec = this.GetCommParent<Welvoro.Comm.Containers.ISpecSystem>();
                        spec.AddEventHandler(comm);
                        spec.AddEventHandlerToCache(comm);
                    }
                    // Recursion means the whole tree of nested containers is registered from one
                    // call at the top.
                    if (comm is IExecutionContainer)
                        ((IExecutionContainer)comm).Initialize(context);
                }
            }
        }

        /// <summary>
        /// Exclusions are checked first and win. With ExcludeObjectTypes "Circle", ForObjectType
        /// "Shape" and type "Circle", the result is false if "Circle" is of type "Circle". Type
        /// "Square" gets whatever IsCommTypeOfType("Square", "Shape") returns.
        /// </summary>
        [LaunchableMethod("ExecutionContainer")]
        public virtual bool CanRunType(string type)
        {
            if (!string.IsNullOrEmpty(ExcludeObjectTypes))
            {
                foreach (string exclude in ExcludeObjectTypes.SplitByComma())
                {
                    if (CommFactory.IsCommTypeOfType(type, exclude))
                        return false;
                }
            }
            // A null or empty type, or one equal to ForObjectType, falls through to true once no
            // exclusion has matched.
            if (!string.IsNullOrEmpty(type) && (type != ForObjectType))
            {
                return CommFactory.IsCommTypeOfType(type, ForObjectType);
            }
            return true;
        }

        /// <summary>
        /// Without a ForObjectType argument the caller must be an IGuidComm; with one, only
        /// CanRunType decides and the caller's type is not checked.
        /// </summary>
        protected virtual bool canRunExpression(ICommBase caller, CommandEventArgs args)
        {
            return ((caller is IGuidComm) && !args.Data.ContainsKey("ForObjectType")) || (args.Data.ContainsKey("ForObjectType") && CanRunType((string)args.Data["ForObjectType"]));
        }

        /// <summary>
        /// The expression's result is cast to bool, so a non-bool result throws instead of counting
        /// as a fail.
        /// </summary>
        protected virtual bool processExpression(ICommContext context)
        {
            return Expression == null || (bool)(Expression.Execute(context));
        }

        public override void Run(ICommBase caller, CommandEventArgs args)
        {
            if (!canRunExpression(caller, args))
            {
                return;
            }

            ICommContext context = args.Context;
            
            // Stored in the shared context so the expression and the actions can read the caller.
            context.AddObjectItem("Caller",(IGuidComm)caller);

            bool result = processExpression(context);

            IGuidComm forObject = null;
            // Set before any action runs, so the actions and nested containers can see which
            // container invoked them.
            args.Data["ExecutionContainer"] = this.GUID;
            if (args.Data.ContainsKey("ForObjectId"))
            {
                forObject = PathComm.GetFromGUID((string)args.Data["ForObjectId"], context);
            }

            context.AddObjectItem("ForObjectId", forObject);
                     
            IRunResultComm run = null;
            // The run record is created whenever either flag is set, even if the flag for the
            // actual result is off. It always records the result and is added to Runs.
            if (CopyToRunOnPass || CopyToRunOnFailure)
            {
                run = new RunResultComm();
                run.Name = "Run";
                run.ResultSuccessfull = result;
                run.ExecCont = GUID;
                // forObject is null unless ForObjectId was in the args; the run then has no object id.
                run.ForObjectId = forObject != null ? forObject.GUID : null;
                if(Expression!=null)
                {
                    run.ExpressionString = TemplateComm.ReplaceVariablesInString(Expression.Text, args.Context);
                }
                Runs.Add(run);

                // A "Run" entry comes from an enclosing container's Run. That run becomes this
                // run's parent, and this run is appended to the parent's ChildRuns.
                if (args.Data.ContainsKey("Run"))
                {
                    args.Data["ParentRun"] = args.Data["Run"];
                    run.ParentRun = this.FindObject<IRunResultComm>((string)args.Data["Run"], context);
                    run.ParentRun.ChildRuns.Add(run);
                }
                context.AddObjectItem("CurrentRun", run);
                // Replacing the entry makes this run the parent seen by the nested containers run
                // below.
                args.Data["Run"] = run.GUID;
            }

            context.AddDataItem("ExecContPassed", result);
            List<ICommandBase> actions = new List<ICommandBase>();

            if (result)
            {
                if (PassedActions != null && PassedActions.Count > 0)
                {
                    foreach (ICommandBase comm in PassedActions.GetCommChildren<ICommandBase>(false))
                    {
                        actions.Add(comm);
                    }
                }
            }
            else
            {
                if (FailedActions != null && FailedActions.Count > 0)
                {
                    foreach (ICommandBase comm in FailedActions.GetCommChildren<ICommandBase>(false))
                    {
                        actions.Add(comm);
                    }
                }
            }
            // Example: with CopyToRunOnPass true (the default), CopyToRunOnFailure false and a
            // failing expression, a run is still recorded, but the failed actions run directly in
            // the else branch.
            if (run != null && actions.Count > 0 && 
                ((CopyToRunOnPass & result)||(CopyToRunOnFailure&!result)))
            {
                CopyToRun(run, actions, forObject != null ? forObject.GUID : null, args.Context);
                // When PlayActionsOnRun is false, the copies are only stored and neither they nor
                // the original actions run.
                if(PlayActionsOnRun)
                {
                    runRules("BeforeRunActions",context);
                    PlayRun(run, args);
                }
            }
            else
            {
                // Original actions run with this container as the caller; with no matching actions
                // this loop does nothing.
                foreach(ICommandBase cb in actions)
                {
                    cb.Run(this, args);
                }
            }

            base.Run(caller, args);
            
            // Nested containers share the same args and context, so each one sees the "Run" entry
            // and context items set above.
            foreach (IExecutionContainer container in GetCommChildren<IExecutionContainer>(false))
                container.Run(this, args);

            // Nested containers overwrite "CurrentRun" in the shared context, so this run is put
            // back before the finishing rules read it.
            if (run != null)
                context.AddObjectItem("CurrentRun", run);
            if (args.Data.ContainsKey("ForObjectType"))
                context.AddDataItem("ForObjectType", args.Data["ForObjectType"]);

            // Rules run after all actions and nested containers, so they see the final state of
            // this run.
            runRules("FinishedRun", context);
        }

        public virtual void AddCommand(ICommandBase filter, bool isPassed)
        {
            (isPassed ? PassedActions : FailedActions).Add(filter);
        }

        public virtual void AddRun(IGuidComm run)
        {
            Runs.Add(run);
        }

        public override void RaiseEvent(ICommBase sender, ICommContext context)
        {
            base.RaiseEvent(sender, context);
        }

        /// <summary>
        /// Reacts only to "ExecutionContainerFinished" raised by a container that this one contains
        /// and that has recorded runs. It looks up the run and its parent from the GUIDs that
        /// getArgs puts under "Run" and "RunParent". Nothing changes unless both are found.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "ExecutionContainerFinished" && this.Contains<ICommBase>(sender) && sender is IExecutionContainer)
            {
                IExecutionContainer container = (IExecutionContainer)sender;
                if (container.Runs.Count > 0)
                {
                    IRunResultComm run = args.Context.CurrentApplication.FindObject<IRunResultComm>((string)args.Data["Run"], args.Context);
                    IRunResultComm parentRun = args.Data.ContainsKey("RunParent") ? args.Context.CurrentApplication.FindObject<IRunResultComm>((string)args.Data["RunParent"], args.Context) : null;
                    if (run != null && parentRun != null)
                    {
                        // Any child named after the container is removed from the run itself
                        // before the run is added to the parent run under that name.
                        if (run.Contains(container.Name))
                            run.Remove(container.Name);
                        parentRun.Add(container.Name, run);
                    }
                }
            }
        }

        /// <summary>
        /// Builds the data for the "ExecutionContainerFinished" event from the context's
        /// "CurrentRun". "Run" and "Result" both carry the run's GUID. ForObjectType and
        /// PriorityWeight are always included, even when there is no current run.
        /// </summary>
        protected override CommandEventArgs getArgs(ICommContext context)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            ICommBase item = context.GetObject("CurrentRun");
            ICommBase parentRun = context.GetObject("ParentRun");
            if (item != null && item is IRunResultComm)
            {
                IRunResultComm run = (IRunResultComm)item;
                args["Run"] = run.GUID;
                // Stored as the bool's string form, such as "True" or "False", not as a bool.
                args["ResultSuccessfull"] = run.ResultSuccessfull.ToString();
                args["Result"] = run.GUID;
                args["RunExpression"] = run.ExpressionString;
                if (run.ParentRun != null)
                    args["RunParent"] = run.ParentRun.GUID;
                // Only when an "OriginatingTarget" object is present are all context data items
                // and the GUIDs of the "Originating" objects copied in. Dictionary.Add throws if a
                // context name matches a key already set above.
                if (context.GetObject("OriginatingTarget") != null)
                {
                    foreach (string name in context.GetNames())
                    {
                        if (context.HasDataItem(name))
                        {
                            args.Add(name, context.GetDataItem(name));
                        }
                        else if (name.StartsWith("Originating"))
                        {
                            args.Add(name, ((IGuidComm)context.GetObject(name)).GUID);
                        }
                    }
                }
            }
            args["ForObjectType"] = ForObjectType;
            args["PriorityWeight"] = PriorityWeight;
            string target = buildTarget("ExecutionContainerFinished", context);
            return new CommandEventArgs("ExecutionContainerFinished", target, context, args);
        }

        /// <summary>
        /// Runs nothing unless Rules is non-empty and the application has a "Rules" child. When
        /// RuleKeys is set, its processed value is stored as "RuleKeys" and "ViewSpecVariableName"
        /// is cleared first.
        /// </summary>
        protected virtual void runRules(string action, ICommContext context)
        {
            if (!string.IsNullOrEmpty(Rules) && context.CurrentApplication.Contains("Rules"))
            {
                string specVariableName = string.Empty;
                if (!string.IsNullOrEmpty(this.RuleKeys))
                {
                    specVariableName = processRuleKeys(action, context);
                    context.AddDataItem("RuleKeys", specVariableName);
                    context.AddDataItem("ViewSpecVariableName", "");
                }
                // Rules run in list order. The split does not trim, so "a, b" passes " b" with its
                // leading space.
                foreach(string rule in Rules.Split(','))
                {
                    ((IRuleSystemBase)(IContainerComm)context.CurrentApplication["Rules"]).RunRule(this, rule, action, context);
                }
            }
        }

        /// <summary>
        /// Same as runRules but for one named rule, and it runs even when Rules is empty.
        /// </summary>
        protected virtual void runRule(string rule,string action, ICommContext context)
        {
            if (context.CurrentApplication.Contains("Rules"))
            {
                string specVariableName = string.Empty;
                if (!string.IsNullOrEmpty(this.RuleKeys))
                {
                    specVariableName = processRuleKeys(action, context);
                    context.AddDataItem("RuleKeys", specVariableName);
                    context.AddDataItem("ViewSpecVariableName", "");
                }
                ((IRuleSystemBase)(IContainerComm)context.CurrentApplication["Rules"]).RunRule(this, rule, action, context);
            }
        }

        /// <summary>
        /// Returns RuleKeys unchanged, or an empty string when it is null or empty; action and
        /// context are not used here.
        /// </summary>
        public virtual string processRuleKeys(string action, ICommContext context)
        {
            string varName = string.Empty;
            if (!string.IsNullOrEmpty(this.RuleKeys))
            {
                varName = this.RuleKeys;
            }
            return varName;
        }

        /// <summary>
        /// Enumerates the inherited m_dataList directly.
        /// </summary>
        IEnumerator IEnumerable.GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
    }
}
