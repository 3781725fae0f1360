/*
 * Checks job status with the remote simulation facility without blocking the interface. `run`
 * opens a cancel-only alert dialog and queues `GetStatusProc` on the thread pool. The worker fills
 * `m_projects` and `m_accountBal` through `CoolSimRSF`, then posts either `HandleJobCompletion`
 * or, on a login failure, `HandleRSFException`. `HandleJobCompletion` closes the dialog and
 * rebuilds the package's "RSF Jobs" container and "CPUHours" value from those two fields. On
 * success it also fires "ShowRSFStatus" on the sender, so `run` must have set `m_context`,
 * `m_sender` and `m_app` first.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Collections;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Interfaces;

namespace Welvoro.CoolSim.Commands
{
    public class GetRSFStatusCommand : RSFCommandBase
    {
        /// <summary>
        /// Stays null until `run` reaches the dialog step, and `EndLongOperation` dereferences it.
        /// </summary>
        private IStandardFormView m_rsfDialog;
        private double m_accountBal;
        /// <summary>
        /// Holds one comma-separated line per remote job; it is replaced wholesale by
        /// `GetStatusInternal` on the worker thread.
        /// </summary>
        private ArrayList m_projects;
        CoolSimApplication m_app;
        ICommBase m_sender;

        public ArrayList Projects
        {
            get { return m_projects; }
            set { m_projects = value;}
        }

        public double AccountBal
        {
            get {return m_accountBal;}
            set { m_accountBal = value;}
        }

        public GetRSFStatusCommand()
        {
            CommandKey = "GetRSFStatus";
            m_projects = new ArrayList();
            // The command finishes later, when `HandleJobCompletion` calls `Completed`, not when
            // `run` returns.
            m_isAsync = true;
        }

        public void writeStringToFile(string filename, string data) 
        {
            // The encoder fallback replaces each non-ASCII character with an empty string, so such
            // characters are dropped rather than written as '?'.
            System.Text.Encoding ascii = System.Text.Encoding.GetEncoding("us-ascii", new System.Text.EncoderReplacementFallback(string.Empty), new System.Text.DecoderExceptionFallback());
            ascii.GetBytes(data);
            // Creates the file, or overwrites it if it already exists.
            System.IO.File.WriteAllBytes(filename, ascii.GetBytes(data));
        }

        protected override CommandEventArgs getArgs(ICommContext context)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            // The argument dictionary starts empty, and the event name matches `CommandKey`.
            CommandEventArgs commandArgs = new CommandEventArgs("GetRSFStatus", this, CurrentContext, args);
            return commandArgs;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            m_sender = sender;
            m_context = args.Context;			
            this.RaiseEvent(this, m_context);

            // For any other application type nothing further happens: no dialog, no worker and no
            // `Completed` call.
            if (m_context.CurrentApplication is CoolSimApplication)
            {
                m_app = (CoolSimApplication)m_context.CurrentApplication;
                ICommBase app = m_app;
                IRootDocumentComm doc = app.CurrentContext.CurrentRootDocument;

                this.RaiseEvent(this, m_context);				
				
                // Fire the start long op event
                this.fireStartLongOperationEvent(m_context);

                //show dialog
                m_rsfDialog = GuiSpecManager.Instance.GetNewAlertDialog("Checking job status with the CoolSim Simulation Facility...",
                    "Get RSF Status", StandardFormSizeType.Small, StandardFormPositionType.ApplicationCentered, string.Empty);
                m_rsfDialog.FormButtonType = StandardFormButtonType.CancelOnly;
                m_rsfDialog.IsTopMost = true;
                m_appSpec  = (ApplicationViewSpec)m_app.AppSpec;               
                m_appSpec.OpenDialog(m_rsfDialog, m_context);                
                // The command itself is the state object, because `GetStatusProc` is static and
                // needs the instance fields.
                ThreadPool.QueueUserWorkItem(new WaitCallback(GetStatusProc), this);

            }
         }
		
        /// <summary>
        /// Runs on a thread-pool thread; results go back to the UI thread (post) so package and view
        /// changes happen on the UI thread.
        /// </summary>
        private static void GetStatusProc(Object obj)
        {
            GetRSFStatusCommand _this = (GetRSFStatusCommand)obj;
            bool results = false;
            string platformResults = string.Empty;
    		try
            {
				// `GetStatusInternal` either returns true or throws, so a posted completion always
				// reports success; `platformResults` stays empty and arrives as `jobName`.
				results = _this.GetStatusInternal();
				RSFCompletionHandler handler = new RSFCompletionHandler(_this.HandleJobCompletion);				
				object[] args = new object[] { results, platformResults };
				_this.post(handler, args);
			}
			catch (CoolSimRSF.RSFLoginException e)
			{
				RSFExceptionHandler exHandler = new RSFExceptionHandler(_this.HandleRSFException);
				object[] args = new object[] { e };
				_this.post(exHandler, args);
			}			
            // Reached on the worker thread after either post, whichever path ran.
            _this.Status = JobStatus.Idle;
        }	
		
        private bool GetStatusInternal()
        {
            CoolSimRSF rsf = new CoolSimRSF(m_context);
            // The returned list replaces the field, so results from an earlier run are discarded.
            m_projects = rsf.GetProjectList(true);
            m_accountBal = rsf.GetAccountBalance();
            return true;
        }
        
        public override void EndLongOperation()
        {
            m_rsfDialog.FireDialogClosingResults("Closed", true);
            this.fireEndLongOperationEvent(m_context);
        }

        public void HandleJobCompletion(bool success, string jobName)
        {  
            EndLongOperation();
			
            if (success)
            {
                IPackageComm package = m_context.CurrentPackage;
                // The lookup is by name, and a child with this name that is not a
                // `SimpleContainerComm` makes the cast throw.
                SimpleContainerComm sessions = (SimpleContainerComm)package.GetChildByName("RSF Jobs");
                if (null == sessions) 
                {
                    sessions = new SimpleContainerComm();
                    sessions.Name = "RSF Jobs";
                    package.Add(sessions);
                }

                // Clearing first means repeated status checks replace the job list rather than
                // append duplicates.
                sessions.ClearAll();
                DoubleComm credits = (DoubleComm)package.GetChildByName("CPUHours");
                if (credits == null)
                {
                    credits = new DoubleComm();
                    credits.Name = "CPUHours";
                    package.Add(credits);
                }
                credits.Value = m_accountBal;
                CommandEventArgs commandArgs;

                foreach ( string project in m_projects)
                {
                    // For example, "JobA,x,42,Completed,Yes,1.5,s,e" gives Name JobA and JobId 42.
                    // The status is `Downloaded`, CPU hours are 1.5, and the start and stop dates
                    // are s and e; field 1 is ignored.
                    string[] fields = project.Split(',');
                    if ( fields.Length >= 5) 
                    {
                        Welvoro.CoolSim.Extensions.RemoteSession session = new Welvoro.CoolSim.Extensions.RemoteSession();
                        session.Name = fields[0];
                        // `Int32.Parse` throws `FormatException` if the third field is not an
                        // integer.
                        session.JobId = Int32.Parse(fields[2]);
                        string status = fields[3];
                        // Statuses other than "Completed" and "Running" leave `SessionStatus` at
                        // whatever `RemoteSession` starts with.
                        switch (status)
                        {
                            case "Completed":
                                // The comparison is exact and case-sensitive, so "yes" counts as
                                // not yet downloaded.
                                if (fields[4] == "Yes")
                                {
                                    session.SessionStatus = RemoteStatus.Downloaded;
                                }
                                else
                                {
                                    session.SessionStatus = RemoteStatus.ReadyForDownload;
                                }
                                break;
                            case "Running":
                                session.SessionStatus = RemoteStatus.Started;
                                break;
                            default:
                                break;
                        }

                        session.CPUHours = Convert.ToDouble(fields[5]);
                        session.StartDate = fields[6];
                        session.StoppedDate = fields[7];
                        sessions.Add(session);
                    }
                }

                // Fired only on success, with the sender cast to `NodeViewSpec`.
                commandArgs = new CommandEventArgs("ShowRSFStatus", m_app.AppSpec, m_context, null);
                ((NodeViewSpec)m_sender).FireEvent(commandArgs, false);            
            }

            // The event and `Completed` run whether or not the fetch succeeded.
            this.RaiseEvent(this, m_context);
            Completed(CurrentContext);
        }	
    }
}
