/*
 * A model command keyed Workflow that carries a workflow id. Subclasses replace the key and may
 * add their own run.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using System.ComponentModel.Design;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Commands
{
    public class WorkflowAction:ModelCommand, IWorkflowAction
    {
        private string m_workflowId;

        [StateProperty(FieldTypes.String50)]
        public virtual string WorkflowId
        {
            get { return m_workflowId; }
            set { m_workflowId = value; }
        }
        public WorkflowAction()
        {
            m_commandKey = "Workflow";
        }

        protected override CommandEventArgs getArgs(ICommContext context)
        {
            // Adds WorkflowId to the data of the args built by the base class, overwriting any
            // existing entry, so handlers receive it with the other arguments.
            CommandEventArgs args = base.getArgs(context);
            args.Data["WorkflowId"] = WorkflowId;
            return args;
        }
    }
}
