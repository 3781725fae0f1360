/*
 * Play forwards to the base container system typed for GraphicsObjectExecutionContainer, and
 * processRun stores each successful run in the context under "ObjectActionResults" and puts its
 * GUID under the same key in the command data.
 */
#region Using Directives

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;

using Welvoro.CoolSim.ExecutionContainers;
#endregion
namespace Welvoro.CoolSim.Extensions {
    public class GraphicsObjectActionSystem : ExecutionContainerSystem {
        #region Method Declarations
        public override void Play(ICommBase comm, ICommContext context) {
            Play<GraphicsObjectExecutionContainer>(comm, context);
        }
        protected override void processRun(IRunResultComm run, CommandEventArgs args) {
            // A failed run is neither stored nor referenced in the data, but every run still
            // reaches the base processing below.
            if (run.ResultSuccessfull) {
                args.Context.AddObjectItem("ObjectActionResults", run);
                args.Data["ObjectActionResults"] = run.GUID;
            }
            base.processRun(run, args);
        }

        #endregion
    }
}
