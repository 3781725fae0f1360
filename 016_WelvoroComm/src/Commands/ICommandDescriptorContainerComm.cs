/*
 * Contract for a document that holds command descriptors. It keeps the current command as a
 * string, exposes a read-only CommandRoot, and returns the current descriptor through a context.
 */
#region Using Declarations

using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
#endregion

namespace Welvoro.Comm.Commands
{
    #region ICommandDescriptorContainerComm
    public interface ICommandDescriptorContainerComm : IDocumentComm, IFileConnect
    {
        String CurrentCommand { get; set; }
        ICommandBase CommandRoot { get; }

        ICommandDescriptorComm GetCurrentCommandDescriptor(ICommContext context);

        /// <summary>
        /// DoCommandEnd and DoCommandStart both take the command and a context.
        /// </summary>
        void DoCommandEnd(ICommandBase command, ICommContext context);
        void DoCommandStart(ICommandBase command, ICommContext context);
    }
    #endregion
}
