/*
 * An execution container whose run step checks the command data for the keys "Run", "ParentRun"
 * and "ForObjectId". For each key present, it resolves the value through the current application's
 * FindObject, as a run result for the first two and as a GUID object for the third. Absent keys
 * are skipped.
 */
using Welvoro.CoolSimRSFLib;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.DataComms;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.CoolSim.ExecutionContainers
{
    /// <summary>
    /// Execution container used for running SystemObjectsActionSystems
    /// </summary>
    public class SystemObjectsExecutionContainer : ExecutionContainer
    {
        /// <summary>
        /// Executes this execution container
        /// </summary>
        /// <param name="caller">The calling object</param>
        /// <param name="args">The command argument</param>
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            // Each value is cast to string before lookup, so a non-string value throws
            // InvalidCastException.
            if (args.Data.ContainsKey("Run"))
                args.Context.CurrentApplication.FindObject<IRunResultComm>((string)args.Data["Run"], args.Context);

            if (args.Data.ContainsKey("ParentRun"))
                args.Context.CurrentApplication.FindObject<IRunResultComm>((string)args.Data["ParentRun"], args.Context);

            if (args.Data.ContainsKey("ForObjectId"))
                args.Context.CurrentApplication.FindObject<IGuidComm>((string)args.Data["ForObjectId"], args.Context);
        }            
    }
}
