/*
 * Defines the IntegrateReport command. Its event args carry the status name
 * "IntegrateReportStatus" and an empty data dictionary. Running it opens the integrate report form
 * through ActionOpenIntegrateReportForm, passing the sender and args straight through.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Actions;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Commands
{
    public class IntegrateReportCommand : ModelCommand
    {
        public IntegrateReportCommand() : base()
        {
            CommandKey = "IntegrateReport";            
        }


        /// <summary>
        /// The data dictionary is returned empty; nothing is added to it before the args are built.
        /// </summary>
        protected override CommandEventArgs getArgs(ICommContext context)
        {
            var data = new Dictionary<string, object>();
            return new CommandEventArgs("IntegrateReportStatus", this, this.CurrentContext, data);
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            var appSpec = (ApplicationViewSpec)((ApplicationComm)(CoolSimApplication)args.Context.CurrentApplication).AppSpec;

            new ActionOpenIntegrateReportForm().Run(sender, args);   
        }
    }

}
