/*
 * Opens IntegrateReportForm as a modal dialog, built with the CoolSimApplication's current
 * context; run skips the object lookup by calling doAction with empty ids, which doAction ignores.
 */
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Actions
{
    public class ActionOpenIntegrateReportForm : ActionGuiCommand
    {
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            this.doAction(string.Empty, string.Empty, caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            CoolSimApplication mainApplication = (CoolSimApplication)args.Context.CurrentApplication;
            new IntegrateReportForm(mainApplication.CurrentContext).ShowDialog();
        }
    }
}
