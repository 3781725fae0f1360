using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Actions;

using Welvoro.CoolSim.Commands;

namespace Welvoro.CoolSim.Actions
{
    // used to call graphics tasks
    public class ActionBuildGraphicsTasks : ActionBuildTasksViewSpec
    {
        /// <summary>
        /// Graphics tasks are taken from the application's "GeometryTasks" container.
        /// </summary>
        protected override IExecutionContainer getTaskExecutionContainer(ICommContext context)
        {
            IContainerComm app = context.CurrentApplication;

            // Returns null if the entry is missing or of another type.
            return app["GeometryTasks"] as IExecutionContainer;
            
        }
    }

}
