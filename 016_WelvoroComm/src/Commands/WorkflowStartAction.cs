/*
 * Starts a workflow on every IWorkflowSystem child of the current application. It passes the id
 * from args.Data when present and the stored WorkflowId otherwise.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using System.ComponentModel.Design;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Commands
{
    public class WorkflowStartAction:WorkflowAction
    {
        public WorkflowStartAction()
        {
            m_commandKey = "StartWorkflow";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {

            var workflows = args.Context.CurrentApplication.GetCommChildren<IWorkflowSystem>(false);
            string workflowId = WorkflowId;
            // When the args were built by getArgs this key already holds WorkflowId, while other
            // args can carry a different id.
            if (args.Data.ContainsKey("WorkflowId"))
            {
                workflowId = (string)args.Data["WorkflowId"];
            }
            foreach (var workflow in workflows)
            {
                workflow.Play(workflowId, args.Context);
            }
        }
    }
}
