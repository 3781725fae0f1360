using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecGroups;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Specs;
using Welvoro.Graphics.Interfaces;
using System;
using System.Collections.Generic;
using System.Text;

namespace Welvoro.CoolSim
{
    /// <summary>
    /// This class is the base class for a CoolSim application. This class contains
    /// all of the startup, shutdown, and setupcharacteristics for the application.  Contains systems
    /// for command line interpreters, tasks, menus, dialogs and saved startup scripts.
    /// </summary>
    public partial class CoolSimApplication : MainApplicationComm, IEngineHolder
    {

        #region Member Variables

        protected IGuiSpecSystem m_browserPanel;
        protected IGuiSpecSystem m_menus;
        protected IGuiSpecSystem m_dialogs;
        protected IGuiSpecSystem m_generalCommands;
        protected IGuiSpecSystem m_graphicsSystem;
        protected IGuiSpecSystem m_appGuiSystem;
        protected IGuiSpecSystem m_appStartupSystem;
        protected IGuiSpecSystem m_tasksSystem;
        protected IGuiSpecSystem m_messageSystem;
        protected IGuiSpecSystem m_reportSystem;
        protected IGuiSpecSystem m_canvasSystem;
        protected IShellSystem m_shellSystem;
        protected IWorkflowSystem m_workflowSystem;
        protected IRuleSpecSystem m_rulesSystem;
        protected ISpecSystem m_macrosSystem;
        protected IDataSystem m_dataStoreSystem;
        protected IStateApplierSpecSystem m_stateAppliersSystem;
        protected IStateApplierSpecSystem m_objectCacheSystem;
        protected GraphicsComm m_graphicsEngine;
        protected DebugDialogViewSpec m_debugSpec;
        protected PreferenceDialogViewSpec m_preferencesSpec;
        protected AboutDialogViewSpec m_aboutDialog;
        protected WelcomeDialogViewSpec m_whatsNewDialog;
        protected SensorConnectionEditorViewSpec m_sensorConnectionEditorDialog;
        protected ModelDescriptionViewSpec m_modelDescriptionDialog;
        protected CoolSimAppViewSpec m_appSpec;
        protected TabsViewSpec m_browserTabs;
        protected MultiColumnTreeViewSpec m_overviewTree;
        protected SplashViewSpec m_splash;
        protected IResourceSystem m_resourceSystem;
        protected ILibraryComm m_appLibrary;
        protected LibraryBrowserViewSpec m_libraryBrowser;
        protected RSFInfoDialogViewSpec m_rsfInfoDialog;
        protected List<Action<ICommContext>> m_scriptsEarly;
        protected List<Action<ICommContext>> m_scriptsAfterStartup;
        protected List<Action<ICommContext>> m_scriptsBeforePlay;
        protected List<Action<ICommContext>> m_scriptsLate;
        protected List<string> m_openPaths;
        protected List<string> m_libraryPaths;
        protected bool m_dontLoadLibraries;
        protected bool m_ignorePackageUpdates;
        protected bool m_isServerRunning;

        /// <summary>
        /// Prefix for recent-file item names.
        /// </summary>
        public const string c_RecentFileItemPrefix = "Recent File ";
        #endregion


        #region Properties

        public bool IsServerRunning
        {
            get { return m_isServerRunning; }
            set { m_isServerRunning = value; }
        }

        public IGraphicsEngineWithEvents GraphicsEngine
        {
            // The engine is cast directly, so this requires the engine created in BuildSystems to
            // implement IGraphicsEngineWithEvents.
            get { return (IGraphicsEngineWithEvents)m_graphicsEngine.Engine; }
        }

        public DebugDialogViewSpec DebugSpec
        {
            get { return m_debugSpec; }
        }

        public LibraryBrowserViewSpec LibraryBrowser
        {
            get { return m_libraryBrowser; }
        }

        public override IApplicationSpec AppSpec
        {
            get { return m_appSpec; }
        }
        #endregion


        #region Methods

