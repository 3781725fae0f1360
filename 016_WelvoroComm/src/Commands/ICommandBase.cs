/*
 * Contract for a command that combines identity, versioning, file connection and command handling.
 * It carries a key, a data path, result text, async and availability flags, a progress value and
 * an argument container.
 */
#region Using Declarations

using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Extensions;
#endregion

namespace Welvoro.Comm.Commands
{
    #region ICommandBase
        public interface ICommandBase : IGuidComm, IVersionedComm, IFileConnect, ICommandHandler
        {
            String CommandKey { get; set; }

            String DataPath { get; set; }
            String ResultData { get; set; }

            String DataArgPropertyNames { get; set; }

            bool IsAsync { get; set; }
            bool IsPrimaryCommand { get; set; }
            bool IsAvailable { get; set; }

            double ProgressPercent { get; set; }
            /// <summary>
            /// Args has only a getter, so callers can add to or edit the returned container but
            /// cannot replace it through this property.
            /// </summary>
            IContainerComm Args { get; }

            void PushReporter(ICommContext context);
            bool IsMatch( CommandEventArgs args );

            void RaiseEvent(ICommBase sender, ICommContext context);
            /// <summary>
            /// RaiseEvent takes a sender and a context, while Run takes the caller and a
            /// CommandEventArgs.
            /// </summary>
            void Run(ICommBase caller, CommandEventArgs args);
        }
    #endregion
}
