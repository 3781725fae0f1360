/*
 * Builds the application's "Commands" GUI system and registers it with the current application,
 * then creates three panes under its root and fills them with commands and editor actions. Most
 * entries go to the common pane, three export commands go to the advanced pane, and the object
 * pane gets nothing in this method. The document-changed command is created paused and also kept
 * in m_docChanged for later use. The workflow actions read "Open" and "Import" entries from
 * this["WorkflowSystem"], so that system must already exist when this runs.
 */
#region

using System;
using System.IO;
using System.Reflection;
using System.Security.Permissions;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Commands;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.RSFLib;
using Welvoro.CoolSimRSFLib;


#endregion

namespace Welvoro.CoolSim
{
    public partial class CoolSimApplication : MainApplicationComm, IEngineHolder
    {
        #region Protected Fields

        /// <summary>
        /// The document changed command
        /// </summary>
        protected AddPropertyChanged m_docChanged;

        #endregion

        #region General System

        /// <summary>
        /// Creates the Commands system with its command panes
        /// </summary>
        /// <param name="context">The Comm Context</param>
        /// <returns>The newly created IGuiSpecSystem</returns>
        public virtual IGuiSpecSystem CreateGeneralSystem(ICommContext context)
        {
            // The new system is added to the application before any pane or command exists, so it
            // is registered even if a later step throws partway through.
            var app = context.CurrentApplication;
            var commandsSystem = new GuiSpecSystem {ManualSetup = true, Name = "Commands"};
            app.AddSystem(commandsSystem);

            // Direct cast: if the system's Root is not a ContainerComm this throws
            // InvalidCastException rather than continuing with null.
            var root = (ContainerComm) commandsSystem.Root;

            // Each pane is stored in the root under a string key; the three keys must stay
            // distinct for the panes to be told apart.
            var commonCommandsPane = new NullProxyViewSpec();
            root.Add("CommonCommands", commonCommandsPane);

            var objectCommandsPane = new NullProxyViewSpec();
            root.Add("ObjectCommands", objectCommandsPane);

            var advCommandsPane = new NullProxyViewSpec();
            root.Add("AdvancedCommands", advCommandsPane);

            // These editor actions get no explicit Name, unlike most commands added below.
            var importEditorAction = new ActionOpenImportEditor();
            commonCommandsPane.Add(importEditorAction);
            var energyEditorAction = new ActionOpenEnergyEditor();
            commonCommandsPane.Add(energyEditorAction);
            var advPostProcessingAction = new ActionOpenAdvPostProcessingEditor();
            commonCommandsPane.Add(advPostProcessingAction);

            // The guide is looked for in the directory of the entry assembly's file. If it is not
            // there, ProcessFileName falls back to explorer.exe, so the command still has a
            // process to launch instead of a missing path.
            var cmdQuickReference = new RunProcessDisconnectedCommand();
            cmdQuickReference.Name = "OpenQuickReference";
            var pdfPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location), "CoolSim 5.4 Quick Reference Guide.pdf");
            if (!File.Exists(pdfPath))
            {
                pdfPath = "explorer.exe";
            }
            cmdQuickReference.ProcessFileName = pdfPath;
            commonCommandsPane.Add(cmdQuickReference);


