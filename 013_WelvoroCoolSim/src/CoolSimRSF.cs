/*
 * Wraps the remote simulation service behind one class whose settings and credentials come from
 * application preferences at construction. One group of calls opens a session with Login, makes a
 * single FluentRsfInterface call and calls Disconnect. Login turns three sentinel session strings
 * into RSFLoginException. Most methods of the second group first try a PlatformDesktop call and
 * use its result when it is not null, falling back to CoolSimRSFInterface. Other methods go
 * straight to CoolSimRSFInterface, several of them with a portal URL built from c_l14url and a
 * query string of user, project and options. The post and energy upload methods catch any
 * exception and return -999.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime;
using System.Security.Principal;
using System.Threading.Tasks;
using Welvoro.CoolSimRSFLib;
using Welvoro.RSFLib;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using System.Collections.Specialized;
using Welvoro.CoolSim.Extensions;

namespace Welvoro.CoolSim
{
    public class CoolSimRSF
    {
        /// <summary>
        /// Kept so Login can reach the current application after construction.
        /// </summary>
        private ICommContext m_context;
        protected string m_user;
        protected string m_pass;
        protected string m_url;
        protected string m_queuePrefixed;
        protected string m_RSFapplication;
        protected string m_fluentJournalFileName;
        protected string m_fluentJournalFileDir;
        protected int m_cpus;
        protected string m_stackSize;
        protected string m_fluentDim;
        protected string m_rsfSwitch;
        protected string m_rsfScriptFile;

        /// <summary>
        /// Serves the Login, Disconnect and session-based calls. m_coolsimRsf serves the per-user
        /// fallback calls, which take the user name instead of a session.
        /// </summary>
        protected IRsfInterface m_rsf;
        /// <summary>
        /// Null until Login stores whatever the service returned, including a sentinel error
        /// string.
        /// </summary>
        protected string m_sessionID;
        /// <summary>
        /// Set only by Login. Disconnect leaves it unchanged, so Connected stays true after a
        /// successful session ends.
        /// </summary>
        protected bool m_connected;
        protected ICoolSimRSFInterface m_coolsimRsf;

        /// <summary>
        /// Loaded from the "Parallel Request" preference and exposed through ParallelRequest.
        /// </summary>
        protected int m_parallelRequest;

        public string Username
        {
            get { return m_user; }
            set { m_user = value; }
        }

        public string Password
        {
            get { return m_pass; }
            set { m_pass = value; }
        }

        public string URL
        {
            get { return m_url; }
            set { m_url = value; }
        }

        public string QueuePrefixed
        {
            get { return m_queuePrefixed; }
            set { m_queuePrefixed = value; }
        }

        public string RSFapplication
        {
            get { return m_RSFapplication; }
            set { m_RSFapplication = value; }
        }

        public string FluentJournalFileName
        {
            get { return m_fluentJournalFileName; }
            set { m_fluentJournalFileName = value; }
        }

        public string FluentJournalFileDir
        {
            get { return m_fluentJournalFileDir; }
            set { m_fluentJournalFileDir = value; }
        }

        public string StackSize
        {
            get { return m_stackSize; }
            set { m_stackSize = value; }
        }

        public string FluentDim
        {
            get { return m_fluentDim; }
            set { m_fluentDim = value; }
        }

        /// <summary>
        /// Exposes the session string that Login stores.
        /// </summary>
        public string SesionID
        {
            get { return m_sessionID; }
            set { m_sessionID = value; }
        }

        public int CPUs
        {
            get { return m_cpus; }
            set { m_cpus = value; }
        }

        public bool Connected { get { return m_connected; } }

        public int ParallelRequest
        {
            get { return m_parallelRequest; }
            set { m_parallelRequest = value; }
        }

        // The portal's pages follow COOLSIM_PLATFORM_URL when it is set, like the platform calls.
        public static readonly string c_l14url = Environment.GetEnvironmentVariable("COOLSIM_PLATFORM_URL") ?? "https://sim-portal.example";

        /// <summary>
        /// Login throws with one of the three error statuses. Unknown is used only by the
        /// parameterless exception constructor.
        /// </summary>
        public enum RSFStatus
        {
            OK,
            Unknown,
            ConnectionError,
            LoginError,
            CheckSessionError
        }
        [Serializable]
        public class RSFLoginException : Exception
        {
            protected RSFStatus mStatus;
            public RSFStatus Status { get { return mStatus; } }

            public RSFLoginException() : base()
            {
                mStatus = RSFStatus.Unknown;
            }

            /// <summary>
            /// The status name becomes the exception message, so a failed login reads, for example,
            /// "LoginError".
            /// </summary>
            public RSFLoginException(RSFStatus status) : base(status.ToString())
            {
                mStatus = status;
            }

            public RSFLoginException(RSFStatus status, Exception inner) : base(status.ToString(), inner)
            {
                mStatus = status;
            }

            protected RSFLoginException(
              System.Runtime.Serialization.SerializationInfo info,
              System.Runtime.Serialization.StreamingContext context)
            { }
        }

        /// <summary>
        /// Casts the current application to CoolSimApplication, so any other application type
        /// throws here. Preferences are read once, so later preference changes need a new instance.
        /// </summary>
        public CoolSimRSF(ICommContext context)
        {
            m_context = context;
            IPreferencesComm prefs = (IPreferencesComm)((CoolSimApplication)context.CurrentApplication)["Preferences"];
            // The two "CSF Key" authentication preferences become the user name and password that
            // every call sends.
            m_user = prefs.GetPreferenceAsString("Authentication", "CSF Key 1", context);
            m_pass = prefs.GetPreferenceAsString("Authentication", "CSF Key 2", context);
            m_url = prefs.GetPreferenceAsString("RSF", "RSF URL", context);
            m_queuePrefixed = prefs.GetPreferenceAsString("RSF", "Queue Prefix", context);
            m_RSFapplication = prefs.GetPreferenceAsString("RSF", "RSF Application", context);
            m_fluentJournalFileName = prefs.GetPreferenceAsString("RSF", "Fluent Journal File Name", context);
            m_fluentJournalFileDir = prefs.GetPreferenceAsString("RSF", "Fluent Journal File Directory", context);
            m_cpus = prefs.GetPreferenceAsInt("RSF", "CPUs", context);
            m_stackSize = prefs.GetPreferenceAsString("RSF", "Stack Size", context);
            m_fluentDim = prefs.GetPreferenceAsString("RSF", "Fluent Dim", context);

            // CoolSim RSF options
            m_rsfSwitch = prefs.GetPreferenceAsString("CoolSim RSF", "CoolSim RSF Options", m_context);
            m_rsfScriptFile = prefs.GetPreferenceAsString("CoolSim RSF", "Script File Path", m_context);

            m_rsf = new FluentRsfInterface();
            m_coolsimRsf = new CoolSimRSFInterface();
            m_sessionID = null;
            m_connected = false;

            // Parallel request preference
            m_parallelRequest = prefs.GetPreferenceAsInt("RSF", "Parallel Request", context);
        }

        /// <summary>
        /// Each call opens and closes its own session. If Login throws, the exception reaches the
        /// caller, Disconnect is not called and the 0.0 default is not returned.
        /// </summary>
        public double GetAccountBalance()
        {
            double balance = 0.0;
            // Login
            Login();
            if (m_connected) balance = m_rsf.GetAccountBalance(m_sessionID);
            Disconnect();
            return balance;
        }	

        /// <summary>
        /// An empty list is returned only when Login returns without connecting, which this Login
        /// never does. Login errors reach the caller as exceptions.
        /// </summary>
        public ArrayList GetProjectList(bool showAll)
        {
            ArrayList projlist = new ArrayList();
            // Login
            Login();
            if (m_connected) projlist = m_rsf.GetProjectList(m_sessionID, showAll);
            Disconnect();
            return projlist;
        }

        public bool RetrieveFiles(string workingDir, string projectName, SortedList filesToDownload, string jobID)
        {
            bool success = false;
            // Login
            Login();
            if (m_connected) success = m_rsf.RetrieveFiles(m_sessionID, workingDir, projectName, filesToDownload, jobID);
            Disconnect();
            return success;
        }

        public bool DeleteProject(string projectName)
        {
            bool success = false;
            // Login
            Login();
            if (m_connected) success = m_rsf.DeleteProject(m_sessionID, projectName);
            Disconnect();
            return success;
        }

        /// <summary>
        /// Passes the job and directory together with the queue prefix, journal, application, stack
        /// size, CPU and dimension settings read from preferences. The result stays -1 only if no
        /// connected session was made.
        /// </summary>
        public int StartSimulation(string jobName, string workingDirectory, SortedList files)
        {
            int jobProg = -1;
            // Login
            Login();
            if (m_connected)
            {
                jobProg =  m_rsf.StartSimulation(m_sessionID, jobName, m_queuePrefixed, m_fluentJournalFileName, 
                                             m_RSFapplication, workingDirectory, files, m_stackSize, m_cpus, 
                                             m_fluentDim, m_fluentJournalFileDir);
            }
            Disconnect();
            return jobProg;
        }

        /// <summary>
        /// Compares the returned session string exactly against three sentinels and throws the
        /// matching status. Any other value, including null, is kept as the session id and marks
        /// the object connected.
        /// </summary>
        public void Login()
        {
		    CoolSimApplication application = (CoolSimApplication)m_context.CurrentApplication;
			
			// Login
            m_sessionID = m_rsf.Login(m_user, m_pass, m_url);
            if (m_sessionID == "connectionerror")
            {
                m_connected = false;
                throw new RSFLoginException(RSFStatus.ConnectionError);
            }
            else if (m_sessionID == "loginerror")
            {	
				m_connected = false;
                throw new RSFLoginException(RSFStatus.LoginError);
            }
            else if (m_sessionID == "checksessionerror")
            {	
				m_connected = false;
                throw new RSFLoginException(RSFStatus.CheckSessionError);
            }
            m_connected = true;
        }
	
        /// <summary>
        /// Ends the session only when Login succeeded.
        /// </summary>
        public void Disconnect()
        {
            if (m_connected) m_rsf.Disconnect(m_sessionID);
        }

        //
        // CoolSim RSF 
        //

        public int Authentication()
        {
            int? r = PlatformDesktop.Authentication(m_user, m_pass);
            if (r.HasValue)
                return r.Value;
            return m_coolsimRsf.Authentication(m_user, m_pass);
        }

        public int CreateProject(string ProjectName, string ProjectId)
        {
            int? r = PlatformDesktop.CreateProject(m_user, m_pass, ProjectName, ProjectId);
            if (r.HasValue)
                return r.Value;
            return m_coolsimRsf.CreateProject(m_user, ProjectName, ProjectId);
        }

        public int CreatePostProject(string ProjectName, string ProjectId)
        {
            // The platform call takes no project name, while the fallback also passes ProjectName.
            int? r = PlatformDesktop.CreatePostProject(m_user, m_pass, ProjectId);
            if (r.HasValue)
                return r.Value;
            return m_coolsimRsf.CreatePostProject(m_user, ProjectName, ProjectId);
        }

        public int CreateEnergyProject(string ProjectName, string ProjectId)
        {
            // Goes straight to the CoolSim interface, with no platform attempt first.
            return m_coolsimRsf.CreateEnergyProject(m_user, ProjectName, ProjectId);
        }

        /// <summary>
        /// The platform path does not receive the content types, and the fallback does. In the
        /// fallback, spaces are stripped from the stored option string before it enters the query.
        /// For example, "-a -b" becomes "-a-b", and because the field is overwritten, the stripped
        /// form persists.
        /// </summary>
        public int StartSimulation(string ProjectId, string[] filePath, string[] fileType, string[] fileContentType)
        {
            int? r = PlatformDesktop.StartSimulation(m_user, m_pass, ProjectId, filePath, fileType);
            if (r.HasValue)
                return r.Value;
            m_rsfSwitch = m_rsfSwitch.Replace(" ", string.Empty);
            NameValueCollection rsfSwitches = new NameValueCollection();
            // The upload always carries this one name/value pair.
            rsfSwitches.Add("name", "value");
            string queueUrl = c_l14url + "/view/upload_CS_4_5_Above.php?UserName=" + m_user + "&" + "ProjectId=" + ProjectId + "&" + "RSFSwitch=" + m_rsfSwitch + "&" + "ScriptFileName=" + m_rsfScriptFile;

            return m_coolsimRsf.UploadFiles(queueUrl, filePath, fileType, fileContentType, rsfSwitches);
        }

        public int StartSimulationForPost(string ProjectId, string[] filePath, string[] fileType, string[] fileContentType)
        {
            // The space stripping runs before the try block, so only URL building and the upload
            // itself are converted into -999.
            m_rsfSwitch = m_rsfSwitch.Replace(" ", string.Empty);

            NameValueCollection rsfSwitches = new NameValueCollection();
            rsfSwitches.Add("name", "value");

            try
            {
                string csUrl = c_l14url + "/view/upload_Post.php?UserName=" + m_user + "&" + "ProjectId=" + ProjectId + "&" + "RSFSwitch=" + m_rsfSwitch + "&" + "ScriptFileName=" + m_rsfScriptFile;
                return m_coolsimRsf.UploadFiles(csUrl, filePath, fileType, fileContentType, rsfSwitches);
            }
            catch (Exception)
            {
                return -999;
            }
        }

        public int StartSimulationForEnergy(string ProjectId, string[] filePath, string[] fileType, string[] fileContentType)
        {
            // Follows the same steps as the post upload, but uses the energy upload page.
            m_rsfSwitch = m_rsfSwitch.Replace(" ", string.Empty);

            NameValueCollection rsfSwitches = new NameValueCollection();
            rsfSwitches.Add("name", "value");

            try
            {
                string csUrl = c_l14url + "/view/upload_EP.php?UserName=" + m_user + "&" + "ProjectId=" + ProjectId + "&" + "RSFSwitch=" + m_rsfSwitch + "&" + "ScriptFileName=" + m_rsfScriptFile;
                return m_coolsimRsf.UploadFiles(csUrl, filePath, fileType, fileContentType, rsfSwitches);
            }
            catch (Exception)
            {
                return -999;
            }
        }

        public bool DownloadFiles(string WorkingDir, string ProjectId, SortedList FilesToDownload)
        {
            // The platform download passes null as the output path and does not use WorkingDir or
            // FilesToDownload, which only the fallback receives.
            bool? r = PlatformDesktop.DownloadResults(m_user, m_pass, ProjectId, null);
            if (r.HasValue)
                return r.Value;
            return m_coolsimRsf.DownloadFiles(m_user, WorkingDir, ProjectId, FilesToDownload);
        }

        public int GetJobStatus(string ProjectId, string StatusFileName)
        {
            int? r = PlatformDesktop.GetJobStatus(m_user, m_pass, ProjectId, StatusFileName);
            if (r.HasValue)
                return r.Value;
            return m_coolsimRsf.GetJobStatus(m_user, ProjectId, StatusFileName);
        }

        public bool DownloadZipFile(string OuputFilepath, string ProjectId, string FileToDownload)
        {
            // Unlike DownloadFiles, the platform call gets the output path and the file name.
            bool? r = PlatformDesktop.DownloadResults(m_user, m_pass, ProjectId, OuputFilepath, FileToDownload);
            if (r.HasValue)
                return r.Value;
            string csUrl = c_l14url + "/view/download.php?UserName=" + m_user + "&" + "ProjectId=" + ProjectId + "&" + "FileToDownload=" + FileToDownload;
            return m_coolsimRsf.DownloadZipFile(csUrl, OuputFilepath);
        }

        public string DownloadLinkFile(string ProjectId)
        {
            // A string result is treated as absent only when it is null, so an empty string from
            // the platform is returned as is.
            string r = PlatformDesktop.DownloadLinkFile(m_user, m_pass, ProjectId);
            if (r != null)
                return r;
            string csUrl = c_l14url + "/view/download_report_link.php?UserName=" + m_user + "&" + "ProjectId=" + ProjectId;
            return m_coolsimRsf.DownloadLinkFile(csUrl);
        }

        public bool DownloadZipFilePost(string OuputFilePath, string ProjectId, string FileToDownload){
            // The post download goes straight to its own portal page, with no platform attempt.
            string csUrl = c_l14url + "/view/download_Post.php?UserName=" + m_user + "&" + "ProjectId=" + ProjectId + "&" + "FileToDownload=" + FileToDownload;
            return m_coolsimRsf.DownloadZipFile(csUrl, OuputFilePath);
        }

        public int GetJobStatusPost(string ProjectId, string StatusFileName)
        {
            // The post and energy status and download methods below call the CoolSim interface
            // directly, with the user name only.
            return m_coolsimRsf.GetJobStatusPost(m_user, ProjectId, StatusFileName);
        }

        public bool DownloadFilesPost(string WorkingDir, string ProjectId, SortedList FilesToDownload)
        {
            return m_coolsimRsf.DownloadFilesPost(m_user, WorkingDir, ProjectId, FilesToDownload);
        }

        public bool DownloadZipFileEnergy(string OuputFilePath, string ProjectId, string FileToDownload)
        {
            // Builds the same download URL as DownloadZipFile's fallback. Energy results are
            // fetched from the same page with no platform attempt.
            string csUrl = c_l14url + "/view/download.php?UserName=" + m_user + "&" + "ProjectId=" + ProjectId + "&" + "FileToDownload=" + FileToDownload;
            return m_coolsimRsf.DownloadZipFile(csUrl, OuputFilePath);
        }

        public int GetJobStatusEnergy(string ProjectId, string StatusFileName)
        {
            return m_coolsimRsf.GetJobStatusEnergy(m_user, ProjectId, StatusFileName);
        }

        public bool DownloadFilesEnergy(string WorkingDir, string ProjectId, SortedList FilesToDownload)
        {
            return m_coolsimRsf.DownloadFileEnergy(m_user, WorkingDir, ProjectId, FilesToDownload);
        }

        public string GetUserRunningJobDetails()
        {
            // When the platform returns null, the result comes from BindRunningJobGrid instead.
            string r = PlatformDesktop.GetUserRunningJobDetails(m_user, m_pass);
            if (r != null)
                return r;
            return m_coolsimRsf.BindRunningJobGrid(m_user);
        }

        public string IsUserSubscriber()
        {
            // This and the two methods after it return strings and use the same null check before
            // falling back.
            string r = PlatformDesktop.IsUserSubscriber(m_user, m_pass);
            if (r != null)
                return r;
            return m_coolsimRsf.IsUserSubscriber(m_user);
        }

        public string UserAllowJobStatus()
        {
            string r = PlatformDesktop.UserAllowJobStatus(m_user, m_pass);
            if (r != null)
                return r;
            return m_coolsimRsf.UserAllowJobStatus(m_user);
        }

        public string KillProjectCSClient(string ProjectId)
        {
            // Stopping a project follows the same pattern: the platform result is used unless it
            // is null.
            string r = PlatformDesktop.KillProjectCSClient(m_user, m_pass, ProjectId);
            if (r != null)
                return r;
            return m_coolsimRsf.KillProjectCSClient(m_user, ProjectId);
        }
    }
}
