/*
 * Extends the basic handler with methods to attach and detach further IBasicCommandHandler
 * instances.
 */
#region Using Declarations

using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

#endregion

namespace Welvoro.Comm.Commands
{
    #region ICommandHandler Interfaces and Abstracts

        /// <summary>
        /// Both methods take IBasicCommandHandler, so any such handler, including another
        /// ICommandHandler, can be passed.
        /// </summary>
        public interface ICommandHandler : IBasicCommandHandler
        {
            void AddEventHandler(IBasicCommandHandler handler);
            void RemoveEventHandler(IBasicCommandHandler handler);
        }

    #endregion ICommandHandler Interfaces and Abstracts

}
