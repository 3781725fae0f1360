/*
 * Groups command objects and runs them in child order against one caller and context.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Context
{
    public class StateApplierCommandGroup : ContainerComm, IStateApplierCommandGroup
    {
        #region Override Container Methods
        [LaunchableMethod("Container")]
        public override bool CanAddObject(ICommBase itemComm)
        {
            return (itemComm is ICommandBase);
        }
        #endregion
        public virtual void Run(ICommBase caller, ICommContext context)
        {
            foreach (ICommandBase comm in GetCommChildren<ICommandBase>())
            {
                // Each command gets its own args with an empty data dictionary, so data written by
                // one command does not reach the next.
                CommandEventArgs args = new CommandEventArgs(comm.CommandKey, caller, context, new Dictionary<string, object>());
                comm.Run(caller, args);
            }
        }

    }
}