        /// <summary>
        /// This method creates the canvas graphics system.
        /// </summary>
        /// <param name="context"></param>
        /// <returns></returns>
        public virtual IGuiSpecSystem CreateCanvasSystem(ICommContext context)
        {
            // Grab the current application from the context
            var app = context.CurrentApplication;

            // instantiate a new spec system
            var result = new GuiSpecSystem { ManualSetup = true, Name = "Canvas" };

            // Add that to the application
            app.Add(result);

            // Add a new link to display the canvas stuff to the canvas system
            var link = new LinkRootViewSpec();
            // The canvas view tree hangs under the root key "CanvasLink". A tab docked on all
            // sides holds the graphics view.
            result.Root.Add("CanvasLink", link);

            // Add a tabs to display the canvas stuff in the link
            var tab = new TabViewSpec { Name = "Canvas", Label = "Canvas", Dock = AlignmentTypes.DockFill };

            var graphicsView = new CSCanvasGraphicsWinManViewSpec { Name = "Canvas Graphics", Dock = AlignmentTypes.DockFill };
            tab.Add(graphicsView);
            link.Add(tab);
            return result;
        }

        /// <summary>
        /// This method prepares the application for building its systems.
        /// </summary>
        /// <param name="context"></param>
        public override void PrepareToBuildSystems(ICommContext context)
        {
            base.PrepareToBuildSystems(context);
        }

        /// <summary>
        /// This method constructs all of the subsystems for the application.
        /// </summary>
        /// <param name="context">build context</param>
        public override void BuildSystems(ICommContext context)
        {
            // The application is building its systems; InitializeSystems moves the state on to
            // InitializingSystemsEnding and then to Running.
            ApplicationState = ApplicationStateType.BuildingSystems;

            // Resource system
            m_resourceSystem = CreateResourceSystem(context);

            // Create the graphics engine
            m_graphicsEngine = new CoolSimGraphicsComm();
            AddSystem(m_graphicsEngine);

            // Create rules
            m_rulesSystem = CreateRulesSystem(context);
            // Access keys are refreshed as soon as the rules exist. They are refreshed again after
            // the late scripts, which may change them.
            m_rulesSystem.RefreshAccessKeys();

            // Create macros
            m_macrosSystem = CreateMacrosSystem(context);

            // Create application main window
            m_appGuiSystem = CreateAppGuiSystem(context);

            // Create application's browsing panel
            m_browserPanel = CreateBrowserPanelSystem(context);

            // Create application's menu system
            m_menus = CreateMenuSystem(context);

            // Create dialogs system
            m_dialogs = CreateDialogSystem(context);

            // Create a general commands
            m_generalCommands = CreateGeneralSystem(context);

            // Create the graphics system
            m_graphicsSystem = CreateGraphicsSystem(context);

            // Create the tasks system
            m_tasksSystem = CreateTasksSystem(context);

            // Create a message system
            m_messageSystem = CreateMessageSystem(context);

            // Create the report system
            m_reportSystem = CreateReportSystem(context);

            // Create the canvas system
            m_canvasSystem = CreateCanvasSystem(context);
        }

