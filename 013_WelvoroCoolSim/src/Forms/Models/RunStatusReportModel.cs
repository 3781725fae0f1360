/*
 * Drives the run status report dialog by passing data to its view as command events and handling
 * the commands the view sends back. Load and RefreshData read the "RunStatusReportData" item from
 * the context and hand it to the view under "ViewData", as "UpdateAndShowDialog" and "ReloadData"
 * respectively. HandleCommandEvent handles three commands. KillJob asks the RSF layer to kill the
 * current project and answers with "KillResult". StartDownloading flags the document and raises
 * DownloadRequested. ViewReport fetches the report link and shows it in the Reports panel's
 * browser. Each handler reloads the application, package and document fields from Context before
 * using them.
 */
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Extensions.RunStatusReportManager;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.CoolSimRSFLib;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.RSFLib;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.Models
{
    public class RunStatusReportModel : ModelBase
    {
        /// <summary>
        /// Raised by startDownloadingReport after the document's startReportDownload flag is set,
        /// so subscribers can read the flag. With no subscribers, setting the flag is the only
        /// effect.
        /// </summary>
        public event Action DownloadRequested;

        CoolSimPackage m_package;
        CoolSimApplication m_app;
        DocumentComm m_doc;
        IStandardFormView m_rsfDialog;
        CoolSimRSF m_rsf;

        ReportStage m_stage;
        /// <summary>
        /// Static, so every instance shares this field. Each KillJob overwrites it with the
        /// "ReportStatusStage" entry from the view's data.
        /// </summary>
        public static ReportStatusStage m_reportStageStatus;

        protected Welvoro.Comm.Context.ICommContext m_context;

        protected ApplicationViewSpec m_appSpec;

        #region CONSTRUCTION

        /// <summary>
        /// Initializes a new instance of the RunStatusReportModel class.
        /// </summary>
        public RunStatusReportModel(ICommContext context)
            : base(context)
        {
        }


        #endregion


        /// <summary>
        /// Commands with other names are ignored. Any exception from a handler goes to the
        /// application's message library instead of out to the view.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // The names are matched exactly, case included, so any other spelling falls to the
                // default branch and nothing happens.
                switch (args.CommandName)
                {
                    case "KillJob":

                        // The view's data is passed through unchanged. killJob indexes
                        // "ReportStatusStage" and "ReportStage" in it, and a missing key throws
                        // here and lands in the catch below.
                        killJob(args.Data);

                        break;

                    case "StartDownloading":

                        startDownloadingReport(args.Data);

                        break;

                    case "ViewReport":

                        viewReportLink(args.Data);

                        break;
                    default:

                        break;

                }
            }
            catch (Exception ex)
            {
                // handle exception
                MessageLibrary messages = (MessageLibrary)this.CoolSimApplication["Messages"];
                messages.AddException(ex, Context);
            }
        }

        public override void Load()
        {
            // Load only sends the data; the dialog is shown by the view when it receives
            // "UpdateAndShowDialog".
            populateData();
        }

        #region METHODS

        private void populateData()
        {
            try
            {
                // The "as" cast gives null when the item is absent or has another type, and that
                // null is still sent as ViewData.
                RunStatusReportData m_existingData = Context.GetDataItem("RunStatusReportData") as RunStatusReportData;

                // Data View Row property updates
                Dictionary<string, object> dictEntries = new Dictionary<string, object>()
                {
                    { "ViewData", m_existingData }
                };

                // Fire Model Data Changed Event
                CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog", dictEntries);
                // The event carries the data item itself, so the view sees the same object held in
                // the context.
                FireModelPropertyChanged(this, args);
            }
            catch (Exception ex)
            {
                // The new exception carries only the inner message text after a fixed prefix and a
                // newline. Load passes it on to its caller.
                throw new Exception("Error initiating status report model" + "\n" + ex.Message);
            }
        }

        /// <summary>
        /// Maps a stage to the name used in stage strings. Every name matches its enum member
        /// except CFDSimulation, which maps to "CFDGeneration". Any other value gives "".
        /// </summary>
        private string getCurrentStageString(ReportStage stage)
        {
            string retVal;

            switch (stage)
            {
                case ReportStage.JobUpload:
                    retVal = "JobUpload";

                    break;

                case ReportStage.InputFileGeneration:
                    retVal = "InputFileGeneration";

                    break;

                case ReportStage.MeshGeneration:
                    retVal = "MeshGeneration";

                    break;

                case ReportStage.CFDSimulation:
                    retVal = "CFDGeneration";

                    break;

                case ReportStage.GraphicsGeneration:
                    retVal = "GraphicsGeneration";

                    break;

                case ReportStage.ReportGeneration:
                    retVal = "ReportGeneration";

                    break;

                case ReportStage.DownloadReport:
                    retVal = "DownloadReport";

                    break;
                default:
                    retVal = "";

                    break;
            }


            return retVal;
        }

        /// <summary>
        /// The reverse of getCurrentStageString, so "CFDGeneration" maps back to CFDSimulation. Any
        /// unmatched text, null included, falls back to JobUpload rather than failing.
        /// </summary>
        private ReportStage getCurrentStageEnum(string stageType)
        {
            ReportStage retVal;

            switch (stageType)
            {
                case "JobUpload":
                    retVal = ReportStage.JobUpload;

                    break;

                case "InputFileGeneration":
                    retVal = ReportStage.InputFileGeneration;

                    break;

                case "MeshGeneration":
                    retVal = ReportStage.MeshGeneration;

                    break;

                case "CFDGeneration":
                    retVal = ReportStage.CFDSimulation;

                    break;

                case "GraphicsGeneration":
                    retVal = ReportStage.GraphicsGeneration;

                    break;

                case "ReportGeneration":
                    retVal = ReportStage.ReportGeneration;

                    break;

                case "DownloadReport":
                    retVal = ReportStage.DownloadReport;

                    break;
                default:
                    retVal = ReportStage.JobUpload;

                    break;
            }


            return retVal;
        }

        public void RefreshData()
        {
            // Sends the same data as Load, but under "ReloadData" instead of
            // "UpdateAndShowDialog".
            fireReloadDataEvent();
        }

        private void fireReloadDataEvent()
        {
            // RunStatusReportData
            RunStatusReportData m_existingData = Context.GetDataItem("RunStatusReportData") as RunStatusReportData;

            Dictionary<string, object> dictEntries = new Dictionary<string, object>()
            {
                { "ViewData", m_existingData }
            };

            // Fire Model Data Changed Event
            CommandEventArgs args = CreateCommandEventArgs("ReloadData", dictEntries);
            FireModelPropertyChanged(this, args);
        }

        private void killJob(Dictionary<string, object> data)
        {
            m_reportStageStatus = data["ReportStatusStage"] as ReportStatusStage;

            m_app = (CoolSimApplication)Context.CurrentApplication;
            m_package = (CoolSimPackage)Context.CurrentPackage;
            // The root document is cast to CoolSimDoc, and a different document type throws here.
            m_doc = (CoolSimDoc)Context.CurrentRootDocument;

            m_context = Context;
            m_rsf = new CoolSimRSF(m_context);

            // Kill project
            string projectID = ((CoolSimDoc)m_app.CurrentContext.CurrentRootDocument).ProjectID.Value;
            string result;

            try
            {
                // Any exception from the kill request becomes a null result, so the view still
                // gets a KillResult instead of an error message.
                result = m_rsf.KillProjectCSClient(projectID);
            }
            catch (Exception)
            {
                result = null;
            }

            // JobProgress.StopConfirmed decides from the reply text, and null is passed to it too
            // when the request threw.
            bool stopConfirmed = JobProgress.StopConfirmed(result);

            if (stopConfirmed == true)
            {
                // The document's stage changes only on a confirmed stop. The unboxing cast throws
                // if "ReportStage" is missing or is not a ReportStage.
                m_doc.ReportStages = (ReportStage)data["ReportStage"];
            }

            // Data View Row property updates
            Dictionary<string, object> dictEntries = new Dictionary<string, object>()
            {
                { "Stopped", stopConfirmed },
                { "Result", result }
            };

            // Fire Model Data Changed Event
            FireModelPropertyChanged(this, CreateCommandEventArgs("KillResult", dictEntries));
        }

        private void startDownloadingReport(Dictionary<string, object> data)
        {
            m_app = (CoolSimApplication)Context.CurrentApplication;
            m_package = (CoolSimPackage)Context.CurrentPackage;
            m_doc = (CoolSimDoc)Context.CurrentRootDocument;

            // The flag is written before the event is raised, so handlers of DownloadRequested
            // already see it set.
            m_doc.startReportDownload = true;

            if (DownloadRequested != null)
            {
                DownloadRequested();
            }
        }

        /// <summary>
        /// Looks up the Reports panel and its browser by name through a chain of casts. A wrong
        /// type anywhere in the chain throws, and HandleCommandEvent records the exception.
        /// </summary>
        private void viewReportLink(Dictionary<string, object> data)
        {
            // Active application
            m_app = (CoolSimApplication)Context.CurrentApplication;

            // reports panel
            TabViewSpec tabReports = (TabViewSpec)((LinkRootViewSpec)((ContainerComm)((GuiSpecSystem)m_app["Reports"]).Root)["ReportsLink"])["Reports Panel"];

            // Check if there is a web browser
            WebBrowserViewSpec browser = (WebBrowserViewSpec)tabReports["Reports Browser"];

            // send signal to check report status
            m_rsf = new CoolSimRSF(Context);
            string projectID = ((m_app.CurrentContext.CurrentRootDocument) as CoolSimDoc).ProjectID.Value;
            // A return of "-1" from DownloadLinkFile takes the no-report branch below.
            string url = m_rsf.DownloadLinkFile(projectID);

            // check error message
            string errorM = PlatformDesktop.TakeMessage();

            // The browser is created and added only once, on first use, under the name
            // "Reports Browser", the one the start makes and the other report commands look up.
            if (browser == null)
            {
                // The name must stay "Reports Browser", because the lookup above finds the browser
                // by this name on later calls.
                browser = new WebBrowserViewSpec();
                browser.Name = "Reports Browser";
                browser.Dock = AlignmentTypes.DockFill;
                tabReports.Add(browser);
            }

            // Only exactly "-1" takes the blank-page branch; any other value, including an empty
            // string, becomes the browser address.
            if (url != ("-1"))
            {
                browser.Address = url;

                tabReports.Visible = true;
                // The panel is reset, refreshed and laid out before Activate, so it is activated
                // with the new address in place.
                tabReports.Reset(Context, true);
                tabReports.RefreshValues(Context, true);
                tabReports.PerformLayout(Context, true);

                tabReports.Activate(Context, true);
            }
            else
            {
                // white screen
                browser.Address = "about:blank";

                tabReports.RefreshValues(Context, true);
                tabReports.PerformLayout(Context, true);
                tabReports.RebuildControls(Context, false);

                // errorM was taken from PlatformDesktop right after the link request. When it is
                // null, the fixed text is shown instead.
                DaylightMessageBox.Show(errorM ?? "No online report was found for this job.", "Status Report",
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        #endregion
    }
}
