/*
 * Forwards an execution request to the execution container systems that are direct children of the
 * application. The ExecutionType comes from the args data when present, otherwise from the
 * property, and an empty type ends the call. The action registers itself with its ISpecSystem
 * parent before playing, and unregisters when it handles "ExecutionRunFinished".
 */
using System;
using System.Collections.Generic;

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
    public class ExecutionContainerAction : ModelCommand, IExecutionContainerAction
    {
        private string m_executionType;
        private bool m_lastResultSuccessfull;
        private string m_lastResult;
        private string m_objectType;

        [StateProperty(Welvoro.Comm.Base.FieldTypes.String50)]
        public virtual string ExecutionType
        {
            get { return m_executionType; }
            set { m_executionType = value; }
        }

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
        public virtual bool ExecutionSuccessfull
        {
            get { return m_lastResultSuccessfull; }
            set { m_lastResultSuccessfull = value; }
        }

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        public virtual string ExecutionResult
        {
            get { return m_lastResult; }
            set { m_lastResult = value; }
        }

        public ExecutionContainerAction()
            : base()
        {
            m_commandKey = "ExecutionContainer";
            // Replaces the base list outright, whereas MacroAction appends to it.
            m_dataArgPropertyNames = "CommandKey,ExecutionType,ExecutionSuccessfull,ExecutionResult";
        }


        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // The base run happens first, even when the method then returns early for an empty
            // type.
            base.run(sender, args);
            List<IExecutionContainerSystem> execContainerSystems = args.Context.CurrentApplication.GetCommChildren<IExecutionContainerSystem>(false);
            string executionType = this.ExecutionType;
            if (args.Data.ContainsKey("ExecutionType"))
                executionType = (string)args.Data["ExecutionType"];
            if (string.IsNullOrEmpty(executionType))
                return;
            ISpecSystem spec = this.GetCommParent<ISpecSystem>();
            // Registered before any system plays, so the finishing event can reach this action.
            if (spec != null)
                spec.AddEventHandler(this);
            foreach (IExecutionContainerSystem system in execContainerSystems)
            {
                // Each accepting system stores this action as "ExecutionAction". Only when
                // TargetPaths is set does one play, and only with the first resolved target, after
                // which the loop ends.
                if (system.CanPlayType(executionType))
                {
                    args.Context.AddObjectItem("ExecutionAction", this);
                    if (!string.IsNullOrEmpty(this.TargetPaths))
                    {
                        ICommBase comm = this.GetTargets(args.Context)[0];
                        system.Play(comm, args.Context);
                        return;
                    }
                }
            }

        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Unregisters from the spec once the run it started reports "ExecutionRunFinished".
            if (args.CommandName == "ExecutionRunFinished" && args.Context.IsObject("ExecutionAction") && args.Context.GetDataItem("ExecutionAction") == this)
            {
                ISpecSystem spec = this.GetCommParent<ISpecSystem>();
                if (spec != null)
                    spec.RemoveEventHandler(this);
            }
        }
    }
}
