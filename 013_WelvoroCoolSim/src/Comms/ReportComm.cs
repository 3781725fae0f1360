/*
 * Submits a cooling-simulation project to a remote simulation facility, checks the job's progress,
 * downloads the results and registers them as a "Report" file group inside the package. SendToRSF
 * and DownloadReport run on the UI thread and queue SendToRSFProc, CheckStatusProc or
 * DownloadReportProc on the thread pool. Each proc sends its result, or a login exception, back
 * through post to a Handle* method on the thread that built the object. The submit worker only
 * normalizes the job name; the uploads themselves run inside HandleSentToRSFCompletion after that
 * hand-off. The download worker leaves m_tempDirPath, m_filesToExtract, m_platformRuns and
 * m_platformMessage for the handlers and for ExtractReportFromZip, which must come after a
 * successful download.
 */
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Forms.Views;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Threading;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.DataComms;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSimRSFLib;
using Welvoro.Comm.Guids;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// Holds one report job for the current package: its name, folders and status, plus named
    /// records under m_package.Remote that save its submission state with the project.
    /// </summary>
    public class ReportComm : ReportBaseComm
    {
        // delegates for external calls
        public delegate void CheckStatusCompletionHandler(ReportStatus status, string JobName);

        /// <summary>
        /// Reset to false at the start of every status check and set by checkStatusInternal when
        /// status.log reports FailedToUpdateStatus. HandleStatusCompletion reads it to add the
        /// pointer to CoolSim.log on the failure messages.
        /// </summary>
        public bool IsJobFailed { get; set; }
        public bool IsJobKilled { get; set; }
        // delegate definitions for callbacks
        protected delegate void DownloadReportCompletionHandler(bool success, string JobName);
        /// <summary>
        /// Type of the ReportStatusChanged event. fireReportStatusChanged passes the user-facing
        /// status message as the second argument.
        /// </summary>
        public delegate void ReportStatusChangedHandler(ReportStatus status, string JobName);
        /// <summary>
        /// Matches HandleSentToRSFCompletion, so SendToRSFProc can post that method with a
        /// (success, jobName) argument array.
        /// </summary>
        public delegate void SendToRSFCompletionHandler(bool success, string jobName);
        // status codes
        public enum JobStatus
        {
            /// <summary>
            /// Idle is set by the constructor and again by DownloadReportProc after every download
            /// attempt.
            /// </summary>
            Idle,
            Start,
            Verified, TemplateDone, SentToRSF, Failed, Cancelled, Done,
            /// <summary>
            /// These failure values are set by the response-code switch in
            /// HandleSentToRSFCompletion, and each one picks its own error dialog there.
            /// </summary>
            LoginError, ConnectionError, NoAccountBalance, InputFilesNotFound, NoConcurrentJobBalance, CommunicationError, FilesNotFound, KillJobStatus, Refused
        }
        // delegate definitions
        protected delegate void RSFExceptionHandler(CoolSimRSF.RSFLoginException e);

        /// <summary>
        /// Every StateProperty here is also named in getListableFields. ReportDir is recomputed by
        /// getReportDir on each submit, and on download only while it is still the empty string the
        /// constructor leaves in it.
        /// </summary>
        [StateProperty(FieldTypes.Text), Category("ReportComm"), Description("The report directory.")]
        virtual public string ReportDir
        {
            get { return m_reportDir; }
            set { m_reportDir = value; }
        }

        /// <summary>
        /// sendToRSFInternal rewrites this value in place before a submit, and the result is used
        /// as the temp folder name, the report folder name and the remote job name.
        /// </summary>
        [StateProperty(FieldTypes.Text), Category("ReportComm"), Description("The report name.")]
        public string ReportName
        {
            get { return m_reportName; }
            set
            {
                m_reportName = value;
            }
        }

        /// <summary>
        /// Set to "data_center_report.html" by both constructors. ShowReport looks up this file
        /// inside the Report group, and the per-run download path writes its generated index page
        /// under this name.
        /// </summary>
        [StateProperty(FieldTypes.Text), Category("ReportComm"), Description("The main report html file.")]
        virtual public string MainReportFileName
        {
            get { return m_reportMainFileName; }
            set { m_reportMainFileName = value; }
        }
		
		/// <summary>
		/// Starts as "0" and is copied into the "Job ID" record when a submit completes.
		/// </summary>
		[StateProperty(FieldTypes.Text), Category("ReportComm"), Description("The job ID.")]
		virtual public string JobID
        {
        	get {return m_jobID; }
        	set {m_jobID = value;}
        }

        /// <summary>
        /// Cleared by a successful submit and set by ExtractReportFromZip; both places mirror it
        /// into the "Downloaded From RSF" record.
        /// </summary>
        [StateProperty(FieldTypes.Boolean), Category("ReportComm"), Description("Has report been downloaded.")]
        virtual public bool Downloaded
        {
            get { return m_downloaded; }
            set { m_downloaded = value; }
        }

        /// <summary>
        /// HandleSentToRSFCompletion sets this to true before saving, and UpdateStatus clears it
        /// again for every failing response code.
        /// </summary>
        [StateProperty(FieldTypes.Boolean), Category("ReportComm"), Description("Has report been sent.")]
        virtual public bool SentToRSF
        {
            get { return m_sentToRSF; }
            set { m_sentToRSF = value; }
        }

        /// <summary>
        /// The dispatcher captured at construction; post hands it to UiThread together with the
        /// captured synchronization context.
        /// </summary>
        virtual public Dispatcher ThreadDispatcher
        {
            get { return m_dispatcher; }
        }

        /// <summary>
        /// Written on the UI thread by UpdateStatus, and from the worker thread by
        /// DownloadReportProc, which resets it to Idle.
        /// </summary>
        virtual public JobStatus Status
        {
            get
            {
                return m_currentStatus;
            }
            set
            {
                m_currentStatus = value;
            }
        }
        
        public virtual JobType JobTypes
        {
            get { return m_jobType; }
            set { m_jobType = value; }
        }
        
        // comm locals
        bool m_DownloadStart = false;
        /// <summary>
        /// Backing fields for the persisted properties above.
        /// </summary>
        protected string m_reportDir;
        protected bool m_downloaded;
        protected bool m_sentToRSF;
        protected string m_reportName;
        protected string m_reportMainFileName;
		protected string m_jobID;
        /// <summary>
        /// The progress dialog opened by SendToRSF. EndLongOperation closes it; it stays null on
        /// the download and status paths unless a submit happened first.
        /// </summary>
        protected IStandardFormView m_rsfDialog;
        protected ICommContext m_context;
        /// <summary>
        /// m_app, m_appSpec, m_doc and m_package are assigned only by the two-argument constructor.
        /// Every method that touches them needs an object built that way.
        /// </summary>
        protected CoolSimApplication m_app;
        protected ApplicationViewSpec m_appSpec;
        protected DocumentComm m_doc;
        protected CoolSimPackage m_package;
        protected Dispatcher m_dispatcher;
        /// <summary>
        /// Captured next to m_dispatcher; on a thread with no synchronization context installed
        /// this is null.
        /// </summary>
        private SynchronizationContext m_uiContext;
        /// <summary>
        /// Backing field for Status.
        /// </summary>
        protected JobStatus m_currentStatus;

        /// <summary>
        /// Hands a worker-thread result to the UI thread (see UiThread).
        /// </summary>
        private void post(Delegate handler, object[] args)
        {
            Extensions.UiThread.Post(m_uiContext, ThreadDispatcher, handler, args);
        }
        public virtual ReportStage ReportsStage
        {
            get { return m_reportStage; }
            set { m_reportStage = value; }
        }
        protected ReportStage m_reportStage;
        protected ReportStatusStage m_reportStatusStage;
        protected JobType m_jobType;

        /// <summary>
        /// Sets defaults that other code tests against: an empty ReportDir tells DownloadReport to
        /// compute the folder, and Idle is the resting status.
        /// </summary>
        public ReportComm()
            : base()
        {
            m_jobID = "0";
            m_downloaded = false;
            m_sentToRSF = false;
            m_reportDir = string.Empty;
            // The dispatcher belongs to whichever thread constructs this object. Construct it on
            // the UI thread, or every result posted below targets a thread that never pumps
            // messages.
            m_dispatcher = Dispatcher.CurrentDispatcher;
            // Read from the constructing thread, like the dispatcher above, so both targets refer
            // to the same thread.
            m_uiContext = SynchronizationContext.Current;
            m_currentStatus = JobStatus.Idle;
            m_reportMainFileName = "data_center_report.html";
        }

        /// <summary>
        /// Casts the context's application, root document and package to their concrete types. A
        /// context that holds any other types makes construction throw InvalidCastException.
        /// </summary>
        public ReportComm(string name, ICommContext context)
            : this()
        {
            m_reportName = name;
            m_context = context;
            m_app = (CoolSimApplication)context.CurrentApplication;
            m_appSpec = (ApplicationViewSpec)m_app.AppSpec;
            m_doc = (DocumentComm)context.CurrentRootDocument;
            m_package = (CoolSimPackage)context.CurrentPackage;
            m_reportMainFileName = "data_center_report.html";
        }

        /// <summary>
        /// Adds the six persisted property names to the base list. The strings must stay spelled
        /// exactly like the properties.
        /// </summary>
        protected override List<string> getListableFields()
        {
            List<string> theseFields = base.getListableFields();
            theseFields.Add("ReportDir");
            theseFields.Add("ReportName");
            theseFields.Add("MainReportFileName");
            theseFields.Add("JobID");
            theseFields.Add("Downloaded");
            theseFields.Add("SentToRSF");
            return theseFields;
        }
        /// <summary>
        /// Message taken from PlatformDesktop after a remote call. Null means the facility sent
        /// none; the handlers show it in place of their built-in text.
        /// </summary>
        private string m_platformMessage;
        /// <summary>
        /// Temp folder set by downloadReportInternal. ExtractReportFromZip reads it and deletes it.
        /// While it is still "", Directory.Exists fails and extraction returns false at once.
        /// </summary>
        private string m_tempDirPath = "";
        /// <summary>
        /// Zip names to extract in the CRAC mode, keyed "Result"+index or "Result"+run. The
        /// SortedList orders them by key string, so "Result10" comes before "Result2".
        /// </summary>
        private SortedList m_filesToExtract;
        /// <summary>
        /// Non-null only after downloadPlatformRuns succeeds. It tells ExtractReportFromZip to give
        /// each run its own folder and to write a generated index page; extraction sets it back to
        /// null.
        /// </summary>
        private List<Welvoro.CoolSim.Forms.Views.RunReading> m_platformRuns;
        /// <summary>
        /// Raised only through fireReportStatusChanged. Whether anyone subscribes also decides
        /// whether a Success status starts an automatic download.
        /// </summary>
        public event ReportStatusChangedHandler ReportStatusChanged;

        // action methods
        public bool SendToRSF(ICommContext context)
        {
            // Recomputed on every submit, so moving the project file between submits moves the
            // report folder too.
            ReportDir = getReportDir();

            // Energy jobs generate only EP_para.py; other jobs generate the model and para.py. Any
            // generation failure returns false from exportFailed before the progress dialog opens
            // or a thread is queued.
            if (!JobUploadView.isEnergyJob)
            {
                if (!m_package.GenerateModel(context))
                    return exportFailed("model");
                if (!m_package.GeneratePara(context))
                    return exportFailed("para.py");
            }
            else
            {
                if (!m_package.GenerateEnergyPara(context))
                    return exportFailed("EP_para.py");
            }
            // Marks the package dirty, because generation stored new text in its Remote records.
            m_package.IsModified = true;

            // create progress dialog
            m_rsfDialog = GuiSpecManager.Instance.GetNewMessageDialog("Connecting to the CoolSim Simulation Facility...", "Submit Run Progress", StandardFormType.NoIcon, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
            m_rsfDialog.FormButtonType = StandardFormButtonType.NoButton;
            m_rsfDialog.IsModal = false;
            m_rsfDialog.IsTopMost = true;
            m_rsfDialog.Visible = true;
            m_appSpec.OpenDialog(m_rsfDialog, m_context);
            m_rsfDialog.Activate(m_context, true);
            // notify the main app that we are starting a long operation
            fireStartLongOperationEvent(m_context);


            // try to send to RSF. This is potentially long operation so we do it on another thread
            ThreadPool.QueueUserWorkItem(new WaitCallback(SendToRSFProc), this);
            // Returns as soon as the work is queued. The real outcome reaches the user only
            // through HandleSentToRSFCompletion or HandleRSFException.
            return true;
        }

        /// <summary>
        /// Builds the error dialog for a failed export and always returns false, so callers can
        /// write return exportFailed(...). Only "para.py" can use the package's ParaProblem text;
        /// when that text is null or empty, the generic message names the file instead.
        /// </summary>
        bool exportFailed(string file)
        {
            string problem = file == "para.py" ? m_package.ParaProblem : null;
            string message = string.IsNullOrEmpty(problem)
                ? "CoolSim couldn't export the " + file + " file, so nothing was sent. Please send this project's .csp file to support@helpdesk.example."
                : problem + "\n\nNothing was sent.";
            IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("The job wasn't submitted.\n" + message,
                "CoolSim", StandardFormType.Error, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
            dialog.FormButtonType = StandardFormButtonType.OKOnly;
            m_appSpec.OpenDialog(dialog, m_context);
            return false;
        }
        /// <summary>
        /// Runs on a thread-pool thread. Results reach the UI only through post, on the
        /// thread that constructed this object.
        /// </summary>
        public static void SendToRSFProc(object obj)
        {
            // parse the arguments
            ReportComm reportComm = (ReportComm)obj;

            // Defaults posted if sendToRSFInternal throws nothing but also sets nothing; jobName
            // is always set by the out parameter before posting.
            bool success = false;
            string jobName = string.Empty;
            try
            {
                // Runs on the pool thread; this only normalizes ReportName, and all network calls
                // happen later in the posted handler.
                success = reportComm.sendToRSFInternal(out jobName);
                // use invoke so the callback will happen in the main thread
                SendToRSFCompletionHandler handler = new SendToRSFCompletionHandler(reportComm.HandleSentToRSFCompletion);
                object[] parameters = new object[] { success, jobName };
                // The handler receives success and jobName in this array order, which must match
                // SendToRSFCompletionHandler's parameters.
                reportComm.post(handler, parameters);
            }
            catch (CoolSimRSF.RSFLoginException e)
            {
                // A login failure skips the completion handler entirely; HandleRSFException closes
                // the progress dialog and shows the mapped message instead.
                RSFExceptionHandler handler = new RSFExceptionHandler(reportComm.HandleRSFException);
                object[] parameters = new object[] { e };
                reportComm.post(handler, parameters);
            }
        }

        /// <summary>
        /// Normalizes ReportName so it can be used as a folder and job name, and returns it through
        /// jobName. For a name that starts with "Import", Regex.Match takes the leftmost match,
        /// which begins at index 0. For example, "Import_A-1 copy" keeps group 1 "Import_A-1", and
        /// replaceBadChars then gives "Import_A_1". The method always returns true.
        /// </summary>
        protected bool sendToRSFInternal(out string jobName)
        {
            if (Regex.Match(ReportName, "^Import").Success)
            {
                Match matchFileName = Regex.Match(ReportName, @"[\\]?([-a-zA-Z0-9_]+)(\)$)?(\.dtc\)$)?", RegexOptions.IgnoreCase);
                if (matchFileName.Success)
                {
                    ReportName = matchFileName.Groups[1].Value;
                }
            }
            // Applied to every name, not only imported ones, because the result is used in temp
            // and report paths.
            ReportName = replaceBadChars(ReportName);
            jobName = ReportName;
            return true;
        }

        /// <summary>
        /// Sets Status and SentToRSF together. The default false means every failing response code
        /// also clears SentToRSF.
        /// </summary>
        private void UpdateStatus(JobStatus m_jobStatus, bool m_sentToRSF = false)
        {
            Status = m_jobStatus;
            SentToRSF = m_sentToRSF;
        }

        /// <summary>
        /// Runs on the UI thread after SendToRSFProc posts it. It writes the submission records
        /// into m_package.Remote, fixes the project ID, locks and saves the package, and writes the
        /// input files to a temp folder. It then authenticates, creates and starts the remote
        /// project, and maps the response code to a JobStatus. On failure it unlocks and saves
        /// again. It always ends the long operation and shows one result dialog. The incoming
        /// success value is overwritten by the code mapping.
        /// </summary>
        public void HandleSentToRSFCompletion(bool success, string jobName)
        {
            
            // the project has been sent to RSF now, so we need to reflect this in the comm data but we need to do this
            // on the main thread to avoid threading errors
            SentToRSF = true; 
            // Each record uses the same get-or-create pattern: look the child up by name, add a
            // new one if it is missing, then set Name and Value. Name is assigned after Add in the
            // new case.
            BoolComm sentToRSF = (BoolComm)m_package.Remote.GetChildByName("Sent To RSF");
            if (sentToRSF == null)
            {
                sentToRSF = new BoolComm();
                m_package.Remote.Add(sentToRSF);
            }
            sentToRSF.Name = "Sent To RSF";
            sentToRSF.Value = SentToRSF;

            
            // Only the presence of a "Post Request" child marks a post-processing job; its Value
            // is never read.
            BoolComm postRequest = (BoolComm)m_package.Remote.GetChildByName("Post Request");
            bool IsPostRequest = true;
            if (postRequest == null)
            {
                IsPostRequest = false;
            }
            BoolComm energyRequest = (BoolComm)m_package.Remote.GetChildByName("Energy Request");

            BoolComm downloaded = (BoolComm)m_package.Remote.GetChildByName("Downloaded From RSF");
            if (downloaded == null)
            {
                downloaded = new BoolComm();
                m_package.Remote.Add(downloaded);
            }
            downloaded.Name = "Downloaded From RSF";
            downloaded.Value = Downloaded;

            StringComm reportDir = (StringComm)m_package.Remote.GetChildByName("Report Directory");
            if (reportDir == null)
            {
                reportDir = new StringComm();
                m_package.Remote.Add(reportDir);
            }
            reportDir.Name = "Report Directory";
            reportDir.Value = ReportDir;
           
            StringComm reportName = (StringComm)m_package.Remote.GetChildByName("Report Name");
            if (reportName == null)
            {
                reportName = new StringComm();
                m_package.Remote.Add(reportName);                
            }
            reportName.Name = "Report Name";
            reportName.Value = ReportName;

            StringComm fileName = (StringComm)m_package.Remote.GetChildByName("Report File Name");
            if (fileName == null)
            {
                fileName = new StringComm();
                m_package.Remote.Add(fileName);
            }
            fileName.Name = "Report File Name";
            fileName.Value = MainReportFileName;

			StringComm jobID = (StringComm)m_package.Remote.GetChildByName("Job ID");
            if (jobID == null)
            {
                jobID = new StringComm();
                m_package.Remote.Add(jobID);
            }
            jobID.Name = "Job ID";
            jobID.Value = JobID;


            // A post-processing job reuses the document's existing ProjectID so it targets the
            // earlier simulation. Any other job gets a new GUID on each submit. The value is
            // written back to the document before the save.
            string projectId = IsPostRequest ? ((CoolSimDoc)m_app.CurrentContext.CurrentRootDocument).ProjectID.Value : Guid.NewGuid().ToString();
            ((CoolSimDoc)m_app.CurrentContext.CurrentRootDocument).ProjectID.Value = projectId;
            // Locks the package against edits for the save below; the failure branch unlocks it
            // again.
            m_package.CanModify = false;//We will not be able to modify the package if it is sucessfully sent to RSF

            Dictionary<string, Object> testParameters = new Dictionary<string, Object>();
            // Runs the application's CmdSaveAs command with its PostActivate key, so the records,
            // project ID and lock reach disk before anything is uploaded.
            CommandEventArgs testArgs = new CommandEventArgs("Save", "target", m_context, testParameters);
            ActionRunCommand runCmd = new ActionRunCommand();
            runCmd.TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdSaveAs";
            runCmd.CommandKey = "PostActivate";
            runCmd.Run(this, testArgs);


            CoolSimRSF localRsf = new CoolSimRSF(m_context);
            // GetTempPath already ends in a separator, so a temp path of "C:\T\" and a name of
            // "Job_1" give "C:\T\\Job_1\".
            String tempFilesDir = System.IO.Path.GetTempPath() + "\\" + ReportName + "\\";

            if (!System.IO.Directory.Exists(tempFilesDir))
            {
                 System.IO.Directory.CreateDirectory(tempFilesDir);
            }



            // write model and para.py to files
            string[] fileNames = new string[3];
            string[] fileContentType = new string[3];
            string[] fileType = new string[3];

            // These Remote strings hold the generated file text. After each file is written, its
            // Value is replaced by the written file's path.
            StringComm generateParaCommand = (StringComm)m_package.Remote.GetChildByName("Generate Para Results");
            StringComm generateModelCommand = ((StringComm)m_package.Remote.GetChildByName("Generate Model Results"));
            StringComm generateEnergyParaResults = (StringComm)m_package.Remote.GetChildByName("Generate Energy Para Results");
            if (generateParaCommand == null || generateModelCommand == null || generateEnergyParaResults == null)
                success = false;
            // Normal jobs write the model and para.py text as ASCII files into the temp folder;
            // the third slot points at the user's own saved .csp.
            if (JobUploadView.isEnergyJob == false)
            {
                String FileName = tempFilesDir + "model";
                writeStringToFile(FileName, generateModelCommand.Value);
                fileNames[0] = FileName;
                fileContentType[0] = "application/octet-stream";
                fileType[0] = "model";
                // From here on this record holds a path, not the generated model text.
                generateModelCommand.Value = FileName;
                FileName = tempFilesDir + "para.py";
                writeStringToFile(FileName, generateParaCommand.Value);
                fileNames[1] = FileName;
                fileContentType[1] = "application/octet-stream";
                fileType[1] = "py";
                generateParaCommand.Value = FileName;
                // The project file goes up from where the user last saved it, not from the temp
                // folder.
                fileNames[2] = m_package.LastKnownUserSetFileLocation;
                fileContentType[2] = "application/octet-stream";
                fileType[2] = "csp";
            }


            // Upload slots for an energy job: a .csp copy, the earlier HTML report and EP_para.py.
            String[] FileNameETP = new string[3];
            String[] fileContentTypeETP = new string[3];
            String[] fileTypeETP = new string[3];

            if (JobUploadView.isEnergyJob == true)
            {
                // Drops any earlier Report group from the package before an energy run.
                FileGroupingComm existingReport = (FileGroupingComm)m_package.GetChildByName("Report");
                if (existingReport != null)
                    m_package.Remove(existingReport);
                // Session folder is <working dir>\Sessions\<process id>_session. For example,
                // process 4120 and package "P" give a .csp copy at
                // ...\Sessions\4120_session\P\Report\P.csp.
                string sessionPath = System.IO.Path.Combine(testArgs.Context.CurrentApplication.GetWorkingDirectory(testArgs.Context), "Sessions", Process.GetCurrentProcess().Id.ToString() + "_session");
                string CSPName = m_package.Name;
                string pathString = System.IO.Path.Combine(sessionPath, CSPName);
                pathString = pathString + "\\" + "Report" + "\\";
                string Cspfilepath = m_package.LastKnownFileLocation;
                string SavingLocation = sessionPath + "\\" + CSPName + "\\" + "Report" + "\\" + CSPName + ".csp";
                // Overwrites any earlier copy. File.Copy throws if that Report folder does not
                // exist.
                File.Copy(Cspfilepath, SavingLocation, true);
                FileNameETP[0] = SavingLocation;
                fileContentTypeETP[0] = "application/octet-stream";
                fileTypeETP[0] = "csp";

                // The HTML slot is filled only when the session Report folder exists; otherwise
                // slot 1 stays null.
                if (Directory.Exists(pathString))
                {
                    FileNameETP[1] = pathString + "data_center_report.html";
                    fileContentTypeETP[1] = "application/octet-stream";
                    fileTypeETP[1] = "html";
                }
                String FileName = tempFilesDir + "EP_para.py";
                writeStringToFile(FileName, generateEnergyParaResults.Value);
                FileNameETP[2] = FileName;
                fileContentTypeETP[2] = "application/octet-stream";
                fileTypeETP[2] = "py";
                generateEnergyParaResults.Value = FileName;
            }


            // The response code decides the outcome through the switch below. Each branch
            // overwrites it with the last call it made.
            int responseStatus = -1;

            // Only an authentication result of 2 lets a normal job go on to create and start.
            // Otherwise that code itself goes to the switch; for example, -1 becomes LoginError.
            responseStatus = Authentication();

            // A normal job creates the project first and starts the simulation only when creation
            // returns 0.
            if (responseStatus == 2 && !IsPostRequest && !JobUploadView.isEnergyJob)
            {
                responseStatus = CreateProject(jobName, projectId);
                if (responseStatus == 0)
                    responseStatus = localRsf.StartSimulation(projectId, fileNames, fileType, fileContentType);
            }
            // The post and energy branches do not depend on the authentication result; their
            // create and start codes replace it.
            if (IsPostRequest)
            {
                responseStatus = CreatePostProject(jobName, projectId);
                if (responseStatus == 0)
                    responseStatus = localRsf.StartSimulationForPost(projectId, fileNames, fileType, fileContentType);
            }
            if (JobUploadView.isEnergyJob == true)
            {
                responseStatus = CreateEnergyProject(jobName, projectId);
                if (responseStatus == 0)
                    responseStatus = localRsf.StartSimulationForEnergy(projectId, FileNameETP, fileTypeETP, fileContentTypeETP);
            }
            // Maps the response code to a JobStatus. Any code not listed, including a 0 from a
            // successful start, counts as sent. For example, -111 gives NoConcurrentJobBalance and
            // leaves the package editable.
            switch (responseStatus)
            {
                case -999:
                    UpdateStatus(JobStatus.ConnectionError);
                    success = false;
                    break;
                case -1:
                    UpdateStatus(JobStatus.LoginError);
                    success = false;
                    break;
                case -9:
                    UpdateStatus(JobStatus.NoAccountBalance);
                    success = false;
                    break;
                case -11:
                    UpdateStatus(JobStatus.InputFilesNotFound);
                    success = false;
                    break;
                case -111:
                    UpdateStatus(JobStatus.NoConcurrentJobBalance);
                    success = false;
                    break;
                // The facility library's CommunicationError value is matched through its enum
                // cast.
                case (int)Welvoro.CoolSimRSFLib.PlatformStatus.CommunicationError:
                    UpdateStatus(JobStatus.CommunicationError);
                    success = false;
                    break;
                case -121:
                    UpdateStatus(JobStatus.FilesNotFound);
                    success = false;
                    break;
                case -130:
                // Both codes are reported as Refused, which prefers the facility's own message in
                // the dialog.
                case -429:
                    UpdateStatus(JobStatus.Refused);
                    success = false;
                    break;
                // The only success path: it clears Downloaded for the new run and sets SentToRSF
                // back to true.
                default:
                    Downloaded = false;
                    UpdateStatus(JobStatus.SentToRSF, true);
                    success = true;
                    break;
            }
            
            // A failed submit leaves the package editable and records on disk that it was not sent.
            if (!success)
            {
                m_package.CanModify = true;
                // UpdateStatus has already cleared SentToRSF, so this writes false into the saved
                // record; the save is then run again with the package unlocked.
                sentToRSF.Value = SentToRSF;
                runCmd.Run(this, testArgs);
            }

            // Closes the progress dialog before the result dialog opens.
            EndLongOperation();

            // inform the user of progress
            if (success)
            {
                // Shown only when the switch took its default branch.
                IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("Job submitted.\nYou'll get an email when the simulation finishes. To check on it any time, choose Simulation > Status Report.", "CoolSim", StandardFormType.Alert, StandardFormSizeType.Large, StandardFormPositionType.ApplicationCentered, "");
                dialog.FormButtonType = StandardFormButtonType.OKOnly;
                m_appSpec.OpenDialog(dialog, m_context);
            }
            else
            {
                // One dialog per failure status; each message is chosen only from Status as set by
                // the switch above.
                if (Status == JobStatus.LoginError)
                {
                    IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("Sign-in to the CoolSim Simulation Facility failed.\nCheck your user name and password under Edit > Options > Account, then try again.",
                        "CoolSim", StandardFormType.Error, StandardFormSizeType.Large, StandardFormPositionType.ApplicationCentered, "");
                    dialog.FormButtonType = StandardFormButtonType.OKOnly;
                    m_appSpec.OpenDialog(dialog, m_context);
                }
                else if (Status == JobStatus.ConnectionError)
                {
                    IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("CoolSim couldn't reach the CoolSim Simulation Facility.\nCheck your internet connection, then try again.",
                        "CoolSim", StandardFormType.Error, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
                    dialog.FormButtonType = StandardFormButtonType.OKOnly;
                    m_appSpec.OpenDialog(dialog, m_context);
                }
                else if (Status == JobStatus.CommunicationError)
                {
                    IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("CoolSim couldn't reach the CoolSim Simulation Facility.\nRestart CoolSim, then try again.", "CoolSim", StandardFormType.Error, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
                    dialog.FormButtonType = StandardFormButtonType.OKOnly;
                    m_appSpec.OpenDialog(dialog, m_context);

                }
                else if (Status == JobStatus.FilesNotFound)
                {
                    IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("The simulation files weren't found.\nThe post-processing job can't be submitted without them.", "CoolSim", StandardFormType.Error, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
                    dialog.FormButtonType = StandardFormButtonType.OKOnly;
                    m_appSpec.OpenDialog(dialog, m_context);
                }
                else if (Status == JobStatus.NoAccountBalance)
                {
                    IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("Your account balance is too low to run this job.\nContact support@helpdesk.example for details.",
                        "CoolSim", StandardFormType.Error, StandardFormSizeType.Large, StandardFormPositionType.ApplicationCentered, "");
                    dialog.FormButtonType = StandardFormButtonType.OKOnly;
                    m_appSpec.OpenDialog(dialog, m_context);
                }
                else if (Status == JobStatus.InputFilesNotFound)
                {
                    IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("The simulation input files weren't generated correctly.\nSubmit the job again.", "CoolSim", StandardFormType.Error, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
                    dialog.FormButtonType = StandardFormButtonType.OKOnly;
                    m_appSpec.OpenDialog(dialog, m_context);
                }
                else if (Status == JobStatus.Refused)
                {
                    // The ?? binds looser than the string concatenation, so the whole built
                    // sentence is the fallback when the facility left no message.
                    IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog(PlatformDesktop.TakeMessage() ?? "Job \"" + jobName + "\" wasn't submitted.\nTry again. If it keeps failing, contact support@helpdesk.example.",
                        "CoolSim", StandardFormType.Error, StandardFormSizeType.Large, StandardFormPositionType.ApplicationCentered, "");
                    dialog.FormButtonType = StandardFormButtonType.OKOnly;
                    m_appSpec.OpenDialog(dialog, m_context);
                }
                else if (Status == JobStatus.NoConcurrentJobBalance)
                {
                    IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("You're already running as many jobs as your subscription allows.\nSubmit this job again once one of them finishes.", "CoolSim", StandardFormType.Error, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
                    dialog.FormButtonType = StandardFormButtonType.OKOnly;
                    m_appSpec.OpenDialog(dialog, m_context);
                }
                else
                {
                    // Reached by any other failure status.
                    IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("Job \"" + jobName + "\" wasn't submitted.\nTry again. If it keeps failing, contact support@helpdesk.example.",
                        "CoolSim", StandardFormType.Error, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
                    dialog.FormButtonType = StandardFormButtonType.OKOnly;
                    m_appSpec.OpenDialog(dialog, m_context);
                }
            }
        }

        /// <summary>
        /// Shows the report at once if the package already holds a Report group. Otherwise it
        /// queues either a status check or a direct download on the thread pool. It always returns
        /// true, and results arrive later through ReportStatusChanged.
        /// </summary>
        public bool DownloadReport(bool checkStatus)
        {
            //Set the base report dir here
            if (String.Empty == this.ReportDir)
            {
                // The empty string is the constructor's "not yet computed" value.
                this.ReportDir = getReportDir();
            }

            FileGroupingComm existingReport = (FileGroupingComm)m_package.GetChildByName("Report");
            if (existingReport != null)
            {
                // Runs on the calling thread, with no network call.
                ShowReport();
            }
            else
            {
                if (checkStatus)
                {
                    // The status path can itself start a download when it finds Success; see
                    // HandleStatusCompletion.
                    ThreadPool.QueueUserWorkItem(new WaitCallback(CheckStatusProc), this);
                }
                else
                {
                    ThreadPool.QueueUserWorkItem(new WaitCallback(DownloadReportProc), this);
                }
            }
            return true;
        }

        /// <summary>
        /// Pool-thread download. It posts HandleDownloadReportCompletion, or HandleRSFException on
        /// a login failure, then resets Status to Idle from this thread.
        /// </summary>
        public static void DownloadReportProc(object obj)
        {
            // parse the arguments
            ReportComm reportComm = (ReportComm)obj;

            bool success = false;
            string jobName = string.Empty;
            try
            {
                // Fills m_tempDirPath, m_filesToExtract, m_platformRuns and m_platformMessage for
                // the posted handler and for the later ExtractReportFromZip.
                success = reportComm.downloadReportInternal(out jobName);
                // use invoke so the callback will happen in the main thread
                DownloadReportCompletionHandler handler = new DownloadReportCompletionHandler(reportComm.HandleDownloadReportCompletion);
                object[] parameters = new object[] { success, jobName };
                reportComm.post(handler, parameters);
            }
            catch (CoolSimRSF.RSFLoginException e)
            {
                RSFExceptionHandler handler = new RSFExceptionHandler(reportComm.HandleRSFException);
                object[] parameters = new object[] { e };
                reportComm.post(handler, parameters);
            }
            // Runs after posting on both paths, so Status may already read Idle when the handler
            // runs.
            reportComm.Status = JobStatus.Idle;
        }

        /// <summary>
        /// Prepares the temp folder &lt;temp&gt;\&lt;ReportName&gt;\ and downloads the results into
        /// it. Without CRAC analysis it fetches one result.zip, or its post variant for a post job.
        /// With CRAC analysis it fetches the main HTML first, then either one zip per ready run
        /// from PlatformDesktop.Runs or result0..resultN-1.zip.
        /// </summary>
        protected bool downloadReportInternal(out string jobName)
        {
            bool success = false;
            jobName = ReportName;
            SortedList testParameters = new SortedList();
            CoolSimRSF lRsf = new CoolSimRSF(m_context);

            string projectID = ((CoolSimDoc)m_app.CurrentContext.CurrentRootDocument).ProjectID.Value; 
            string localTempPath = System.IO.Path.GetTempPath() + ReportName + "\\";
            // Removes an earlier "files" folder and result.zip so old results cannot mix with the
            // new ones.
            if (Directory.Exists(localTempPath))
            {
                if (Directory.Exists(localTempPath + "\\files"))
                {
                    Directory.Delete(localTempPath + "\\files",true);
                }
                if (File.Exists(localTempPath + "\\result.zip"))
                {
                    File.Delete(localTempPath + "\\result.zip");
                }
            }
            if (!Directory.Exists(localTempPath))
            {
                try 
                {	        
                    // A failed create returns false before m_tempDirPath and m_platformMessage are
                    // touched.
                    Directory.CreateDirectory(localTempPath);
                }
                catch (Exception)
                {
                    return false;
    	        }
            }
            // Recorded for ExtractReportFromZip, which reads and then deletes this folder.
            m_tempDirPath = localTempPath;
			m_platformMessage = null;

            bool crac = false;
            // CRAC mode needs the package's "CRAC Parameter Variation" child to exist and its
            // UseCracFailureAnalysis to be true.
            CracFailureAnalysisComm cracComm = (CracFailureAnalysisComm)((IContainerComm)m_app.CurrentContext.CurrentPackage)["CRAC Parameter Variation"];
            if ((cracComm != null) && (cracComm.UseCracFailureAnalysis))
            { crac = true; }

            BoolComm postRequest = (BoolComm)m_package.Remote.GetChildByName("Post Request");
            bool IsPostRequest = true;
            if (postRequest == null)
            {
                IsPostRequest = false;
            }
            BoolComm energyRequest = (BoolComm)m_package.Remote.GetChildByName("Energy Request");

            // The non-CRAC path returns here; the result depends only on the single zip download.
            if (crac == false)
            {
                testParameters.Add("Main File", "result.zip");
                if (!IsPostRequest)
                {
                    success = lRsf.DownloadZipFile(localTempPath + "result.zip", projectID, "result.zip");
                }
                else
                {
                    success = lRsf.DownloadZipFilePost(localTempPath + "result.zip", projectID, "result.zip");
                }
                // Keeps any facility message for HandleDownloadReportCompletion to show in place
                // of the default text.
                m_platformMessage = PlatformDesktop.TakeMessage();
                testParameters.Clear();
                return success;
            }
            SortedList filesRequired = new SortedList();
            m_filesToExtract = new SortedList();
            // One numbered zip per run data entry when the facility returns no run list.
            int cracCount = cracComm.RunDataContainer.Count;
            filesRequired.Add("Main HTML File ", MainReportFileName);
            // The main report HTML is fetched first; any facility message stops the download with
            // false.
            success = lRsf.DownloadFiles(localTempPath, projectID, filesRequired);
            m_platformMessage = PlatformDesktop.TakeMessage();
            if (m_platformMessage != null)
                return false;
            // A non-null run list switches to per-run zips, and the numbered loop below is
            // skipped.
            List<PlatformRun> platformRuns = PlatformDesktop.Runs(projectID);
            if (platformRuns != null)
                return downloadPlatformRuns(lRsf, localTempPath, projectID, platformRuns);
            filesRequired.Clear();
            // With cracCount 3 this requests result0.zip, result1.zip and result2.zip. Only the
            // ones that download are listed under keys Result0..Result2, and failed ones are
            // skipped silently.
            for (int i = 0; i < cracCount; i++)
            {
                string fileName = "result" + i.ToString() + ".zip";
                filesRequired.Add("Result" + i.ToString(), fileName);
                if (lRsf.DownloadZipFile(localTempPath + fileName, projectID, fileName))
                    m_filesToExtract.Add("Result" + i.ToString(), fileName);
                filesRequired.Clear();
            }

            // Here the result comes from the main HTML download, not from the zips.
            return success;
        }

        /// <summary>
        /// Deletes stale result* folders and result*.zip, then downloads a zip for each run whose
        /// report is ready. The first failure sets a message, clears the list and returns false.
        /// m_platformRuns is set only after every ready run succeeded, and the return is true only
        /// when at least one zip came down.
        /// </summary>
        private bool downloadPlatformRuns(CoolSimRSF rsf, string folder, string projectId, List<PlatformRun> runs)
        {
            m_platformRuns = null;
            List<RunReading> readings;
            foreach (string stale in Directory.GetDirectories(folder, "result*"))
                Directory.Delete(stale, true);
            foreach (string stale in Directory.GetFiles(folder, "result*.zip"))
                File.Delete(stale);
            readings = RunStatusReportManager.RunsOf(runs);
            foreach (RunReading reading in readings)
            {
                if (!reading.ReportReady)
                    continue;
                // The zip name comes from RunsPage.Folder for the run, so extraction can give each
                // run a folder with the same name.
                string fileName = RunsPage.Folder(reading.Run) + ".zip";
                if (!rsf.DownloadZipFile(folder + fileName, projectId, fileName))
                {
                    m_platformMessage = PlatformDesktop.TakeMessage() ?? "The report for " + JobProgress.RunRow(reading).Name + " couldn't be downloaded. Check your internet connection and try again.";
                    m_filesToExtract.Clear();
                    return false;
                }
                // Keyed by run rather than by position, so runs that are not ready leave gaps in
                // the keys.
                m_filesToExtract.Add("Result" + reading.Run.ToString(), fileName);
            }
            m_platformRuns = readings;
            return m_filesToExtract.Count > 0;
        }
        private double GetDisplayStringForUnits(double data, string quantity, string currentUnit, string prefferedUnit)
        {
            string BaseUnit = UnitsManager.Instance.GetQuantityBaseUnits(quantity);
            double baseUnitValue = UnitsManager.Instance.ConvertDouble(data, quantity, currentUnit, BaseUnit);
            string str = m_context.CurrentMainApplication.GetDisplayStringForUnits(baseUnitValue, quantity, prefferedUnit, m_context);
            try
            {
                double convertedValue = Convert.ToDouble(str.Split(' ')[0]);
                return convertedValue;
            }
            catch { return 0; }

        }

        /// <summary>
        /// Runs on the UI thread and only raises the event; extracting the files is left to a later
        /// ExtractReportFromZip call.
        /// </summary>
        public void HandleDownloadReportCompletion(bool success, string jobId)
        {
            if (success)
            {
                fireReportStatusChanged(ReportStatus.DownloadCompleted);
            }
            else
            {
                // The facility's message wins over the generic text when there is one.
                fireReportStatusChanged(ReportStatus.DownloadFailed, m_platformMessage ?? "The report couldn't be downloaded. Check your internet connection and try again."); 
            }
        }

        /// <summary>
        /// Pool-thread status check. It posts HandleStatusCompletion, or HandleRSFException on a
        /// login failure.
        /// </summary>
        public static void CheckStatusProc(object obj)
        {
            // parse the arguments
            ReportComm reportComm = (ReportComm)obj;

            // Overwritten by checkStatusInternal before any post happens.
            ReportStatus status = ReportStatus.Success;
            string jobName = string.Empty;
            try
            {
                status = reportComm.checkStatusInternal(out jobName);
                // use invoke so the callback will happen in the main thread
                CheckStatusCompletionHandler handler = new CheckStatusCompletionHandler(reportComm.HandleStatusCompletion);
                object[] parameters = new object[] { status, jobName };
                reportComm.post(handler, parameters);
            }
            catch (CoolSimRSF.RSFLoginException e)
            {
                RSFExceptionHandler handler = new RSFExceptionHandler(reportComm.HandleRSFException);
                object[] parameters = new object[] { e };
                reportComm.post(handler, parameters);
            }
        }
        
        /// <summary>
        /// Reads the job's stage from the facility's status.log, and where needed from
        /// currentStatus.log, and maps the code to a ReportStatus. Post jobs use the Post variants
        /// and return before the facility message is taken, so m_platformMessage stays null for
        /// them.
        /// </summary>
        protected ReportStatus checkStatusInternal(out string jobName)
        {
            jobName = ReportName;
            ReportStatus statusIndicator = ReportStatus.Unknown;
            IsJobFailed = false;
            IsJobKilled = false;
            m_platformMessage = null;
            CoolSimRSF localRsf = new CoolSimRSF(m_context);
            string projectID = ((CoolSimDoc)m_app.CurrentContext.CurrentRootDocument).ProjectID.Value;
            int statusID = -1;

            BoolComm postRequest = (BoolComm)m_package.Remote.GetChildByName("Post Request");
            bool IsPostRequest = true;
            if (postRequest == null)
            {
                IsPostRequest = false;
            }
            BoolComm energyRequest = (BoolComm)m_package.Remote.GetChildByName("Energy Request");



            if (IsPostRequest)
            {
                statusID = localRsf.GetJobStatusPost(projectID, "status.log");
                // -999 and CommunicationError skip the switch and go to ReturnSatusMsg; there -999
                // becomes ConnectionError, and any other code falls back to Failed.
                if (statusID != -999 && statusID != (int)Welvoro.CoolSimRSFLib.PlatformStatus.CommunicationError)
                {
                    switch (statusID)
                    {
                        case (int)Welvoro.CoolSimRSFLib.PlatformStatus.Success:
                            statusIndicator = ReportStatus.Success;
                            break;
                        // A -1 read from currentStatus.log is cast straight to ReportStatus value
                        // 3. Any other code goes through ReturnSatusMsg; for example, 21 gives
                        // TwentyOne.
                        case (int)Welvoro.CoolSimRSFLib.PlatformStatus.IncompleteJob:	//-1
                            statusID = localRsf.GetJobStatusPost(projectID, "currentStatus.log");
                            statusIndicator = (ReportStatus)(statusID == -1 ? 3 : (int)ReturnSatusMsg(statusID));   //Did we cancel this job?
                            break;
                        // The current stage becomes the status, and IsJobFailed adds the log hint
                        // on the failure messages.
                        case (int)Welvoro.CoolSimRSFLib.PlatformStatus.FailedToUpdateStatus:    //0
                            statusID = localRsf.GetJobStatusPost(projectID, "currentStatus.log");
                            statusIndicator = ReturnSatusMsg(statusID);
                            IsJobFailed = true;
                            break;
                        // Any other status.log code counts as Failed.
                        default:
                            statusIndicator = ReportStatus.Failed;
                            break;
                    }
                }
                else
                {
                    statusIndicator = ReturnSatusMsg(statusID);
                }
                return statusIndicator;
            }
            else
            {
                // Non-post jobs follow the same rules as the post branch above, using the non-post
                // calls.
                statusID = localRsf.GetJobStatus(projectID, "status.log");
                if (statusID != -999 && statusID != (int)Welvoro.CoolSimRSFLib.PlatformStatus.CommunicationError)
                {
                    switch (statusID)
                    {
                        case (int)Welvoro.CoolSimRSFLib.PlatformStatus.Success:
                            statusIndicator = ReportStatus.Success;
                            break;
                        case (int)Welvoro.CoolSimRSFLib.PlatformStatus.IncompleteJob:	//-1
                            statusID = localRsf.GetJobStatus(projectID, "currentStatus.log");
                            statusIndicator = (ReportStatus)(statusID == -1 ? 3 : (int)ReturnSatusMsg(statusID));   //Did we cancel this job?
                            break;
                        case (int)Welvoro.CoolSimRSFLib.PlatformStatus.FailedToUpdateStatus:    //0
                            statusID = localRsf.GetJobStatus(projectID, "currentStatus.log");
                            statusIndicator = ReturnSatusMsg(statusID);
                            IsJobFailed = true;
                            break;
                        default:
                            statusIndicator = ReportStatus.Failed;
                            break;
                    }
                }
                else
                {
                    statusIndicator = ReturnSatusMsg(statusID);
                }
            }

            // Taken only on the non-post path; a non-null message replaces the table text in
            // HandleStatusCompletion.
            m_platformMessage = PlatformDesktop.TakeMessage();
            return statusIndicator;
        }

        /// <summary>
        /// Runs on the UI thread. It ends the long operation, then raises ReportStatusChanged with
        /// the facility message, if any, or with the fixed text for the status. A status with no
        /// case here, such as Unknown, raises nothing.
        /// </summary>
        public void HandleStatusCompletion(ReportStatus status, string jobId)
        {
            EndLongOperation();
            if (m_platformMessage != null)
            {
                fireReportStatusChanged(status, m_platformMessage);
                return;
            }
            switch (status)
            {
                case ReportStatus.One:
                    fireReportStatusChanged(status, "The simulation facility has the job and is preparing its input files.");
                    break;
                case ReportStatus.Eleven:
                    fireReportStatusChanged(status, "Input files are ready. Meshing is next.");
                    break;
                case ReportStatus.Ten:
                    // IsJobFailed chooses the longer message that points at CoolSim.log; Twenty,
                    // Thirty, Fourty and Fifty work the same way.
                    if (IsJobFailed)
                    {
                        fireReportStatusChanged(status, "Not all of the simulation's input files could be created. For the cause, see CoolSim.log in the email sent about this job.");
                    }
                    else
                    {
                        fireReportStatusChanged(status, "Not all of the simulation's input files could be created.");
                    }
                    break;
                case ReportStatus.Two:
                    fireReportStatusChanged(status, "Building the computational mesh.");
                    break;
                case ReportStatus.TwoOneOne:
                    fireReportStatusChanged(status, "Mesh attempt 1 is built; checking its validity and quality.");
                    break;
                case ReportStatus.TwoTwoOne:
                    fireReportStatusChanged(status, "Mesh attempt 2 is built; checking its validity and quality.");
                    break;
                case ReportStatus.TwoThreeOne:
                    fireReportStatusChanged(status, "Mesh attempt 3 is built; checking its validity and quality.");
                    break;
                case ReportStatus.TwoFourOne:
                    fireReportStatusChanged(status, "Mesh attempt 4 is built; checking its validity and quality.");
                    break;
                case ReportStatus.TwoOneZero:
                    fireReportStatusChanged(status, "Mesh attempt 1 failed; trying attempt 2.");
                    break;
                case ReportStatus.TwoTwoZero:
                    fireReportStatusChanged(status, "Mesh attempt 2 failed; trying attempt 3.");
                    break;
                case ReportStatus.TwoThreeZero:
                    fireReportStatusChanged(status, "Mesh attempt 3 failed; trying attempt 4.");
                    break;
                case ReportStatus.TwoFourZero:
                    fireReportStatusChanged(status, "No usable mesh could be built, so the simulation stopped.");
                    break;
                case ReportStatus.TwentyOne:
                    fireReportStatusChanged(status, "Solving for airflow and temperature.");
                    break;
                case ReportStatus.Twenty:
                    if (IsJobFailed)
                    {
                        fireReportStatusChanged(status, "The mesh wasn't created, or its quality was too poor to solve, so the simulation stopped. For the cause, see CoolSim.log in the email sent about this job.");
                    }
                    else
                    {
                        fireReportStatusChanged(status, "The mesh wasn't created, or its quality was too poor to solve, so the simulation stopped.");
                    }
                    break;
                case ReportStatus.Three:
                    fireReportStatusChanged(status, "Solving for airflow and temperature.");
                    break;
                case ReportStatus.ThirtyOne:
                    fireReportStatusChanged(status, "Making the report graphics.");
                    break;
                case ReportStatus.Thirty:
                    if (IsJobFailed)
                    {
                        fireReportStatusChanged(status, "The solver didn't converge, or the case couldn't be set up. For the cause, see CoolSim.log in the email sent about this job.");
                    }
                    else
                    {
                        fireReportStatusChanged(status, "The solver didn't converge, or the case couldn't be set up.");
                    }
                    break;
                case ReportStatus.Four:
                    fireReportStatusChanged(status, "Making the report graphics.");
                    break;
                case ReportStatus.FourtyOne:
                    fireReportStatusChanged(status, "Writing the report.");
                    break;
                case ReportStatus.Fourty:
                    if (IsJobFailed)
                    {
                        fireReportStatusChanged(status, "The report graphics couldn't be made. For the cause, see CoolSim.log in the email sent about this job.");
                    }
                    else
                    {
                        fireReportStatusChanged(status, "The report graphics couldn't be made.");
                    }
                    break;
                case ReportStatus.FiftyOne:
                    fireReportStatusChanged(status, "Writing the report.");
                    break;
                case ReportStatus.Fifty:
                    if (IsJobFailed)
                    {
                        fireReportStatusChanged(status, "The animation files couldn't be made. For the cause, see CoolSim.log in the email sent about this job.");
                    }
                    else
                    {
                        fireReportStatusChanged(status, "The animation files couldn't be made.");
                    }
                    break;
                case ReportStatus.Sixty:
                    fireReportStatusChanged(status, "The job was stopped.");
                    break;
                case ReportStatus.SixtyOne:
                    fireReportStatusChanged(status, "Energy calculation finished.");
                    break;
                case ReportStatus.SixtyTwo:
                    fireReportStatusChanged(status, "Energy calculation failed.");
                    break;
                case ReportStatus.Seventy:
                    fireReportStatusChanged(status, "Energy report is ready.");
                    break;
                case ReportStatus.SeventyOne:
                    fireReportStatusChanged(status, "Energy report couldn't be made.");
                    break;
                case ReportStatus.Failed:
                    fireReportStatusChanged(status, "The job didn't reach the simulation facility. Run the simulation again to resubmit it.");
                    break;
                case ReportStatus.ConnectionError:
                    fireReportStatusChanged(status, "Check your internet connection. CoolSim keeps trying.");
                    break;
                case ReportStatus.CommunicationError:
                    fireReportStatusChanged(status, "The connection was closed. Restart CoolSim to check this job again.");
                    break;
                // fireReportStatusChanged sets m_DownloadStart only when a listener exists and the
                // document's startReportDownload is true. In that case the download starts right
                // after the event, either showing an existing report or queueing
                // DownloadReportProc.
                case ReportStatus.Success:
                    fireReportStatusChanged(ReportStatus.Success, "The report is ready to download.");
					if(m_DownloadStart == true)
					{
						DownloadReport(false);
					}
                    break;
            }

        }

        /// <summary>
        /// Maps a raw facility code to a ReportStatus case by case. Any unlisted code gives Failed;
        /// for example, 231 gives TwoThreeOne and 232 gives Failed.
        /// </summary>
        protected ReportStatus ReturnSatusMsg(int statusID)
        {
            ReportStatus statusReturn;
            switch (statusID)
            {
                case -999:
                    statusReturn = ReportStatus.ConnectionError;
                    break;
                case -101:
                    statusReturn = ReportStatus.CommunicationError;
                    break;
                case 1:
                    statusReturn = ReportStatus.One;
                    break;
                case 2:
                    statusReturn = ReportStatus.Two;
                    break;
                case 3:
                    statusReturn = ReportStatus.Three;
                    break;
                case 4:
                    statusReturn = ReportStatus.Four;
                    break;
                case 10:
                    statusReturn = ReportStatus.Ten;
                    break;
                case 11:
                    statusReturn = ReportStatus.Eleven;
                    break;
                case 20:
                    statusReturn = ReportStatus.Twenty;
                    break;
                case 21:
                    statusReturn = ReportStatus.TwentyOne;
                    break;
                case 30:
                    statusReturn = ReportStatus.Thirty;
                    break;
                case 31:
                    statusReturn = ReportStatus.ThirtyOne;
                    break;
                case 40:
                    statusReturn = ReportStatus.Fourty;
                    break;
                case 41:
                    statusReturn = ReportStatus.FourtyOne;
                    break;
                case 50:
                    statusReturn = ReportStatus.Fifty;
                    break;
                case 51:
                    statusReturn = ReportStatus.FiftyOne;
                    break;
                case 60:
                    statusReturn = ReportStatus.Sixty;
                    break;
                case 61:
                    statusReturn = ReportStatus.SixtyOne;
                    break;
                case 62:
                    statusReturn = ReportStatus.SixtyTwo;
                    break;
                case 70:
                    statusReturn = ReportStatus.Seventy;
                    break;
                case 71:
                    statusReturn = ReportStatus.SeventyOne;
                    break;
                case 210:
                    statusReturn = ReportStatus.TwoOneZero;
                    break;
                case 211:
                    statusReturn = ReportStatus.TwoOneOne;
                    break;
                case 220:
                    statusReturn = ReportStatus.TwoTwoZero;
                    break;
                case 221:
                    statusReturn = ReportStatus.TwoTwoOne;
                    break;
                case 230:
                    statusReturn = ReportStatus.TwoThreeZero;
                    break;
                case 231:
                    statusReturn = ReportStatus.TwoThreeOne;
                    break;
                case 240:
                    statusReturn = ReportStatus.TwoFourZero;
                    break;
                case 241:
                    statusReturn = ReportStatus.TwoFourOne;
                    break;
                default:
                    statusReturn = ReportStatus.Failed;
                    break;
            }
            return statusReturn;
        }
	    public void ShowReport()
        {
            TabViewSpec tabPage = (TabViewSpec)((LinkRootViewSpec)((ContainerComm)((GuiSpecSystem)m_app["Reports"]).Root)["ReportsLink"])["Reports Panel"];
            WebBrowserViewSpec reportsBrowser = (WebBrowserViewSpec)tabPage["Reports Browser"];
            // A null result leaves path empty, so File.Exists fails below and the dialog shows the
            // unchanged browser address.
            FileComm file = (FileComm)((FileGroupingComm)m_package.GetChildByName("Report")).GetChildByName(MainReportFileName);
            int port = 8122;
            string path = "";
            string tempPath = file != null ? file.FullPath : "";
            int ind = tempPath.IndexOf("AVZServer");
            string finalPath = "";
            if (ind != -1)
            {
                ind += "AVZServer".Length + 1;
                finalPath = tempPath.Substring(ind);
            }

            if (file != null)
            {
                path = file.FullPath;
                reportsBrowser.Address = "http://localhost:" + port.ToString() + "/" + finalPath;
            }

            if (File.Exists(path))
            {

                // The local server command runs before the tab is refreshed and activated.
                CommandEventArgs args = new CommandEventArgs("InitializeServer", m_app.AppSpec, m_context, null);
                InitializeServerCommand checkForServer = new InitializeServerCommand();
                checkForServer.Run(this, args);
                
                tabPage.RefreshValues(m_context, true);
                tabPage.Visible = true;
                tabPage.Activate(m_context, true);
            }
            else
            {
                IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("No report was found.\nCoolSim looked in:\n" + reportsBrowser.Address, "CoolSim", StandardFormType.Error, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
                dialog.FormButtonType = StandardFormButtonType.OKOnly;
                m_appSpec.OpenDialog(dialog, m_context);
            }
        }

        /// <summary>
        /// Runs on the UI thread after a worker catches a login exception. It closes the progress
        /// dialog and maps the exception status to a message; a status not listed here still shows
        /// the dialog, with empty text.
        /// </summary>
        public void HandleRSFException(CoolSimRSF.RSFLoginException e)
        {
            EndLongOperation();
            // inform the user of the error
            string msg = string.Empty;
            switch (e.Status)
            {
                case CoolSimRSF.RSFStatus.OK:
                    msg = "Connected to the CoolSim Simulation Facility.";
                    break;
                case CoolSimRSF.RSFStatus.Unknown:
                    msg = "Something went wrong at the CoolSim Simulation Facility.\nTry again in a few minutes. If it keeps happening, contact support@helpdesk.example.";
                    break;
                case CoolSimRSF.RSFStatus.CheckSessionError:
                    msg = "Your CoolSim Simulation Facility session couldn't be verified.\nCheck your user name and password under Edit > Options > Account, then try again.";
                    break;
                case CoolSimRSF.RSFStatus.ConnectionError:
                    msg = "CoolSim couldn't connect to the CoolSim Simulation Facility.\nCheck your internet connection, then try again.";
                    break;
                case CoolSimRSF.RSFStatus.LoginError:
                    msg = "Sign-in to the CoolSim Simulation Facility failed.\nCheck your user name and password under Edit > Options > Account, then try again.";
                    break;
            }

            // show error message
            IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog(msg, "CoolSim", StandardFormType.Error, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
            dialog.FormButtonType = StandardFormButtonType.CancelOnly;
            m_appSpec.OpenDialog(dialog, m_context);
        }

        /// <summary>
        /// Replaces each listed character with "_", one pass per entry. For example, "My Room
        /// #2.v1" becomes "My_Room__2_v1". Because "-" and "." are listed, a name keeps only
        /// letters, digits, underscores and other unlisted characters.
        /// </summary>
        protected static string replaceBadChars(string input) 
        {
            string[] charsToReplace = new string[] { "%", " ", "&", "!", "`", "$", "*", "(", ")", "{", "}", "[", "]", "/",
                "\\", "|", ";", "\'", "\"", "<", ">", "?", "+", "#", "=", ".", "-" };
            // The pound on the above string line is part of the search string.
            // Don't remove it!  (make sure it is double-quoted).
            StringBuilder output = new StringBuilder(input);
            foreach (string str in charsToReplace)
            {
                output.Replace(str, "_");
            }
            return output.ToString();
        }

        /// <summary>
        /// Returns a folder named after ReportName, with a trailing separator, beside the package
        /// file. It tries FileLoadedFrom, then LastKnownFileLocation, then the temp directory. For
        /// example, "C:\proj\room.csp" and "Room1" give "C:\proj\Room1\". For the temp case,
        /// GetDirectoryName strips the trailing separator from "C:\T\", which gives "C:\T\Room1\".
        /// </summary>
        protected string getReportDir()
        {
            string dir = string.Empty;
            string currentFile = m_package.FileLoadedFrom;
            if (string.Empty == currentFile)
            {
                currentFile = m_package.LastKnownFileLocation;
            }
            if (string.Empty == currentFile)
            {
                dir = System.IO.Path.GetTempPath();
                dir = System.IO.Path.GetDirectoryName(dir);

            }
            else
            {
                dir = System.IO.Path.GetDirectoryName(currentFile);
            }
            return dir + System.IO.Path.DirectorySeparatorChar.ToString() + ReportName + System.IO.Path.DirectorySeparatorChar.ToString();
        }

        /// <summary>
        /// Writes data as US-ASCII. The empty replacement fallback drops every character outside
        /// ASCII, so "25°C" is written as "25C". An existing file is overwritten.
        /// </summary>
        protected void writeStringToFile(string filename, string data)
        {
            Encoding ascii = Encoding.GetEncoding("us-ascii",
                new EncoderReplacementFallback(string.Empty),
                new DecoderExceptionFallback());
            ascii.GetBytes(data);
            File.WriteAllBytes(filename, ascii.GetBytes(data));
        }

        /// <summary>
        /// Broadcasts StartLongOperation to the targets from buildTarget; fireEndLongOperationEvent
        /// sends the matching end event.
        /// </summary>
        protected virtual void fireStartLongOperationEvent(ICommContext context)
        {

            Dictionary<String, Object> evParameters = new Dictionary<string, object>();
            CommandEventArgs evArgs = new CommandEventArgs("StartLongOperation", this.buildTarget("StartLongOperation", context), context, evParameters, "", CommandMode.Broadcast);
            context.CurrentApplication.Session.Commands.SendCommandEvent(this, evArgs);
        }

        protected virtual void fireEndLongOperationEvent(ICommContext context)
        {
            // send an event so shell can know that we are done with bg thread operation
            Dictionary<String, Object> evParameters = new Dictionary<string, object>();
            CommandEventArgs evArgs = new CommandEventArgs("EndLongOperation", this.buildTarget("EndLongOperation", context), context, evParameters, "", CommandMode.Broadcast);
            context.CurrentApplication.Session.Commands.SendCommandEvent(this, evArgs);
        }

        /// <summary>
        /// Called by the submit handler, the status handler and HandleRSFException. It closes the
        /// progress dialog when one exists and always broadcasts the end event.
        /// </summary>
        public void EndLongOperation()
        {
            // indicate that we are all done
            if (m_rsfDialog != null)
                m_rsfDialog.FireDialogClosingResults("Closed", true);
            fireEndLongOperationEvent(m_context);
            
        }

        /// <summary>
        /// Combines the document GUID with the data system's targets for key. For example, GUID
        /// "g1" and targets "p1,p2" give "g1,p1,p2". If the targets already contain "g1", they are
        /// used alone; if they are empty, the result is "g1".
        /// </summary>
        protected string buildTarget(string key, ICommContext context)
        {
            string targets = m_doc.GUID;
            string ProjectTarget = context.CurrentApplication.GetDataSystem(context).GetDataItems(key, context);

            if (!string.IsNullOrEmpty(ProjectTarget))
            {
                if (ProjectTarget.IndexOf(targets) == -1)
                {
                    targets += "," + ProjectTarget;
                }
                else if (!string.IsNullOrEmpty(ProjectTarget))
                {
                    targets = ProjectTarget;
                }
            }
            return targets;
        }

        /// <summary>
        /// Each remote wrapper below builds a new CoolSimRSF for the call and returns its raw
        /// integer code unchanged; HandleSentToRSFCompletion interprets those codes.
        /// </summary>
        public int Authentication()
        {
            CoolSimRSF LocalRSF = new CoolSimRSF(m_context);
            int uploadResponseStatus = LocalRSF.Authentication();
            return uploadResponseStatus;
        }
        public int CreateProject(String ProjectName, String ProjectId)
        {
            CoolSimRSF LocalRSF = new CoolSimRSF(m_context);
            int uploadResponseStatus = LocalRSF.CreateProject(ProjectName, ProjectId);
            return uploadResponseStatus;
        }

        /// <summary>
        /// Returns the facility client's string result as is.
        /// </summary>
        public String KillProjectCSClient(String ProjectId)
        {
            CoolSimRSF LocalRSF = new CoolSimRSF(m_context);
            String AMQerrorString = LocalRSF.KillProjectCSClient(ProjectId);
            return AMQerrorString;
        }

        public int CreatePostProject(String ProjectName, String ProjectId)
        {
            CoolSimRSF LocalRSF = new CoolSimRSF(m_context);
            int PostuploadResponseStatus = LocalRSF.CreatePostProject(ProjectName, ProjectId);
            return PostuploadResponseStatus;
        }
        public int CreateEnergyProject(String ProjectName, String ProjectId)
        {
            CoolSimRSF LocalRSF = new CoolSimRSF(m_context);
            int EnergyuploadResponseStatus = LocalRSF.CreateEnergyProject(ProjectName, ProjectId);
            return EnergyuploadResponseStatus;
        }

        /// <summary>
        /// Clears m_DownloadStart, raises the event if anyone listens, and then sets
        /// m_DownloadStart for a Success status when the document asks for an automatic download.
        /// HandleStatusCompletion checks the flag straight after this call.
        /// </summary>
        private void fireReportStatusChanged(ReportStatus status, string message = "")
        {
			m_DownloadStart = false;
            if(ReportStatusChanged != null)
            {
                ReportStatusChanged(status, message);

				if (status == ReportStatus.Success && m_doc.startReportDownload == true)
				{
					m_DownloadStart = true;
				}
            }
        }

        /// <summary>
        /// Turns the downloaded temp folder into the package's Report group, marks the package
        /// downloaded and updates CRAC values from the report's CSV files. It then shows the
        /// report, saves the project and deletes the temp folder. It returns false at once when no
        /// download folder exists, or in CRAC mode when no zips are listed.
        /// </summary>
        public bool ExtractReportFromZip()
        {
            bool Success = false;
            if (!Directory.Exists(m_tempDirPath))
            { return false; }
            FileGroupingComm reportGroup = (FileGroupingComm)m_package.GetChildByName("Report");
            if (reportGroup == null)
            {
                reportGroup = new FileGroupingComm();
                reportGroup.Name = "Report";
                reportGroup.TargetDirectory = FileDirectoryAreas.LocalReportsSubDirAppended;
                m_package.Add(reportGroup);
            }

            bool crac = false;
            CracFailureAnalysisComm cracComm = (CracFailureAnalysisComm)((IContainerComm)m_app.CurrentContext.CurrentPackage)["CRAC Parameter Variation"];
            if ((cracComm != null) && (cracComm.UseCracFailureAnalysis))
            { crac = true; }

            if (crac == false)
            {
                DirectoryInfo resultsDir;
                // Non-CRAC mode unpacks the single result.zip into a "files" subfolder, and only
                // that subfolder is registered.
                using (System.IO.Compression.ZipArchive zip = Welvoro.Comm.Utils.PackageZip.OpenRead((m_tempDirPath + "result.zip").Trim()))
                {
                    string tempDir = m_tempDirPath + "files";
                    Directory.CreateDirectory(tempDir);
                    // extract all
                    Welvoro.Comm.Utils.PackageZip.ExtractAll(zip, tempDir);
                }


                resultsDir = new DirectoryInfo(m_tempDirPath + "\\files");
                Success = extractReportRecursivelyFromFile(resultsDir, reportGroup);
                Success = true;
            }
            else
            {
                // With nothing downloaded, the method returns before the Report group gains any
                // files, but the group created above stays in the package.
                if (m_filesToExtract == null || m_filesToExtract.Count <= 0)
                    return false;

                for (int n = 0; n < m_filesToExtract.Count; n++)
                {
                    string filename = m_tempDirPath + m_filesToExtract.GetByIndex(n)?.ToString();
                    bool ignoreCase = true;
                    if (String.Compare(System.IO.Path.GetExtension(filename), ".zip", ignoreCase) == 0)
                    {
                        using (System.IO.Compression.ZipArchive zip = Welvoro.Comm.Utils.PackageZip.OpenRead(filename.Trim()))
                        {
                            // Legacy numbered zips all unpack into one "files" folder. Per-run
                            // zips each unpack into a folder named after the zip.
                            string tempDir = m_platformRuns == null
                                ? m_tempDirPath + "files"
                                : m_tempDirPath + System.IO.Path.GetFileNameWithoutExtension(filename);
                            Directory.CreateDirectory(tempDir);
                            Welvoro.Comm.Utils.PackageZip.ExtractAll(zip, tempDir);
                        }
                        // In per-run mode the zip is deleted, so only its unpacked folder is
                        // registered in the report.
                        if (m_platformRuns != null)
                            File.Delete(filename);
                    }
                }

                if (m_platformRuns != null)
                {
                    // Writes the generated runs page, as UTF-8 without a byte order mark, under
                    // the main report name so ShowReport finds it.
                    File.WriteAllText(m_tempDirPath + MainReportFileName, RunsPage.Write(m_package.Name, m_platformRuns),
                        new UTF8Encoding(false));
                    m_platformRuns = null;
                }

                // CRAC mode registers the whole temp folder, including the main HTML and any
                // legacy zips left in it.
                DirectoryInfo resultsDir = new DirectoryInfo(m_tempDirPath);
                resultsDir.GetFileSystemInfos();
                Success = extractReportRecursivelyFromFile(resultsDir, reportGroup);
                m_filesToExtract.Clear();
                Success = true;
            }

            if (Success)
            {
                Downloaded = true;
                // Mirrors Downloaded into the saved record using the same get-or-create pattern as
                // the submit handler.
                BoolComm downloaded = (BoolComm)m_package.Remote.GetChildByName("Downloaded From RSF");
                if (downloaded == null)
                {
                    downloaded = new BoolComm();
                    m_package.Remote.Add(downloaded);
                }
                downloaded.Name = "Downloaded From RSF";
                downloaded.Value = Downloaded;
                
                m_package.IsModified = true;

                List<string> cracIdList = new List<string>();
                List<double> cracHeatLoad = new List<double>();
                List<double> cracInletTemp = new List<double>();
                List<double> cracOutletTemp = new List<double>();
                List<double> cracFlowRate = new List<double>();
                List<double> cracStaticPressure = new List<double>();

                double convertedheatload = 0;
                double convertedSupplyTemp = 0;
                double convertedReturnTemp = 0;
                string heatLoadUnits = "";
                string supplyTempUnits = "";
                string flowRateUnits = "";
                string staticPressureUnits = "";

                string localPath = "";
            string localsessionpath = "";
            // The same session folder layout that the energy submit uses, ending in
            // Report\CFD_Data.
            localsessionpath = System.IO.Path.Combine(m_context.CurrentApplication.GetWorkingDirectory(m_context), "Sessions", Process.GetCurrentProcess().Id.ToString() + "_session");
            string localcspName = "";
            localcspName = m_package.Name;
                localPath = System.IO.Path.Combine(localsessionpath, localcspName) + "\\" + "Report" + "\\" + "CFD_Data";
                string filePath = System.IO.Path.Combine(localPath, "cracConvData.csv");
                string prefUnitsPath = System.IO.Path.Combine(localPath, "userPrefUnits.csv");

                // Any exception here, such as a missing CSV, a short row or no CracContainer,
                // skips the CRAC update silently; the report is still shown and saved.
                try
                {
                    StreamReader sr = new StreamReader(File.OpenRead(filePath));
                    StreamReader prefUnits = new StreamReader(File.OpenRead(prefUnitsPath));
                    List<string> unitLabels = new List<string>();

                    // Takes the second column of every row in userPrefUnits.csv. After the header
                    // row is dropped, the order is heat load, supply temperature, flow rate and
                    // static pressure.
                    while (!prefUnits.EndOfStream)
                    {
                        var readLine = prefUnits.ReadLine();
                        var values = readLine.Split(',');
                        unitLabels.Add(values[1]);
                    }
                    unitLabels = unitLabels.Skip(1).ToList();
                    heatLoadUnits = unitLabels[0];
                    supplyTempUnits = unitLabels[1];
                    flowRateUnits = unitLabels[2];
                    // Quote marks are stripped only from the pressure unit.
                    staticPressureUnits =unitLabels[3].Replace("\"","");

                    // Row columns are id, heat load, inlet, outlet, flow rate and static pressure.
                    // The header row is parsed too and removed afterwards by Skip(1) on every
                    // list.
                    while (!sr.EndOfStream)
                    {
                        var readCrac = sr.ReadLine();
                        var valuesCrac = readCrac.Split(',');
                        cracIdList.Add(valuesCrac[0]);
                        cracHeatLoad.Add(StringUtilities.ParseStringToDouble(valuesCrac[1]));
                        cracInletTemp.Add(StringUtilities.ParseStringToDouble(valuesCrac[2]));
                        cracOutletTemp.Add(StringUtilities.ParseStringToDouble(valuesCrac[3]));
                        cracFlowRate.Add(StringUtilities.ParseStringToDouble(valuesCrac[4]));
                        cracStaticPressure.Add(StringUtilities.ParseStringToDouble(valuesCrac[5]));
                    }
                    cracIdList = cracIdList.Skip(1).ToList();
                    cracHeatLoad = cracHeatLoad.Skip(1).ToList();
                    cracInletTemp = cracInletTemp.Skip(1).ToList();
                    cracOutletTemp = cracOutletTemp.Skip(1).ToList();
                    cracFlowRate = cracFlowRate.Skip(1).ToList();
                    cracStaticPressure = cracStaticPressure.Skip(1).ToList();


                    Dictionary<string, Object> tempPara = new Dictionary<string, Object>();
                    tempPara.Add("CracIDList", cracIdList);
                    tempPara.Add("HeatLoadList", cracHeatLoad);
                    tempPara.Add("InletTempList", cracInletTemp);
                    tempPara.Add("OutletTempList", cracOutletTemp);
                    tempPara.Add("FlowRateList", cracFlowRate);
                    tempPara.Add("DeltaPList",cracStaticPressure);
                    
                    

                    
                CoolSimApplication app = (CoolSimApplication)m_context.CurrentApplication;
                // Only the first CracContainer found in the document is updated.
                CracContainer _container = (CracContainer)((CoolSimDoc)app.CurrentContext.CurrentRootDocument).GetCommChildrenByType("CracContainer", true)[0];

                if (_container.Count != 0)
                {
                    // Units are matched to CSV rows by name. IndexOf returns the first match, so
                    // duplicate IDs in the CSV all take the first row's values.
                    foreach (Crac cracUnit in _container)
                    {
                        if (tempPara.ContainsKey("CracIDList"))
                        {
                            List<string> idList = tempPara["CracIDList"] as List<string>;
                            foreach (string value in idList)
                            {
                                if (cracUnit.Name == value.ToString())
                                {
                                    int index = idList.IndexOf(value);

                                    // A zero in any column writes placeholder values instead: 1
                                    // converted from kW to W, from cfm to m3/s, from F to K for
                                    // both temperatures, and from Pa to in H2O.
                                    if (cracHeatLoad[index] == 0 || cracInletTemp[index] == 0 || cracOutletTemp[index] == 0 || cracFlowRate[index] == 0 || cracStaticPressure[index] == 0)
                                    {
                                        convertedheatload = UnitsManager.Instance.ConvertDouble(1, "Power", "kW", "W");
                                        cracUnit.AHUCoolingCapacity.Value = Convert.ToDouble(convertedheatload);

                                        var convertedflowrate = UnitsManager.Instance.ConvertDouble(1, "VolumeFlowRate", "cfm", "m3/s");
                                        cracUnit.AHUFlowRate.Value = Convert.ToDouble(convertedflowrate);

                                        convertedSupplyTemp = UnitsManager.Instance.ConvertDouble(1, "Temperature", "F", "K");
                                        cracUnit.AHUSupplyTemperature.Value = Convert.ToDouble(convertedSupplyTemp);

                                        convertedReturnTemp = UnitsManager.Instance.ConvertDouble(1, "Temperature", "F", "K");
                                        cracUnit.AHUReturnTemperature.Value = Convert.ToDouble(convertedReturnTemp);

                                        double convertpressure = UnitsManager.Instance.ConvertDouble(1, "Pressure", "Pa", "in H2O");
                                        cracUnit.AHUStaticPressure.Value = Convert.ToDouble(convertpressure);

                                    }
                                    else
                                    {
                                        // Each value is converted from its CSV unit to the user's
                                        // preferred unit. The outlet column feeds the supply
                                        // temperature, the inlet column feeds the return
                                        // temperature, and both use the supply temperature unit.
                                        var Units = app.GetPreferredUnitsForQuantity("Power", m_context);
                                        cracUnit.AHUCoolingCapacity.Value = GetDisplayStringForUnits(Convert.ToDouble(cracHeatLoad[index]), "Power", heatLoadUnits, Units);

                                        var Units1 = app.GetPreferredUnitsForQuantity("VolumeFlowRate", m_context);
                                        cracUnit.AHUFlowRate.Value = GetDisplayStringForUnits(Convert.ToDouble(cracFlowRate[index]), "VolumeFlowRate", flowRateUnits, Units1);

                                        var Units2 = app.GetPreferredUnitsForQuantity("Temperature", m_context);
                                        cracUnit.AHUSupplyTemperature.Value = GetDisplayStringForUnits(Convert.ToDouble(cracOutletTemp[index]), "Temperature", supplyTempUnits, Units2);

                                        var Units3 = app.GetPreferredUnitsForQuantity("Temperature", m_context);
                                        cracUnit.AHUReturnTemperature.Value = GetDisplayStringForUnits(Convert.ToDouble(cracInletTemp[index]), "Temperature", supplyTempUnits, Units3);

                                        var Units4 = app.GetPreferredUnitsForQuantity("Pressure", m_context);
                                        cracUnit.AHUStaticPressure.Value = GetDisplayStringForUnits(cracStaticPressure[index], "Pressure", staticPressureUnits, Units4);

                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch(Exception) { }
                // Shown after the Report group and main file have been registered above.
                this.ShowReport();

                // Saves through CmdSaveAs, as the submit path does, so the report files and the
                // Downloaded record are stored in the project.
                Dictionary<string, Object> testParameters = new Dictionary<string, Object>();
                CommandEventArgs testArgs = new CommandEventArgs("Save", "target", m_context, testParameters);
                ActionRunCommand runCmd = new ActionRunCommand();
                runCmd.TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdSaveAs";
                runCmd.CommandKey = "PostActivate";
                runCmd.Run(this, testArgs);
            }

            // Deletion failures are ignored, and m_tempDirPath keeps the old path.
            try
            {
                Directory.Delete(m_tempDirPath,true);
            }
            catch (Exception)
            {	        
    	        
    	    }
            return Success;
        }
        /// <summary>
        /// Walks d and mirrors it into reportGroup: each folder becomes a FileGroupingComm that is
        /// walked in turn, and each file becomes an owning FileComm pointed at the file on disk. It
        /// always returns true.
        /// </summary>
        private bool extractReportRecursivelyFromFile(DirectoryInfo d, FileGroupingComm reportGroup)
        {
            foreach (FileSystemInfo fileSysInfo in d.GetFileSystemInfos())
            {
                if ((fileSysInfo.Attributes & FileAttributes.Directory) == FileAttributes.Directory)
                {
                    //The file is a directory. Make File grouping object
                    FileGroupingComm filegrouping = new FileGroupingComm();
                    filegrouping.Name = fileSysInfo.Name;
                    filegrouping.TargetDirectory = FileDirectoryAreas.LocalReportsSubDirAppended;
                    reportGroup.GetDirectory(m_context);
                    filegrouping.CurrentContext = m_context;
                    reportGroup.Add(filegrouping);
                    filegrouping.GetDirectory(m_context);
                    DirectoryInfo subDir = new DirectoryInfo(fileSysInfo.FullName);
                    extractReportRecursivelyFromFile(subDir, filegrouping);
                }
                else if (File.Exists(fileSysInfo.FullName))
                {
                    //The file is a File
                    FileComm file = new FileComm();
                    file.Name = fileSysInfo.Name;
                    // Marks the package as owner of the copied file.
                    file.IsOwner = true;
                    reportGroup.Add(file);
                    file.SetFile(fileSysInfo.FullName, m_context);
                }
            }
            return true;
        }
    }
}
