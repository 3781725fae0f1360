/*
 * Runs the job-upload dialog's commands for the current simulation package. Load resets the root
 * document's report stage and sends the JobData item to the view. HandleCommandEvent then routes
 * Solve, PreSim, Post and UpdateStoreSimulationCheck to private handlers. Solve, post and the
 * energy handler each first cache the current application, document, package, view spec and
 * context in fields, then choose a path from isSaveModel or isRunPost. Depending on the user's
 * answers they may save the model, remove old report data and set request flags in the package's
 * Remote group. They end by raising OnSolveJob with the MeshDensity string, and this model does no
 * uploading of its own.
 */
using Welvoro.Comm.Base;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Singletons;
using System;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.AtomLists;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Views;
using System.IO;
using System.IO.Compression;
using System.Windows.Forms;
using static Welvoro.CoolSim.Extensions.JobUploadingManager;
using Welvoro.CoolSim.Specs;
using Welvoro.CoolSim.Commands;
using System.Collections.Concurrent;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.CoolSim.Forms.Models
{
    //..................................................................................................
    /// <summary>   A job upload model. </summary>
    public class JobUploadModel : ModelBase
    {
        /// <summary>
        /// These fields are filled by each command handler from Context at its start, not in the
        /// constructor. The dialog and save calls in the same handler read them, so a new handler
        /// must set them before use.
        /// </summary>
        CoolSimPackage m_package;
        CoolSimApplication m_app;
        DocumentComm m_doc;
        /// <summary>
        /// Holds only the most recent yes/no dialog; every prompt overwrites it before opening.
        /// </summary>
        IStandardFormView m_rsfDialog = null;
        public static FileGroupingComm dataCeterReport;
        protected Welvoro.Comm.Context.ICommContext m_context;
        protected ApplicationViewSpec m_appSpec;
        //..............................................................................................
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="context"> Welvoro.Comm context.</param>
        public JobUploadModel(Welvoro.Comm.Context.ICommContext context) : base(context)
        {
        }
        /// <summary>Callback event handler for command raised events.</summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            // Any exception from a handler is reported to the application's Messages library and
            // not passed back to the view. This includes the ones rewrapped as "Invalid Input
            // Data".
            try
            {
                // A command name not listed here falls through with no effect.
                switch (args.CommandName)
                {
                    case "Solve":
                        solve(args.Data);
                        break;
                    case "PreSim":
                        preSim(args.Data);
                        break;
                    case "Post":
                        post(args.Data);
                        break;
                    case "UpdateStoreSimulationCheck":
                        updateStoreSimualtionCheck(args.Data);
                        break;
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);

            }
        }
        //..............................................................................................
        /// <summary>Loads this model.</summary>
        public override void Load()
        {
            // Load only sends data to the view and resets the report stage; the package is not
            // changed.
            populateData();
        }
        /// <summary>
        /// Subscribers get the MeshDensity entry from the command data, which is null when that
        /// entry is not a string.
        /// </summary>
        public delegate void OnSolveHandler(string meshDensity);
        public delegate void OnPostHandler();
        /// <summary>
        /// solve, post and the energy handler invoke this event directly, so a handler must be
        /// attached before those commands arrive; otherwise the call throws.
        /// </summary>
        public event OnSolveHandler OnSolveJob;
        public event OnPostHandler OnPostJob;

        private MeshDensity m_meshDensity;
        /// <summary>
        /// post sets this to Post only when the command data carries JobType "Post"; nothing in
        /// this class clears it, so it stays Post for later post calls.
        /// </summary>
        private JobType m_jobType;
        //....................................................................................................
        //....................................................................................................
        /// <summary>Populates the view data.</summary>
        ///  Send the data to the view
        /// <exception cref="Exception">Thrown when an exception error condition occurs.</exception>
        private void populateData()
        {
            try
            {
                ((DocumentComm)Context.CurrentRootDocument).ReportStages = ReportStage.NotStarted;
                // Fire property changed (Dictionary<string,object>) viewData.
                JobData viewData = Context.GetDataItem("JobData") as JobData;
                // The view gets the context's JobData under the key ViewData. It is null if the
                // item is missing or of another type, because of the as-cast.
                Dictionary<string, object> data = new Dictionary<string, object>
                {
                    { "ViewData", viewData },
                };
                // Load sends this payload as UpdateAndShowDialog, while RefreshData sends the same
                // payload as ReloadData.
                CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog", data);
                FireModelPropertyChanged(this, args);
            }
            catch (Exception ex)
            {
                // Only the inner exception's message is kept; its type and stack trace are lost.
                throw new Exception("Error initiating Job upload model.\n" + ex.Message);
            }
        }
        /// <summary>
        /// Resends the current JobData to the view as ReloadData; unlike Load it leaves
        /// ReportStages unchanged.
        /// </summary>
        public void RefreshData()
        {
            fireReloadDataEvent();
        }
        /// <summary>
        /// Handles a full solve. It removes old report and request data, picks a path from
        /// isSaveModel, may ask to save, and on a usable save result clears report data and raises
        /// OnSolveJob. post and the energy handler also call it when the user accepts a full run,
        /// and it then re-reads every cached field itself.
        /// </summary>
        private void solve(Dictionary<string, object> data)
        {
            // Read anew on each call, so the fields always follow the context's current
            // application and package.
            m_app = (CoolSimApplication)Context.CurrentApplication;
            m_doc = (CoolSimDoc)Context.CurrentRootDocument;
            m_package = (CoolSimPackage)Context.CurrentPackage;
            m_appSpec = (ApplicationViewSpec)Context.CurrentApplication.AppSpec;
            this.m_context = Context;

            // The Report grouping sits directly under the package, while the request flags below
            // sit in the package's Remote group.
            FileGroupingComm report = (FileGroupingComm)m_context.CurrentPackage.GetChildByName("Report");
            if (report != null)
            {
                m_package.Remove(report);
            }

            {
                // Post Request and Energy Request flags left in Remote by an earlier post or
                // energy run are removed, so they are not carried into this full solve.
                if (m_package.Remote.GetChildByName("Post Request") != null)
                {
                    BoolComm post = (BoolComm)m_package.Remote.GetChildByName("Post Request");
                    m_package.Remote.Remove(post);
                }
            }

            {
                if (m_package.Remote.GetChildByName("Energy Request") != null)
                {
                    BoolComm energyRequest = (BoolComm)m_package.Remote.GetChildByName("Energy Request");
                    m_package.Remote.Remove(energyRequest);
                }
            }

            // isSaveModel returns 0 when the package has no LastKnownFileLocation. It returns 2
            // when the package is marked Sent To RSF and is unmodified, and 1 otherwise. For
            // example, a package saved to disk, marked sent, with IsModified and IsModelModified
            // both false, gives 2.
            int answer = isSaveModel();
            switch (answer)
            {
                // For 0 the user must agree to save first; No leaves without saving or running.
                case 0://Package has never been Sent to Remote Simulation.
                    {
                        m_rsfDialog = GuiSpecManager.Instance.GetNewMessageDialog("Save your changes and run?\nOnly a saved model can be run. Choose No to go back without running.", "Model Changed", StandardFormType.Question,
                                StandardFormSizeType.LargeMediumTall, StandardFormPositionType.ApplicationCentered, "");
                        m_rsfDialog.FormButtonType = StandardFormButtonType.Button1Button2;
                        m_rsfDialog.ButtonLabels = "Yes,No";
                        StringComm dialogClosingResults = (StringComm)m_appSpec.OpenDialog(m_rsfDialog, m_context)["DialogClosingResults"];

                        if (dialogClosingResults.Value == "Yes")
                        {
                            // Only a save result of 1 goes on to clear the report and raise the
                            // job; any other result ends quietly.
                            int answerSave = RunJobCommand.saveModel_jobUpload(1, m_package);
                            if (answerSave == 1)
                            {
                                try
                                {
                                    // Each run path below clears the same way: remove the
                                    // package's Report grouping, pass the Remote group's Latest
                                    // Report to the package's Remove, then tell the view to clear
                                    // report data for this package's GUID with true.
                                    FileGroupingComm report2 = (FileGroupingComm)m_context.CurrentPackage.GetChildByName("Report");
                                    if (report2 != null)
                                    {
                                        m_package.Remove(report2);
                                    }
                                    ReportComm reportData = (ReportComm)m_package.Remote.GetChildByName("Latest Report");

                                    if (reportData != null)
                                    {
                                        m_package.Remove(reportData);
                                    }
                                    CoolSimAppViewSpec viewSpec = (CoolSimAppViewSpec)((CoolSimApplication)Context.CurrentApplication).AppSpec;
                                    viewSpec.FireClearReportData(m_package.GUID, true);

                                    // A missing MeshDensity key throws KeyNotFoundException, which
                                    // is rewrapped below as "Invalid Input Data". A non-string
                                    // value becomes null.
                                    string meshDensityString = data["MeshDensity"] as string;
                                    OnSolveJob(meshDensityString);
                                }
                                catch (Exception ex)
                                {
                                    // The rewrapped exception leaves this method and is reported
                                    // by HandleCommandEvent.
                                    throw new Exception("Invalid Input Data.\n" + ex.Message);
                                }
                            }

                        }
                        break;
                    }
                // For 1 there is no prompt and no save; the report is cleared and the job raised
                // at once.
                case 1://Package's Remote Simulation File is up to date
                    {
                        try
                        {
                            FileGroupingComm report2 = (FileGroupingComm)m_context.CurrentPackage.GetChildByName("Report");
                            if (report2 != null)
                            {
                                m_package.Remove(report2);
                            }
                            ReportComm reportData = (ReportComm)m_package.Remote.GetChildByName("Latest Report");

                            if (reportData != null)
                            {
                                m_package.Remove(reportData);
                            }
                            CoolSimAppViewSpec viewSpec = (CoolSimAppViewSpec)((CoolSimApplication)Context.CurrentApplication).AppSpec;
                            viewSpec.FireClearReportData(m_package.GUID, true);

                            string meshDensityString = data["MeshDensity"] as string;
                            OnSolveJob(meshDensityString);
                        }
                        catch (Exception ex)
                        {
                            throw new Exception("Invalid Input Data.\n" + ex.Message);
                        }
                        break;
                    }
                // For 2 the user chooses the save mode: Yes passes 1 and No passes 0 to
                // saveModel_jobUpload, and either way a save is attempted.
                case 2://Package's Remote Simulation File is not up to date or does not exist, a model has never been saved. (Make sure a model has been save at least once).
                    {
                        {
                            m_rsfDialog = GuiSpecManager.Instance.GetNewMessageDialog("Save this run as a new model?\nYes opens Save As, so the run gets its own file. No saves over the current model.", "CoolSim", StandardFormType.Question,
                                StandardFormSizeType.LargeMediumTall, StandardFormPositionType.ApplicationCentered, "");
                            m_rsfDialog.FormButtonType = StandardFormButtonType.Button1Button2;
                            m_rsfDialog.ButtonLabels = "Yes,No";
                            StringComm dialogClosingResults = (StringComm)m_appSpec.OpenDialog(m_rsfDialog, m_context)["DialogClosingResults"];

                            int answerSave = 0;
                            if (dialogClosingResults.Value == "Yes")
                                answerSave = RunJobCommand.saveModel_jobUpload(1, m_package);
                            else
                                answerSave = RunJobCommand.saveModel_jobUpload(0, m_package);

                            // A save result of 1, or of -1 below, leads to the same clearing and
                            // run; any other result ends without running.
                            if (answerSave == 1)
                            {
                                try
                                {
                                    FileGroupingComm report2 = (FileGroupingComm)m_context.CurrentPackage.GetChildByName("Report");
                                    if (report2 != null)
                                    {
                                        m_package.Remove(report2);
                                    }
                                    ReportComm reportData = (ReportComm)m_package.Remote.GetChildByName("Latest Report");

                                    if (reportData != null)
                                    {
                                        m_package.Remove(reportData);
                                    }
                                    CoolSimAppViewSpec viewSpec = (CoolSimAppViewSpec)((CoolSimApplication)Context.CurrentApplication).AppSpec;
                                    viewSpec.FireClearReportData(m_package.GUID, true);

                                    string meshDensityString = data["MeshDensity"] as string;                            
                                    OnSolveJob(meshDensityString);
                                }
                                catch (Exception ex)
                                {
                                    throw new Exception("Invalid Input Data.\n" + ex.Message);
                                }
                            }
                            // -1 takes exactly the same path as 1.
                            if (answerSave == -1)
                            {
                                try
                                {
                                    FileGroupingComm report2 = (FileGroupingComm)m_context.CurrentPackage.GetChildByName("Report");
                                    if (report2 != null)
                                    {
                                        m_package.Remove(report2);
                                    }
                                    ReportComm reportData = (ReportComm)m_package.Remote.GetChildByName("Latest Report");

                                    if (reportData != null)
                                    {
                                        m_package.Remove(reportData);
                                    }
                                    CoolSimAppViewSpec viewSpec = (CoolSimAppViewSpec)((CoolSimApplication)Context.CurrentApplication).AppSpec;
                                    viewSpec.FireClearReportData(m_package.GUID, true);

                                    string meshDensityString = data["MeshDensity"] as string;
                                    OnSolveJob(meshDensityString);
                                }
                                catch (Exception ex)
                                {
                                    throw new Exception("Invalid Input Data.\n" + ex.Message);
                                }
                            }

                        }
                        break;
                    }
                default:
                    break;
            }

        }

        /// <summary>
        /// Handles a post-processing re-run. isRunPost returns 1 when the package was sent and is
        /// unchanged, 2 when it is changed and has no file location, and 0 otherwise. Only 1 sets a
        /// request flag and raises OnSolveJob; 0 and 2 can only fall back to solve after prompts.
        /// </summary>
        private void post(Dictionary<string, object> data)
        {
            m_app = (CoolSimApplication)Context.CurrentApplication;
            m_doc = (CoolSimDoc)Context.CurrentRootDocument;
            m_package = (CoolSimPackage)Context.CurrentPackage;
            m_appSpec = (ApplicationViewSpec)Context.CurrentApplication.AppSpec;
            this.m_context = Context;

            // Any other JobType value, or no JobType key, leaves m_jobType as it was.
            if (data.ContainsKey("JobType") && data["JobType"].ToString() == "Post")
                m_jobType = JobType.Post;

            // For example, a package marked Sent To RSF with IsModified true gives 2 without a
            // LastKnownFileLocation and 0 with one. An unchanged sent package gives 1.
            int answerSendRemoteSimulation = isRunPost();
            switch (answerSendRemoteSimulation)
            {
                // Yes saves with 1 and then asks a second question; the second prompt is shown
                // whatever the save returned. Yes to that runs solve(data). No on either prompt
                // ends without running.
                case 2:
                    {
                        m_rsfDialog = GuiSpecManager.Instance.GetNewMessageDialog("Save your changes and run?\nOnly a saved model can be run. Choose No to go back without running.", "Model Changed", StandardFormType.Question,
                               StandardFormSizeType.LargeMediumTall, StandardFormPositionType.ApplicationCentered, "");
                        m_rsfDialog.FormButtonType = StandardFormButtonType.Button1Button2;
                        m_rsfDialog.ButtonLabels = "Yes,No";

                        StringComm dialogClosingResults = (StringComm)m_appSpec.OpenDialog(m_rsfDialog, m_context)["DialogClosingResults"];

                        if (dialogClosingResults.Value == "Yes")
                        {
                            int answerSave = RunJobCommand.saveModel_jobUpload(1, m_package);

                            m_rsfDialog = GuiSpecManager.Instance.GetNewMessageDialog("This model hasn't been run yet.\nRun the full simulation instead?", "Model Changed", StandardFormType.NoIcon,
                                StandardFormSizeType.LargeMediumTall, StandardFormPositionType.ApplicationCentered, "");
                            m_rsfDialog.FormButtonType = StandardFormButtonType.Button1Button2;
                            m_rsfDialog.ButtonLabels = "Yes,No";

                            StringComm dialogClosingResults2 = (StringComm)m_appSpec.OpenDialog(m_rsfDialog, m_context)["DialogClosingResults"];

                            if (dialogClosingResults2.Value == "Yes")
                            {
                                solve(data);
                            }

                        }
                        break;
                    }
                // A full solve is offered only when this or an earlier call saw JobType "Post";
                // otherwise case 0 does nothing.
                case 0:
                    {
                        if (m_jobType == JobType.Post)
                        {
                            m_rsfDialog = GuiSpecManager.Instance.GetNewMessageDialog("This model hasn't been run yet.\nRun the full simulation instead?", "Model Changed", StandardFormType.NoIcon,
                                StandardFormSizeType.LargeMediumTall, StandardFormPositionType.ApplicationCentered, "");
                            m_rsfDialog.FormButtonType = StandardFormButtonType.Button1Button2;
                            m_rsfDialog.ButtonLabels = "Yes,No";

                            StringComm dialogClosingResults = (StringComm)m_appSpec.OpenDialog(m_rsfDialog, m_context)["DialogClosingResults"];

                            if (dialogClosingResults.Value == "Yes")
                            {
                                solve(data);
                            }
                        }

                        break;
                    }
                // The model is saved with 0 before the prompt. On Yes the code clears the reports
                // and sets one Remote request flag. It then raises OnSolveJob and saves with 0
                // again after all flags are set.
                case 1:
                    {
                        RunJobCommand.saveModel_jobUpload(0, m_package);
                        try
                        {
                            m_rsfDialog = GuiSpecManager.Instance.GetNewMessageDialog("Re-run post-processing only?\nPost-processing reuses the last solution, so changes to the model itself are ignored. Continue only if you changed post-processing settings.", "Re-run Post-Processing", StandardFormType.NoIcon,
                              StandardFormSizeType.Large, StandardFormPositionType.ApplicationCentered, "");
                            m_rsfDialog.FormButtonType = StandardFormButtonType.Button1Button2;
                            m_rsfDialog.ButtonLabels = "Yes,No";

                            StringComm dialogClosingResults = (StringComm)m_appSpec.OpenDialog(m_rsfDialog, m_context)["DialogClosingResults"];
                            if (dialogClosingResults.Value == "Yes")
                            {
                                // The package is read again after the save and the prompt, and the
                                // later lookups use this value.
                                m_package = (CoolSimPackage)Context.CurrentPackage;
                                if (m_package != null)
                                {

                                    // Delete the package's report
                                    ReportComm reportData = (ReportComm)m_package.Remote.GetChildByName("Latest Report");

                                    if (reportData != null)
                                    {
                                        m_package.Remove(reportData);
                                    }

                                    FileGroupingComm report = (FileGroupingComm)m_context.CurrentPackage.GetChildByName("Report");
                                    if (report != null)
                                    {
                                        m_package.Remove(report);
                                    }

                                    CoolSimAppViewSpec coolSimApp = (CoolSimAppViewSpec)((CoolSimApplication)Context.CurrentApplication).AppSpec;
                                    coolSimApp.FireClearReportData(m_package.GUID, true);
                                }
                                else
                                {
                                    // Shown when the context has no current package.
                                    DaylightMessageBox.Show("This model has no report yet.\nPost-processing works on the results of a finished run.", "Post-Processing",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                }

                                // The static JobUploadView.isEnergyJob chooses the flag. A Post
                                // Request is set before OnSolveJob is raised, while an Energy
                                // Request is set after it.
                                if (!JobUploadView.isEnergyJob)
                                {
                                    BoolComm post = (BoolComm)m_package.Remote.GetChildByName("Post Request");
                                    if (post == null)
                                    {
                                        // An existing flag is reused and set to true instead of
                                        // adding a second one with the same name.
                                        post = new BoolComm(true) { Name = "Post Request" };
                                        m_package.Remote.Add(post);
                                    }
                                    else
                                    {
                                        post.Value = true;
                                    }
                                }

                                // Run result post-processing
                                string meshDensityString = data["MeshDensity"] as string;
                                // Raised for both post and energy requests; the flags in Remote
                                // are what differ between them.
                                OnSolveJob(meshDensityString);

                                // Run energy analysis
                                if (JobUploadView.isEnergyJob)
                                {
                                    // Same reuse-or-add rule as the Post Request flag above.
                                    BoolComm energy = (BoolComm)m_package.Remote.GetChildByName("Energy Request");
                                    if (energy == null)
                                    {
                                        energy = new BoolComm(true) { Name = "Energy Request" };
                                        m_package.Remote.Add(energy);
                                    }
                                    else
                                    {
                                        energy.Value = true;
                                    }
                                }

                                RunJobCommand.saveModel_jobUpload(0, m_package);
                            }

                        }
                        catch (Exception ex)
                        {
                            // Covers failures from the prompt, the flag updates, the MeshDensity
                            // lookup and the second save alike.
                            throw new Exception("Invalid Input Data.\n" + ex.Message);
                        }
                        break;
                    }
                default:
                    break;
            }
        }
        /// <summary>
        /// Marks the package to keep simulation files. A new flag named Store Simulation Files, set
        /// to true, is created and added to the Remote group on each call, whatever the lookup
        /// found.
        /// </summary>
        private void updateStoreSimualtionCheck(Dictionary<string, object> data)
        {
            m_app = (CoolSimApplication)Context.CurrentApplication;
            m_doc = (CoolSimDoc)Context.CurrentRootDocument;
            m_package = (CoolSimPackage)Context.CurrentPackage;
            m_appSpec = (ApplicationViewSpec)Context.CurrentApplication.AppSpec;
            this.m_context = Context;

            {
                BoolComm storeSimulationFile = (BoolComm)m_package.Remote.GetChildByName("Store Simulation Files");
                {
                    storeSimulationFile = new BoolComm(true) { Name = "Store Simulation Files" };
                    m_package.Remote.Add(storeSimulationFile);
                }
            }
        }
        /// <summary>
        /// Energy analysis path, driven by isSaveModel. Case 1 saves, clears the view's report
        /// data, sets Energy Request in Remote, raises OnSolveJob and saves again. Cases 0 and 2
        /// offer a full solve through solve(data).
        /// </summary>
        void doEnergyAnalysis(Dictionary<string, object> data)
        {
            m_app = (CoolSimApplication)Context.CurrentApplication;
            m_doc = (CoolSimDoc)Context.CurrentRootDocument;
            m_package = (CoolSimPackage)Context.CurrentPackage;
            m_appSpec = (ApplicationViewSpec)Context.CurrentApplication.AppSpec;
            this.m_context = Context;
   
            int answerSendRemoteSimulation = isSaveModel();
            switch (answerSendRemoteSimulation)
            {
                case -2:
                    {
                        m_rsfDialog = GuiSpecManager.Instance.GetNewMessageDialog("There are no post-processing changes.\nRun the full simulation instead?", "Model Changed", StandardFormType.NoIcon,
                           StandardFormSizeType.LargeMediumTall, StandardFormPositionType.ApplicationCentered, "");
                        m_rsfDialog.FormButtonType = StandardFormButtonType.Button1Button2;
                        m_rsfDialog.ButtonLabels = "Yes,No";

                        StringComm dialogClosingResults = (StringComm)m_appSpec.OpenDialog(m_rsfDialog, m_context)["DialogClosingResults"];

                        if (dialogClosingResults.Value == "Yes")
                        {
                            solve(data);
                        }
                        break;
                    }
                case -1:
                    {
                        m_rsfDialog = GuiSpecManager.Instance.GetNewMessageDialog("This model hasn't been run yet.\nRun the full simulation instead?", "Model Changed", StandardFormType.NoIcon,
                           StandardFormSizeType.LargeMediumTall, StandardFormPositionType.ApplicationCentered, "");
                        m_rsfDialog.FormButtonType = StandardFormButtonType.Button1Button2;
                        m_rsfDialog.ButtonLabels = "Yes,No";

                        StringComm dialogClosingResults = (StringComm)m_appSpec.OpenDialog(m_rsfDialog, m_context)["DialogClosingResults"];

                        if (dialogClosingResults.Value == "Yes")
                        {
                            solve(data);
                        }
                        break;
                    }
                // 0 (no file location) and 2 (sent and unchanged) share the same prompt; Yes runs
                // solve(data).
                case 0:
                case 2:
                    {

                        m_rsfDialog = GuiSpecManager.Instance.GetNewMessageDialog("This model can't be run as a post-processing job.\nRun the full simulation instead?", "Model Changed", StandardFormType.NoIcon,
                           StandardFormSizeType.LargeMediumTall, StandardFormPositionType.ApplicationCentered, "");
                        m_rsfDialog.FormButtonType = StandardFormButtonType.Button1Button2;
                        m_rsfDialog.ButtonLabels = "Yes,No";

                        StringComm dialogClosingResults = (StringComm)m_appSpec.OpenDialog(m_rsfDialog, m_context)["DialogClosingResults"];

                        if (dialogClosingResults.Value == "Yes")
                        {
                            solve(data);
                        }
                        break;
                    }
                // Case 1 here is a saved package that is either not marked sent or has changes.
                case 1:
                    {
                        RunJobCommand.saveModel_jobUpload(0, m_package);
                        try
                        {
                            m_package = (CoolSimPackage)Context.CurrentPackage;
                            if (m_package != null)
                            {
                                CoolSimAppViewSpec viewSpec = (CoolSimAppViewSpec)((CoolSimApplication)Context.CurrentApplication).AppSpec;
                                viewSpec.FireClearReportData(m_package.GUID, true);
                            }
                            else
                            {
                                DaylightMessageBox.Show("This model has no report yet.\nEnergy analysis works on the results of a finished run.", "Energy Analysis",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            // Unlike post, the Report grouping and Latest Report are not removed
                            // and Post Request is not touched; only the view's report data is
                            // cleared before the flag is set.
                            BoolComm energy = (BoolComm)m_package.Remote.GetChildByName("Energy Request");
                            if (energy == null)
                            {
                                energy = new BoolComm(true) { Name = "Energy Request" };
                                m_package.Remote.Add(energy);
                            }
                            else
                            {
                                energy.Value = true;
                            }
                            string meshDensityString = data["MeshDensity"] as string;
                            OnSolveJob(meshDensityString);
                            // Saves with 0 after the flag is set and the job event has been
                            // raised.
                            RunJobCommand.saveModel_jobUpload(0, m_package);
                        }
                        catch (Exception ex)
                        {
                            throw new Exception("Invalid Input Data.\n" + ex.Message);
                        }
                        break;
                    }

            }
        }
        /// <summary>
        /// Classifies the current package for solve and the energy path, and can only return 0, 1
        /// or 2. For example, a package with a file location and no Sent To RSF flag gives 1.
        /// </summary>
        int isSaveModel()
        {
            CoolSimPackage package = (CoolSimPackage)Context.CurrentPackage;
            // A missing Sent To RSF flag counts as false. The flag created here is local and is
            // not added to the package.
            BoolComm sentToRSF = (BoolComm)package.Remote.GetChildByName("Sent To RSF");
            if (sentToRSF == null)
            {
                sentToRSF = new BoolComm { Name = "Sent To RSF", Value = false };
            }

            // The file-location check comes first, so a package without a location gives 0 even
            // when marked sent.
            if (package.LastKnownFileLocation == null)
            {
                return 0;
            }
            else
            {
                if (sentToRSF.Value)
                {
                    // Either kind of modification is enough to give 1 instead of 2.
                    if (!package.IsModified && !package.IsModelModified)
                        return 2;
                    else
                        return 1;
                }
                else
                    return 1;
            }
        }
        /// <summary>
        /// Checks whether the current package can be sent as a post-processing run.
        /// </summary>
        /// <returns>1 when it can, 2 when it was changed and never saved, otherwise 0.</returns>
        int isRunPost()
        {
            // Unlike isSaveModel, the sent flag is checked first, so a package never marked Sent
            // To RSF gives 0 whatever its file location.
            CoolSimPackage package = (CoolSimPackage)Context.CurrentPackage;
            // As in isSaveModel, a missing flag is read as false and is not added to the package.
            BoolComm sentToRSF = (BoolComm)package.Remote.GetChildByName("Sent To RSF");
            if (sentToRSF == null)
            {
                sentToRSF = new BoolComm { Name = "Sent To RSF", Value = false };
            }
            if (sentToRSF.Value)
            {
                if (!package.IsModified && !package.IsModelModified)
                {
                    return 1;
                }
                else
                {
                    // Only a changed package without a file location gives 2; a changed package
                    // with a location gives 0.
                    if (package.LastKnownFileLocation == null)
                    {
                        return 2;
                    }
                    else
                        return 0;
                }
            }
            else
            {
                return 0;
            }
        }


        /// <summary>
        /// Creates a new PreSimulation on this context and loads it; the command data is not passed
        /// on.
        /// </summary>
        private void preSim(Dictionary<string, object> dictionary)
        {
           PreSimulation preSim = new PreSimulation(Context);
            preSim.Load();
        }
        /// <summary>
        /// Sends the same ViewData payload as populateData under the command name ReloadData; the
        /// payload is null if JobData is missing.
        /// </summary>
        void fireReloadDataEvent()
        {
            JobData viewData = Context.GetDataItem("JobData") as JobData;
            Dictionary<string, object> data = new Dictionary<string, object>
                    {
                        { "ViewData", viewData },
                    };
            CommandEventArgs args = CreateCommandEventArgs("ReloadData", data);
            FireModelPropertyChanged(this, args);
        }
    }
}
