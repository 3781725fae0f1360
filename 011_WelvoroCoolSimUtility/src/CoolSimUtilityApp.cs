/*
 * Sets up a CoolSim desktop application: it builds the GUI spec systems (canvas, commands,
 * graphics, messages, reports, startup), a rules system and the state-applier defaults for rooms
 * and CRACs, then drives their setup and play in a fixed order. Command-line arguments are turned
 * into menu items on the startup system, each with a play trigger whose actions run when the
 * startup system is played during InitializeSystems. A direct-import argument also builds a
 * three-step import, create and save workflow whose steps pass data to each other through property
 * copies keyed by GUIDs. BuildSystems fills the system fields that InitializeSystems and CloseOut
 * later use. Two events let outside code hook legacy file loading and CRAC folder import, and the
 * working directory is resolved from an environment variable, the registry or the user's documents
 * folder.
 */
namespace Welvoro.CoolSimUtility
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.IO;
    using System.Reflection;
    using System.Windows.Forms;

    using Welvoro;
    using Welvoro.Comm;
    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Extensions;
    using Welvoro.Comm.Graphics.Commands;
    using Welvoro.Comm.Gui.Actions;
    using Welvoro.Comm.Gui.Extensions;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.ViewSpecs;
    using Welvoro.Comm.Specs;
    using Welvoro.CoolSim;
    using Welvoro.CoolSim.Commands;
    using Welvoro.CoolSim.Comms;
    using Welvoro.CoolSim.Extensions;
    using Welvoro.CoolSim.Specs;
    using Welvoro.CoolSim.StateAppliers;

    using Microsoft.Win32;

    /// <summary>
    /// Handler type for ExternalLegacyLoader; it receives the file name passed to FireLegacyLoader.
    /// </summary>
    public delegate void LegacyLoader(string filename);

    /// <summary>
    /// Handler type for ExternalLegacyCRACImport; it receives the folder passed to
    /// FireLegacyCRACImport.
    /// </summary>
    public delegate void LegacyImportCRAC(string folder);

    /// <summary>
    /// Application subclass that overrides the system factories and lifecycle of
    /// CoolSimApplication; the base class supplies the fields such as m_workflowSystem and
    /// m_appStartupSystem that these methods fill and use.
    /// </summary>
    public class CoolSimUtilityApp : CoolSimApplication
    {
        /// <summary>
        /// Exposes m_dropLegacy; processArgs also sets it from the -keeplegacy and -droplegacy
        /// switches.
        /// </summary>
        public bool DropLegacyData
        {
            get { return this.m_dropLegacy; }
            set { this.m_dropLegacy = value; }
        }

        /// <summary>
        /// Starts true, so legacy data is dropped unless a caller or the -keeplegacy switch clears
        /// it.
        /// </summary>
        private bool m_dropLegacy = true;

        /// <summary>
        /// Null while no handler is subscribed, which is why FireLegacyLoader checks it first.
        /// </summary>
        public event LegacyLoader ExternalLegacyLoader;

        /// <summary>
        /// Null while no handler is subscribed; FireLegacyCRACImport checks for that before
        /// invoking.
        /// </summary>
        public event LegacyImportCRAC ExternalLegacyCRACImport;

        #region CanvasSystem
        /// <summary>
        /// Builds the canvas tree root, then the "CanvasLink" link, then a "Canvas" tab holding the
        /// canvas graphics window manager. ManualSetup is set before the system is registered, and
        /// the system is registered with the application before its tree is filled in.
        /// </summary>
        public override IGuiSpecSystem CreateCanvasSystem(ICommContext context)
        {
            IApplicationComm app = context.CurrentApplication;

            IGuiSpecSystem sys = new GuiSpecSystem();
            sys.ManualSetup = true;
            sys.Name = "Canvas";
            RootNodeViewSpec root = sys.Root;
            app.AddSystem(sys);

            // LINK
            LinkRootViewSpec main = new LinkRootViewSpec();
            root.Add("CanvasLink", main);

            TabViewSpec canvas = new TabViewSpec();
            canvas.Name = "Canvas";
            canvas.Label = "Canvas";
            main.Add(canvas);

            CSCanvasGraphicsWinManViewSpec csCanvas = new CSCanvasGraphicsWinManViewSpec();
            csCanvas.Name = "Canvas Graphics";
            canvas.Add(csCanvas);

            return sys;
        }
        #endregion

        #region WorkflowSystem

        /// <summary>
        /// Returns the base workflow system unchanged; the default workflows it would otherwise
        /// receive are suppressed by the empty createDefaultWorkflows below.
        /// </summary>
        public override IWorkflowSystem CreateWorkflowSystem(ICommContext context)
        {
            IWorkflowSystem sys = base.CreateWorkflowSystem(context);

            return sys;
        }

        /// <summary>
        /// Creates a node named "ImportLegacyAction" whose entering action is a DirectImportCommand
        /// carrying the given share of overall progress. The command is also returned through the
        /// ref parameter, so the caller can address its properties by GUID when wiring copy
        /// actions.
        /// </summary>
        protected virtual IWorkflowNodeComm getDirectImportWorkflowNode(double percent, ICommContext context, ref ICommandBase command)
        {
            WorkflowNodeComm node = new WorkflowNodeComm();
            node.Name = "ImportLegacyAction";

            DirectImportCommand import = new DirectImportCommand();
            import.ProgressPercent = percent;
            node.EnteringActions.Add(import);
            addStandardAndExpression(node, import.GUID);

            // Hands the import command back so createImportWorkflow can target its FileName and
            // read its ResultData.
            command = import;

            return node;
        }

        /// <summary>
        /// Same pattern as the direct-import node, but the entering action is a
        /// CreateFromLegacyThreadedAction; the caller uses its GUID to feed in GraphicsDocument and
        /// later to read it back out.
        /// </summary>
        protected virtual IWorkflowNodeComm getCreateFromLegacyWorkflowNode(double percent, ICommContext context, ref ICommandBase command)
        {
            WorkflowNodeComm node = new WorkflowNodeComm();
            node.Name = "CreateFromLegacyThreaded";

            CreateFromLegacyThreadedAction create = new CreateFromLegacyThreadedAction();
            create.ProgressPercent = percent;
            command = create;


            addStandardAndExpression(node, create.GUID);
            node.EnteringActions.Add(create);

            return node;
        }

        /// <summary>
        /// Builds the import workflow as three nodes. The import node's FileName comes from the
        /// ImportFilename property at dataPath. The import's ResultData becomes the create step's
        /// GraphicsDocument. That GraphicsDocument becomes the save step's DataPath, and the
        /// SaveFilename property at dataPath becomes its FileName. dataPath is the GUID of an
        /// object holding those named values; processArgs passes the startup menu item that carries
        /// them.
        /// </summary>
        protected override IWorkflowRootComm createImportWorkflow(string dataPath, ICommContext context)
        {
            WorkflowRootComm workflow = new WorkflowRootComm();

            workflow.Name = "Import";
            ICommandBase importDirectCommand = null;
            // The progress shares are 40 for import, 20 for create and 40 for save, which add up
            // to 100.
            IWorkflowNodeComm importDirectNode = this.getDirectImportWorkflowNode(40, context, ref importDirectCommand);

            ICommandBase createLegacyCommand = null;
            IWorkflowNodeComm createLegacyWorkflowNode = this.getCreateFromLegacyWorkflowNode(20, context, ref createLegacyCommand);

            ICommandBase saveCommand = null;
            IWorkflowNodeComm saveNode = this.getSaveWorkflowNode(40, context, ref saveCommand);

            // Nodes go in as import, create, save; each later node's copy action reads a property
            // of the command in the node before it.
            workflow.Add(importDirectNode);
            workflow.Add(createLegacyWorkflowNode);
            workflow.Add(saveNode);

            //connect it all together:
            //Import
            // assign import package
            CopyPropertyCommand copyImportPackage = new CopyPropertyCommand();
            copyImportPackage.SourcePath = dataPath;
            copyImportPackage.SourceName = "ImportFilename";
            copyImportPackage.DestinationPath = importDirectCommand.GUID;
            copyImportPackage.DestinationName = "FileName";
            // Inserted at position 0 so the file name is copied into the import command ahead of
            // that command in the node's entering actions.
            importDirectNode.EnteringActions.Add(copyImportPackage, 0);

            // Create 
            CopyPropertyCommand copyPackageToGraphics = new CopyPropertyCommand();
            copyPackageToGraphics.SourcePath = importDirectCommand.GUID;
            copyPackageToGraphics.SourceName = "ResultData";
            copyPackageToGraphics.DestinationPath = createLegacyCommand.GUID;
            copyPackageToGraphics.DestinationName = "GraphicsDocument";
            // Also placed at position 0, ahead of the create action, so the graphics document is
            // set before creation runs.
            createLegacyWorkflowNode.EnteringActions.Add(copyPackageToGraphics, 0);
            //Save
            CopyPropertyCommand graphicsObjectToSave = new CopyPropertyCommand();
            graphicsObjectToSave.SourcePath = createLegacyCommand.GUID;
            graphicsObjectToSave.SourceName = "GraphicsDocument";
            graphicsObjectToSave.DestinationPath = saveCommand.GUID;
            graphicsObjectToSave.DestinationName = "DataPath";
            // Both save copies are inserted at position 0; saveNodeFile goes in afterwards and so
            // ends up first, and both stay ahead of the save command itself.
            saveNode.EnteringActions.Add(graphicsObjectToSave, 0);

            CopyPropertyCommand saveNodeFile = new CopyPropertyCommand();
            saveNodeFile.SourcePath = dataPath;
            saveNodeFile.SourceName = "SaveFilename";
            saveNodeFile.DestinationPath = saveCommand.GUID;
            saveNodeFile.DestinationName = "FileName";
            saveNode.EnteringActions.Add(saveNodeFile, 0);

            return workflow;
        }

        /// <summary>
        /// Left empty, so no default workflows are registered; the only workflow this class makes
        /// is the startup import built in processArgs.
        /// </summary>
        protected override void createDefaultWorkflows(IWorkflowSystem system, ICommContext context)
        { }
        #endregion

        #region GeneralSystem
        /// <summary>
        /// Builds the "Commands" system with two proxy containers. Every command here goes into
        /// "CommonCommands", and "ObjectCommands" gets no children in this method. Commands that
        /// work on data are bound to the current package through the "$(CurrentPackage)" path.
        /// </summary>
        public override IGuiSpecSystem CreateGeneralSystem(ICommContext context)
        {
            IApplicationComm app = context.CurrentApplication;
            IGuiSpecSystem sys = new GuiSpecSystem();
            sys.ManualSetup = true;
            sys.Name = "Commands";
            app.AddSystem(sys);

            //GUI: Root section
            RootNodeViewSpec r = sys.Root;
            NullProxyViewSpec p = new NullProxyViewSpec();
            r.Add("CommonCommands", p);
            NullProxyViewSpec o = new NullProxyViewSpec();
            r.Add("ObjectCommands", o);

            SaveCommand saveAction = new SaveCommand();
            saveAction.Name = "CmdSave";
            saveAction.DataPath = "$(CurrentPackage)";
            p.Add(saveAction);

            OpenCommand openAction = new OpenCommand();
            openAction.Name = "CmdOpen";
            openAction.DataPath = "$(CurrentPackage)";
            p.Add(openAction);

            DirectImportCommand importDirectAction = new DirectImportCommand();
            importDirectAction.Name = "CmdDirectImport";
            importDirectAction.DataPath = "$(CurrentPackage)";
            p.Add(importDirectAction);

            LoadCracLibraryCommand loadCRACAction = new LoadCracLibraryCommand();
            loadCRACAction.Name = "LoadCracLibrary";
            loadCRACAction.DataPath = "$(CurrentPackage)";
            p.Add(loadCRACAction);

            RunJobCommand runModelAction = new RunJobCommand();
            runModelAction.Name = "RunJob";
            p.Add(runModelAction);

            ViewReportCommand viewReportAction = new ViewReportCommand();
            viewReportAction.Name = "ViewReport";
            p.Add(viewReportAction);

            ExportParaModelCommand exportParaModelAction = new ExportParaModelCommand();
            exportParaModelAction.Name = "ExportParaModel";
            p.Add(exportParaModelAction);

            ExportEnergyParaCommand exportEnergyParaAction = new ExportEnergyParaCommand();
            exportEnergyParaAction.Name = "ExportEnergyPara";
            p.Add(exportEnergyParaAction);

            ExportAndLaunchAirpackCommand exportAndLaunchAirpackAction = new ExportAndLaunchAirpackCommand();
            exportAndLaunchAirpackAction.Name = "ExportToAirpack";
            p.Add(exportAndLaunchAirpackAction);

            // Created paused and bound to the current document; storing it in m_docChanged gives
            // other code of the class a handle to this same command instance.
            AddPropertyChanged apc = new AddPropertyChanged();
            apc.IsPaused = true;
            apc.Name = "CmdAddPropChanged";
            apc.DataPath = "$(CurrentDocument)";
            this.m_docChanged = apc;
            p.Add(apc);

            return sys;
        }
        #endregion

        #region GraphicsSystem
        /// <summary>
        /// Builds the graphics tree root, then the "MainGraphicsLink" link, then a "Design" tab
        /// holding the main CoolSim graphics window manager, in the same shape as the canvas
        /// system.
        /// </summary>
        public override IGuiSpecSystem CreateGraphicsSystem(ICommContext context)
        {
            IApplicationComm app = context.CurrentApplication;

            IGuiSpecSystem sys = new GuiSpecSystem();
            sys.ManualSetup = true;
            sys.Name = "Graphics";
            RootNodeViewSpec root = sys.Root;
            app.AddSystem(sys);

            // LINK
            LinkRootViewSpec main = new LinkRootViewSpec();
            root.Add("MainGraphicsLink", main);

            TabViewSpec tab1Design = new TabViewSpec();
            tab1Design.Name = "Design";
            tab1Design.Label = "Design";
            main.Add(tab1Design);

            CoolSimGraphicsWinManViewSpec csGraphics = new CoolSimGraphicsWinManViewSpec();
            csGraphics.Name = "Main Graphics";
            tab1Design.Add(csGraphics);

            return sys;
        }
        #endregion

        #region ApplicationControl
        /// <summary>
        /// Adds nothing to the base initialization; it is only an override point.
        /// </summary>
        public override void InitializeApplication(ICommContext context)
        {
            base.InitializeApplication(context);
        }

        #region CommandLine
        /// <summary>
        /// First pass: sets m_dropLegacy from the legacy switches, where -keeplegacy wins and stops
        /// the scan. Both "-droplegacy -keeplegacy" and "-keeplegacy -droplegacy" leave it false,
        /// and "-droplegacy" alone leaves it true. Then the base handles its own arguments, and a
        /// second pass turns the remaining unhandled ones into startup menu items with play
        /// triggers.
        /// </summary>
        protected override void processArgs()
        {
            foreach (String str in this.CommandLineArguments)
            {
                if (str == "-keeplegacy")
                {
                    this.m_dropLegacy = false;
                    break;
                }

                if (str == "-droplegacy")
                {
                    this.m_dropLegacy = true;
                }
            }

            base.processArgs();

            if (CommandLineArguments.Count > 0)
            {

                for (int i = 0; i < CommandLineArguments.Count; i++)
                {
                    // Arguments already claimed, by the base or by an earlier step of this loop,
                    // are skipped.
                    if (getIsArgHandled(i, Session.CurrentContext))
                    {
                        continue;
                    }

                    // Matches "-import" when another argument follows it, or any existing path
                    // whose lower-cased name ends in ".dtc". Example: for "-import a.dtc out.pkg",
                    // index 0 and then index 1 are marked handled, and if a.dtc exists index 2
                    // becomes the save file name, leaving i at 2.
                    if ((CommandLineArguments[i] == "-import" && i < CommandLineArguments.Count - 1) ||
                        (File.Exists(CommandLineArguments[i]) && CommandLineArguments[i].ToLower().EndsWith(".dtc")))
                    {
                        //Import "Filename"
                        String importFilename = CommandLineArguments[i];
                        this.setArgHandled(i, true, Session.CurrentContext);
                        // With the explicit switch, the file name is the next argument and i
                        // advances onto it.
                        if (importFilename == "-import")
                        {
                            importFilename = CommandLineArguments[++i];
                            setArgHandled(i, true, Session.CurrentContext);
                        }

                        // If the file is missing, its arguments remain marked as handled but
                        // nothing is scheduled.
                        if (File.Exists(importFilename))
                        {
                            RootNodeViewSpec startupRoot = m_appStartupSystem.Root;
                            // The menu item's GUID is the dataPath for the workflow, and its
                            // StringComm children named ImportFilename and SaveFilename are the
                            // properties the copy actions read.
                            MenuItemViewSpec newItem = new MenuItemViewSpec
                            {
                                Name = "ImportDirectItem_Startup",
                                Label = "ImportDirect",
                                PassEventsToActions = true,
                                DataPath = "$(CurrentPackage)"
                            };
                            startupRoot.Add(newItem);

                            StringComm import = new StringComm();
                            import.Name = "ImportFilename";
                            import.Value = importFilename;
                            newItem.Add(import);

                            // The next argument, if one exists and is not already handled, is
                            // taken as the save file name with no further checks.
                            if (i + 1 < CommandLineArguments.Count)
                            {
                                if (!getIsArgHandled(i + 1, Session.CurrentContext))
                                {
                                    i = i + 1;
                                    setArgHandled(i, true, Session.CurrentContext);
                                    StringComm saveDir = new StringComm();
                                    saveDir.Name = "SaveFilename";
                                    saveDir.Value = CommandLineArguments[i];
                                    newItem.Add(saveDir);
                                }
                            }

                            // Builds the import workflow against this menu item and registers it
                            // with the workflow system, which InitializeSystems initializes before
                            // the startup system plays.
                            IWorkflowRootComm wf = createImportWorkflow(newItem.GUID, ((ICommBase)this).CurrentContext);
                            wf.Name = @"ImportDirect_OnStartOnly";
                            m_workflowSystem.Add(wf);

                            //Worflow Action
                            WorkflowStartAction IDWFStartAction = new WorkflowStartAction();
                            IDWFStartAction.WorkflowId = wf.GUID;

                            List<ICommandBase> actions = new List<ICommandBase>();
                            actions.Add(IDWFStartAction);

                            ActionRunTrigger playTrigger = new ActionRunTrigger();
                            playTrigger.Name = "PlayTrigger";

                            newItem.AddTrigger(playTrigger, actions);
                        }
                    }
                    else if (CommandLineArguments[i] == "-importcraclib" && i < CommandLineArguments.Count - 1)
                    {
                        setArgHandled(i, true, Session.CurrentContext);
                        string craclibName = CommandLineArguments[++i];
                        setArgHandled(i, true, Session.CurrentContext);

                        // A load action is only scheduled if the folder exists; it is run by a
                        // play trigger on its own startup menu item.
                        if (Directory.Exists(craclibName))
                        {
                            RootNodeViewSpec startupRoot = m_appStartupSystem.Root;
                            MenuItemViewSpec newItem = new MenuItemViewSpec
                            {
                                Name = "ImportCRACLibrarayItem_Startup",
                                Label = "ImportCRACLibraray",
                                PassEventsToActions = true
                            };
                            startupRoot.Add(newItem);

                            DirectLoadCracLibraryCommand loadCRAC = new DirectLoadCracLibraryCommand();
                            loadCRAC.Name = "LoadCRACLibrary";
                            loadCRAC.FileName = craclibName;

                            List<ICommandBase> actions = new List<ICommandBase>();
                            actions.Add(loadCRAC);

                            ActionRunTrigger playTrigger = new ActionRunTrigger();
                            playTrigger.Name = "PlayTrigger";

                            newItem.AddTrigger(playTrigger, actions);
                        }
                    }

                    if (CommandLineArguments[i] == "-importdata" &&
                        i + 2 < CommandLineArguments.Count &&
                        File.Exists(CommandLineArguments[i + 1]))
                    {
                        String file = CommandLineArguments[i + 1];
                        String dest = CommandLineArguments[i + 2];
                        setArgHandled(i, true, Session.CurrentContext);
                        setArgHandled(i + 1, true, Session.CurrentContext);
                        setArgHandled(i + 2, true, Session.CurrentContext);
                        i = i + 2;
                        if (File.Exists(file))
                        {
                            RootNodeViewSpec startupRoot = m_appStartupSystem.Root;
                            MenuItemViewSpec newItem = new MenuItemViewSpec
                            {
                                Name = "ImportDataItem_Startup",
                                Label = "ImportData",
                                PassEventsToActions = true
                            };
                            startupRoot.Add(newItem);

                            ImportDataCommand importData = new ImportDataCommand();
                            // The destination becomes the menu item's DataPath, while the import
                            // command is given only the file name.
                            newItem.DataPath = dest;
                            importData.FileName = file;

                            List<ICommandBase> actions = new List<ICommandBase>();
                            actions.Add(importData);

                            ActionRunTrigger playTrigger = new ActionRunTrigger();
                            playTrigger.Name = "PlayTrigger";

                            newItem.AddTrigger(playTrigger, actions);
                        }
                    }
                }
            }
        }
        #endregion

        #region MessageSystem

        /// <summary>
        /// Creates an empty "MessageView" system with ManualSetup set and adds it to the
        /// application. InitializeSystems calls this again, and the second instance replaces the
        /// one made in BuildSystems.
        /// </summary>
        public override IGuiSpecSystem CreateMessageSystem(ICommContext context)
        {
            IApplicationComm app = context.CurrentApplication;

            GuiSpecSystem sys = new GuiSpecSystem();
            sys.Name = "MessageView";
            sys.ManualSetup = true;
            IGuiSpecSystem retSys = sys;
            app.Add(retSys);

            return retSys;

        }
        #endregion

        #region ReportSystem
        /// <summary>
        /// Creates an empty "Reports" system with ManualSetup set and adds it to the application.
        /// </summary>
        public override IGuiSpecSystem CreateReportSystem(ICommContext context)
        {
            IApplicationComm app = context.CurrentApplication;

            GuiSpecSystem sys = new GuiSpecSystem();
            sys.ManualSetup = true;
            sys.Name = "Reports";
            IGuiSpecSystem retSys = sys;
            app.Add(retSys);

            return retSys;

        }
        #endregion

        #region StateApplierSystem
        /// <summary>
        /// Builds the state-applier system. Its "Defaults" applier gets defaults for the room and
        /// CRAC types, plus a room group with an "Edit" action, and the system also receives an
        /// "Actions" applier. For each type, a stored preference under "General" with the key
        /// "Default_" plus the type name wins; otherwise built-in property values are used. The
        /// cast of the "Preferences" entry to PreferencesComm throws InvalidCastException if that
        /// entry has another type.
        /// </summary>
        public override IStateApplierSpecSystem CreateStateAppliersSystem(ICommContext context)
        {
            IApplicationComm app = context.CurrentApplication;
            PreferencesComm prefContainer = (PreferencesComm)app["Preferences"];

            IStateApplierSpecSystem sys = new StateAppliersSpecSystem();
            sys.Name = "StateAppliers";

            IStateApplierSpecSystem main = sys;

            //Defaults section
            StateApplierContainer defaultSection = new StateApplierContainer();
            defaultSection.Name = "Main";
            main.Add(defaultSection);

            DefaultsStateApplier defaultContainer = new DefaultsStateApplier();
            defaultContainer.Name = "Defaults";

            //Actions section
            ActionsStateApplier actions = new ActionsStateApplier();
            actions.Name = "Actions";

            Dictionary<string, string> objectPropertyApplier = new Dictionary<string, string>();
            //Room[]
            string room = "Welvoro.CoolSim.Comms.Room";
            string roomKey = "Default_" + room;
            if (prefContainer.HasPreference("General", roomKey, context))
            {
                // A stored preference container is renamed to the full type name, which matches
                // the TypeGroup that the room editor uses below.
                IStateApplierContainer roomDefault = (IStateApplierContainer)prefContainer.GetPreferenceObject("General", roomKey, context);
                roomDefault.Name = room;
                defaultContainer.Add(roomDefault);
            }
            else
            {
                // Built-in room values are strings that include their units, for example "30.0 ft"
                // for each horizontal size and "1.225 kg/m3" for density.
                objectPropertyApplier["Name"] = "Room";
                objectPropertyApplier["Floor Tile Size"] = "2.0 ft";
                objectPropertyApplier["Size.X"] = "30.0 ft";
                objectPropertyApplier["Size.Y"] = "10.0 ft";
                objectPropertyApplier["Size.Z"] = "30.0 ft";
                objectPropertyApplier["Supply Plenum Height"] = "1.5 ft";
                objectPropertyApplier["Return Plenum Height"] = "0.0 ft";
                objectPropertyApplier["Tile Leakage Percent"] = "0";
                objectPropertyApplier["Density"] = "1.225 kg/m3";
                defaultContainer.AddDefaultForType(room, objectPropertyApplier);
            }

            //Room
            objectPropertyApplier.Clear();
            // Groups the room type with an "Edit" action of the editor-opening action type.
            TypeGroupStateApplier roomEditor = new TypeGroupStateApplier();
            roomEditor.Name = "Room";
            roomEditor.TypeGroup = room;
            ActionStateApplier roomAction = new ActionStateApplier();
            roomAction.Name = "Edit";
            roomAction.ActionType = "Welvoro.CoolSim.Actions.ActionOpenEditor";
            roomEditor.Add(roomAction);
            defaultContainer.Add(roomEditor);

            //Crac
            string crac = "Welvoro.CoolSim.Comms.Crac";
            string cracKey = "Default_" + crac;
            if (prefContainer.HasPreference("General", cracKey, context))
            {
                IStateApplierContainer cracDefault = (IStateApplierContainer)prefContainer.GetPreferenceObject("General", cracKey, context);
                cracDefault.Name = crac;
                defaultContainer.Add(cracDefault);
            }
            else
            {
                objectPropertyApplier["Name"] = "Crac";
                objectPropertyApplier["IsInheriting"] = "True";
                objectPropertyApplier["ReferenceId"] = "94421b84-af20-417c-9f40-d39e35feef38";
                defaultContainer.AddDefaultForType(crac, objectPropertyApplier);
            }
            // The defaults container is added only after all its children are in place, and the
            // system is registered with the application last.
            sys.Add(defaultContainer);
            sys.Add(actions);
            app.Add(sys);

            return sys;
        }
        #endregion

        #region StartupSystem
        /// <summary>
        /// Creates an empty "Startup" system; processArgs adds menu items to m_appStartupSystem's
        /// root, and InitializeSystems plays that system.
        /// </summary>
        public override IGuiSpecSystem CreateStartupSystem(ICommContext context)
        {
            IApplicationComm app = context.CurrentApplication;

            GuiSpecSystem sys = new GuiSpecSystem();
            sys.ManualSetup = true;
            sys.Name = "Startup";
            IGuiSpecSystem retSys = sys;
            app.AddSystem(retSys);

            return retSys;

        }

        /// <summary>
        /// Sets the state to BuildingSystems, creates the graphics engine, then the rules system
        /// with its access keys refreshed, then macros, the GUI shell systems, general commands,
        /// graphics, tasks, messages, reports and canvas. The startup and workflow systems that
        /// InitializeSystems uses are not created in this method.
        /// </summary>
        public override void BuildSystems(ICommContext context)
        {
            this.ApplicationState = ApplicationStateType.BuildingSystems;
            m_graphicsEngine = new CoolSimGraphicsComm();
            base.AddSystem(m_graphicsEngine);

            //Rule System
            m_rulesSystem = CreateRulesSystem(context);
            m_rulesSystem.RefreshAccessKeys();

            //Macros
            m_macrosSystem = base.CreateMacrosSystem(context);

            //Gui
            m_appGuiSystem = CreateAppGuiSystem(context);
            m_browserPanel = CreateBrowserPanelSystem(context);
            m_menus = CreateMenuSystem(context);
            m_dialogs = CreateDialogSystem(context);

            //General Commands
            m_generalCommands = CreateGeneralSystem(context);
            m_graphicsSystem = CreateGraphicsSystem(context);
            m_tasksSystem = CreateTasksSystem(context);

            m_messageSystem = CreateMessageSystem(context);
            m_reportSystem = CreateReportSystem(context);

            m_canvasSystem = CreateCanvasSystem(context);
        }

        /// <summary>
        /// Runs setup in a fixed order: the resource map, graphics engine, libraries, workflow
        /// system, then the full startup lifecycle from InitializeSystem through Setup, Build and
        /// FinalInitialize to Play. After that come the after-startup scripts, rule compilation,
        /// the recreated message system, command, report and dialog setup, and the before-play
        /// scripts. Finally the state becomes Playing, general commands and reports play, late
        /// scripts run, and access keys are refreshed.
        /// </summary>
        public override void InitializeSystems(ICommContext context)
        {
            this.InitializeResourceMap(context);
            m_graphicsEngine.InitializeSystem(context);

            this.InitializeLibraries(context);
            //WF

            m_workflowSystem.InitializeSystem(context);

            //APP Startup Actions
            m_appStartupSystem.InitializeSystem(context);
            m_appStartupSystem.Setup(context);
            m_appStartupSystem.Build(context);
            m_appStartupSystem.FinalInitialize(context);
            // Playing the startup system fires the play triggers added in processArgs. This is why
            // the workflow system is initialized just before, since the import start action refers
            // to a workflow in it.
            m_appStartupSystem.Play(context);

            this.runScripts(this.m_scriptsAfterStartup, context);
            m_rulesSystem.CompileRules(context);

            //Create after rooms
            m_messageSystem = CreateMessageSystem(CurrentContext);
            m_generalCommands.InitializeSystem(context);
            m_messageSystem.InitializeSystem(context);
            m_reportSystem.InitializeSystem(context);

            m_dialogs.InitializeSystem(context);
            m_reportSystem.Setup(context);
            this.runScripts(m_scriptsBeforePlay, context);

            //PLAY:
            this.ApplicationState = ApplicationStateType.Playing;
            m_generalCommands.Play(context);
            m_reportSystem.Play(context);
            this.runScripts(this.m_scriptsLate, context);
            m_rulesSystem.RefreshAccessKeys();
        }
        #endregion

        #region LegacyLoaderEvents

        /// <summary>
        /// Wraps the handler in a new LegacyLoader and subscribes it; subscribing the same method
        /// twice makes it run twice per FireLegacyLoader call.
        /// </summary>
        public void AddLegacyLoader(LegacyLoader loader)
        {
            this.ExternalLegacyLoader += new LegacyLoader(loader);
        }

        /// <summary>
        /// Does nothing without subscribers; otherwise handlers run in subscription order, and an
        /// exception from one stops the rest and reaches the caller.
        /// </summary>
        public void FireLegacyLoader(string filename)
        {
            if (ExternalLegacyLoader != null)
            {
                ExternalLegacyLoader.Invoke(filename);
            }
        }

        /// <summary>
        /// Subscribes the handler directly; repeated subscriptions run once each per fire.
        /// </summary>
        public void AddLegacyCRACImport(LegacyImportCRAC loader)
        {
            this.ExternalLegacyCRACImport += loader;
        }

        /// <summary>
        /// Same invocation rules as FireLegacyLoader, passing the folder to every subscribed
        /// handler.
        /// </summary>
        public void FireLegacyCRACImport(string folder)
        {
            if (ExternalLegacyCRACImport != null)
            {
                ExternalLegacyCRACImport.Invoke(folder);
            }
        }
        #endregion

        #region PreferenceSystem
        /// <summary>
        /// Lets the base set up preferences, then casts the "Preferences" entry to
        /// IPreferencesComm, which throws InvalidCastException if the entry has another type.
        /// </summary>
        public override void InitializePreferences(ICommContext context)
        {
            base.InitializePreferences(context);

            IPreferencesComm pref = (IPreferencesComm)this["Preferences"];
        }
        #endregion

        #region CloseSequence
        /// <summary>
        /// Sets the state to Closing, then closes general commands, messages, reports and the
        /// graphics engine before the base shutdown runs.
        /// </summary>
        public override void CloseOut(ICommContext context)
        {
            this.ApplicationState = ApplicationStateType.Closing;
            m_generalCommands.CloseSystem(context);

            //Still may need disposing - but might be better to do that at shutdown, after app has been closed - in finalize phase.
            m_messageSystem.CloseSystem(context);
            m_reportSystem.CloseSystem(context);
            m_graphicsEngine.CloseSystem(context);
            base.CloseOut(context);
        }
        #endregion
        #endregion

        #region Version Methods

        /// <summary>
        /// Reads the product name from the version resource of the file at the executing assembly's
        /// location.
        /// </summary>
        public override string GetProductName()
        {
            FileVersionInfo fv = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location);
            return fv.ProductName;
        }

        /// <summary>
        /// Reads the product version from the same version resource as GetProductName.
        /// </summary>
        public override string GetProductVersion()
        {
            FileVersionInfo fv = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location);
            return fv.ProductVersion;
        }
        #endregion

        #region General Support

        /// <summary>
        /// Resolution order: the COOLSIM_WORKAREA environment variable; then the "WorkingDir" value
        /// under SOFTWARE\company\product, opened read-only in the current user hive and then the
        /// local machine hive; then the documents folder joined with the product name. The product
        /// name comes from base.GetProductName. A missing "WorkingDir" value converts to an empty
        /// string, so it falls through to the documents folder.
        /// </summary>
        public override string GetWorkingDirectory(ICommContext context)
        {
            string wdir = Environment.GetEnvironmentVariable("COOLSIM_WORKAREA");
            if (string.IsNullOrEmpty(wdir))
            {
                string companyName = this.GetCompanyName();
                string projectName = base.GetProductName();                
                RegistryKey key = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\" + companyName + @"\" + projectName, false);
                if (key == null)
                {
                    key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\" + companyName + @"\" + projectName, false);
                }
                if (key != null)
                {
                    wdir = Convert.ToString(key.GetValue("WorkingDir"));
                    key.Close();
                }

                if(string.IsNullOrEmpty(wdir))
                {
                    wdir = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + System.IO.Path.DirectorySeparatorChar + projectName;                    
                }
            }

            // Publishes the chosen directory to this process and any child processes it starts;
            // the legacy reader (PriroLio getUserWorkingDir) finds its CoolSim_Files there.
            Environment.SetEnvironmentVariable("COOLSIM_LEGECY_WORKING_DIR", wdir);
            return wdir;
        }
        #endregion

        #region OtherSystems
        /// <summary>
        /// Creates a "Rules" system holding one "Main" rules container; unlike the GUI systems, it
        /// is not added to the application here.
        /// </summary>
        public override IRuleSpecSystem CreateRulesSystem(ICommContext context)
        {
            IApplicationComm app = context.CurrentApplication;

            RuleSpecSystem rsys = new RuleSpecSystem();
            rsys.Name = "Rules";
            IRuleSpecSystem retSys = rsys;
            RulesContainer cont = new RulesContainer();
            cont.Name = "Main";
            retSys.Add(cont);
            return retSys;
        }

        /// <summary>
        /// Always returns true, so a package may close whatever the notify flag or package state.
        /// </summary>
        public override Boolean IsOkToClosePackage(IPackageComm package, bool notify, ICommContext context)
        {
            return true;
        }
        #endregion
    }
}