        /// <summary>
        /// This method initializes all of the created subsystems.
        /// </summary>
        /// <param name="context">initialize context</param>
        public override void InitializeSystems(ICommContext context)
        {
            // Any failure during startup is recorded in the Messages library instead of being
            // thrown. In that case ApplicationState never reaches Running and AddChild is never
            // subscribed.
            try
            {
                base.InitializeSystems(context);

                // Initialize all objects and systems
                m_graphicsEngine.InitializeSystem(context);
                m_workflowSystem.InitializeSystem(context);
                // The startup system is set up, built and finalized before the other subsystems,
                // so it can be shown while they initialize.
                m_appStartupSystem.InitializeSystem(context);

                // Setup the startup system
                m_appStartupSystem.Setup(context);

                // Build the startup system
                m_appStartupSystem.Build(context);
                // Final initialize the startup system
                m_appStartupSystem.FinalInitialize(context);
                // The startup system is played exactly once. With no command-line arguments it
                // plays here and the flag is cleared. With arguments the splash is shown instead,
                // and the startup system plays at the end of this method, after the main view
                // exists.
                bool playStartup = true;
                // Without command line arguments, play the startup view right away
                if (context.CurrentMainApplication.CommandLineArguments.Count == 0)
                {
                    m_appStartupSystem.Play(context);
                    playStartup = false;
                }
                else if ((m_splash != null) && (m_splash.Enabled))
                {
                    // Initiate the startup screen
                    m_splash.ReadyForUserInput(context, true);
                    m_splash.Play(context, true);
                    m_splash.SkipPlay = true;
                }

                // Set our notification
                NotifyApplicationStatus("Startup Sequence Started: Running Startup Scripts...", context);
                // These scripts run before libraries load and before any other GUI subsystem is
                // initialized.
                runScripts(m_scriptsAfterStartup, context);
                NotifyApplicationStatus("Initializing Libraries...", context);
                InitializeLibraries(context);

                // Initialize browser panel
                NotifyApplicationStatus("Initializing browser panel system...", context);
                m_browserPanel.InitializeSystem(context);

                // Initialize menu system
                NotifyApplicationStatus("Initializing main menu system...", context);
                m_menus.InitializeSystem(context);

                // Initialize dialog system
                NotifyApplicationStatus("Initializing dialog system...", context);
                m_dialogs.InitializeSystem(context);

                // Initialize graphics system
                NotifyApplicationStatus("Initializing graphics system...", context);
                m_graphicsSystem.InitializeSystem(context);

                // Initialize general commands
                NotifyApplicationStatus("Initializing general commands system...", context);
                m_generalCommands.InitializeSystem(context);

                // Initialize tasks
                NotifyApplicationStatus("Initializing tasks system...", context);
                m_tasksSystem.InitializeSystem(context);

                // Initialize the message system
                NotifyApplicationStatus("Initializing message system...", context);
                m_messageSystem.InitializeSystem(context);

                // Initialize the report system
                NotifyApplicationStatus("Initializing report system...", context);
                m_reportSystem.InitializeSystem(context);

                // Initialize canvas system
                NotifyApplicationStatus("Initializing canvas system...", context);
                m_canvasSystem.InitializeSystem(context);

                // Initialize the main view
                NotifyApplicationStatus("Initializing main view system...", context);
                m_appGuiSystem.InitializeSystem(context);

                // Rules are compiled only after every GUI subsystem has initialized, and before
                // the data system starts playing.
                NotifyApplicationStatus("Compiling rules...", context);
                m_rulesSystem.CompileRules(context);

                // Start data system
                NotifyApplicationStatus("Starting data system...", context);
                m_dataStoreSystem.Play(context);

                // Setup main view
                NotifyApplicationStatus("Setting up main view system...", context);
                // Setup must come before Build and FinalInitialize for the main view, menus and
                // dialogs.
                m_appGuiSystem.Setup(context);

                // Setup menu system
                NotifyApplicationStatus("Setting up menu system...", context);
                m_menus.Setup(context);

                // Setup dialog system
                NotifyApplicationStatus("Setting up dialog system...", context);
                m_dialogs.Setup(context);

                // Build main view
                NotifyApplicationStatus("Building main view...", context);
                m_appGuiSystem.Build(context);

                // Final initialize main view
                NotifyApplicationStatus("Main view final initialize...", context);
                m_appGuiSystem.FinalInitialize(context);

                // Apply defaults to main view
                NotifyApplicationStatus("Apply defaults to main view...", context);
                m_appGuiSystem.ApplyDefaults(context);

                // Run the scripts before play
                NotifyApplicationStatus("Running scripts before play...", context);

                // Before-play scripts run once the main view has its defaults, but while the state
                // is still Built.
                runScripts(m_scriptsBeforePlay, context);

                // Switch the state to "done initializing"
                ApplicationState = ApplicationStateType.InitializingSystemsEnding;

                // Add in the (execution containers) systems which access 
                // microunits and flowsheets, print, etc.
                NotifyApplicationStatus("Add execution containers system...", context);

                // Execution containers are added only after the state is InitializingSystemsEnding and before
                // the main view becomes visible.
                AddExecutionContainersSystems(context);

                m_appSpec.Visible = true;

                // Activate the app spec
                NotifyApplicationStatus("Activating main view...", context);

                m_appSpec.Activate(context, false);

                // Run the scripts after
                NotifyApplicationStatus("Running post scripts...", context);

                // Late scripts run after the main view has been activated.
                runScripts(m_scriptsLate, context);

                // Refresh access keys
                NotifyApplicationStatus("Refresh access keys...", context);

                m_rulesSystem.RefreshAccessKeys();

                // Finish the process by drawing the GUI
                NotifyApplicationStatus("Drawing GUI...", context);

                // Reporter state built up during startup is cleared before the GUI is drawn.
                Session.Reporter.ResetAll();

                if (playStartup)
                {
                    m_appStartupSystem.Play(context);
                }
                // Subscribed only once initialization has finished, so children added during
                // startup raise no document, package, geometry or message events. The handler also
                // subscribes itself to every container child it sees, so nested additions are
                // reported too.
                AddChild += container_AddChild;
                ApplicationState = ApplicationStateType.Running;
            }
            catch (Exception ex)
            {
                ((MessageLibrary)(this["Messages"])).AddException(ex, Session.CurrentContext);
            }
        }

