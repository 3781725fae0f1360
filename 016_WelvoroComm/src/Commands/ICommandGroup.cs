/*
 * Contract for a document that registers command handlers, optionally under a group name, and
 * looks them up per group. It sends commands, packets or direct group deliveries, flushes a queue
 * per group, and can detach all listeners.
 */
#region Using Declarations
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
#endregion

namespace Welvoro.Comm.Commands
{
    #region ICommandGroup
        public interface ICommandGroup : IDocumentComm, IFileConnect
        {
            /// <summary>
            /// The single-argument overload takes no group name, unlike the second.
            /// </summary>
            void RegisterCommandListener( ICommandHandler command);
            void RegisterCommandListener(ICommandHandler command, string group);

            List<ICommandHandler> GetCommandListeners(string group);
            
            void SendCommand(ICommBase sender, CommandEventArgs args);
            void FlushQueue(string group);
            void SendPacket(ArgPacket packet);
            void ReceiveCommandDirect(string group, ICommBase sender, CommandEventArgs args);
            void DetachAllCommandListeners();
        }
    #endregion ICommandGroup
}
