/*
 * Workflow command that only changes the key, to RecedeWorkflow, and otherwise keeps the behaviour
 * of WorkflowAction.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using System.ComponentModel.Design;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Commands
{
    public class WorkflowRecedeAction:WorkflowAction
    {
        public WorkflowRecedeAction()
        {
            m_commandKey = "RecedeWorkflow";
        }
    }
}