        [LaunchableMethod("Library")]
        public override List<ILibraryComm> GetLibraries()
        {
            List<ILibraryComm> libraries = base.GetLibraries();
            ILibraryComm lib = null;
            foreach (ILibraryComm l in libraries)
            {
                // Every library whose name starts with this prefix is checked, and the last match
                // wins. Example: [A, CoolSim_Library_X, B] becomes [CoolSim_Library_X, A, B].
                if (l.Name.StartsWith("CoolSim_Library"))
                    lib = l;
            }
            // The list is only reordered when it has more than one entry. With a single library,
            // or with no match, it is returned in the order the base class gave it.
            if (lib != null && libraries.Count > 1)
            {
                libraries.Remove(lib);
                libraries.Insert(0, lib);
            }
            return libraries;
        }

        public void AlertUser(string message, string title, string xtraData, ICommContext context)
        {
            // The alert is modal and centred on screen, with only a Close button. It is opened
            // through the main app spec and then activated.
            IStandardFormView dialog = GuiSpecManager.Instance.GetNewAlertDialog(message,
                title, StandardFormSizeType.Small, StandardFormPositionType.ScreenCentered, xtraData);
            dialog.FormButtonType = StandardFormButtonType.CloseOnly;
            dialog.IsModal = true;
            dialog.Visible = true;
            m_appSpec.OpenDialog(dialog, context);
            dialog.Activate(context, true);
        }

        public void ShutdownStartup(ICommContext context)
        {
            NotifyApplicationStatus("Finishing startup...", context);
            // The startup system is closed before the main view is made fully opaque and
            // refreshed.
            m_appStartupSystem.CloseSystem(context);
            var afSpec = m_appSpec;
            afSpec.Opacity = 1;
            afSpec.RefreshValues(context, false);
            // Unread errors are displayed before unread notices.
            displayUnreadErrors(context);
            displayStartupMessage(context);

            // Snapshots in the recycle library resume only once startup is finished.
            RecycleLibrary recycleLibraryComm = context.CurrentApplication.GetRecycleLibrary();
            recycleLibraryComm.ResumeTakingSnapShots(context);
        }

        protected void displayStartupMessage(ICommContext context)
        {
            // Both display helpers look up the same message table path. If it is not found,
            // nothing is displayed.
            string pathName = new StringBuilder("$(CurrentApplication)/MessageView/[0]/MessagesLink/MessageTable").ToString();

            // Grab the messages object from the package
            var mv = m_messageSystem.FindObject<MessageTableViewSpec>(pathName, context);
            if (mv != null)
                mv.DisplayUnreadNotices(context);
        }

        protected void displayUnreadErrors(ICommContext context)
        {
            string pathName = new StringBuilder("$(CurrentApplication)/MessageView/[0]/MessagesLink/MessageTable").ToString();

            // Grab the messages object from the package
            var mv = m_messageSystem.FindObject<MessageTableViewSpec>(pathName, context);
            if (mv != null)
                mv.DisplayUnreadErrors(context);
        }

        /// <summary>
        /// This method gets the requested script engine.
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public override IScriptEngineGroup GetScriptEngine(string name, ICommContext context)
        {
            return m_shellSystem.GetEngine(name, context);
        }

        public override string GetUnitsForQuantitySystemAndCategory(string quantity, string prefSystem, string category, ICommContext context)
        {
            // For SI, both absolute and relative temperature are reported in "C" rather than
            // whatever unit the base class would choose. Every other quantity and preference
            // system goes to the base class.
            if (prefSystem == "SI" && (quantity == "Temperature" || quantity == "RelativeTemperature"))
                return "C";
            return base.GetUnitsForQuantitySystemAndCategory(quantity, prefSystem, category, context);
        }

