/*
 * Polls a remote job's report status and keeps a status dialog in step with it.
 * StartStatusChecking subscribes to the report's status events, opens or focuses the dialog and
 * requests a download. Each status event then rebuilds the dialog's stage table and, for non-final
 * statuses, restarts a System.Timers timer whose tick requests again. The m_isIdle flag allows one
 * outstanding DownloadReport request at a time. Closing the dialog stops the timer, unsubscribes,
 * clears m_report so later ticks and events do nothing, and re-enables the sender buttons.
 */
using System.Collections.Generic;
using System.IO;
using System.Timers;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.CoolSim.Interfaces;
using Welvoro.CoolSim.Forms;
using Welvoro.CoolSimRSFLib;


namespace Welvoro.CoolSim.Extensions
{
    /// <summary>
    /// Class for getting the download status of a project
    /// </summary>
    public class RunStatusReportManager 
    {
        /// <summary>
        /// Snapshot handed to the dialog through the context, holding run and job readings from
        /// PlatformDesktop, a table from stage name to state, a message and a title, all rebuilt by
        /// populateRunReportData.
        /// </summary>
        public class RunStatusReportData
        {
            public List<RunReading> Runs;
            public RunReading Job;
            public Dictionary<string, string> Status = new Dictionary<string, string>();
            public string Message = "";
            public string JobTitle = "";
            public string CurrentRunningStage = "";
        }

        ReportComm m_report = null;
        ICommContext m_context = null;
        RunStatusReport m_reportDialog = null;
        /// <summary>
        /// Polling timer with its interval in milliseconds; it is started only from the status
        /// handler, never from the constructor.
        /// </summary>
        Timer m_timer = null;
        RunStatusReportData m_reportData = null;
        List<ButtonViewSpec> m_senderButtons = null;
        CoolSimApplication m_app = null;
        DocumentComm m_doc = null;
        CoolSimPackage m_package = null;
        Room m_room = null;

        /// <summary>
        /// Polling period in milliseconds; the status handler overwrites it on every event with
        /// 10000 or 60000.
        /// </summary>
        public double Interval
        {
            get { return m_timer.Interval; }
            set { m_timer.Interval = value; }
        }

        /// <summary>
        /// True while no DownloadReport request is waiting for its status event.
        /// </summary>
        bool m_isIdle = true;

        public RunStatusReportManager(ReportComm report, ICommContext context)
        {
            m_report = report;
            m_context = context;
            // The context's application, package and root document must be the CoolSim types, or
            // these casts throw InvalidCastException.
            m_app = (CoolSimApplication)context.CurrentApplication;
            m_package = (CoolSimPackage)context.CurrentPackage;
            m_doc = (CoolSimDoc)context.CurrentRootDocument;
            m_room = ((CoolSimDoc)context.CurrentRootDocument).GetRoom();

            m_timer = new Timer();
            // The default poll period is 60000 ms, one minute.
            m_timer.Interval = 60000;

            // These are the buttons that launched this check; View_Closed enables them again.
            m_senderButtons = (List<ButtonViewSpec>)m_context.GetDataItem("Senders");

            connect();
        }

        public void StartStatusChecking()
        {              
            // Without a report there is nothing to watch, and no handler is attached.
            if (m_report == null)
                return;

            // start listening for status changed
            m_report.ReportStatusChanged += new ReportComm.ReportStatusChangedHandler(Report_ReportStatusChanged);        

            // check existing
            if (m_report.Downloaded)
                openDialog(ReportStatus.DownloadCompleted, string.Empty);
            else
            {
                // An already downloaded report opens the dialog at DownloadCompleted with no
                // request. Otherwise a dialog opens when none is showing or the job is an energy
                // job, and in every other case the existing view is focused.
                if (m_reportDialog == null || m_reportDialog.View == null || JobUploadView.isEnergyJob)
                    openDialog(ReportStatus.Unknown, "Asking the simulation facility about this job.");
                else
                    m_reportDialog.View.Focus();

                // A request is sent only when none is pending; the status event it triggers sets
                // m_isIdle again and may start the timer.
                if (m_isIdle)
                {
                    m_isIdle = false;               
                    m_report.DownloadReport(true);
                }
            }
        }

        void openDialog(ReportStatus status, string message)
        {
            // Each opening builds fresh data and adds it to the context before the dialog is
            // constructed from that context, then wires close handling and the dialog's download
            // request to checkNow.
            m_reportData = new RunStatusReportData();
            populateRunReportData(status, message);
            m_context.AddDataItem("RunStatusReportData", m_reportData);

            m_reportDialog = new RunStatusReport(m_context);
            m_reportDialog.View.OnViewClosed += new ViewClosedHandler(View_Closed);

            m_reportDialog.Model.DownloadRequested += checkNow;

            m_reportDialog.Load();
        }
               
        private void checkNow()
        {
            // This is the manual refresh. It stops the timer, which restarts only after the next
            // status event, and does nothing while a request is pending or after the dialog has
            // closed.
            if (m_isIdle && m_report != null)
            {
                m_timer.Stop();
                m_isIdle = false;
                m_report.DownloadReport(true);
            }
        }

