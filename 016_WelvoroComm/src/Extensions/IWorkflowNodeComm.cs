/*
 * A workflow node: an execution container with a current status, a movement status, next and
 * previous node names, entering and exiting triggers, lookup of its root and of other nodes by
 * path, and a status update.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public enum WorkflowCurrentStatus { Unknown, NotVisible, NeedsUpdate, Accepted, Error }

    /// <summary>
    /// CanGoForward is 0, so an unset movement status reads as able to go forward, not as
    /// CannotMove.
    /// </summary>
    public enum WorkflowMovementStatus { CanGoForward, CanGoBack, CanGoForwardOrBack, CannotMove, CannotEnter }

    public interface IWorkflowNodeComm : IExecutionContainer
    {
        WorkflowCurrentStatus CurrentStatus { get; set; }

        WorkflowMovementStatus MovementStatus { get; set; }

        String NextNode { get; set; }

        String PreviousNode { get; set; }

        ITriggerBase EnteringActions { get; }

        ITriggerBase ExitingActions { get; }

        IWorkflowRootComm GetRootNode();

        IWorkflowNodeComm GetNode(string path, ICommContext context);

        void UpdateStatus(ICommContext context);
    }
}
