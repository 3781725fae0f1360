/*
 * Checks whether the CoolSim Simulation Facility can take a job, and drives the upload dialog that
 * shows the answer. A check first runs up to four pre-run warnings as OK/Cancel prompts, then
 * opens the dialog with a fresh JobData stored in the context, and queues the network work on the
 * thread pool. The worker signs in, reads the subscription and slot list, and posts either a
 * status or a login exception back to the UI thread, where the handlers rewrite JobData and
 * repaint the dialog. Connection errors and full slots arm a timer that queues another check, and
 * closing the dialog stops that timer and re-enables the sender buttons.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.DataComms;
using Welvoro.CoolSim.ExecutionContainers;
using Welvoro.CoolSim.Forms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using System;
using System.Collections.Generic;
using System.Threading;
using System.Timers;
using System.Windows.Threading;

namespace Welvoro.CoolSim.Extensions
{
    /// <summary>
    /// One instance holds at most one upload dialog at a time, and m_jobData is replaced each time
    /// a new dialog is opened.
    /// </summary>
    public class JobUploadingManager
    {
        private ICommContext m_context;
        /// <summary>
        /// The same object is placed in the context as "JobData" and rewritten by populateJobData,
        /// which the shown code calls only on the UI thread.
        /// </summary>
        private JobData m_jobData;
        private Forms.JobUpload m_jobUploadDialog;
        /// <summary>
        /// Read once at construction, so the "Senders" item must already be in the context; the
        /// cast throws if it holds another type.
        /// </summary>
        private List<ButtonViewSpec> m_senderButtons;
        /// <summary>
        /// Recreated by each sign-in in collectRSFData and then used by collectRSFStatus within the
        /// same worker call.
        /// </summary>
        private CoolSimRSF m_rsf;
        /// <summary>
        /// Drives automatic rechecks. Timer_Elapsed stops it before queuing a check, so each Start
        /// yields one check, and retryIn sets the interval before every Start.
        /// </summary>
        private System.Timers.Timer m_timer;

        public JobUploadingManager(ICommContext context)
        {
            m_context = context;

            m_senderButtons = (List<ButtonViewSpec>)m_context.GetDataItem("Senders");
            // Both are taken from the constructing thread so that worker results can be posted
            // back to it, which means the manager must be built on the UI thread.
            m_dispatcher = Dispatcher.CurrentDispatcher;
            m_uiContext = SynchronizationContext.Current;
            m_timer = new System.Timers.Timer();
            // 60000 ms is only a starting value, because retryIn overwrites the interval before it
            // starts the timer.
            m_timer.Interval = 60000;
            // This is the only subscription to Elapsed; disconnect is the matching removal.
            connect();
        }

        public void CheckAvailableSlotStatus()
        {
            // A dialog whose View is null counts as closed and a new one is built; a dialog that
            // is still open is only focused and then rechecked.
            if (m_jobUploadDialog == null || m_jobUploadDialog.View == null)
            {
                // The && chain stops at the first Cancel, so later warnings are neither computed
                // nor shown; a null warning passes without a prompt.
                if (confirmed(hiddenObjectsWarning())
                    && confirmed(variationWarning())
                    && confirmed(solidFloorTilesWarning())
                    && confirmed(cutoutsOutsideWarning()))
                {
                    m_jobData = new JobData();
                    // Gives the new dialog a "connecting" message until the worker's answer
                    // arrives; this call needs m_jobData assigned first.
                    populateJobData(RSFStatus.Unknown, "Connecting to CoolSim Simulation Facility.");
                    m_context.AddDataItem("JobData", m_jobData);
                    m_jobUploadDialog = new Forms.JobUpload(m_context);
                    m_jobUploadDialog.View.OnViewClosed += new ViewClosedHandler(View_Closed);
                    m_jobUploadDialog.Model.OnSolveJob += SolveJob;
                    m_jobUploadDialog.Load();
                }
                else
                {
                    return;
                }
            }
            else
            {
                m_jobUploadDialog.View.Focus();
            }

            // Runs for both a new and a refocused dialog, and its result arrives later through
            // post.
            slotsStatusInternal();
        }

        /// <summary>
        /// A null warning or an OK answer lets the run go on. On Cancel the run is abandoned, so
        /// every report button that has a control is enabled again before false is returned.
        /// </summary>
        private bool confirmed(string warning)
        {
            if (warning == null || DaylightMessageBox.Show(warning, "Run Simulation", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Exclamation) == System.Windows.Forms.DialogResult.OK) return true;
            foreach (ICommBase c in RunJobCommand.reportButtons)
            {
                var b = c as ButtonViewSpec;
                if (b != null && b.ControlProxy != null)
                {
                    b.ControlProxy.Enabled = true;
                }
            }
            return false;
        }

        private string hiddenObjectsWarning()
        {
            IGeometryComm geometricRoot = ((IGeometryDocument)m_context.CurrentApplication.Session.CurrentContext.CurrentRootDocument).GetGeometricRoot(m_context);
            List<string> hidden = new List<string>();
            int unhiddenAcCount = 0, hiddenAcCount = 0, unhiddenVelocityCount = 0;
            foreach (var child in geometricRoot.GetAllGeometryChildren(m_context))
            {
                if (!child.IsGeometryActive)
                {
                    continue;
                }
                var isBlock = child is IBlock;
                var isSupp = child is SupplementalCooler;
                var isCrac = child is Crac;
                var isSensor = child is Sensor;
                var isVelo = child is VelocityIO;
                var isDuct = child is NewDuct;
                var isRack = child is RackRow;
                var isTile = child is TileRow;
                var isBaffle = child is Baffle;
                var isGrill = child is Grill;
                var isCutout = child is Comms.Cutout;
                var isChiller = child is Chiller;
                var isPump = child is Pump;
                // Active geometry of any other kind is ignored entirely, even when it is hidden.
                if (!(isBlock || isSupp || isCrac || isSensor || isVelo || isDuct || isRack || isTile || isBaffle || isGrill || isCutout || isChiller || isPump))
                {
                    continue;
                }
                // unhiddenAcCount counts every active CRAC, visible or not, while hiddenAcCount
                // counts only the hidden ones; for example, 3 active CRACs with 1 hidden give 3
                // and 1. unhiddenVelocityCount counts only visible supplemental coolers and
                // velocity objects.
                if (isCrac)
                {
                    unhiddenAcCount++;
                }
                else if ((isSupp || isVelo) && child.IsGeometryVisible)
                {
                    unhiddenVelocityCount++;
                }
                if (!child.IsGeometryVisible)
                {
                    hidden.Add(string.IsNullOrWhiteSpace(child.Name) ? "an unnamed object" : child.Name);
                    if (isCrac)
                    {
                        hiddenAcCount++;
                    }
                }
            }
            return HiddenObjectRules.Warning(hidden, HiddenObjectRules.NoCooling(unhiddenAcCount, hiddenAcCount, unhiddenVelocityCount));
        }

        private string variationWarning()
        {
            CracFailureAnalysisComm p = ((CracFailureAnalysisComm)m_context.CurrentPackage["CRAC Parameter Variation"]);
            // With no CRAC Parameter Variation item, or with failure analysis turned off, there is
            // no warning and so no prompt.
            if (p == null || !p.UseCracFailureAnalysis) return null;
            CoolSimDoc d = (CoolSimDoc)m_context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            List<string> notSupplyTemperature = new List<string>(), allOff = new List<string>();
            foreach (Crac c in d.GetActiveChildrenUnderRoot<Crac>(m_context))
            {
                bool supplyTemperature = c.Method == CracCoolingMethod.SupplyTemperature;
                // A flagged CRAC goes into notSupplyTemperature when its method isn't
                // SupplyTemperature, and into allOff when both its fan and its coil are off; it
                // can go into both lists or into neither.
                if (RunWarningRules.BreaksVariation(supplyTemperature, c.FanOn.Value, c.CoilOn.Value))
                {
                    string s = string.IsNullOrWhiteSpace(c.Name) ? "an unnamed CRAC" : c.Name;
                    if (!supplyTemperature)
                    {
                        notSupplyTemperature.Add(s);
                    }
                    if (!c.FanOn.Value && !c.CoilOn.Value)
                    {
                        allOff.Add(s);
                    }
                }
            }
            return RunWarningRules.VariationWarning(((IntegerComm)p["NumberOfTrials"]).Value, notSupplyTemperature, allOff);
        }

        private string solidFloorTilesWarning()
        {
            CoolSimDoc d = (CoolSimDoc)m_context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            int tiles = 0;
            List<string> rows = new List<string>();
            foreach (TileRow r in d.GetActiveChildrenUnderRoot<TileRow>(m_context))
            {
                // Snapshot of the running total so a row is listed only if it added at least one
                // active tile; tiles keeps the total across all rows.
                int before = tiles;
                foreach (Tile tile in r.Tiles)
                {
                    if (tile.IsGeometryActive)
                    {
                        tiles++;
                    }
                }
                if (tiles > before)
                {
                    rows.Add(string.IsNullOrWhiteSpace(r.Name) ? "an unnamed tile row" : r.Name);
                }
            }
            // Example: row A with 2 active tiles and row B with none give tiles = 2 and rows =
            // [A]. Whether a warning results is decided by RunWarningRules from the raised-floor
            // flag, the count and the list.
            return RunWarningRules.SolidFloorTilesWarning(d.GetRoom().RaisedFloor, tiles, rows);
        }

        private string cutoutsOutsideWarning()
        {
            CoolSimDoc d = (CoolSimDoc)m_context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            CBTuple<DoubleTriple> b = d.GetRoom().GetRoomBounds(m_context);
            List<string> l = new List<string>();
            foreach (Comms.Cutout o in d.GetActiveChildrenUnderRoot<Comms.Cutout>(m_context))
            {
                // Cutouts whose geometry parent is a Rack are skipped, so only cutouts placed in
                // the room itself are checked against the walls.
                if (!o.IsGeometryActive || o.GetGeometryParent(m_context) as Rack != null)
                {
                    continue;
                }
                CBTuple<DoubleTriple> e = o.GetBounds(m_context);
                // Only the X and Z extents are compared with the room bounds, each as the cutout's
                // two values followed by the room's two; Y is never checked.
                if (PlacementRules.PastWalls(e.First.X, e.Second.X, b.First.X, b.Second.X) || PlacementRules.PastWalls(e.First.Z, e.Second.Z, b.First.Z, b.Second.Z))
                {
                    l.Add(string.IsNullOrWhiteSpace(o.Name) ? "an unnamed cable cutout" : o.Name);
                }
            }
            return RunWarningRules.CutoutsOutsideRoomWarning(l);
        }

        /// <summary>
        /// Runs on a thread-pool thread with the manager as obj. All network work happens here, and
        /// results reach the UI thread only through post. Only RSFLoginException is turned into a
        /// message.
        /// </summary>
        public static void slotsStatusProc(object obj)
        {
            JobUploadingManager manager = obj as JobUploadingManager;
            try
            {
                RSFStatus status = manager.collectRSFData();
                // The job name argument is always empty on this path.
                manager.post(new CheckJobUploadHandler(manager.HandleJobUpload), new object[] { status, string.Empty });
            }
            catch (CoolSimRSF.RSFLoginException e)
            {
                manager.post(new RSFCommandBase.RSFExceptionHandler(manager.HandleRSFException), new object[] { e });
            }
        }
        /// <summary>
        /// Matches HandleJobUpload, so that it can be posted with its arguments packed in an object
        /// array.
        /// </summary>
        protected delegate void CheckJobUploadHandler(RSFStatus status, string JobName);

        public void HandleRSFException(CoolSimRSF.RSFLoginException e)
        {
            string message = string.Empty;
            // A status without a case leaves the message empty.
            switch (e.Status)
            {
                case CoolSimRSF.RSFStatus.OK:
                    message = "Connected to the CoolSim Simulation Facility.";
                    break;
                case CoolSimRSF.RSFStatus.Unknown:
                    message = "Something went wrong at the CoolSim Simulation Facility.\nTry again in a few minutes. If it keeps happening, contact support@simdesk.example.";
                    break;
                case CoolSimRSF.RSFStatus.CheckSessionError:
                    message = "Your CoolSim Simulation Facility session couldn't be verified.\nCheck your user name and password under Edit > Options > Account, then try again.";
                    break;
                case CoolSimRSF.RSFStatus.ConnectionError:
                    message = "CoolSim couldn't connect to the CoolSim Simulation Facility.\nCheck your internet connection, then try again.";
                    break;
                case CoolSimRSF.RSFStatus.LoginError:
                    message = "Sign-in to the CoolSim Simulation Facility failed.\nCheck your user name and password under Edit > Options > Account, then try again.";
                    break;
                default:
                    break;
            }
            // With the dialog visible, the text goes into JobData with Failed status; otherwise a
            // separate OK-only message dialog centred on the application shows it.
            if (dialogShown())
            {
                populateJobData(RSFStatus.Failed, message);
                m_jobUploadDialog.Invalidate();
            }
            else
            {
                IStandardFormView form = GuiSpecManager.Instance.GetNewMessageDialog(message, "CoolSim", StandardFormType.NoIcon, StandardFormSizeType.Manual, StandardFormPositionType.ApplicationCentered, "");
                form.FormButtonType = StandardFormButtonType.OKOnly;
                ((ApplicationViewSpec)m_context.CurrentApplication.AppSpec).OpenDialog(form, m_context);
            }
        }

        /// <summary>
        /// Runs on the UI thread. Each handled status sets the dialog message, and only
        /// ConnectionError (10 s) and SlotsFull (60 s) schedule an automatic recheck.
        /// Aunthenticated and Failed have no case, so they change nothing but still repaint a
        /// visible dialog.
        /// </summary>
        public void HandleJobUpload(RSFStatus status, string jobId)
        {
            switch (status)
            {
                case RSFStatus.Unknown:
                    populateJobData(status, "The CoolSim Simulation Facility sent an answer CoolSim didn't recognize. Try again in a few minutes; if it keeps happening, contact support@simdesk.example.");
                    break;
                case RSFStatus.UsernamePasswordEmpty:
                    populateJobData(status, "Enter your user name and password under Edit > Options > Account, then select Run again.");
                    break;
                case RSFStatus.ConnectionError:
                    populateJobData(status, "Check your internet connection.");
                    // Arms only while the dialog is still visible; see retryIn.
                    retryIn(10000);
                    break;
                case RSFStatus.WrongUsernamePassword:
                    populateJobData(status, "Check your user name and password under Edit > Options > Account. If they look right, contact support@simdesk.example.");
                    break;
                case RSFStatus.SlotsFull:
                    populateJobData(RSFStatus.SlotsFull, "Every processor slot in your subscription is running a job. The run can be sent as soon as one finishes. To add slots, contact support@simdesk.example.");
                    retryIn(60000);
                    break;
                case RSFStatus.NoSubscription:
                    populateJobData(RSFStatus.NoSubscription, "Contact support@simdesk.example to renew it.");
                    break;
                case RSFStatus.Success:
                    populateJobData(status, "The CoolSim Simulation Facility has a free processor slot.");
                    break;
                case RSFStatus.CommunicationError:
                    populateJobData(status, "Check your internet connection, then close this window and select Run again. If it keeps happening, contact support@simdesk.example.");
                    break;
                case RSFStatus.Locked:
                    populateJobData(status, "Too many sign-in attempts.\nWait 15 minutes, then select Run again.");
                    break;
                default:
                    break;
            }
            // Repainting shows the rewritten JobData. A hidden or closed dialog is left alone.
            if (dialogShown())
            {
                m_jobUploadDialog.Invalidate();
            }
        }

        private bool dialogShown()
        {
            // Stricter than the null test in CheckAvailableSlotStatus, because the view must also
            // be visible.
            return m_jobUploadDialog != null && m_jobUploadDialog.View != null && m_jobUploadDialog.View.Visible;
        }

        /// <summary>
        /// Does nothing once the dialog is hidden or closed, and that is what ends the retry chain:
        /// each elapsed timer queues one check, and only that check's result can arm the timer
        /// again.
        /// </summary>
        private void retryIn(double milliseconds)
        {
            if (dialogShown())
            {
                m_timer.Interval = milliseconds;
                m_timer.Start();
            }
        }

        /// <summary>
        /// Stopping the timer cancels a pending retry, but a check already queued still finishes
        /// and posts its result; dialogShown then keeps that result from arming the timer again.
        /// </summary>
        private void View_Closed()
        {
            m_timer.Stop();
            m_context.RemoveDataItem("RunStatusReportData");
            // The buttons come from the list read at construction, so they are re-enabled even
            // though the "Senders" item is removed right after.
            foreach (ButtonViewSpec b in m_senderButtons)
            {
                if (b.ControlProxy != null)
                {
                    b.ControlProxy.Enabled = true;
                }
            }
            m_context.RemoveDataItem("Senders");
        }

        /// <summary>
        /// Invoked by the dialog model with the chosen mesh density. It writes "Simulation Name"
        /// and "Analysis" into the package's Remote container and then sends a new ReportComm for
        /// that name.
        /// </summary>
        private void SolveJob(string meshDensity)
        {
            CoolSimPackage package = (CoolSimPackage)m_context.CurrentPackage;
            StringComm name = (StringComm)package.Remote.GetChildByName("Simulation Name");
            // A missing name item is created, but an existing item with an empty value ends the
            // call before anything is written or sent.
            if (name == null)
            {
                name = new StringComm() { Name = "Simulation Name" };
                package.Remote.Add(name);
            }
            else if (string.IsNullOrEmpty(name.Value))
            {
                return;
            }
            // string.Replace removes every ".csp" in the package name, so "Hall.csp" becomes
            // "Hall".
            name.Value = package.Name.Replace(".csp", "");
            StringComm analysis = (StringComm)package["Remote.Analysis"];
            if (analysis == null)
            {
                analysis = new StringComm() { Name = "Analysis" };
                package.Remote.Add(analysis);
                analysis.Value = meshDensity;
            }
            else
            {
                analysis.Value = meshDensity;
            }

            BoolComm sent = (BoolComm)package.Remote.GetChildByName("Sent To RSF");
            if (sent == null)
            {
                sent = new BoolComm() { Name = "Sent To RSF" };
                sent.Value = false;
            }
            if (sent.Value)
            {
                if (!package.IsModified || package.IsPostModified)
                {
                    ApplicationViewSpec applicationViewSpec = (ApplicationViewSpec)((CoolSimApplication)m_context.CurrentApplication).AppSpec;
                }
            }
            new ReportComm(name.Value, m_context).SendToRSF(m_context);
        }

        /// <summary>
        /// Credentials come from the Authentication preferences, and if either is empty the check
        /// returns before any connection is made. The sign-in code then chooses the status: -999
        /// connection, -1 or 0 wrong credentials, -101 communication, -429 locked. Any other value
        /// goes on to query the subscription and the slots.
        /// </summary>
        private RSFStatus collectRSFData()
        {
            IPreferencesComm preferences = (IPreferencesComm)m_context.CurrentApplication["Preferences"];
            string username = preferences.GetPreferenceAsString("Authentication", "CSF Key 1", m_context);
            string password = preferences.GetPreferenceAsString("Authentication", "CSF Key 2", m_context);
            if (username == string.Empty || password == string.Empty)
            {
                return RSFStatus.UsernamePasswordEmpty;
            }
            m_rsf = new CoolSimRSF(m_context);
            int value = m_rsf.Authentication();
            switch (value)
            {
                case -999:
                    return RSFStatus.ConnectionError;
                case -1:
                case 0:
                    return RSFStatus.WrongUsernamePassword;
                case -101:
                    return RSFStatus.CommunicationError;
                case -429:
                    return RSFStatus.Locked;
                default:
                    return collectRSFStatus();
            }
        }

        /// <summary>
        /// CPV is set only when variation analysis is on and otherwise keeps its previous value,
        /// which is 0 for a new JobData. Mesh density falls back to "Coarse" when the package has
        /// no Remote.Analysis item.
        /// </summary>
        private void populateJobData(RSFStatus status, string message)
        {
            CracFailureAnalysisComm p = (CracFailureAnalysisComm)m_context.CurrentPackage["CRAC Parameter Variation"];
            if (p != null && p.UseCracFailureAnalysis)
            {
                m_jobData.CPV = ((IntegerComm)p["NumberOfTrials"]).Value;
            }
            m_jobData.Message = message;
            m_jobData.JobTitle = m_context.CurrentPackage.Name;
            StringComm analysis = (StringComm)m_context.CurrentPackage["Remote.Analysis"];
            if (analysis != null)
            {
                m_jobData.MeshDensity = analysis.Value;
            }
            else
            {
                m_jobData.MeshDensity = "Coarse";
            }
            m_jobData.AunthStatus = status;
            // The slot list is kept only for Success and SlotsFull; every other status clears it,
            // so old slots are not shown next to an error.
            switch (status)
            {
                case RSFStatus.Success:
                case RSFStatus.SlotsFull:
                    break;
                default:
                    m_jobData.Status.Clear();
                    break;
            }
        }

        /// <summary>
        /// The subscription code picks the branch, and only "300" reads the slots.
        /// UserAllowJobStatus is called before the switch for every code, but its answer matters
        /// only in that branch: "-999" or "-101" give errors, "0" gives SlotsFull, and anything
        /// else leaves Success.
        /// </summary>
        private RSFStatus collectRSFStatus()
        {
            RSFStatus value = RSFStatus.Failed;
            List<CBPair<string, string>> slots = new List<CBPair<string, string>>();
            // In the "300" branch results[1] is read, so that answer needs a second
            // underscore-separated part; for example "300_1" turns ParellelRun on.
            string[] results = m_rsf.IsUserSubscriber().Split('_');
            string result = results[0].ToString();
            string result2 = m_rsf.UserAllowJobStatus();
            switch (result)
            {
                case "300":
                    {
                        string text2 = m_rsf.GetUserRunningJobDetails();

                        if (text2 == "-999")
                        {
                            value = RSFStatus.ConnectionError;

                        }
                        else if (text2 == "-101")
                        {
                            value = RSFStatus.CommunicationError;
                        }
                        else
                        {
                            // Example: "2,JobA_,1_0" yields the slots (JobA, Running) and (-,
                            // Available). The leading count sets how many entries are read, so
                            // both underscore lists must hold at least that many entries.
                            string[] array2 = text2.Split(',');
                            string[] array3 = array2[1].Split('_');
                            string[] array4 = array2[2].Split('_');
                            for (int i = 0; i < Convert.ToInt32(array2[0]); i++)
                            {
                                string message = "";
                                string message2 = "";
                                message = ((array3[i].ToString() != "") ? array3[i].ToString() : "-");
                                // A state other than "1" or "0" leaves the state text empty.
                                if (array4[i].ToString() == "1")
                                {
                                    message2 = "Running";
                                }
                                else if (array4[i].ToString() == "0")
                                {
                                    message2 = "Available";
                                }
                                slots.Add(new CBPair<string, string>(message, message2));
                            }
                            string text5 = results[1].ToString();
                            ((CoolSimDoc)m_context.CurrentRootDocument).ParellelRun.Value = (text5 == "1");
                            value = RSFStatus.Success;
                            switch (result2)
                            {
                                case "-999":
                                    value = RSFStatus.ConnectionError;
                                    break;
                                case "-101":
                                    value = RSFStatus.CommunicationError;
                                    break;
                                case "0":
                                    value = RSFStatus.SlotsFull;
                                    break;
                            }
                        }
                        break;
                    }
                case "301":
                    value = RSFStatus.NoSubscription;
                    break;
                case "-999":
                    value = RSFStatus.ConnectionError;
                    break;
                case "-101":
                    value = RSFStatus.CommunicationError;
                    break;
                default:
                    value = RSFStatus.Unknown;
                    break;
            }

            // The shared slot list is only changed on the UI thread.
            post(new Action(() => { m_jobData.Status.Clear(); m_jobData.Status.AddRange(slots); }), null);
            return value;
        }

        /// <summary>
        /// Failed comes only from login exceptions, because collectRSFStatus always replaces its
        /// initial Failed value.
        /// </summary>
        public enum RSFStatus
        {
            Unknown,
            UsernamePasswordEmpty,
            ConnectionError,
            WrongUsernamePassword,
            Aunthenticated,
            NoSubscription,
            SlotsFull,
            Success,
            Failed,
            CommunicationError,
            Locked
        }

        /// <summary>
        /// Shared with the dialog through the context. Status holds (job name, state) pairs, with
        /// "-" for a slot that has no job name.
        /// </summary>
        public class JobData
        {
            public int CPV;
            public RSFStatus AunthStatus;
            public List<CBPair<string, string>> Status = new List<CBPair<string, string>>();
            public string Message = "";
            public string JobTitle = "";
            public string MeshDensity = "Coarse";
            public string JobType = "";
        }

        /// <summary>
        /// Passes this manager as the work item's state so that the network calls stay off the UI
        /// thread.
        /// </summary>
        private void slotsStatusInternal()
        {
            ThreadPool.QueueUserWorkItem(new WaitCallback(slotsStatusProc), this);
        }
        private void connect()
        {
            m_timer.Elapsed += new ElapsedEventHandler(Timer_Elapsed);
        }
        private void disconnect()
        {
            m_timer.Elapsed -= new ElapsedEventHandler(Timer_Elapsed);
        }

        /// <summary>
        /// Stopping first keeps the auto-resetting timer from firing again while the check runs;
        /// the next retry is armed only by that check's result.
        /// </summary>
        private void Timer_Elapsed(object sender, ElapsedEventArgs e)
        {
            m_timer.Stop();
            slotsStatusInternal();
        }
        protected Dispatcher m_dispatcher;
        private SynchronizationContext m_uiContext;

        /// <summary>
        /// Hands a worker-thread result to the UI thread (see UiThread).
        /// </summary>
        private void post(Delegate handler, object[] args)
        {
            Extensions.UiThread.Post(m_uiContext, ThreadDispatcher, handler, args);
        }
        /// <summary>
        /// Virtual, so a subclass can supply another dispatcher; by default it is the one captured
        /// in the constructor.
        /// </summary>
        public virtual Dispatcher ThreadDispatcher
        {
            get
            {
                return m_dispatcher;
            }
        }
    }
}