        void connect()
        {
            // Timer_Elapsed is attached once here; disconnect removes the same method through
            // delegate equality.
            m_timer.Elapsed += new ElapsedEventHandler(Timer_Elapsed);
        }

        void disconnect()
        {
            m_timer.Elapsed -= new ElapsedEventHandler(Timer_Elapsed);
        }

        void Timer_Elapsed(object sender, ElapsedEventArgs e)
        {           
            // Stopping first makes each tick one-shot, because System.Timers.Timer repeats by
            // default; the tick runs on a thread-pool thread.
            m_timer.Stop();
            if (m_isIdle)
            {
                m_isIdle = false;
                if (m_report != null)
                    m_report.DownloadReport(true);
            }
        }

        void Report_ReportStatusChanged(ReportStatus status, string message)
        {          
            if (m_report == null)
                return;
                    
            // Any status event ends the pending request; the interval becomes 10000 ms after a
            // ConnectionError and 60000 ms otherwise.
            m_isIdle = true;
            m_timer.Interval = status == ReportStatus.ConnectionError ? 10000 : 60000;

            // Failed, DownloadCompleted, DownloadFailed and CommunicationError are final and do
            // not restart the timer. Any other status restarts it unless the report marks the job
            // failed or the status is Sixty.
            switch (status)
            {
                case ReportStatus.Failed:
                case ReportStatus.DownloadCompleted:
                case ReportStatus.DownloadFailed:
                case ReportStatus.CommunicationError:
                    break;

                default:

                    if (!m_report.IsJobFailed && status != ReportStatus.Sixty)                        
                        m_timer.Start();
                    break;
            }

            // A completed download is extracted before the dialog is refreshed.
            if (status == ReportStatus.DownloadCompleted)
                m_report.ExtractReportFromZip();

            // The table is refreshed only while the dialog is visible; when it is not, the timer
            // just started is stopped again and polling ends.
            if (m_reportDialog != null && m_reportDialog.View != null && m_reportDialog.View.Visible)
            {
                populateRunReportData(status, message);

                if (m_reportDialog != null && m_reportDialog.View.Visible)
                    m_reportDialog.Invalidate();
            }
            else
                m_timer.Stop();

            // Dropping the dialog reference makes a later StartStatusChecking open a new dialog.
            if (status == ReportStatus.DownloadCompleted)
            {
                m_timer.Stop();
                m_reportDialog = null;
            }

            // Success also ends polling when the document has startReportDownload set.
            if (status == ReportStatus.Success && m_doc.startReportDownload)
            {
                m_timer.Stop();
            }          
        }

