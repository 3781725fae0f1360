namespace Welvoro.CoolSim {
    using System;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Graphics.Commands;
    using Welvoro.Comm.Graphics.Interfaces;
    using Welvoro.Comm.Gui.Actions;
    using Welvoro.Comm.Gui.Extensions;
    using Welvoro.Comm.Gui.Forms;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Triggers;
    using Welvoro.Comm.Gui.ViewSpecs;
    using Welvoro.CoolSim.Actions;
    using Welvoro.CoolSim.Commands;
    using Welvoro.CoolSim.Specs;
    using Welvoro.Graphics.Base;

    /// <summary>
    /// Main application
    /// </summary>
    public partial class CoolSimApplication : MainApplicationComm, IEngineHolder {
        /// <summary>
        /// Builds the application's GUI spec tree and registers it with the current application.
        /// The returned system is the same instance already added through app.AddSystem, so callers
        /// must not add it a second time. Also assigns m_appSpec, which is replaced on every call.
        /// </summary>
        public virtual IGuiSpecSystem CreateAppGuiSystem(ICommContext context) {
            IApplicationComm app = context.CurrentApplication;

            // create application gui system
            IGuiSpecSystem appGuiSystem = new AppGuiSpecSystem();
            // ManualSetup is set before anything is attached to the root, so the system starts out
            // flagged for manual setup while its tree is still being filled below.
            appGuiSystem.ManualSetup = true;
            appGuiSystem.Name = "Application Gui Root System";

            // Root is read once here and kept in a local. Every spec built afterwards hangs
            // beneath it, through m_appSpec.
            RootNodeViewSpec appGuiRoot = appGuiSystem.Root;

            // add gui system to application
            app.AddSystem(appGuiSystem);

            // create application layout specification
            m_appSpec = new CoolSimAppViewSpec();
            // This name is also stored in the data store under "Application.RequestShowTasks" a
            // few lines down. The data item copies the name and GUID at that moment, so renaming
            // later in this method would leave the two out of step.
            m_appSpec.Name = "Application Layout Manager";

            // add application layout specification to root
            appGuiRoot.Add(m_appSpec);

            // add application layout object to data store
            m_dataStoreSystem.AddDataItem("Application.RequestShowTasks", m_appSpec.Name, m_appSpec.GUID, context);

            // create graphics show tasks trigger
            ShowTasksTrigger graphicsTrigger = new ShowTasksTrigger();
            graphicsTrigger.Name = "Graphics";
            // The object type is given as a fully qualified interface name in a string, not as a
            // type reference. Renaming or moving IGeometryComm will not break the build, but this
            // trigger will silently stop matching.
            graphicsTrigger.ForObjectType = "Welvoro.Comm.Graphics.Interfaces.IGeometryComm";

            // add to application layout
            m_appSpec.Add(graphicsTrigger);

            // create geometry show task running application to retrieve geometry tasks
            ActionRunGraphicsExecutionContainer getGeometryTasks = new ActionRunGraphicsExecutionContainer();
            // Containers run in the order they are added to the trigger. This one fetches the
            // geometry tasks, so it has to stay ahead of BuildMenu, which builds the menu from
            // them.
            getGeometryTasks.Name = "GetGeometryTasks";

            // add to trigger
            graphicsTrigger.Add(getGeometryTasks);

            // create show tasks build menu
            ActionRunViewSpecExecutionContainer showTasksBuildMenu = new ActionRunViewSpecExecutionContainer();
            // This name is the same as the system trigger's menu container. The two live under
            // different triggers, so a lookup by name alone is ambiguous; resolve it through its
            // parent trigger.
            showTasksBuildMenu.Name = "BuildMenu";

            // add to trigger
            graphicsTrigger.Add(showTasksBuildMenu);

            // create system show tasks trigger
            ShowTasksTrigger systemTrigger = new ShowTasksTrigger();
            systemTrigger.Name = "System";
            // This is a string type name, like the graphics trigger above. It has to name the
            // message interface exactly, namespace included.
            systemTrigger.ForObjectType = "Welvoro.Comm.Extensions.IMessageComm";

            // add to application layout
            m_appSpec.Add(systemTrigger);

            // create system show task running application to retrieve system tasks
            ActionRunSystemObjectsExecutionContainer getSystemTasks = new ActionRunSystemObjectsExecutionContainer();
            // Added before systemMenu so the system tasks are collected before the menu is built
            // from them.
            getSystemTasks.Name = "SystemTasks";

            // add to trigger
            systemTrigger.Add(getSystemTasks);

            // create system show tasks build menu
            ActionRunViewSpecExecutionContainer systemMenu = new ActionRunViewSpecExecutionContainer();
            systemMenu.Name = "BuildMenu";

            // add to trigger
            systemTrigger.Add(systemMenu);

            // create action trigger to process debugging keystroke
            ActionMultiKeyStrokeTrigger debugTrigger = new ActionMultiKeyStrokeTrigger();
            debugTrigger.Name = "Debug";
            debugTrigger.KeyStrokeActionType = KeyStrokeActions.KeyPressed;
            // ListKeyCodes is a comma-separated sequence. Here Ctrl is held while X and then D are
            // pressed. Many of the triggers below begin with X, so each full sequence must stay
            // unique or two triggers will fire on the same keys.
            debugTrigger.ListKeyCodes = "X,D";

            debugTrigger.KeyAlt = false;
            debugTrigger.KeyShift = false;
            // Only Control is set, with no Shift. That keeps this sequence apart from the
            // Ctrl+Shift+X,… triggers further down.
            debugTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(debugTrigger);

            // create command to activate debugging dialog
            ActionActivateSpec activateDebug = new ActionActivateSpec();
            // This path is resolved at run time against the current application, and it uses the
            // first Dialogs entry ([0]). The DebugDialog has to exist at that location, or
            // activation finds no target.
            activateDebug.TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/DebugDialog";

            // add to debug trigger
            debugTrigger.Add(activateDebug);

            // create line trigger
            ActionKeyStrokeTrigger lineTrigger = new ActionKeyStrokeTrigger();
            // A single-key trigger, as opposed to the multi-key sequences. Ctrl+L fires on
            // KeyPress, not KeyDown.
            lineTrigger.Name = "Line";

            lineTrigger.KeyStrokeActionType = KeyStrokeActions.KeyPressed;
            lineTrigger.KeyCode = "L";

            lineTrigger.KeyAlt = false;
            lineTrigger.KeyShift = false;
            lineTrigger.KeyControl = true;

            // add to application layout spec
            m_appSpec.Add(lineTrigger);

            // create action to draw line
            ActionDrawCanvasLine drawCanvasLine = new ActionDrawCanvasLine();
            drawCanvasLine.Name = "DrawCanvasLine";

            // add to line trigger
            lineTrigger.Add(drawCanvasLine);

            // create line escape trigger
            ActionKeyStrokeTrigger lineEscTrigger = new ActionKeyStrokeTrigger();
            // This trigger has no Name. It is also the only trigger here with all modifiers false
            // apart from Delete, so it fires on a bare Esc press anywhere this spec receives keys.
            lineEscTrigger.KeyStrokeActionType = KeyStrokeActions.KeyPressed;
            lineEscTrigger.KeyCode = "Escape";

            lineEscTrigger.KeyAlt = false;
            lineEscTrigger.KeyShift = false;
            lineEscTrigger.KeyControl = false;

            // add to application layout spec
            m_appSpec.Add(lineEscTrigger);

            // create escape drawing line command
            DisableLineConnectionCommand cmdStopdrawing = new DisableLineConnectionCommand();

            // add to line escape trigger
            lineEscTrigger.Add(cmdStopdrawing);

            // create action trigger to touch package
            ActionMultiKeyStrokeTrigger touchPackageTrigger = new ActionMultiKeyStrokeTrigger();
            touchPackageTrigger.Name = "Touch Package";
            // KeyDown is used here and for the Ctrl+Shift sequences that follow. The debug trigger
            // above uses KeyPress; keep that difference in mind if these are consolidated.
            touchPackageTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // Ctrl+Shift with X,T. Its first key, X, is shared with the admin, RSF, repair and
            // object-monitor sequences, so only the second key tells them apart.
            touchPackageTrigger.ListKeyCodes = "X,T";

            touchPackageTrigger.KeyAlt = false;
            touchPackageTrigger.KeyShift = true;
            touchPackageTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(touchPackageTrigger);

            // create command to touch package
            TouchPackageCommand cmdTouchPackage = new TouchPackageCommand();

            // add to touch package trigger
            touchPackageTrigger.Add(cmdTouchPackage);

            // create action trigger to toggle administrator mode
            ActionMultiKeyStrokeTrigger adminTrigger = new ActionMultiKeyStrokeTrigger();
            adminTrigger.Name = "Admin Toggle Mode";

            adminTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            adminTrigger.ListKeyCodes = "X,A";
            adminTrigger.KeyAlt = false;
            adminTrigger.KeyShift = true;
            adminTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(adminTrigger);

            // create command to toggle admin mode
            ActionToggleAdminMode toggleAdmin = new ActionToggleAdminMode();

            // add to admin trigger
            adminTrigger.Add(toggleAdmin);

            // create action trigger to toggle alpha mode
            ActionMultiKeyStrokeTrigger alphaTrigger = new ActionMultiKeyStrokeTrigger();
            alphaTrigger.Name = "Alpha Toggle Mode";
            alphaTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // The S-prefixed sequences (S,A / S,B / S,D) all need Ctrl+Shift. They differ only by
            // their second key.
            alphaTrigger.ListKeyCodes = "S,A";

            alphaTrigger.KeyAlt = false;
            alphaTrigger.KeyShift = true;
            alphaTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(alphaTrigger);

            // create command to toggle alpha mode
            ActionToggleAlphaMode toggleAlpha = new ActionToggleAlphaMode();

            // add to alpha trigger
            alphaTrigger.Add(toggleAlpha);

            // create action trigger to toggle beta mode
            ActionMultiKeyStrokeTrigger betaTrigger = new ActionMultiKeyStrokeTrigger();
            betaTrigger.Name = "Beta Toggle Mode";
            betaTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            betaTrigger.ListKeyCodes = "S,B";

            betaTrigger.KeyAlt = false;
            betaTrigger.KeyShift = true;
            betaTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(betaTrigger);

            // create command to toggle beta mode
            ActionToggleBetaMode toggleBeta = new ActionToggleBetaMode();

            // add to beta trigger
            betaTrigger.Add(toggleBeta);

            // create action trigger to toggle developer mode
            ActionMultiKeyStrokeTrigger developerTrigger = new ActionMultiKeyStrokeTrigger();

            // The name says "Debug Toggle Mode", while the variable and command are
            // developer/debug mode. Bind to the action type, not this name.
            developerTrigger.Name = "Debug Toggle Mode";
            developerTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // Ctrl+Shift+S,D. Its modifiers differ from the Ctrl+X,D debug-dialog trigger, which
            // uses Control alone.
            developerTrigger.ListKeyCodes = "S,D";

            developerTrigger.KeyAlt = false;
            developerTrigger.KeyShift = true;
            developerTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(developerTrigger);

            // create command to toggle developer mode
            ActionToggleDebugMode toggleDeveloper = new ActionToggleDebugMode();

            // add to developer trigger
            developerTrigger.Add(toggleDeveloper);

            // create action trigger to open events
            ActionMultiKeyStrokeTrigger eventsTrigger = new ActionMultiKeyStrokeTrigger();
            eventsTrigger.Name = "Open Events";
            eventsTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            eventsTrigger.ListKeyCodes = "O,E";

            eventsTrigger.KeyAlt = false;
            eventsTrigger.KeyShift = true;
            eventsTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(eventsTrigger);

            // create command to open events
            RunProcessDisconnectedCommand openEvents = new RunProcessDisconnectedCommand();
            openEvents.Name = "Open Events Output";
            // The path is computed once, here, when the GUI is built. If the event log location
            // changes after startup, this command still opens the old path.
            openEvents.ProcessFileName = GetEventLogPath(context);

            // add to events trigger
            eventsTrigger.Add(openEvents);

            // create action trigger to view debug output
            ActionMultiKeyStrokeTrigger viewDebugTrigger = new ActionMultiKeyStrokeTrigger();
            viewDebugTrigger.Name = "View Debug Output";
            viewDebugTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            viewDebugTrigger.ListKeyCodes = "O,D";

            viewDebugTrigger.KeyAlt = false;
            viewDebugTrigger.KeyShift = true;
            viewDebugTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(viewDebugTrigger);

            // create command to view debug output
            RunProcessDisconnectedCommand viewDebug = new RunProcessDisconnectedCommand();
            viewDebug.Name = "Open Debug Output";
            // Like the events command, the debug log path is fixed at build time from the context
            // passed to this method.
            viewDebug.ProcessFileName = GetDebugLogPath(context);

            // add to view debug trigger
            viewDebugTrigger.Add(viewDebug);

            // create action trigger to view RSF input
            ActionMultiKeyStrokeTrigger rsfInputTrigger = new ActionMultiKeyStrokeTrigger();
            rsfInputTrigger.Name = "Open RSF Input";
            rsfInputTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            rsfInputTrigger.ListKeyCodes = "X,R";

            rsfInputTrigger.KeyAlt = false;
            rsfInputTrigger.KeyShift = true;
            rsfInputTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(rsfInputTrigger);

            // create command to view RSF input
            ViewRSFInputCommand viewRsfInput = new ViewRSFInputCommand();
            viewRsfInput.Name = "Open RSF Input";

            // add to RSF input trigger
            rsfInputTrigger.Add(viewRsfInput);

            // create action trigger to repair geometry
            ActionMultiKeyStrokeTrigger repairGeoTrigger = new ActionMultiKeyStrokeTrigger();
            repairGeoTrigger.Name = "Repair Geometry";
            repairGeoTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            repairGeoTrigger.ListKeyCodes = "X,G";

            repairGeoTrigger.KeyAlt = false;
            repairGeoTrigger.KeyShift = true;
            repairGeoTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(repairGeoTrigger);

            // create command to repair geometry
            RepairGeometryCommand cmdRepairGeo = new RepairGeometryCommand();
            // This name is the same as the RSF input command's name. Anything that finds commands
            // by Name will get an ambiguous match between the two.
            cmdRepairGeo.Name = "Open RSF Input";

            // add to repair geometry trigger
            repairGeoTrigger.Add(cmdRepairGeo);

            // create action trigger to open in Airpak
            ActionMultiKeyStrokeTrigger cmdOpenTrigger = new ActionMultiKeyStrokeTrigger();
            cmdOpenTrigger.Name = "Open Airpak";
            cmdOpenTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // O,A follows the O,E and O,D pattern for opening external output under Ctrl+Shift.
            cmdOpenTrigger.ListKeyCodes = "O,A";

            cmdOpenTrigger.KeyAlt = false;
            cmdOpenTrigger.KeyShift = true;
            cmdOpenTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(cmdOpenTrigger);

            // create command to open in Airpak
            ExportAndLaunchAirpackCommand openAirpak = new ExportAndLaunchAirpackCommand();
            openAirpak.Name = "Open In Airpak";

            // add to Airpak trigger
            cmdOpenTrigger.Add(openAirpak);

            // This is the only multi-key trigger whose sequence starts with R. It uses Control
            // without Shift.
            ActionMultiKeyStrokeTrigger cmdResetTrigger = new ActionMultiKeyStrokeTrigger();
            cmdResetTrigger.Name = "Reset";
            cmdResetTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            cmdResetTrigger.ListKeyCodes = "R,X";

            cmdResetTrigger.KeyAlt = false;
            cmdResetTrigger.KeyShift = false;
            cmdResetTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(cmdResetTrigger);

            // create command to reset the solution
            ResetCommand cmdResetSolution = new ResetCommand();
            cmdResetSolution.Name = "Reset";

            // add to reset trigger
            cmdResetTrigger.Add(cmdResetSolution);

            // create action trigger to dump data to file
            ActionMultiKeyStrokeTrigger dumpDataTrigger = new ActionMultiKeyStrokeTrigger();
            dumpDataTrigger.Name = "Dump";
            dumpDataTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // Four keys in a row: Ctrl+Shift with D,U,M,P. This is the longest sequence registered
            // here.
            dumpDataTrigger.ListKeyCodes = "D,U,M,P";

            dumpDataTrigger.KeyAlt = false;
            dumpDataTrigger.KeyShift = true;
            dumpDataTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(dumpDataTrigger);

            // create command to dump data to file
            SummarizeDataCommand cmdSummarize = new SummarizeDataCommand();
            cmdSummarize.Name = "SummarizeAll";

            // add as sub-command
            dumpDataTrigger.Add(cmdSummarize);





            // create action trigger to open object monitor
            ActionMultiKeyStrokeTrigger mntrTrigger = new ActionMultiKeyStrokeTrigger();
            mntrTrigger.Name = "Open Object Monitor";
            mntrTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // This is a three-key sequence under Control alone. Its first key, X, is shared with
            // the Ctrl+X,D debug trigger, so the two split only at the second key.
            mntrTrigger.ListKeyCodes = "X,O,M";

            mntrTrigger.KeyAlt = false;
            mntrTrigger.KeyShift = false;
            mntrTrigger.KeyControl = true;

            // add to command specification
            m_appSpec.Add(mntrTrigger);

            // create action to open spec
            ActionOpenObjectMonitorSpec openMonitor = new ActionOpenObjectMonitorSpec();
            openMonitor.Name = "Object Monitor";

            // add to monitor trigger
            mntrTrigger.Add(openMonitor);


            // create action trigger to align selected objects along low x
            ActionMultiKeyStrokeTrigger alignLowXtrigger = new ActionMultiKeyStrokeTrigger();
            alignLowXtrigger.Name = "Align X Low";

            alignLowXtrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // The align sequences use A, then an axis, then P or N. P maps to the low face and N
            // to the high face: X→Left/Right, Y→Back/Front, Z→Bottom/Top.
            alignLowXtrigger.ListKeyCodes = "A,X,P";

            alignLowXtrigger.KeyAlt = false;
            alignLowXtrigger.KeyShift = false;
            alignLowXtrigger.KeyControl = true;

            // create command to align object
            AlignSelectedObjectsCommand alignLowXcommand = new AlignSelectedObjectsCommand();
            alignLowXcommand.AlignAlong = AlignFaces.Left;
            // The Low commands on all three axes share the name "AlignLowCommand", and the High
            // commands share "AlignHighCommand". Their names do not tell them apart; AlignAlong
            // does.
            alignLowXcommand.Name = "AlignLowCommand";

            // add command to object trigger
            alignLowXtrigger.Add(alignLowXcommand);

            // add to command specification
            m_appSpec.Add(alignLowXtrigger);

            // create action trigger to align selected objects along high x
            ActionMultiKeyStrokeTrigger alignHighXTrigger = new ActionMultiKeyStrokeTrigger();
            alignHighXTrigger.Name = "Align X High";

            alignHighXTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            alignHighXTrigger.ListKeyCodes = "A,X,N";

            alignHighXTrigger.KeyAlt = false;
            alignHighXTrigger.KeyShift = false;
            alignHighXTrigger.KeyControl = true;

            // create command to align object
            AlignSelectedObjectsCommand alignHighXcommand = new AlignSelectedObjectsCommand();
            alignHighXcommand.AlignAlong = AlignFaces.Right;
            alignHighXcommand.Name = "AlignHighCommand";

            // add command to object trigger
            alignHighXTrigger.Add(alignHighXcommand);

            // add to command specification
            m_appSpec.Add(alignHighXTrigger);


            // create action trigger to align selected objects along low y
            ActionMultiKeyStrokeTrigger alignLowYtrigger = new ActionMultiKeyStrokeTrigger();
            alignLowYtrigger.Name = "Align Y Low";

            alignLowYtrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            alignLowYtrigger.ListKeyCodes = "A,Y,P";

            alignLowYtrigger.KeyAlt = false;
            alignLowYtrigger.KeyShift = false;
            alignLowYtrigger.KeyControl = true;

            // create command to align object
            AlignSelectedObjectsCommand alignLowYcommand = new AlignSelectedObjectsCommand();
            // The low Y binding maps to Back and high Y to Front. So on this axis "low" is the
            // back face, not the bottom.
            alignLowYcommand.AlignAlong = AlignFaces.Back;
            alignLowYcommand.Name = "AlignLowCommand";

            // add command to object trigger
            alignLowYtrigger.Add(alignLowYcommand);

            // add to command specification
            m_appSpec.Add(alignLowYtrigger);

            // create action trigger to align selected objects along high y
            ActionMultiKeyStrokeTrigger alignHighYTrigger = new ActionMultiKeyStrokeTrigger();
            alignHighYTrigger.Name = "Align Y High";

            alignHighYTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            alignHighYTrigger.ListKeyCodes = "A,Y,N";

            alignHighYTrigger.KeyAlt = false;
            alignHighYTrigger.KeyShift = false;
            alignHighYTrigger.KeyControl = true;

            // create command to align object
            AlignSelectedObjectsCommand alignHighYcommand = new AlignSelectedObjectsCommand();
            alignHighYcommand.AlignAlong = AlignFaces.Front;
            alignHighYcommand.Name = "AlignHighCommand";

            // add command to object trigger
            alignHighYTrigger.Add(alignHighYcommand);

            // add to command specification
            m_appSpec.Add(alignHighYTrigger);

            // create action trigger to align selected objects along low z
            ActionMultiKeyStrokeTrigger alignLowZtrigger = new ActionMultiKeyStrokeTrigger();
            alignLowZtrigger.Name = "Align Z Low";

            alignLowZtrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            alignLowZtrigger.ListKeyCodes = "A,Z,P";

            alignLowZtrigger.KeyAlt = false;
            alignLowZtrigger.KeyShift = false;
            alignLowZtrigger.KeyControl = true;

            // create command to align object
            AlignSelectedObjectsCommand alignLowZcommand = new AlignSelectedObjectsCommand();
            // Z is the vertical axis for alignment here: low Z aligns Bottom and high Z aligns
            // Top.
            alignLowZcommand.AlignAlong = AlignFaces.Bottom;
            alignLowZcommand.Name = "AlignLowCommand";

            // add command to object trigger
            alignLowZtrigger.Add(alignLowZcommand);

            // add to command specification
            m_appSpec.Add(alignLowZtrigger);

            // create action trigger to align selected objects along high z
            ActionMultiKeyStrokeTrigger alignHighZTrigger = new ActionMultiKeyStrokeTrigger();
            alignHighZTrigger.Name = "Align Z High";

            alignHighZTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            alignHighZTrigger.ListKeyCodes = "A,Z,N";

            alignHighZTrigger.KeyAlt = false;
            alignHighZTrigger.KeyShift = false;
            alignHighZTrigger.KeyControl = true;

            // create command to align object
            AlignSelectedObjectsCommand alignHighZcommand = new AlignSelectedObjectsCommand();
            alignHighZcommand.AlignAlong = AlignFaces.Top;
            alignHighZcommand.Name = "AlignHighCommand";

            // add command to object trigger
            alignHighZTrigger.Add(alignHighZcommand);

            // add to command specification
            m_appSpec.Add(alignHighZTrigger);


            // create action trigger to close gaps along positive x
            ActionMultiKeyStrokeTrigger closeGapsOnPositiveXtrigger = new ActionMultiKeyStrokeTrigger();
            closeGapsOnPositiveXtrigger.Name = "Close Gap sOn Positive X";

            closeGapsOnPositiveXtrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // The gap sequences invert the align letters. G,X,N closes gaps along Positive_X, and
            // G,X,P along Negative_X. This is the opposite of the P/N sense used for align.
            closeGapsOnPositiveXtrigger.ListKeyCodes = "G,X,N";

            closeGapsOnPositiveXtrigger.KeyAlt = false;
            closeGapsOnPositiveXtrigger.KeyShift = false;
            closeGapsOnPositiveXtrigger.KeyControl = true;

            // create command to close gaps
            CloseGapsOnSelectedObjectsCommand closeGapsOnPositiveXcommand = new CloseGapsOnSelectedObjectsCommand();
            closeGapsOnPositiveXcommand.AlongAxis = AxisDirection.X;
            closeGapsOnPositiveXcommand.Name = "CloseGapsOnPositiveXCommand";

            // add command to object trigger
            closeGapsOnPositiveXtrigger.Add(closeGapsOnPositiveXcommand);

            // add to command specification
            m_appSpec.Add(closeGapsOnPositiveXtrigger);

            // create action trigger to close gaps along positive y
            ActionMultiKeyStrokeTrigger closeGapsOnPositiveYTrigger = new ActionMultiKeyStrokeTrigger();
            closeGapsOnPositiveYTrigger.Name = "Close Gaps On Positive Y";

            closeGapsOnPositiveYTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            closeGapsOnPositiveYTrigger.ListKeyCodes = "G,Y,N";

            closeGapsOnPositiveYTrigger.KeyAlt = false;
            closeGapsOnPositiveYTrigger.KeyShift = false;
            closeGapsOnPositiveYTrigger.KeyControl = true;

            // create command to close gaps
            CloseGapsOnSelectedObjectsCommand closeGapsOnPositiveYcommand = new CloseGapsOnSelectedObjectsCommand();
            closeGapsOnPositiveYcommand.AlongAxis = AxisDirection.Y;
            closeGapsOnPositiveYcommand.Name = "CloseGapsOnPositiveYCommand";

            // add command to gaps trigger
            closeGapsOnPositiveYTrigger.Add(closeGapsOnPositiveYcommand);

            // add to command specification
            m_appSpec.Add(closeGapsOnPositiveYTrigger);

            // create action trigger to close gaps along positive z
            ActionMultiKeyStrokeTrigger closeGapsOnPositiveZTrigger = new ActionMultiKeyStrokeTrigger();
            closeGapsOnPositiveZTrigger.Name = "Close Gaps On Positive Z";

            closeGapsOnPositiveZTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            closeGapsOnPositiveZTrigger.ListKeyCodes = "G,Z,N";

            closeGapsOnPositiveZTrigger.KeyAlt = false;
            closeGapsOnPositiveZTrigger.KeyShift = false;
            closeGapsOnPositiveZTrigger.KeyControl = true;

            // create command to close gaps
            CloseGapsOnSelectedObjectsCommand closeGapsOnPositiveZcommand = new CloseGapsOnSelectedObjectsCommand();
            closeGapsOnPositiveZcommand.AlongAxis = AxisDirection.Z;
            closeGapsOnPositiveZcommand.Name = "CloseGapsOnPositiveZCommand";

            // add command to gaps trigger
            closeGapsOnPositiveZTrigger.Add(closeGapsOnPositiveZcommand);

            // add to command specification
            m_appSpec.Add(closeGapsOnPositiveZTrigger);

            // create action trigger to close gaps along negative x
            ActionMultiKeyStrokeTrigger closeGapsOnNegativeXtrigger = new ActionMultiKeyStrokeTrigger();
            closeGapsOnNegativeXtrigger.Name = "Close Gaps On Negative X";

            closeGapsOnNegativeXtrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // P maps to the negative direction here. See the note on the positive X gap trigger.
            closeGapsOnNegativeXtrigger.ListKeyCodes = "G,X,P";

            closeGapsOnNegativeXtrigger.KeyAlt = false;
            closeGapsOnNegativeXtrigger.KeyShift = false;
            closeGapsOnNegativeXtrigger.KeyControl = true;

            // create command to close gaps
            CloseGapsOnSelectedObjectsCommand closeGapsOnNegativeXcommand = new CloseGapsOnSelectedObjectsCommand();
            closeGapsOnNegativeXcommand.AlongAxis = AxisDirection.NegativeX;
            closeGapsOnNegativeXcommand.Name = "CloseGapsOnNegativeXCommand";

            // add command to object trigger
            closeGapsOnNegativeXtrigger.Add(closeGapsOnNegativeXcommand);

            // add to command specification
            m_appSpec.Add(closeGapsOnNegativeXtrigger);

            // create action trigger to close gaps along negative y
            ActionMultiKeyStrokeTrigger closeGapsOnNegativeYTrigger = new ActionMultiKeyStrokeTrigger();
            closeGapsOnNegativeYTrigger.Name = "Close Gap sOn Negative Y";

            closeGapsOnNegativeYTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            closeGapsOnNegativeYTrigger.ListKeyCodes = "G,Y,P";

            closeGapsOnNegativeYTrigger.KeyAlt = false;
            closeGapsOnNegativeYTrigger.KeyShift = false;
            closeGapsOnNegativeYTrigger.KeyControl = true;

            // create command to close gaps
            CloseGapsOnSelectedObjectsCommand closeGapsOnNegativeYcommand = new CloseGapsOnSelectedObjectsCommand();
            closeGapsOnNegativeYcommand.AlongAxis = AxisDirection.NegativeY;
            // This command name uses spaces, unlike its sibling gap commands, which use camel
            // case. Anything matching these names has to allow for both forms.
            closeGapsOnNegativeYcommand.Name = "Close Gaps On Negative Y Command";

            // add command to object trigger
            closeGapsOnNegativeYTrigger.Add(closeGapsOnNegativeYcommand);

            // add to command specification
            m_appSpec.Add(closeGapsOnNegativeYTrigger);

            // create action trigger to close gaps along negative z
            ActionMultiKeyStrokeTrigger closeGapsOnNegativeZTrigger = new ActionMultiKeyStrokeTrigger();
            closeGapsOnNegativeZTrigger.Name = "Close Gaps On Negative Z";

            closeGapsOnNegativeZTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            closeGapsOnNegativeZTrigger.ListKeyCodes = "G,Z,P";

            closeGapsOnNegativeZTrigger.KeyAlt = false;
            closeGapsOnNegativeZTrigger.KeyShift = false;
            closeGapsOnNegativeZTrigger.KeyControl = true;

            // create command to close gaps
            CloseGapsOnSelectedObjectsCommand closeGapsOnNegativeZcommand = new CloseGapsOnSelectedObjectsCommand();
            closeGapsOnNegativeZcommand.AlongAxis = AxisDirection.NegativeZ;
            closeGapsOnNegativeZcommand.Name = "CloseGapsOnNegativeZCommand";

            // add command to gaps trigger
            closeGapsOnNegativeZTrigger.Add(closeGapsOnNegativeZcommand);

            // add to command specification
            m_appSpec.Add(closeGapsOnNegativeZTrigger);

            // create action trigger to delete object(s)
            ActionKeyStrokeTrigger deleteTrigger = new ActionKeyStrokeTrigger();
            deleteTrigger.Name = "Delete";

            deleteTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // Delete fires with no modifiers at all. Any focused control that relies on this
            // spec's key routing will lose Delete to object deletion.
            deleteTrigger.KeyCode = "Delete";

            deleteTrigger.KeyAlt = false;
            deleteTrigger.KeyShift = false;
            deleteTrigger.KeyControl = false;

            // add to command specification
            m_appSpec.Add(deleteTrigger);

            // create command to delete selected objects
            DeleteSelectedObjectsCommand deleteSelectedObjectsCommand = new DeleteSelectedObjectsCommand();
            deleteSelectedObjectsCommand.Name = "DeleteSelectedObjects";

            // add to delete trigger
            deleteTrigger.Add(deleteSelectedObjectsCommand);

            // create action trigger to process model tree command
            ActionKeyStrokeTrigger modelTreeTrigger = new ActionKeyStrokeTrigger();
            modelTreeTrigger.Name = "ModelTree";

            modelTreeTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // Ctrl+T is a single key. It does not clash with the X,T multi-key sequence because
            // that one also needs Shift.
            modelTreeTrigger.KeyCode = "T";

            modelTreeTrigger.KeyAlt = false;
            modelTreeTrigger.KeyShift = false;
            modelTreeTrigger.KeyControl = true;

            // add to application layout spec
            m_appSpec.Add(modelTreeTrigger);

            // create model tree command
            ModelTreeCommand cmdModelTree = new ModelTreeCommand();
            cmdModelTree.Name = "ModelTree";

            // add to model tree trigger
            modelTreeTrigger.Add(cmdModelTree);

            // create action trigger to process copy command
            ActionKeyStrokeTrigger copyTrigger = new ActionKeyStrokeTrigger();
            copyTrigger.Name = "Copy";

            copyTrigger.KeyStrokeActionType = KeyStrokeActions.KeyPressed;
            // Copy and paste fire on KeyPress, but duplicate, group and save fire on KeyDown.
            // Changing the event type changes which key events reach the trigger.
            copyTrigger.KeyCode = "C";

            copyTrigger.KeyAlt = false;
            copyTrigger.KeyShift = false;
            copyTrigger.KeyControl = true;

            // add to application layout spec
            m_appSpec.Add(copyTrigger);

            // create command to copy objects
            CopyObjectsToClipboard cmdCopy = new CopyObjectsToClipboard();
            cmdCopy.Name = "CopySelectedObjects";

            // add to copy trigger
            copyTrigger.Add(cmdCopy);

            // create action trigger to process duplicate command
            ActionKeyStrokeTrigger duplicateTrigger = new ActionKeyStrokeTrigger();
            duplicateTrigger.Name = "Duplicate";

            duplicateTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // Ctrl+D as a single key is set apart from the D,U,M,P sequence only by that
            // sequence's Shift modifier.
            duplicateTrigger.KeyCode = "D";

            duplicateTrigger.KeyAlt = false;
            duplicateTrigger.KeyShift = false;
            duplicateTrigger.KeyControl = true;

            // add to application layout spec
            m_appSpec.Add(duplicateTrigger);

            // create command to duplicate objects
            DuplicateSelectedObjects cmdDuplicate = new DuplicateSelectedObjects();
            cmdDuplicate.Name = "DuplicateSelectedObjects";

            // add to duplicate trigger
            duplicateTrigger.Add(cmdDuplicate);

            // create action trigger to process paste command
            ActionKeyStrokeTrigger pasteTrigger = new ActionKeyStrokeTrigger();
            pasteTrigger.Name = "Paste";

            pasteTrigger.KeyStrokeActionType = KeyStrokeActions.KeyPressed;
            pasteTrigger.KeyCode = "V";

            pasteTrigger.KeyAlt = false;
            pasteTrigger.KeyShift = false;
            pasteTrigger.KeyControl = true;

            // add to application layout spec
            m_appSpec.Add(pasteTrigger);

            // create command to paste objects
            PasteObjects cmdPaste = new PasteObjects();
            cmdPaste.Name = "PasteObjects";

            // add to paste trigger
            pasteTrigger.Add(cmdPaste);

            // create action trigger to group objects
            ActionKeyStrokeTrigger groupTrigger = new ActionKeyStrokeTrigger();
            groupTrigger.Name = "Group";

            groupTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            // Ctrl+G as a single key coexists with the Ctrl+G,… gap sequences, which have the same
            // modifiers. How the two resolve depends on the trigger types.
            groupTrigger.KeyCode = "G";

            groupTrigger.KeyAlt = false;
            groupTrigger.KeyShift = false;
            groupTrigger.KeyControl = true;

            // create command to group objects
            GroupObjectsCommand groupCommand = new GroupObjectsCommand();
            groupCommand.Name = "GroupObjects";

            // add command to trigger
            groupTrigger.Add(groupCommand);

            // add to command specification
            m_appSpec.Add(groupTrigger);


            // create action trigger to ungroup objects
            ActionKeyStrokeTrigger ungroupTrigger = new ActionKeyStrokeTrigger();
            ungroupTrigger.Name = "Ungroup";

            ungroupTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            ungroupTrigger.KeyCode = "U";

            ungroupTrigger.KeyAlt = false;
            ungroupTrigger.KeyShift = false;
            ungroupTrigger.KeyControl = true;

            // create command to ungroup objects
            UngroupObjectsCommand ungroupCommand = new UngroupObjectsCommand();
            ungroupCommand.Name = "UngroupObjects";

            // add command to trigger
            ungroupTrigger.Add(ungroupCommand);

            // add to command specification
            m_appSpec.Add(ungroupTrigger);


            // create action trigger to save solution
            ActionKeyStrokeTrigger saveTrigger = new ActionKeyStrokeTrigger();
            saveTrigger.Name = "Save";

            saveTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            saveTrigger.KeyCode = "S";

            saveTrigger.KeyAlt = false;
            saveTrigger.KeyShift = false;
            saveTrigger.KeyControl = true;

            // create command to save solution
            SaveCommand cmdSave = new SaveCommand();
            cmdSave.Name = "CmdSave";
            // "$(CurrentPackage)" is resolved when the command runs. Save, undo and redo all act
            // on whichever package is current at that moment.
            cmdSave.DataPath = "$(CurrentPackage)";

            // add command to save trigger
            saveTrigger.Add(cmdSave);

            // add to command specification
            m_appSpec.Add(saveTrigger);


            // create action trigger to open solution
            ActionKeyStrokeTrigger openTrigger = new ActionKeyStrokeTrigger();
            openTrigger.Name = "Open";

            openTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            openTrigger.KeyCode = "O";

            openTrigger.KeyAlt = false;
            openTrigger.KeyShift = false;
            openTrigger.KeyControl = true;

            // create command to open solution
            ActionActivateSpec cmdOpen = new ActionActivateSpec();
            cmdOpen.Name = "CmdOpen";
            // It uses the same first-Dialogs ([0]) lookup as the debug dialog. OpenDialog must
            // exist under CommonDialogs.
            cmdOpen.TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/OpenDialog";

            // add command to open trigger
            openTrigger.Add(cmdOpen);

            // add to command specification
            m_appSpec.Add(openTrigger);


            // create action trigger to start new solution
            ActionKeyStrokeTrigger newTrigger = new ActionKeyStrokeTrigger();
            newTrigger.Name = "New";

            newTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            newTrigger.KeyCode = "N";

            newTrigger.KeyAlt = false;
            newTrigger.KeyShift = false;
            newTrigger.KeyControl = true;

            // create command to load new solution dialog
            ActionRunCommand cmdNew = new ActionRunCommand();
            cmdNew.Name = "CmdNew";
            cmdNew.TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdNew";
            // This runs the shared CmdNew command's PostActivate step rather than opening a dialog
            // directly.
            cmdNew.TriggerCommands = "PostActivate";

            // add command to new trigger
            newTrigger.Add(cmdNew);

            // add to command specification
            m_appSpec.Add(newTrigger);

            // create action trigger to process undo command
            ActionKeyStrokeTrigger undoTrigger = new ActionKeyStrokeTrigger();
            undoTrigger.Name = "Undo";

            undoTrigger.KeyStrokeActionType = KeyStrokeActions.KeyPressed;
            // Ctrl+Z and Ctrl+Y fire on KeyPress, like copy and paste.
            undoTrigger.KeyCode = "Z";

            undoTrigger.KeyAlt = false;
            undoTrigger.KeyShift = false;
            undoTrigger.KeyControl = true;

            // create command to undo
            UndoCommand cmdUndo = new UndoCommand();
            cmdUndo.Name = "CmdUndo";
            cmdUndo.DataPath = "$(CurrentPackage)";

            // add to undo trigger
            undoTrigger.Add(cmdUndo);

            // add to command specification
            m_appSpec.Add(undoTrigger);

            // create action trigger to process redo command
            ActionKeyStrokeTrigger redoTrigger = new ActionKeyStrokeTrigger();
            redoTrigger.Name = "Redo";

            redoTrigger.KeyStrokeActionType = KeyStrokeActions.KeyPressed;
            redoTrigger.KeyCode = "Y";

            redoTrigger.KeyAlt = false;
            redoTrigger.KeyShift = false;
            redoTrigger.KeyControl = true;

            // create command to redo
            RedoCommand cmdRedo = new RedoCommand();
            cmdRedo.Name = "CmdRedo";
            cmdRedo.DataPath = "$(CurrentPackage)";

            // add to redo trigger
            redoTrigger.Add(cmdRedo);

            // add to command specification
            m_appSpec.Add(redoTrigger);

            // create action trigger to process help command
            ActionKeyStrokeTrigger helpTrigger = new ActionKeyStrokeTrigger();
            helpTrigger.Name = "Help";

            helpTrigger.KeyStrokeActionType = KeyStrokeActions.KeyDown;
            helpTrigger.KeyCode = "H";

            helpTrigger.KeyAlt = false;
            helpTrigger.KeyShift = false;
            helpTrigger.KeyControl = true;

            // add command to help trigger
            helpTrigger.Add(new ActionShowKeyboardShortcuts());

            // add to command specification
            m_appSpec.Add(helpTrigger);

            // return app spec system
            return appGuiSystem;
        }
    }
}