        public override IDataSystem GetDataSystem(ICommContext context)
        {
            return m_dataStoreSystem;
        }

        void container_AddChild(ICommBase comm)
        {

            // Every added child is registered with the document-changed handler before any
            // type-specific event is raised.
            m_docChanged.AddHandler(comm);
            // Containers get the same handler, so additions anywhere below them reach this method
            // recursively.
            if (comm is IContainerComm)
                ((IContainerComm)comm).AddChild += container_AddChild;


            if (comm is CoolSimDoc)
            {
                if (AppSpec is IGuiSpecSystem)
                {
                    var args = new Dictionary<string, object>();
                    args["ObjectGUID"] = ((CoolSimDoc)comm).GUID;
                    var eo = new CommandEventArgs("CoolSimDocumentAdded", this, CurrentContext, args);
                    ((IGuiSpecSystem)AppSpec).RaiseEvent(this, eo);
                }
            }
            else if (comm is CoolSimPackage)
            {
                if (AppSpec is IGuiSpecSystem)
                {
                    var args = new Dictionary<string, object>();
                    args["ObjectGUID"] = ((CoolSimPackage)comm).GUID;
                    var eo = new CommandEventArgs("CoolSimPackageAdded", this, CurrentContext, args);
                    ((IGuiSpecSystem)AppSpec).RaiseEvent(this, eo);
                }
            }
            else if (comm is IGeometryComm)
            {
                // We need to not run this message until we finish busy
                if (((ApplicationViewSpec)AppSpec).IsBusy)
                    return;

                var args = new Dictionary<string, object>();
                args["ObjectGUID"] = ((IGeometryComm)comm).GUID;
                var eo = new CommandEventArgs("GeometryAdded", this, m_appGuiSystem.CurrentContext, args);
                m_appGuiSystem.RaiseEvent(comm, eo);
            }
            else if ((comm is IMessageComm) && (comm.Parent is IApplicationLibraryComm<IMessageComm>))
            {
                var args = new Dictionary<string, object>();
                args["MessageId"] = ((IMessageComm)comm).GUID;
                // RunOnlyRemote marks the event for remote handling only, and the target is built
                // from this application under the name "MessageAdded".
                var eo = new CommandEventArgs("MessageAdded", CommUtilities.BuildTarget(this, "MessageAdded", Session.CurrentContext),
                    m_appGuiSystem.CurrentContext,
                    args,
                    "",
                    CommandMode.Targeted);
                m_appGuiSystem.RaiseEvent(comm, eo);
            }
        }

        public override void Add(ICommBase itemComm, int insertAt)
        {
            base.Add(itemComm, insertAt);

            // Only packages get a property-change subscription. Other items are added without one.
            if (itemComm is IPackageComm)
                itemComm.PropertyChange += propertyHasChanged;
        }

        protected virtual void propertyHasChanged(ICommBase comm, string name, object oldValue, object newValue)
        {
            // The event is raised only when all of these hold: package updates are not being
            // ignored, the app spec is an ApplicationViewSpec, the sender is a package, the
            // property is IsModified, and the view is not busy. Any other property change is
            // ignored.
            if (!m_ignorePackageUpdates && AppSpec is ApplicationViewSpec &&
                comm is IPackageComm &&
                name == "IsModified" && !((ApplicationViewSpec)AppSpec).IsBusy)
            {
                ((ApplicationViewSpec)AppSpec).Play(Session.CurrentContext, true);
                var args = new Dictionary<string, object>();
                args["Name"] = name;
                args["OldValue"] = oldValue;
                args["NewValue"] = newValue;
                args["PackageId"] = ((IPackageComm)comm).GUID;
                // Old and new values go out unchanged, together with the package GUID, so a
                // receiver can tell which package changed and in which direction.
                var eo = new CommandEventArgs("Package.IsModified", CommUtilities.BuildTarget(this, "Package.IsModified", Session.CurrentContext),
                    m_appGuiSystem.CurrentContext,
                    args,
                    "",
                    CommandMode.Targeted);
                m_appGuiSystem.RaiseEvent(this, eo);
            }
        }
        #endregion
    }
}
