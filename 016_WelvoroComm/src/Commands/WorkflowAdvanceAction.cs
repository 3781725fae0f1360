/*
 * Advances a workflow. After raising its event, it finds the object named by WorkflowId and calls
 * MoveNext on it if it is a workflow root. If it is a workflow node, it calls MoveNext on the root
 * that GetCommParent returns.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using System.ComponentModel.Design;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Commands
{
    public class WorkflowAdvanceAction:WorkflowAction
    {
        public WorkflowAdvanceAction()
        {
            m_commandKey = "AdvanceWorkflow";
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {

            RaiseEvent(caller, args.Context);
            // The stored WorkflowId is used here, not the copy in args.Data.
            var node = PathComm.FindObject(WorkflowId, args.Context);
            if(node is IWorkflowRootComm)
            {
                ((IWorkflowRootComm)node).MoveNext(args.Context);
            }
            else if (node is IWorkflowNodeComm)
            {
                var root = ((IWorkflowNodeComm)node).GetCommParent<IWorkflowRootComm>();
                // A node with no workflow root above it is left unchanged.
                if (root != null)
                {
                    root.MoveNext(args.Context);
                }
            }
        }
    }
}
