/*
 * Opens the SmartMeasure tool for the current context. run passes empty ids straight to doAction,
 * and doAction ignores them.
 */
using Welvoro.Comm.Gui.Actions;
using Welvoro.CoolSim.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Actions
{
    class ActionOpenTapeMeasureTool : ActionGuiCommand
    {
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            this.doAction(string.Empty, string.Empty, caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            SmartMeasure.Open(args.Context);
        }
    }
}
