/*
 * Contract for a document that describes a command. It stores the original's GUID as text and a
 * results path, exposes a read-only Copy, and has methods to set the command and to fetch the
 * original through a context.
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
    #region ICommandDescriptorComm
    public interface ICommandDescriptorComm : IDocumentComm, IFileConnect
    {
        String OriginalGuid { get; set; }
        String ResultsPath { get; set; }
        ICommandBase Copy { get; }

        void SetCommand(ICommandBase command, ICommContext context);
        ICommandBase GetOriginal(ICommContext context);
    }
    #endregion
}
