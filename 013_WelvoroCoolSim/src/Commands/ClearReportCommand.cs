using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using System.Collections.Generic;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;

namespace Welvoro.CoolSim.Commands
{
    /// <summary>
    /// The ClearReportCommand removes the current report and resets the remote report state.
    /// </summary>
    public class ClearReportCommand : Welvoro.Comm.Commands.ModelCommand
    {
        /// <summary>
        /// The constructor for the ClearReport command sets the CommandKey so dispatching
        /// can properly issue this command.
        /// </summary>
        public ClearReportCommand()
        {
            CommandKey = "ClearReport";
        }
        //*********************************************************************
        /// <summary>
        /// The run method for the ClearReport command must be overridden and any actions
        /// to be performed by this command must be included within the override.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // The most recently added package is taken as the current one, which assumes at least
            // one package exists and that it is a CoolSimPackage.
            var packs = args.Context.CurrentMainApplication.GetCommChildren<IPackageComm>(false);
            var pack = (CoolSimPackage)packs[packs.Count - 1];

            // A cast on null gives null, so a missing "Report" is skipped; a child of the wrong
            // type throws.
            var report = (Welvoro.Comm.AtomLists.FileGroupingComm)pack.GetChildByName("Report");
            if (report != null)
                pack.Remove(report);
            // Each remote flag and field is reset only when it exists, which leaves the package
            // with no trace of a sent or downloaded report.
            var send_rsf = (BoolComm)pack.Remote.GetChildByName("Sent To RSF");
            if (send_rsf != null)
                send_rsf.Value = false;
            var download_rsf = (BoolComm)pack.Remote.GetChildByName("Downloaded From RSF");
            if (download_rsf != null)
                download_rsf.Value = false;
            var remote_report_path = (StringComm)pack.Remote.GetChildByName("Report Directory");
            if (remote_report_path != null)
                remote_report_path.Value = string.Empty;
            var remote_report_file_name = (StringComm)pack.Remote.GetChildByName("Report Name");
            if (remote_report_file_name != null)
                remote_report_file_name.Value = string.Empty;
            var job_id = (StringComm)pack.Remote.GetChildByName("Job ID");
            if (job_id != null)
                job_id.Value = string.Empty;
            // Once the report is gone the package can be edited again, and the next save writes it
            // as new.
            pack.CanModify = true;
            pack.ReportOnLoad = false;
            pack.SaveNew = true;

            var Reports = (Welvoro.Comm.Gui.Extensions.GuiSpecSystem)((CoolSimApplication)args.Context.CurrentApplication)["Reports"];
            var link = (LinkRootViewSpec)Reports.Root["ReportsLink"];
            var paneSpec = (TabViewSpec)link["Reports Panel"];
            var browserSpec = (WebBrowserViewSpec)paneSpec["Reports Browser"];
            // The browser view is swapped for a new one, because clearing the report alone would
            // leave the old page on screen.
            paneSpec.Remove(browserSpec);
            paneSpec.Add(CoolSimApplication.NewReportsBrowser());
            // Values are refreshed first, then the controls are rebuilt to show the new browser.
            paneSpec.RefreshValues(args.Context, true);
            paneSpec.RebuildControls(args.Context, false);
            pack.SaveNew = true;
            RaiseEvent(this, args.Context);            
        }
    }
}
