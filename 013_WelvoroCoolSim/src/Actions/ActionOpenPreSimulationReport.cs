/*
 * Loads the PreSimulation report for the current context; run calls doAction directly with empty
 * ids, which are ignored.
 */
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Actions
{
    class ActionOpenPreSimulationReport : ActionGuiCommand
    {
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            this.doAction(string.Empty, string.Empty, caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            PreSimulation preSim = new PreSimulation(args.Context);
            preSim.Load();
        }
    }
}