            // Same lookup and explorer.exe fallback as the first guide, with a different file
            // name.
            var cmdAutocadQuickReference = new RunProcessDisconnectedCommand();
            cmdAutocadQuickReference.Name = "OpenCoolsimForAutocadQuickReference";
            var coolsimPdfPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location), "Quick_Reference_Guide_For_CoolSim_For_AutoCAD.pdf");
            if (!File.Exists(coolsimPdfPath))
            {
                coolsimPdfPath = "explorer.exe";
            }
            cmdAutocadQuickReference.ProcessFileName = coolsimPdfPath;
            commonCommandsPane.Add(cmdAutocadQuickReference);

            // These two commands take a web address as ProcessFileName, and no existence check is
            // made for it.
            var cmdOnlineHelp = new RunProcessDisconnectedCommand();
            cmdOnlineHelp.Name = "OpenOnlineHelp";
            var trainingUrl = "https://vendor-training.example/training-material/";
            cmdOnlineHelp.ProcessFileName = trainingUrl;
            commonCommandsPane.Add(cmdOnlineHelp);

            var cmdEmailSupport = new RunProcessDisconnectedCommand();
            cmdEmailSupport.Name = "EmailSupport";
            var gmail = "https://mail.google.com/mail/?view=cm&fs=1&to=support@vendor-training.example&su=Support%20Request";
            cmdEmailSupport.ProcessFileName = gmail;
            commonCommandsPane.Add(cmdEmailSupport);

            // Save and Save As share the same data path token and differ only by the SaveAs flag
            // set on the second command.
            var cmdSave = new SavePackageCommand();
            cmdSave.Name = "CmdSave";
            cmdSave.DataPath = "$(CurrentPackage)";
            commonCommandsPane.Add(cmdSave);

            var cmdSaveAs = new SavePackageCommand();
            cmdSaveAs.Name = "CmdSaveAs";
            cmdSaveAs.DataPath = "$(CurrentPackage)";
            cmdSaveAs.SaveAs = true;
            commonCommandsPane.Add(cmdSaveAs);

            var cmdSavePic = new SavePictureCommand();
            cmdSavePic.Name = "CmdSavePicture";
            commonCommandsPane.Add(cmdSavePic);

            var cmdExport = new ExportCommand();
            cmdExport.Name = "CmdExportObject";
            commonCommandsPane.Add(cmdExport);

            var cmdNew = new ActionNewProject();
            cmdNew.Name = "CmdNew";
            commonCommandsPane.Add(cmdNew);

            // These three export commands are the only ones placed in the advanced pane. The two
            // catalog exports use the same type and differ only in ExportRawData.
            var cmdExLib = new ExportLibraryCommand();
            cmdExLib.Name = "CmdExpCurLib";
            advCommandsPane.Add(cmdExLib);

            var cmdExCat = new ExportCatalogCommand();
            cmdExCat.Name = "CmdExpCurCat";
            advCommandsPane.Add(cmdExCat);

            var cmdExCatRaw = new ExportCatalogCommand();
            cmdExCatRaw.Name = "CmdExpCurCatRaw";
            cmdExCatRaw.ExportRawData = true;
            advCommandsPane.Add(cmdExCatRaw);


            var cmdExit = new ExitCommand();
            cmdExit.Name = "CmdExit";
            commonCommandsPane.Add(cmdExit);

            // The workflow GUID comes from this["WorkflowSystem"]["Open"] through direct casts. If
            // the system or its "Open" entry is missing, or has another type, this throws, so the
            // workflow system must be set up first.
            var openWorkflowAction = new WorkflowStartAction();
            openWorkflowAction.Name = "OpenWorkflow";
            openWorkflowAction.WorkflowId = ((IGuidComm) ((IWorkflowSystem) this["WorkflowSystem"])["Open"]).GUID;
            commonCommandsPane.Add(openWorkflowAction);

            // Same lookup as above, keyed by "Import" instead of "Open".
            var importWorkflowAction = new WorkflowStartAction();
            importWorkflowAction.Name = "ImportWorkflow";
            importWorkflowAction.WorkflowId = ((IGuidComm)((IWorkflowSystem)this["WorkflowSystem"])["Import"]).GUID;
            commonCommandsPane.Add(importWorkflowAction);

            var cmdLoadLib = new LoadCracLibraryCommand();
            cmdLoadLib.Name = "LoadCracLibrary";
            cmdLoadLib.DataPath = "$(CurrentPackage)";
            commonCommandsPane.Add(cmdLoadLib);

            var cmdRunPro = new RunJobCommand();
            cmdRunPro.Name = "RunJob";
            commonCommandsPane.Add(cmdRunPro);

            var cmdVP = new ViewReportCommand();
            cmdVP.Name = "ViewReport";
            commonCommandsPane.Add(cmdVP);

            // Another ActionEnergyCanvas instance is added at the end under the name "2DCanvas".
            // Both stay in the pane as separate entries.
            var cmdLoadCanvas = new ActionEnergyCanvas();
            cmdLoadCanvas.Name = "LoadCanvas";
            commonCommandsPane.Add(cmdLoadCanvas);

            var cmdClearData = new ClearReportCommand();
            cmdClearData.Name = "ClearReportData";
            commonCommandsPane.Add(cmdClearData);

            var cmdExportPackMdl = new ExportParaModelCommand();
            cmdExportPackMdl.Name = "ExportForAirpack";
            commonCommandsPane.Add(cmdExportPackMdl);

            var cmdExportRunAirpack = new ExportAndLaunchAirpackCommand();
            // Some names, like this one, contain spaces. Any code that finds a command by name
            // must match the exact string.
            cmdExportRunAirpack.Name = "Export To Airpack And Launch Airpack";
            commonCommandsPane.Add(cmdExportRunAirpack);
            
            var cmdIntegrateReport = new IntegrateReportCommand();
            cmdIntegrateReport.Name = "IntegrateReportCommand";
            commonCommandsPane.Add(cmdIntegrateReport);

            var cmdTestText = new ExportReportCommand();
            cmdTestText.Name = "ExportReportCommand";
            commonCommandsPane.Add(cmdTestText);

            var cmdCSRPDF = new ExportCSRCommand();
            cmdCSRPDF.Name = "ExportCSRCommand";
            commonCommandsPane.Add(cmdCSRPDF);

            var cmdOpenBackups = new OpenBackupsCommand();
            cmdOpenBackups.Name = "OpenBackupsCommand";
            commonCommandsPane.Add(cmdOpenBackups);

            var cmdserverinitialize = new InitializeServerCommand();
            cmdserverinitialize.Name = "InitializeServerCommand";
            commonCommandsPane.Add(cmdserverinitialize);

            var cmdServerStatus = new GetRSFStatusCommand();
            cmdServerStatus.Name = "GetRSFStatus";
            commonCommandsPane.Add(cmdServerStatus);

            // The command starts paused and is kept in m_docChanged so other members of this class
            // can reach it. The field stays null until this method runs and is replaced if the
            // method runs again.
            var cmdDocChanged = new AddPropertyChanged();
            cmdDocChanged.IsPaused = true;
            cmdDocChanged.Name = "CmdAddPropChanged";
            cmdDocChanged.DataPath = "$(CurrentRootDocument)";
            m_docChanged = cmdDocChanged;
            commonCommandsPane.Add(cmdDocChanged);

            var cmdCheckVersion = new CheckLatestVersion();
            cmdCheckVersion.Name = "Check For Latest Version";
            // The data path points at an entry under the application's GUI root system rather than
            // at the current package or document.
            cmdCheckVersion.DataPath = "$(CurrentApplication)/Application Gui Root System/LatestApplicationVersionOnline";
            commonCommandsPane.Add(cmdCheckVersion);

            // Like the editor actions at the top, these two are added without a Name.
            var failureAnalysisAction = new ActionOpenCracFailureAnalysisEditor();
            commonCommandsPane.Add(failureAnalysisAction);

            var sensorConnectionAction = new ActionOpenSensorConnectionEditor();
            commonCommandsPane.Add(sensorConnectionAction);

            // COPY PASTE A CRAC FROM A BUILDING
            var copyPasteAction = new ActionOpenCopyPastePanel();
            copyPasteAction.Name = "OpenCopyPastePanel";
            commonCommandsPane.Add(copyPasteAction);

            var preSimReportAction = new ActionOpenPreSimulationReport();
            preSimReportAction.Name = "PreSimulationReport";
            commonCommandsPane.Add(preSimReportAction);

            // Names such as "Smart Measure" and "PowerView" differ from the action type names.
            // Lookups by name need the string given here, not the type name.
            var tapeMeasureAction = new ActionOpenTapeMeasureTool();
            tapeMeasureAction.Name = "Smart Measure";
            commonCommandsPane.Add(tapeMeasureAction);

             // RACK COLORING
            var rackColoringAction = new ActionRackColoring();
            rackColoringAction.Name = "PowerView";
            commonCommandsPane.Add(rackColoringAction);

            // CANVAS
            var canvasAction = new ActionOpenCanvas();
            canvasAction.Name = "CanvasButton";
            commonCommandsPane.Add(canvasAction);

            // SELECTABLE LINE CONNECTION
            var lineConnectionAction = new ActionDrawCanvasLine();
            lineConnectionAction.Name = "LineConnection";
            commonCommandsPane.Add(lineConnectionAction);
            // Three more entries follow straight on in the common pane. The last is the second
            // ActionEnergyCanvas, named "2DCanvas".
            var locationInfoAction = new ActionOpenLocationInformationEditor();
            locationInfoAction.Name = "LocationInformation";
            commonCommandsPane.Add(locationInfoAction);
            var energyCanvasAction = new ActionEnergyCanvas();
            energyCanvasAction.Name = "2DCanvas";
            commonCommandsPane.Add(energyCanvasAction);

            // The returned system has already been added to the application by the AddSystem call
            // above, so the caller receives it fully populated.
            return commandsSystem;
        }


        #endregion
    }
}
