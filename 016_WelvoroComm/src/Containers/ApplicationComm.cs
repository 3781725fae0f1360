/*
 * Holds the application object of one thread, a container whose named children are the session,
 * the message, recycle and action log libraries, the thread handler, the packages and the systems;
 * the libraries, the data system and the script engines are also made on first request. The
 * start-up and shut-down methods set ApplicationState to their step, and several of them bring
 * every plugin registered in m_undefinedPlugins up to that step. Resources are looked up first as
 * files in the program folder and then among the manifest resources of the assemblies of the class
 * chain, and decoded images are cached by name. Directory helpers derive the working, session,
 * library and temporary folders from the product assembly's attributes and the thread id. The
 * event and debug log streams are static, so they are shared by every instance and written under
 * one lock on the type.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// The application object of one thread: it holds the session, the message, recycle and action
    /// log libraries, the packages and the systems as its children, tracks the application state
    /// through its start-up steps, serves resources by name and knows the application's
    /// directories. MainApplicationComm adds preferences, units and libraries on top of it.
    /// </summary>
    public abstract class ApplicationComm : SpecBase, IApplicationComm
    {
        #region Fields

        /// <summary>
        /// Event log stream, opened by the -logevents argument; shared by all applications.
        /// </summary>
        protected static StreamWriter m_eventOut;

        /// <summary>
        /// Debug log stream, opened by the -debugN argument; shared by all applications.
        /// </summary>
        protected static StreamWriter m_debugOut;

        /// <summary>
        /// Paths of the event and debug log files that readLog reads back; while a path is null or
        /// the file is missing, GetEventOutput or GetDebugOutput returns an empty string.
        /// </summary>
        protected string m_eventLogPath;
        protected string m_debugLogPath;
        /// <summary>
        /// Debug level: RecordDebug writes only messages whose level is at most this, and the GUI,
        /// GUI layout and graphics debug checks need at least 1, 2 and 3 together with
        /// m_isRunningInDebugMode. Example: at level 2 a level-3 message is dropped and
        /// IsRunningDebugGraphicsMode is false while IsRunningDebugGUILayoutMode is true.
        /// </summary>
        protected int m_debugMode;

        /// <summary>
        /// Names the thread this application serves; GetTemporaryDirectory uses it as the last
        /// folder name, or "Main" when it is null or empty.
        /// </summary>
        protected string m_threadId;
        /// <summary>
        /// The ApplicationState setter copies the current value into m_lastApplicationState before
        /// overwriting it, so the second field holds the state before the latest assignment unless
        /// LastApplicationState was set since.
        /// </summary>
        protected ApplicationStateType m_applicationState;
        protected ApplicationStateType m_lastApplicationState;
        /// <summary>
        /// Plugins registered through AddPlugin, each once; every loop over them iterates a ToList
        /// copy, so the list can change while BringUpToAppState runs without invalidating the
        /// enumeration.
        /// </summary>
        protected List<IPluginableSystem> m_undefinedPlugins;
        /// <summary>
        /// Copied into the message library only when InitializeMessageLibrary has to create it
        /// because no "Messages" child exists.
        /// </summary>
        protected List<IMessageComm> m_startupMessages;
        protected IThreadHandlerComm m_threadHandler;
        /// <summary>
        /// The package last added or set active; GetActivePackage honours it only while it is still
        /// a child of this application.
        /// </summary>
        protected IPackageComm m_activePackage;
        protected bool m_suppressGui;

        /// <summary>
        /// Mode flags, changed through the SetIsRunningIn methods and read by the matching
        /// IsRunningIn methods.
        /// </summary>
        protected bool m_isRunningInAdminMode;
        protected bool m_isRunningInBetaMode;
        protected bool m_isRunningInAlphaMode;
        protected bool m_isRunningInDebugMode;

        /// <summary>
        /// Maps a temporary area name to its folder under GetTemporaryDirectory;
        /// RemoveTempDirectories deletes every listed folder and empties the map.
        /// </summary>
        protected Dictionary<string, string> m_tempAreas;
        /// <summary>
        /// First-in first-out command queues per group name; a group's queue is created on first
        /// use, and an unknown or empty group yields null from GetNextActionItem.
        /// </summary>
        protected Dictionary<string, Queue<ICommandBase>> m_actionItems;

        #endregion

        #region Properties

        [Browsable(false)]
        public virtual List<IPluginableSystem> UndefinedPlugins
        {
            get { return m_undefinedPlugins; }
            set { m_undefinedPlugins = value; }
        }

        [Browsable(false)]
        public virtual IThreadHandlerComm ThreadHandler
        {
            get { return m_threadHandler; }
            set { m_threadHandler = value; }
        }

        [Browsable(false)]
        public virtual ISessionComm Session
        {
            // Null when there is no child named "Session" or it is not an ISessionComm; the
            // methods below that use Session.CurrentContext or Session.Commands then throw a
            // NullReferenceException.
            get { return this["Session"] as ISessionComm; }
            set
            {
                // The existing child is removed first, so the new session is the only child added
                // under "Session" by this setter.
                if (Contains("Session"))
                    Remove(this["Session"]);
                Add("Session", value);
            }
        }

        [Browsable(false)]
        public virtual ApplicationStateType LastApplicationState
        {
            get { return m_lastApplicationState; }
            set { m_lastApplicationState = value; }
        }

        [StateProperty(FieldTypes.String50, StateTypes.InternalProcessing)]
        [Category("Application")]
        [Description("The step of its start-up or shut-down the application is at.")]
        public virtual ApplicationStateType ApplicationState
        {
            get { return m_applicationState; }
            set
            {
                // Every assignment, even of the same value, shifts the current state into
                // m_lastApplicationState; setting Running twice leaves both fields at Running.
                m_lastApplicationState = m_applicationState;
                m_applicationState = value;
            }
        }

        [Browsable(false)]
        public virtual IApplicationSpec AppSpec
        {
            get
            {
                // The first IApplicationSpec that GetCommChildren returns with its flag true, or
                // null when it returns none.
                List<IApplicationSpec> specs = GetCommChildren<IApplicationSpec>(true);
                return specs.Count > 0 ? specs[0] : null;
            }
        }

        [Browsable(false)]
        public virtual string ThreadId
        {
            get { return m_threadId; }
        }

        [Browsable(false)]
        public virtual bool SuppressGui
        {
            get { return m_suppressGui; }
            set { m_suppressGui = value; }
        }

        [Browsable(false)]
        public virtual List<IMessageComm> StartupMessages
        {
            get { return m_startupMessages; }
            set { m_startupMessages = value; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Creates the application for a thread, with its session as the child "Session", its
        /// message library as "Messages" and its thread handler as "ThreadHandler".
        /// </summary>
        protected ApplicationComm(string threadId)
        {
            // The collections start empty and both states start as Unknown, so AddPlugin engages
            // no plugin until a start-up step moves the state on.
            m_threadId = threadId;
            m_undefinedPlugins = new List<IPluginableSystem>();
            m_startupMessages = new List<IMessageComm>();
            m_tempAreas = new Dictionary<string, string>();
            m_actionItems = new Dictionary<string, Queue<ICommandBase>>();
            m_applicationState = ApplicationStateType.Unknown;
            m_lastApplicationState = ApplicationStateType.Unknown;

            // The session is a child from construction on, so the Session property and the lazy
            // library getters can reach Session.CurrentContext right away.
            SessionComm session = new SessionComm();
            this.Add("Session", session);
            // Containers report refused additions to the "Messages" library from the start.
            this.Add("Messages", new MessageLibrary());
            // Runs the worker threads of commands and workflows; it reports through the session.
            ThreadHandlerComm threadHandler = new ThreadHandlerComm();
            // The handler is kept both as the child "ThreadHandler" and in m_threadHandler;
            // setting the ThreadHandler property changes only the field, which CloseOut and
            // HasRunningThreads use.
            this.Add("ThreadHandler", threadHandler);
            m_threadHandler = threadHandler;
        }

        #endregion

        #region Children

        /// <summary>
        /// An application holds GUID objects (session, application libraries, packages, systems)
        /// besides the commands a command object takes.
        /// </summary>
        public override bool CanAddObject(ICommBase itemComm)
        {
            // Any IGuidComm is accepted here; every other object is judged by the base rules.
            if (itemComm is IGuidComm)
                return true;
            return base.CanAddObject(itemComm);
        }

        [LaunchableMethod("Application")]
        public virtual void AddPackage(IPackageComm package)
        {
            // The package is added only when it is not already a child, and becomes active either
            // way, so passing an existing package just reactivates it; a null package throws when
            // Parent is read.
            if (package.Parent != this)
                this.Add(package);
            m_activePackage = package;
        }

        [LaunchableMethod("Application")]
        public virtual IPackageComm AddPackage(ICommContext context)
        {
            // A new empty PackageComm is added and becomes the active package.
            IPackageComm package = new PackageComm();
            AddPackage(package);
            return package;
        }

        public virtual void AddSystem(ISpecSystem system)
        {
            // Null and systems already parented here are skipped, so repeated calls add a system
            // once.
            if (system != null && system.Parent != this)
                this.Add(system);
        }

        public virtual void AddApplicationLibrary(IApplicationLibraryComm library)
        {
            if (library != null && library.Parent != this)
                this.Add(library);
        }

        public virtual IPackageComm GetActivePackage(ICommContext context)
        {
            // The remembered package wins while it is still a child; otherwise the last
            // IPackageComm child in the list is returned. Example: with packages A and B and the
            // remembered one removed, B is returned; with no packages, null.
            if (m_activePackage != null && m_activePackage.Parent == this)
                return m_activePackage;
            List<IPackageComm> packages = GetCommChildren<IPackageComm>(false);
            return packages.Count > 0 ? packages[packages.Count - 1] : null;
        }

        public virtual void SetActivePackage(IPackageComm pak, ICommContext context)
        {
            // Passing null clears the remembered package, so GetActivePackage falls back to the
            // last child; the context's CurrentPackage changes only when both context and package
            // are non-null.
            m_activePackage = pak;
            if (context != null && pak != null)
                context.CurrentPackage = pak;
        }

        #endregion

        #region Start-up and shut-down

        /// <summary>
        /// Runs before InitializeApplication, for the command line arguments that must act first.
        /// </summary>
        [LaunchableMethod("Application")]
        public virtual void PreInitializeApplication(ICommContext context)
        {
            ApplicationState = ApplicationStateType.PreInitializingApplication;
        }

        /// <summary>
        /// Creates the application libraries and directories and brings the plugins up to this
        /// step.
        /// </summary>
        [LaunchableMethod("Application")]
        public virtual void InitializeApplication(ICommContext context)
        {
            // The state reads InitializingApplication while the libraries, directories and plugins
            // are set up, and switches to InitializingApplicationEnding only after every plugin
            // was brought up.
            ApplicationState = ApplicationStateType.InitializingApplication;
            InitializeMessageLibrary(context);
            InitializeRecycleLibrary(context);
            InitializeActionLogLibrary(context);
            // Directories come after the message library, since InitializeDirectories reports a
            // folder it cannot create as a warning there.
            InitializeDirectories(context);
            InitializeResourceMap(context);
            foreach (IPluginableSystem plugin in m_undefinedPlugins.ToList())
                plugin.BringUpToAppState(ApplicationStateType.InitializingApplication, context);
            ApplicationState = ApplicationStateType.InitializingApplicationEnding;
        }

        public virtual void InitializeMessageLibrary(ICommContext context)
        {
            // Does nothing when a "Messages" child exists, whatever its type, so the startup
            // messages are copied only into a library made here.
            if (!Contains("Messages"))
            {
                MessageLibrary messages = new MessageLibrary();
                this.Add("Messages", messages);
                foreach (IMessageComm msg in m_startupMessages)
                    messages.Add(msg);
            }
        }

        public virtual MessageLibrary GetMessageLibrary()
        {
            // Creates the library on first request using Session.CurrentContext; the result is
            // null when a "Messages" child exists but is not a MessageLibrary.
            if (!Contains("Messages"))
                InitializeMessageLibrary(Session.CurrentContext);
            return this["Messages"] as MessageLibrary;
        }

        public virtual void InitializeRecycleLibrary(ICommContext context)
        {
            if (!Contains("Recycle"))
                this.Add("Recycle", new RecycleLibrary());
        }

        public virtual RecycleLibrary GetRecycleLibrary()
        {
            // Same lazy pattern as GetMessageLibrary: null when "Recycle" holds something other
            // than a RecycleLibrary.
            if (!Contains("Recycle"))
                InitializeRecycleLibrary(Session.CurrentContext);
            return this["Recycle"] as RecycleLibrary;
        }

        public virtual void InitializeActionLogLibrary(ICommContext context)
        {
            if (!Contains("ActionLog"))
                this.Add("ActionLog", new ActionLogLibrary());
        }

        public virtual ActionLogLibrary GetActionLogLibrary()
        {
            // Same lazy pattern again; null when "ActionLog" holds something other than an
            // ActionLogLibrary.
            if (!Contains("ActionLog"))
                InitializeActionLogLibrary(Session.CurrentContext);
            return this["ActionLog"] as ActionLogLibrary;
        }

        public virtual void PrepareToBuildSystems(ICommContext context)
        {
            ApplicationState = ApplicationStateType.PrepareToBuildSystems;
        }

        public virtual void BuildSystems(ICommContext context)
        {
            ApplicationState = ApplicationStateType.BuildingSystems;
        }

        /// <summary>
        /// Each application initializes the systems it built itself; here the plugins are
        /// brought up.
        /// </summary>
        public virtual void InitializeSystems(ICommContext context)
        {
            // EngagePlugins reads m_applicationState once, and since it is InitializingSystems
            // here, the plugins are not taken on to Playing in this step.
            ApplicationState = ApplicationStateType.InitializingSystems;
            EngagePlugins();
            ApplicationState = ApplicationStateType.InitializingSystemsEnding;
        }

        public virtual void InitializeResourceMap(ICommContext context)
        {
        }

        /// <summary>
        /// Makes sure the working, session and temporary directories exist.
        /// </summary>
        public virtual void InitializeDirectories(ICommContext context)
        {
            // Empty paths are skipped, and a failure on one folder is reported as a warning
            // without stopping the others.
            foreach (string dir in new string[] { GetWorkingDirectory(context), GetSessionDirectory(context), GetTemporaryDirectory(context) })
            {
                if (!string.IsNullOrEmpty(dir) && !Directory.Exists(dir))
                {
                    try
                    {
                        Directory.CreateDirectory(dir);
                    }
                    catch (Exception ex)
                    {
                        GetMessageLibrary().AddWarning("No Directory", "Cannot create directory:\n \"" + dir + "\".\n" + ex.Message, context);
                    }
                }
            }
        }

        public virtual void StartupSystems(ICommContext context)
        {
            ApplicationState = ApplicationStateType.Running;
        }

        public virtual void PlayApplication(ICommContext context)
        {
            // The state is set before the loop, so a plugin that AddPlugin registers during it is
            // engaged by EngagePlugins with Playing too.
            ApplicationState = ApplicationStateType.Playing;
            foreach (IPluginableSystem plugin in m_undefinedPlugins.ToList())
                plugin.BringUpToAppState(ApplicationStateType.Playing, context);
        }

        /// <summary>
        /// A plugin is kept and, once the application has reached its systems' initialization,
        /// brought up to the application's state at once.
        /// </summary>
        public virtual void AddPlugin(IPluginableSystem plugin)
        {
            // A null or already registered plugin is ignored, so registering twice neither
            // duplicates it nor engages it again.
            if (plugin == null || m_undefinedPlugins.Contains(plugin))
                return;
            m_undefinedPlugins.Add(plugin);
            // The plugin also becomes a child system unless it already is one.
            AddSystem(plugin);
            // Before InitializingSystemsEnding a new plugin waits for the start-up steps; from
            // then on EngagePlugins runs at once, and it brings every registered plugin through
            // its steps again, not only the new one.
            if (m_applicationState == ApplicationStateType.InitializingSystemsEnding || m_applicationState == ApplicationStateType.Running || m_applicationState == ApplicationStateType.Playing)
                EngagePlugins();
        }

        public virtual void EngagePlugins()
        {
            // The state is read once, so all plugins in this pass get the same steps:
            // InitializingSystems, then BuildingSystems, then Playing only when the application is
            // already playing.
            ICommContext context = Session.CurrentContext;
            ApplicationStateType state = m_applicationState;
            foreach (IPluginableSystem plugin in m_undefinedPlugins.ToList())
            {
                plugin.BringUpToAppState(ApplicationStateType.InitializingSystems, context);
                plugin.BringUpToAppState(ApplicationStateType.BuildingSystems, context);
                if (state == ApplicationStateType.Playing)
                    plugin.BringUpToAppState(ApplicationStateType.Playing, context);
            }
        }

        /// <summary>
        /// Closes the plugins, the running threads and the packages and removes the temporary
        /// areas. The application keeps its session, libraries and preferences, so an application
        /// can still write them out after this (MainApplicationComm saves its preferences), and
        /// each application closes the systems it built itself.
        /// </summary>
        [LaunchableMethod("Application")]
        public override void CloseOut(ICommContext context)
        {
            // The closing flag and the Closing state are set before anything is torn down, so
            // plugins and packages brought to Closing see the application as closing.
            m_isClosingOut = true;
            ApplicationState = ApplicationStateType.Closing;
            foreach (IPluginableSystem plugin in m_undefinedPlugins.ToList())
                plugin.BringUpToAppState(ApplicationStateType.Closing, context);
            if (m_threadHandler != null)
                m_threadHandler.StopAll();
            // Only direct package children are closed here; the session, libraries and log streams
            // stay open after CloseOut.
            foreach (IPackageComm package in GetCommChildren<IPackageComm>(false))
                package.CloseOut(context);
            RemoveTempDirectories(context);
        }

        public virtual bool HasRunningThreads()
        {
            // False when there is no thread handler.
            return m_threadHandler != null && m_threadHandler.HasRunningThreads();
        }

        #endregion

        #region Resources

        /// <summary>
        /// The assemblies of the application's own classes, most derived first; their manifest
        /// resources are the application's resources.
        /// </summary>
        protected virtual List<Assembly> getResourceAssemblies()
        {
            List<Assembly> assemblies = new List<Assembly>();
            // Walks from the runtime type up to, but not including, object, adding each assembly
            // once. Example: a subclass in another assembly yields that assembly first and this
            // class's assembly second, so its resources are searched first.
            for (Type t = GetType(); t != null && t != typeof(object); t = t.BaseType)
            {
                if (!assemblies.Contains(t.Assembly))
                    assemblies.Add(t.Assembly);
            }
            return assemblies;
        }

        /// <summary>
        /// A file of that name in the application directory, else the first manifest resource
        /// whose name ends with it; null when there is none.
        /// </summary>
        public virtual Stream GetResource(string name)
        {
            // A null or empty name finds nothing; otherwise a file in the program folder takes
            // precedence over an embedded resource of the same name.
            if (string.IsNullOrEmpty(name))
                return null;
            string appDir = GetApplicationDirectory(Session.CurrentContext);
            if (!string.IsNullOrEmpty(appDir))
            {
                string path = System.IO.Path.Combine(appDir, name);
                // Each call opens a new stream that the caller must dispose, as the helpers below
                // do with using.
                if (File.Exists(path))
                    return File.OpenRead(path);
            }
            foreach (Assembly assembly in getResourceAssemblies())
            {
                foreach (string resName in assembly.GetManifestResourceNames())
                {
                    // Manifest names carry a namespace prefix, so matching on the ending lets
                    // "icon.png" find "Some.Namespace.icon.png"; the first matching resource of
                    // the first assembly in order is returned.
                    if (resName == name || resName.EndsWith("." + name) || resName.EndsWith(name))
                        return assembly.GetManifestResourceStream(resName);
                }
            }
            return null;
        }

        public virtual bool HasResourceAsStream(string name)
        {
            // Opens the resource only to test for it and disposes it at once, so the check costs a
            // full open.
            using (Stream stream = GetResource(name))
            {
                return stream != null;
            }
        }

        public virtual byte[] GetResourceAsBytes(string name)
        {
            using (Stream stream = GetResource(name))
            {
                if (stream == null)
                    return null;
                using (MemoryStream mem = new MemoryStream())
                {
                    // CopyTo reads the stream to its end, so the array holds the whole resource.
                    stream.CopyTo(mem);
                    return mem.ToArray();
                }
            }
        }

        public virtual string GetResourceAsString(string name)
        {
            using (Stream stream = GetResource(name))
            {
                if (stream == null)
                    return null;
                // StreamReader detects a byte order mark and otherwise reads UTF-8; disposing it
                // also closes the resource stream.
                using (StreamReader reader = new StreamReader(stream))
                {
                    return reader.ReadToEnd();
                }
            }
        }

        /// <summary>
        /// An image resource as an Image, any other resource as its text.
        /// </summary>
        public virtual object GetResourceAsObject(string name)
        {
            // An image is tried first; when the bytes do not decode, the resource is read a second
            // time as text, and a missing resource yields null from both.
            Image image = GetResourceAsImage(name);
            if (image != null)
                return image;
            return GetResourceAsString(name);
        }

        public virtual bool HasResourceAsObject(string name)
        {
            // Counts any existing resource, even one that is neither an image nor readable text.
            return HasResourceAsStream(name);
        }

        /// <summary>
        /// Images already decoded, by resource name: a button asks for its image on every refresh,
        /// and a new image each time left the old ones to the finalizer thread.
        /// </summary>
        private readonly Dictionary<string, Image> m_images = new Dictionary<string, Image>();

        public virtual Image GetResourceAsImage(string name)
        {
            Image image;
            // A cached image is handed out as the same instance to every caller, so disposing it
            // would break later callers and the cache.
            if (m_images.TryGetValue(name, out image))
                return image;
            byte[] bytes = GetResourceAsBytes(name);
            if (bytes == null)
                return null;
            try
            {
                // The memory stream is left open with the image, since a GDI+ image created by
                // FromStream may read its source stream for as long as it lives.
                image = Image.FromStream(new MemoryStream(bytes));
            }
            catch (ArgumentException)
            {
                // Bytes that are not an image make FromStream throw ArgumentException; null is
                // returned and nothing is cached, so the next call decodes again.
                return null;
            }
            m_images[name] = image;
            return image;
        }

        #endregion

        #region Systems

        public virtual List<T> GetExecutionContainerSystems<T>() where T : IExecutionContainerSystem
        {
            return GetCommChildren<T>(false);
        }

        /// <summary>
        /// The application's data system, made and kept as a child the first time it is asked for.
        /// </summary>
        public virtual IDataSystem GetDataSystem(ICommContext context)
        {
            // The first IDataSystem child is reused; otherwise a DataSystem is added under
            // "DataSystem", which later calls then find.
            List<IDataSystem> systems = GetCommChildren<IDataSystem>(false);
            if (systems.Count > 0)
                return systems[0];
            DataSystem dataSystem = new DataSystem();
            this.Add("DataSystem", dataSystem);
            return dataSystem;
        }

        /// <summary>
        /// The script engine of that name, made and kept as a child the first time it is asked for.
        /// </summary>
        public virtual IScriptEngineGroup GetScriptEngine(string name, ICommContext context)
        {
            // A null or empty name means the default engine "ScriptEngine", which both
            // RunExpression and RunGenericExpression overloads use.
            if (string.IsNullOrEmpty(name))
                name = "ScriptEngine";
            if (Contains(name) && this[name] is IScriptEngineGroup)
                return (IScriptEngineGroup)this[name];
            ScriptEngineGroup engine = new ScriptEngineGroup();
            this.Add(name, engine);
            return engine;
        }

        public virtual object RunExpression(string exp, Dictionary<string, object> variables, ICommContext context)
        {
            return RunExpression(exp, variables, null, context);
        }

        public virtual object RunExpression(string exp, Dictionary<string, object> variables, string variableName, ICommContext context)
        {
            // The expression goes to the default script engine, which is created on first use.
            return GetScriptEngine(null, context).RunExpression(exp, variables, variableName, context);
        }

        public virtual T RunGenericExpression<T>(string exp, Dictionary<string, object> variables, ICommContext context)
        {
            return RunGenericExpression<T>(exp, variables, null, context);
        }

        public virtual T RunGenericExpression<T>(string exp, Dictionary<string, object> variables, string variableName, ICommContext context)
        {
            return GetScriptEngine(null, context).RunGenericExpression<T>(exp, variables, variableName, context);
        }

        public virtual void ImportFile(string filePath, IContainerComm parent, string importType, string namingConvention)
        {
            Importer importer = new Importer();
            importer.InputPath = filePath;
            // The import type is parsed case-insensitively into ImportType, and an unknown name
            // makes Enum.Parse throw ArgumentException; an empty type or naming convention leaves
            // the Importer's own setting.
            if (!string.IsNullOrEmpty(importType))
                importer.Type = (ImportType)Enum.Parse(typeof(ImportType), importType, true);
            if (!string.IsNullOrEmpty(namingConvention))
                importer.AutoName = namingConvention;
            // The import runs with the session's current context, not a context passed by the
            // caller.
            importer.PerformImport(parent, Session.CurrentContext);
        }

        #endregion

        #region Directories and product

        protected virtual Assembly getProductAssembly()
        {
            // The entry assembly names the product; when there is none, as when a host outside
            // .NET loaded the code, the assembly of the runtime type is used.
            return Assembly.GetEntryAssembly() ?? GetType().Assembly;
        }

        public virtual string GetCompanyName()
        {
            AssemblyCompanyAttribute company = getProductAssembly().GetCustomAttributes(typeof(AssemblyCompanyAttribute), false).OfType<AssemblyCompanyAttribute>().FirstOrDefault();
            // A fixed fallback name is used when the company attribute is missing or empty.
            return company != null && !string.IsNullOrEmpty(company.Company) ? company.Company : "Welvoro";
        }

        public virtual string GetProductName()
        {
            AssemblyProductAttribute product = getProductAssembly().GetCustomAttributes(typeof(AssemblyProductAttribute), false).OfType<AssemblyProductAttribute>().FirstOrDefault();
            // Without a non-empty product attribute the assembly's simple name is used, so a
            // renamed executable changes the working and temporary folder names.
            return product != null && !string.IsNullOrEmpty(product.Product) ? product.Product : getProductAssembly().GetName().Name;
        }

        public virtual string GetProductVersion()
        {
            return getProductAssembly().GetName().Version.ToString();
        }

        /// <summary>
        /// The folder of the program's files.
        /// </summary>
        public virtual string GetApplicationDirectory(ICommContext context)
        {
            // The base directory of the current application domain, which GetResource searches
            // before the embedded resources.
            return AppDomain.CurrentDomain.BaseDirectory;
        }

        /// <summary>
        /// The user's folder for the product: Documents/Company/Product.
        /// </summary>
        public virtual string GetWorkingDirectory(ICommContext context)
        {
            // Falls back to the user profile when Documents cannot be resolved; the company and
            // product names form the last two levels of the path.
            string docs = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
            if (string.IsNullOrEmpty(docs))
                docs = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile);
            return System.IO.Path.Combine(docs, GetCompanyName(), GetProductName());
        }

        /// <summary>
        /// The packages' working files, under the folder the local report server serves
        /// (Sessions\AVZServer): report pages are addressed by their path below it.
        /// </summary>
        public virtual string GetSessionDirectory(ICommContext context)
        {
            return System.IO.Path.Combine(GetWorkingDirectory(context), "Sessions", "AVZServer");
        }

        public virtual string GetReportDirectory(ICommContext context)
        {
            // Reports sit inside the session directory, so they are below the folder the report
            // server serves.
            return System.IO.Path.Combine(GetSessionDirectory(context), "Reports");
        }

        public virtual string GetLibraryPath(ICommContext context)
        {
            return System.IO.Path.Combine(GetWorkingDirectory(context), "Libraries");
        }

        public virtual string GetUserLibraryPath(ICommContext context)
        {
            return System.IO.Path.Combine(GetWorkingDirectory(context), "UserLibraries");
        }

        /// <summary>
        /// The temporary folder of this application's thread.
        /// </summary>
        public virtual string GetTemporaryDirectory(ICommContext context)
        {
            // Per product and per thread: an empty thread id gives the temporary path, then the
            // product name, then "Main", and applications with different thread ids get different
            // folders.
            return System.IO.Path.Combine(System.IO.Path.GetTempPath(), GetProductName(), string.IsNullOrEmpty(m_threadId) ? "Main" : m_threadId);
        }

        public virtual string CreateNewTempArea(ICommContext context)
        {
            // A new GUID in N format, 32 hex digits without dashes, names the area, so each call
            // gets a fresh folder.
            return CreateNewTempArea(System.Guid.NewGuid().ToString("N"), context);
        }

        /// <summary>
        /// Creates (or returns) a folder of that name under the temporary directory; it is removed
        /// by RemoveTempDirectories.
        /// </summary>
        public virtual string CreateNewTempArea(string areaName, ICommContext context)
        {
            string path;
            // A known name keeps the path it first got, and its folder is created again if it was
            // deleted since.
            if (!m_tempAreas.TryGetValue(areaName, out path))
            {
                path = System.IO.Path.Combine(GetTemporaryDirectory(context), areaName);
                m_tempAreas[areaName] = path;
            }
            if (!Directory.Exists(path))
                Directory.CreateDirectory(path);
            return path;
        }

        public virtual List<string> GetCurrentTempAreaPaths(ICommContext context)
        {
            // Returns a copy, so callers can change the list without touching the map.
            return m_tempAreas.Values.ToList();
        }

        public virtual List<string> GetCurrentTempAreaNames(ICommContext context)
        {
            return m_tempAreas.Keys.ToList();
        }

        public virtual void RemoveTempDirectories(ICommContext context)
        {
            // Deletion is recursive; a folder that is locked or denied is left on disk silently,
            // and since the map is cleared below it is not tried again.
            foreach (string path in m_tempAreas.Values)
            {
                try
                {
                    if (Directory.Exists(path))
                        Directory.Delete(path, true);
                }
                catch (IOException)
                {
                }
                catch (UnauthorizedAccessException)
                {
                }
            }
            m_tempAreas.Clear();
        }

        #endregion

        #region Modes

        public virtual int GetProductDebugMode()
        {
            return m_debugMode;
        }

        public virtual bool IsRunningInBetaMode(ICommContext context)
        {
            return m_isRunningInBetaMode;
        }

        public virtual bool IsRunningInAlphaMode(ICommContext context)
        {
            return m_isRunningInAlphaMode;
        }

        public virtual bool IsRunningInDebugMode(ICommContext context)
        {
            return m_isRunningInDebugMode;
        }

        public virtual bool IsRunningDebugGUILayoutMode(ICommContext context)
        {
            // Layout debugging needs debug mode and a level of at least 2, e.g. level 1 enables
            // GUI debugging only.
            return m_isRunningInDebugMode && m_debugMode >= 2;
        }

        public virtual bool IsRunningDebugGUIMode(ICommContext context)
        {
            return m_isRunningInDebugMode && m_debugMode >= 1;
        }

        public virtual bool IsRunningDebugGraphicsMode(ICommContext context)
        {
            return m_isRunningInDebugMode && m_debugMode >= 3;
        }

        public virtual bool IsRunningInAdminMode(ICommContext context)
        {
            return m_isRunningInAdminMode;
        }

        public virtual void SetIsRunningInAdminMode(bool admin, ICommContext context)
        {
            m_isRunningInAdminMode = admin;
        }

        public virtual void SetIsRunningInBetaMode(bool admin, ICommContext context)
        {
            m_isRunningInBetaMode = admin;
        }

        public virtual void SetIsRunningInAlphaMode(bool admin, ICommContext context)
        {
            m_isRunningInAlphaMode = admin;
        }

        public virtual void SetIsRunningInDebugMode(bool admin, ICommContext context)
        {
            m_isRunningInDebugMode = admin;
        }

        public virtual bool IsTurningOnCVF(ICommContext context)
        {
            // Always false here.
            return false;
        }

        #endregion

        #region Logs

        /// <summary>
        /// Makes this application record the session's command events in the event log.
        /// </summary>
        protected virtual void AttachRecorder()
        {
            Session.Commands.DetachCommandRecorder(this);
            Session.Commands.AttachCommandRecorder(this);
        }

        /// <summary>
        /// Sends the program's trace output to the debug log.
        /// </summary>
        protected virtual void InitializeXmlTrace(ICommContext context)
        {
            // Does nothing until the debug stream is open; each call adds one more listener on the
            // same stream.
            if (m_debugOut != null)
                System.Diagnostics.Trace.Listeners.Add(new System.Diagnostics.TextWriterTraceListener(m_debugOut, "WelvoroDebug"));
        }

        public virtual void RecordCommandEvent(ICommBase sender, CommandEventArgs args, bool isLocalized)
        {
            // Nothing is written while the static event stream is closed or for null args.
            if (m_eventOut == null || args == null)
                return;
            // The lock is on the type object because the streams are static and shared by every
            // application instance.
            lock (typeof(ApplicationComm))
            {
                // One tab-separated line: round-trip ISO 8601 local time, command name, sender
                // name or empty, and the localized flag.
                m_eventOut.WriteLine("{0:O}\t{1}\t{2}\t{3}", DateTime.Now, args.CommandName, sender != null ? sender.Name : string.Empty, isLocalized);
            }
        }

        public virtual void RecordDebug(ICommBase sender, string message, int msgLevel, ICommContext context)
        {
            // Messages above the current level are dropped, e.g. a level-3 message while
            // m_debugMode is 1.
            if (m_debugOut == null || msgLevel > m_debugMode)
                return;
            lock (typeof(ApplicationComm))
            {
                m_debugOut.WriteLine("{0:O}\t{1}\t{2}\t{3}", DateTime.Now, msgLevel, sender != null ? sender.Name : string.Empty, message);
            }
        }

        public virtual void FlushStreams(ICommContext context)
        {
            // Takes the same lock as the writers, so a flush does not interleave with a line being
            // written.
            lock (typeof(ApplicationComm))
            {
                if (m_eventOut != null)
                    m_eventOut.Flush();
                if (m_debugOut != null)
                    m_debugOut.Flush();
            }
        }

        public virtual void CloseStreams(ICommContext context)
        {
            lock (typeof(ApplicationComm))
            {
                if (m_eventOut != null)
                {
                    // The recorder is detached before the stream closes, and setting the field to
                    // null makes later writes stop at the null check.
                    Session.Commands.DetachCommandRecorder(this);
                    m_eventOut.Close();
                    m_eventOut = null;
                }
                if (m_debugOut != null)
                {
                    m_debugOut.Close();
                    m_debugOut = null;
                }
            }
        }

        private string readLog(string path, ICommContext context)
        {
            // Flushes first so the text read includes what was still buffered; FileShare.ReadWrite
            // lets the file open while the log writer still holds it.
            FlushStreams(context);
            if (string.IsNullOrEmpty(path) || !File.Exists(path))
                return string.Empty;
            using (FileStream stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (StreamReader reader = new StreamReader(stream))
            {
                return reader.ReadToEnd();
            }
        }

        public virtual string GetEventOutput(ICommContext context)
        {
            return readLog(m_eventLogPath, context);
        }

        public virtual string GetDebugOutput(ICommContext context)
        {
            return readLog(m_debugLogPath, context);
        }

        public virtual string GetEventLogPath(ICommContext context)
        {
            return m_eventLogPath;
        }

        public virtual string GetDebugLogPath(ICommContext context)
        {
            return m_debugLogPath;
        }

        #endregion

        #region Events and action items

        /// <summary>
        /// Sends a targeted application event, the way commands send theirs, to the handlers the
        /// data system lists under the event's name.
        /// </summary>
        protected virtual void sendApplicationEvent(string commandName, ICommBase sender, Dictionary<string, object> data, ICommContext context)
        {
            // The target comes from CommUtilities.BuildTarget for this application and the event
            // name, and the event is sent in Targeted mode through the session's command
            // dispatcher.
            CommandEventArgs args = new CommandEventArgs(commandName, CommUtilities.BuildTarget(this, commandName, context), context, data, "", CommandMode.Targeted);
            Session.Commands.SendCommandEvent(sender, args);
        }

        public virtual void NotifyApplicationStatus(string status, ICommContext context)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            // Handlers receive the status text under the "Status" key.
            data["Status"] = status;
            sendApplicationEvent("ApplicationStatus", this, data, context);
        }

        /// <summary>
        /// The event comes from the object with that GUID, or from the application when there is
        /// none.
        /// </summary>
        public virtual void FireStartLongOperationEvent(string fromGuid, ICommContext context)
        {
            // An unknown GUID makes the application itself the sender; the event carries an empty
            // data dictionary.
            sendApplicationEvent("StartLongOperation", (ICommBase)GuidComm.GetComm(fromGuid, context) ?? this, new Dictionary<string, object>(), context);
        }

        public virtual void FireEndLongOperationEvent(string fromGuid, ICommContext context)
        {
            sendApplicationEvent("EndLongOperation", (ICommBase)GuidComm.GetComm(fromGuid, context) ?? this, new Dictionary<string, object>(), context);
        }

        public virtual void AddActionGroup(string group, ICommContext context)
        {
            // Adding an existing group keeps its queue and the items in it.
            if (!m_actionItems.ContainsKey(group))
                m_actionItems[group] = new Queue<ICommandBase>();
        }

        public virtual void AddActionItem(ICommandBase cmd, string group, ICommContext context)
        {
            // The group is created on first use, so callers need not call AddActionGroup first.
            AddActionGroup(group, context);
            m_actionItems[group].Enqueue(cmd);
        }

        public virtual ICommandBase GetNextActionItem(string group, ICommContext context)
        {
            // Dequeue throws on an empty queue, so an unknown or empty group returns null here
            // instead.
            if (!HasActionItems(group, context))
                return null;
            return m_actionItems[group].Dequeue();
        }

        public virtual bool HasActionItems(string group, ICommContext context)
        {
            return m_actionItems.ContainsKey(group) && m_actionItems[group].Count > 0;
        }

        /// <summary>
        /// The names of the objects behind the GUIDs, comma separated; an unknown GUID stays as it
        /// is.
        /// </summary>
        public virtual string MakeGuidsReadable(List<string> guids, ICommContext context)
        {
            // Example: a GUID of an object named Pump and an unknown GUID give "Pump, " followed
            // by the unknown GUID itself; an empty list gives an empty string.
            List<string> names = new List<string>();
            foreach (string guid in guids)
            {
                IGuidComm comm = GuidComm.GetComm(guid, context);
                names.Add(comm != null ? comm.Name : guid);
            }
            return string.Join(", ", names.ToArray());
        }

        #endregion
    }
}
