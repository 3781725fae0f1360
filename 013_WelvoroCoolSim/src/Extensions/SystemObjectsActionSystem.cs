using System;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

using Welvoro.CoolSim.ExecutionContainers;

namespace Welvoro.CoolSim.Extensions
{
    /// <summary>
    /// Action System that passes successful command runs on as object action results
    /// </summary>
    public class SystemObjectsActionSystem : ExecutionContainerSystem
    {
        /// <summary>
        /// Plays the ActionSystem ExeuctionContainer
        /// </summary>
        /// <param name="comm">The calling comm object</param>
        /// <param name="context">The CommContext for this operation</param>
        public override void Play(ICommBase comm, ICommContext context)
        {
            this.Play<SystemObjectsExecutionContainer>(comm, context);
        }

        /// <summary>
        /// Only successful runs are published as "ObjectActionResults", both as the object and its
        /// GUID, before the base processing runs.
        /// </summary>
        protected override void processRun(IRunResultComm run, CommandEventArgs args)
        {
            if (run.ResultSuccessfull)
            {
                args.Context.AddObjectItem("ObjectActionResults", run);
                args.Data["ObjectActionResults"] = run.GUID;
            }
            base.processRun(run, args);
        }
    }
}
