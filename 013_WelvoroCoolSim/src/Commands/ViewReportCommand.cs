/*
 * Shows, or starts tracking, the simulation report for the most recently added package, or tells
 * the user there is none yet. It builds a fresh ReportComm named Latest Report from flags and
 * strings stored under the package's Remote container. A model that was never sent, or that has
 * unsaved changes, only gets a message dialog. Otherwise there are three outcomes. With a Report
 * grouping and no energy job, the report is shown, the Run Job and View Report buttons are
 * disabled and polling starts. An energy job only starts polling. Without a Report grouping, the
 * buttons are disabled and polling starts without showing the report. Polling is handed to a
 * RunStatusReportManager with Interval set to 60000.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;

using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Extensions;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

using Welvoro.RSFLib;

using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Specs;


namespace Welvoro.CoolSim.Commands
{
    public class ViewReportCommand : RSFCommandBase
    {
        /// <summary>
        /// The arguments, context and application are kept in fields, so each call overwrites the
        /// values of the previous one.
        /// </summary>
        private CommandEventArgs m_args;
        private volatile string m_reportDir;
        private StringComm m_latestReport;
        private IStandardFormView m_rsfDialog;
        private CoolSimApplication m_app;

        public ViewReportCommand()
            : base()
        {
            CommandKey = "ViewReport";
        }

        protected override void run(Welvoro.Comm.Base.ICommBase sender, CommandEventArgs args)
        {
            // parameters
            m_args = args;

            // context
            m_context = m_args.Context;
            // Requires the current application to be a CoolSimApplication; otherwise m_app is null
            // and the next line throws NullReferenceException.
            m_app = m_context.CurrentApplication as CoolSimApplication;
            // m_context and m_appSpec are declared in a base class, not here.
            m_appSpec = m_app.AppSpec as ApplicationViewSpec;

            // most recent package
            List<IPackageComm> packages = args.Context.CurrentMainApplication.GetCommChildren<IPackageComm>(false);
            // Treats the last package child of the main application as the most recent. An empty
            // list gives index -1, which throws ArgumentOutOfRangeException.
            IPackageComm src = packages[packages.Count - 1];
            CoolSimPackage coolSimPackage = src as CoolSimPackage;

            // report
            var reportObj = new ReportComm("", m_context);
            reportObj.Name = "Latest Report";

            // obtain rep properties from the coolSimPackage
            reportObj.SentToRSF = coolSimPackage.Remote.GetChildByName("Sent To RSF") as BoolComm == null ? false : ((BoolComm)coolSimPackage.Remote.GetChildByName("Sent To RSF")).Value;
            reportObj.Downloaded = coolSimPackage.Remote.GetChildByName("Downloaded From RSF") as BoolComm == null ? false : ((BoolComm)coolSimPackage.Remote.GetChildByName("Downloaded From RSF")).Value;
            reportObj.ReportDir = coolSimPackage.Remote.GetChildByName("Report Directory") as StringComm == null ? String.Empty : ((StringComm)coolSimPackage.Remote.GetChildByName("Report Directory")).Value;
            reportObj.ReportName = coolSimPackage.Remote.GetChildByName("Report Name") as StringComm == null ? String.Empty : ((StringComm)coolSimPackage.Remote.GetChildByName("Report Name")).Value;
            reportObj.MainReportFileName = coolSimPackage.Remote.GetChildByName("Report File Name") as StringComm == null ? String.Empty : ((StringComm)coolSimPackage.Remote.GetChildByName("Report File Name")).Value;
            reportObj.JobID = coolSimPackage.Remote.GetChildByName("Job ID") as StringComm == null ? String.Empty : ((StringComm)coolSimPackage.Remote.GetChildByName("Job ID")).Value;

            // the report only counts as sent when the current document has a project ID
            if (((CoolSimDoc)m_app.CurrentContext.CurrentRootDocument).ProjectID.Value == String.Empty)
                reportObj.SentToRSF = false;
            else
                reportObj.SentToRSF = coolSimPackage.Remote.GetChildByName("Sent To RSF") as BoolComm == null ? false : ((BoolComm)coolSimPackage.Remote.GetChildByName("Sent To RSF")).Value;

            // set up model structure for View Report
            FileGroupingComm reports = args.Context.CurrentPackage.GetChildByName("Report") as FileGroupingComm;
            // Stops here when the report was not sent or the package has unsaved changes. Example:
            // a package that was sent and saved, but whose document has an empty ProjectID, has
            // SentToRSF forced to false and ends up here.
            if (reportObj == null || !reportObj.SentToRSF || coolSimPackage.IsModified)
            {
                // no simulation results yet
                ((DocumentComm)args.Context.CurrentRootDocument).ReportStages = ReportStage.NotStarted;                    
                    
                // delete old Report object
                coolSimPackage.Remove(reportObj);
                
                // switch to reports panel
                TabViewSpec reportsPanel = (((m_app["Reports"] as GuiSpecSystem).Root["ReportsLink"] as LinkRootViewSpec)["Reports Panel"] as TabViewSpec);
                
                // delete report displayed stuff
                if (coolSimPackage.IsModified)
                {
                    // Only a modified package loses its displayed report: the Reports Panel tab is
                    // hidden and the package's Report grouping is removed if one exists.
                    reportsPanel.Visible = false;

                    FileGroupingComm reportGroup = args.Context.CurrentPackage.GetChildByName("Report") as FileGroupingComm;

                    if (reportGroup != null)
                    {
                        coolSimPackage.Remove(reportGroup);
                    }                    
                }

                // to be sure
                reportObj = null;
            
                // show message
                IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("This model hasn't been simulated yet.\nChoose Simulation > Run Simulation to submit it.", "CoolSim", StandardFormType.NoIcon, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
                // The user gets only an OK button, and the method returns without touching the
                // toolbar or starting any polling.
                dialog.FormButtonType = StandardFormButtonType.OKOnly;
                ApplicationViewSpec appSpec = m_appSpec;
                appSpec.OpenDialog(dialog, m_context);                                                                    
                return;
            }

            // isEnergyJob is a static flag on JobUploadView. With a Report grouping present and
            // the flag not true, the report is shown before the buttons are disabled.
            if (reports != null && !(Forms.Views.JobUploadView.isEnergyJob == true))
            {
                // show report
                reportObj.ShowReport();                
                // disable the run job and view report button so the user can't click this again until the job status comes back complete and they reshow the file
                
                var mainGraphics = m_context.CurrentApplication.GetChildByName("Graphics");
                // Reaches the Main Graphics view by walking Graphics, RootSpec, MainGraphicsLink,
                // Design and Main Graphics by name. Any step that is missing or of another type
                // leaves viewSpec null, which leads to the exception below.
                CoolSimGraphicsWinManViewSpec viewSpec = null;
                if (mainGraphics is IGuiSpecSystem)
                {
                    var rootSpec = (mainGraphics as IGuiSpecSystem).GetChildByName("RootSpec");
                    if (rootSpec is RootNodeViewSpec)
                    {
                        var mainLink = (rootSpec as RootNodeViewSpec).GetChildByName("MainGraphicsLink");
                        if (mainLink is LinkRootViewSpec)
                        {
                            var design = (mainLink as LinkRootViewSpec).GetChildByName("Design");
                            if (design is TabViewSpec)
                            {
                                var tabViewSpec = (design as TabViewSpec).GetChildByName("Main Graphics");
                                if (tabViewSpec is CoolSimGraphicsWinManViewSpec)
                                {
                                    viewSpec = tabViewSpec as CoolSimGraphicsWinManViewSpec;
                                }
                            }
                        }
                    }
                }

                if (viewSpec != null)
                {
                    var toolbars = viewSpec.GetCommChildrenByName<ICommBase>("MainToolbar", true);

                    var senders = new List<ICommBase>(); //design toolbar buttons

                    foreach (var bar in toolbars)
                    {
                        if (bar.Name == "View Report" || bar.Name == "Run Job")
                        {
                            senders.Add(bar);
                        }
                    }
                    // When no item with either button name is found, nothing is disabled and no
                    // polling starts.
                    if (senders.Count > 0)
                    {
                        var buttonSenders = new List<ButtonViewSpec>();
                        foreach (var buttonSender in senders)
                        {
                            if (buttonSender != null && buttonSender is ButtonViewSpec)
                            {
                                ButtonViewSpec but = (ButtonViewSpec)buttonSender;
                                // An item that is not a ButtonViewSpec, or a button with no
                                // control proxy, aborts the run with an exception. Buttons already
                                // disabled earlier in the loop stay disabled.
                                if (but.ControlProxy != null)
                                {
                                    but.ControlProxy.Enabled = false;
                                    buttonSenders.Add(but);
                                }
                                else
                                {
                                    throw new Exception("Main UI Exception");
                                }
                            }
                            else
                            {
                                throw new Exception("Main UI Exception");
                            }
                        }
                        // The disabled buttons are stored under Senders in the same context that
                        // is then handed to the status manager.
                        args.Context.AddDataItem("Senders", buttonSenders);
                        // Interval is set by the object initializer before StartStatusChecking is
                        // called on the new manager, which also gets the report object.
                        new RunStatusReportManager(reportObj, args.Context) { Interval = 60000 }.StartStatusChecking();
                    }
                }
                else
                {
                    throw new Exception("Main UI Exception");
                }
            }
            else if (reports != null && Forms.Views.JobUploadView.isEnergyJob == true)
            {
                // Energy jobs skip ShowReport and the toolbar lookup, and start polling straight
                // away.
                new RunStatusReportManager(reportObj, args.Context) { Interval = 60000 }.StartStatusChecking();
            }
            else
            {
                // Without a Report grouping the report is not shown, but the toolbar walk, button
                // disabling and polling below repeat the first branch step for step.
                var mainGraphics = m_context.CurrentApplication.GetChildByName("Graphics");
                CoolSimGraphicsWinManViewSpec viewSpec = null;
                if (mainGraphics is IGuiSpecSystem)
                {
                    ICommBase rootSpec = (mainGraphics as IGuiSpecSystem).GetChildByName("RootSpec");
                    if (rootSpec is RootNodeViewSpec)
                    {
                        ICommBase mainLink = (rootSpec as RootNodeViewSpec).GetChildByName("MainGraphicsLink");
                        if (mainLink is LinkRootViewSpec)
                        {
                            ICommBase design = (mainLink as LinkRootViewSpec).GetChildByName("Design");
                            if (design is TabViewSpec)
                            {
                                ICommBase tabViewSpec = (design as TabViewSpec).GetChildByName("Main Graphics");
                                if (tabViewSpec is CoolSimGraphicsWinManViewSpec)
                                {
                                    viewSpec = tabViewSpec as CoolSimGraphicsWinManViewSpec;
                                }
                            }
                        }
                    }
                }

                if (viewSpec != null)
                {
                    var toolbars = viewSpec.GetCommChildrenByName<ICommBase>("MainToolbar", true);

                    var senders = new List<ICommBase>(); //design toolbar buttons

                    foreach (var bar in toolbars)
                    {
                        if (bar.Name == "View Report" || bar.Name == "Run Job")
                        {
                            senders.Add(bar);
                        }
                    }
                    if (senders.Count > 0)
                    {
                        var buttonSenders = new List<ButtonViewSpec>();
                        foreach (var buttonSender in senders)
                        {
                            if (buttonSender != null && buttonSender is ButtonViewSpec)
                            {
                                ButtonViewSpec but = (ButtonViewSpec)buttonSender;
                                if (but.ControlProxy != null)
                                {
                                    but.ControlProxy.Enabled = false;
                                    buttonSenders.Add(but);
                                }
                                else
                                {
                                    throw new Exception("Main UI Exception");
                                }
                            }
                            else
                            {
                                throw new Exception("Main UI Exception");
                            }
                        }
                        args.Context.AddDataItem("Senders", buttonSenders);
                        new RunStatusReportManager(reportObj, args.Context) { Interval = 60000 }.StartStatusChecking();
                    }
                }
                else
                {
                    // A missing Main Graphics view throws here, just as in the first branch.
                    throw new Exception("Main UI Exception");
                }
            }
        }

    }
}