        public void populateRunReportData(ReportStatus status, string message)
        {
            // Run and job readings are fetched afresh on every call using the document's project
            // ID.
            m_reportData.JobTitle = m_context.CurrentPackage.Name;
            m_reportData.Message = message;
            m_reportData.Runs = RunsOf(PlatformDesktop.Runs(((CoolSimDoc)m_doc).ProjectID.Value));
            m_reportData.Job = RunOf(PlatformDesktop.Job(((CoolSimDoc)m_doc).ProjectID.Value));
                
                
            // All seven stages are reset to "-" before the switch marks some of them, so later
            // stages stay "-". Clearing first also lets the extra-row Add calls below run without
            // duplicate-key exceptions.
            m_reportData.Status.Clear();
            m_reportData.Status.Add("Job Upload", "-");
            m_reportData.Status.Add("Input File Generation", "-");
            m_reportData.Status.Add("Mesh Generation", "-");
            m_reportData.Status.Add("CFD Simulation", "-");
            m_reportData.Status.Add("Graphics Generation", "-");
            m_reportData.Status.Add("Report Generation", "-");
            m_reportData.Status.Add("Download Report", "-");

            // Example: status Three marks Job Upload, Input File Generation and Mesh Generation as
            // Completed and CFD Simulation as Running, leaving the last three stages at "-".
            switch (status)
            {
                case ReportStatus.Failed:
                    m_reportData.Status["Job Upload"] = "Failed";
                    break;

                case ReportStatus.Success:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Completed";
                    m_reportData.Status["Mesh Generation"] = "Completed";
                    m_reportData.Status["CFD Simulation"] = "Completed";
                    m_reportData.Status["Graphics Generation"] = "Completed";
                    m_reportData.Status["Report Generation"] = "Completed";
                    m_reportData.Status["Download Report"] = "Running";
                    break;

                case ReportStatus.One:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Running";
                    break;

                case ReportStatus.Ten:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Failed";
                    break;

                case ReportStatus.Eleven:

                case ReportStatus.Two:
                case ReportStatus.TwoOneOne:
                case ReportStatus.TwoTwoOne:
                case ReportStatus.TwoThreeOne:
                case ReportStatus.TwoFourOne:
                case ReportStatus.TwoOneZero:
                case ReportStatus.TwoTwoZero:
                case ReportStatus.TwoThreeZero:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Completed";
                    m_reportData.Status["Mesh Generation"] = "Running";
                    break;

                case ReportStatus.TwoFourZero:                    
                case ReportStatus.Twenty:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Completed";
                    m_reportData.Status["Mesh Generation"] = "Failed";
                    break;

                case ReportStatus.TwentyOne:
                case ReportStatus.Three:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Completed";
                    m_reportData.Status["Mesh Generation"] = "Completed";
                    m_reportData.Status["CFD Simulation"] = "Running";
                    break;

                case ReportStatus.Thirty:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Completed";
                    m_reportData.Status["Mesh Generation"] = "Completed";
                    m_reportData.Status["CFD Simulation"] = "Failed";
                    break;

                case ReportStatus.ThirtyOne:
                case ReportStatus.Four:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Completed";
                    m_reportData.Status["Mesh Generation"] = "Completed";
                    m_reportData.Status["CFD Simulation"] = "Completed";
                    m_reportData.Status["Graphics Generation"] = "Running";
                    break;

                case ReportStatus.Fourty:
                case ReportStatus.Fifty:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Completed";
                    m_reportData.Status["Mesh Generation"] = "Completed";
                    m_reportData.Status["CFD Simulation"] = "Completed";
                    m_reportData.Status["Graphics Generation"] = "Failed";
                    break;

                // Sixty adds a Job Stopped row and leaves every stage at "-".
                case ReportStatus.Sixty:
                    m_reportData.Status.Add("Job Stopped", "-");
                    break;

                case ReportStatus.FourtyOne:
                case ReportStatus.FiftyOne:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Completed";
                    m_reportData.Status["Mesh Generation"] = "Completed";
                    m_reportData.Status["CFD Simulation"] = "Completed";
                    m_reportData.Status["Graphics Generation"] = "Completed";
                    m_reportData.Status["Report Generation"] = "Running";
                    break;

                case ReportStatus.DownloadFailed:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Completed";
                    m_reportData.Status["Mesh Generation"] = "Completed";
                    m_reportData.Status["CFD Simulation"] = "Completed";
                    m_reportData.Status["Graphics Generation"] = "Completed";
                    m_reportData.Status["Report Generation"] = "Completed";
                    m_reportData.Status["Download Report"] = "Failed";
                    break;

                case ReportStatus.DownloadCompleted:
                    m_reportData.Status["Job Upload"] = "Completed";
                    m_reportData.Status["Input File Generation"] = "Completed";
                    m_reportData.Status["Mesh Generation"] = "Completed";
                    m_reportData.Status["CFD Simulation"] = "Completed";
                    m_reportData.Status["Graphics Generation"] = "Completed";
                    m_reportData.Status["Report Generation"] = "Completed";
                    m_reportData.Status["Download Report"] = "Completed";
                    break;

                // Connection and communication errors likewise add a row and leave the stages at
                // "-".
                case ReportStatus.ConnectionError:
                    m_reportData.Status.Add("Connection Error", "-");                  
                    break;

                case ReportStatus.CommunicationError:
                    m_reportData.Status.Add("Communication Error", "-");
                    break;

                // These statuses change nothing; a status missing from the switch also leaves the
                // table as reset.
                case ReportStatus.Unknown:
                case ReportStatus.NotFound:
                case ReportStatus.NotFinished:
                case ReportStatus.SixtyOne:
                case ReportStatus.SixtyTwo:
                case ReportStatus.Seventy:
                case ReportStatus.SeventyOne:
                case ReportStatus.InQueue:
                    break;       
            }
        }

        public static List<RunReading> RunsOf(List<PlatformRun> runs)
        {
            // A null list gives null; otherwise each PlatformRun is converted by RunOf in order.
            return runs?.ConvertAll(r => RunOf(r));
        }

        public static RunReading RunOf(PlatformRun r)
        {
            // Copies ten fields of a PlatformRun into a new RunReading, and returns null for null
            // input.
            return r != null ? new RunReading
            {
                Run = r.Run,
                Label = r.Label,
                Stage = r.Stage,
                State = r.State,
                Iteration = r.Iteration,
                Reason = r.Reason,
                ReportReady = r.ReportReady,
                Message = r.Message,
                StartedAt = r.StartedAt,
                CompletedAt = r.CompletedAt
            } : null;
        }

        private void View_Closed()
        {
            // The timer stops and the data item is withdrawn; the new delegate instance removes
            // the equal handler added earlier.
            m_timer.Stop();
            m_context.RemoveDataItem("RunStatusReportData");
            m_report.ReportStatusChanged -= new ReportComm.ReportStatusChangedHandler(Report_ReportStatusChanged);
            // With m_report null, later ticks, download requests and status events return without
            // work.
            m_report = null;
            // Each sender button with a control proxy is enabled again before Senders is removed
            // from the context.
            foreach (ButtonViewSpec b in m_senderButtons)
            {
                if (b.ControlProxy != null)
                {
                    b.ControlProxy.Enabled = true;
                }
            }
            m_context.RemoveDataItem("Senders");
        }
    }
}
