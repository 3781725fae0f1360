/*
 * Contract for a command that also handles commands and carries a string workflow identifier.
 */
namespace Welvoro.Comm.Commands
{
    using System.Security.Permissions;
    using System.Windows.Forms;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Expressions;
    using Welvoro.Comm.Extensions;
    using Welvoro.Comm.Utils;

    #region IWorkflowAction
    public interface IWorkflowAction : ICommandBase, ICommandHandler
    {
        string WorkflowId { get; set; }
    }
    #endregion
}
