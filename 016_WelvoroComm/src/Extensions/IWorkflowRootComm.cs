/*
 * Root of a workflow: active and ready flags, the last change, the current node, initializing and
 * finalizing triggers, and Play, MoveNext and MoveBack.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// Initializing is 0, so it is the default for LastChange.
    /// </summary>
    public enum WorkflowChange { Initializing, Entering, Leaving, Finalizing }

    public interface IWorkflowRootComm : IExecutionContainer
    {
        Boolean IsActive { get; set; }
        Boolean IsReadyToPlay { get; set; }

        WorkflowChange LastChange { get; set; }

        IWorkflowNodeComm CurrentNode { get; set; }

        ITriggerBase InitializingActions { get; }

        ITriggerBase FinalizingActions { get; }
        void Play(ICommContext context);

        void MoveNext(ICommContext context);

        void MoveBack(ICommContext context);
    }
}
