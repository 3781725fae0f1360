using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

using System.IO;
using System.Reflection;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// A MainApplication is the Comm representation of an welvoroPM application.  A MainApplication contains
    /// a registry of welvoroPM packages (<see cref="PackageComm"/>), and a specialized form of 
    /// <see cref="UserAndGroupComm"/>.  The MainApplication also contains a <see cref="LibraryContainerComm"/> which
    /// itself contains all available <see cref="LibraryComm"/>.  The other main containers of the MainApplication
    /// are the <see cref="Welvoro.Comm.Extensions.MessageLibrary"/> which contains all the current messages for the application
    /// and the <see cref="Preferences"/> which contains all the user's preferences.  For settings to be useful, the MainApplicaiton
    /// should include the <see cref="UnitsContainerComm"/> which describes all units available to the application.  This is not
    /// true when the MainApplication is used as the core <see cref="Container"/> for configuration files though.
    /// </summary>
    public class MainApplicationComm : ApplicationComm, IMainApplicationComm
    {
        #region Protected Members

        /// <summary>
        /// List of strings of commandline arguments passed to application
        /// </summary>
        protected List<String> m_commandLineArgs;

        /// <summary>
        /// List of booleans flagging which commandline arguments have been handled
        /// </summary>
        private List<bool> m_commandLineArgHandled;

        /// <summary>
        /// The units category to be used in display and conversions
        /// </summary>
        protected String m_unitsCategory;

        #endregion

        #region Properties

        /// <summary>
        /// Determines what quantities and units to display.
        /// </summary>
        [StateProperty(FieldTypes.String500)]
        [Category("MainApplication")]
        [Description("Determines what quantities and units to display.")]
        public virtual String UnitsCategory
        {
            get { return m_unitsCategory; }
            set { m_unitsCategory = value; }
        }

        /// <summary>
        /// The current user locale
        /// </summary>
        [StateProperty(FieldTypes.String10)]
        [Category("MainApplication")]
        [Description("The current user locale")]
        virtual public String CurrentLocale
        {
            get { return m_currentLocale; }
            set { m_currentLocale = value; }
        }

        /// <summary>
        /// Gets the current context: session context + static context info
        /// </summary>
        public override ICommContext CurrentContext
        {
            get
            {
                ICommContext context = this.Session.CurrentContext;
                // The session context object is changed in place before being returned.
                addContextInfo(context);
                return context;
            }
        }

        /// <summary>
        /// List of strings of commandline arguments passed to application
        /// </summary>
        public virtual List<String> CommandLineArguments
        {
            get { return this.m_commandLineArgs; }
            set
            { 
                this.m_commandLineArgs = value;
                // The handled flags are rebuilt as one false entry per new argument; a null list
                // would throw at value.Count.
                m_commandLineArgHandled.Clear();
                for (int i = 0; i < value.Count; ++i)
                {
                    m_commandLineArgHandled.Add(false);
                }
            }
        }

        /// <summary>
        /// List of booleans flagging which commandline arguments have been handled
        /// </summary>
        public virtual List<bool> CommandLineArgHandled
        {
            get { return this.m_commandLineArgHandled; }
            set {m_commandLineArgHandled = value; }
        }

        #endregion

        #region Private Members

        private String m_currentLocale = System.Globalization.CultureInfo.CurrentCulture.Name;

        #endregion

        #region Constructors

        /// <summary>
        /// Default constructor
        /// </summary>
        public MainApplicationComm()
            : base("Main")
        {
            this.m_commandLineArgs = new List<String>();
            this.m_commandLineArgHandled = new List<bool>();
        }
        #endregion

        #region Methods

        /// <summary>
        /// Sets the handled flag fo a contained argument by position index.
        /// </summary>
        /// <param name="pos">Argument position index</param>
        /// <param name="isHandled">True if arg was handled</param>
        /// <param name="context">the context</param>
        /// <returns>True if arg is properly set</returns>
        protected virtual bool setArgHandled(int pos, bool isHandled, ICommContext context)
        {
            // An index out of range is rejected with false instead of throwing.
            if (this.m_commandLineArgHandled.Count <= pos || pos < 0)
            {
                return false;
            }
            else
            {
                this.m_commandLineArgHandled[pos] = isHandled;
                return true;
            }
        }

        /// <summary>
        /// Gets whether a specifc argument has been handled based on index
        /// </summary>
        /// <param name="pos">Position index to query</param>
        /// <param name="context">the context</param>
        /// <returns>True if the argument was handled</returns>
        protected virtual bool getIsArgHandled(int pos, ICommContext context)
        {
            // An index out of range reads as not handled.
            if (this.m_commandLineArgHandled.Count <= pos || pos < 0)
            {
                return false;
            }
            else
            {
                return this.m_commandLineArgHandled[pos];
            }
        }
       
        /// <summary>
        /// Add a string argument and sets is handled to false.
        /// </summary>
        /// <param name="arg">the arg to add</param>
        /// <param name="context">the context</param>
        protected virtual void addArg(String arg, ICommContext context)
        {
            this.m_commandLineArgs.Add(arg);
            this.m_commandLineArgHandled.Add(false);
        }

        /// <summary>
        /// Protected method to add static context info.
        /// </summary>
        /// <param name="context">the session context</param>
        protected override void addContextInfo(ICommContext context)
        {
            base.addContextInfo(context);

            // Every context returned by CurrentContext is stamped with this instance as the
            // current main application.
            context.CurrentMainApplication = this;
        }

        /// <summary>
        /// Adds a new <see cref="LibraryComm"/> to the MainApplication container.
        /// </summary>
        /// <param name="library">The <see cref="LibraryComm"/> to add to the MainApplication.</param>
        [LaunchableMethod("MainApplication")]
        public virtual void AddLibrary(ILibraryComm library)
        {
            // if there are no existing libraries, need to create the container
            if (!this.Contains("Libraries"))
            {
                // The libraries container is created on first use so that lookups by the name
                // "Libraries" always find a single container.
                LibraryContainerComm libCont = new LibraryContainerComm();
                libCont.Name = "Libraries";
                this.Add(libCont);
            }

            // add the library comm
            ((IContainerComm)this["Libraries"]).Add(library);
        }

        /// <summary>
        /// Gets a Library from the MainApplication.  The library will be returned if it exists with this applications
        /// name, otherwise a Null value will be returned.
        /// </summary>
        /// <param name="libraryName">The name of the library to retrieve</param>
        /// <returns>The library with either the name if it exists in the MainApplicaiton, Null otherwise.</returns>
        [LaunchableMethod("MainApplication")]
        public virtual ILibraryComm GetLibrary(String libraryName)
        {
            if (!String.IsNullOrEmpty(libraryName) && this.Contains("Libraries") &&
                ((IContainerComm)this["Libraries"]).Contains(libraryName))
            {
                return (ILibraryComm)((IContainerComm)this["Libraries"])[libraryName];
            }
            return null;
        }

        /// <summary>
        /// Add preferences comm.
        /// </summary>
        /// <param name="prefs">the preferences to add</param>
        [LaunchableMethod("MainApplication")]
        public virtual void AddPreferences(IPreferencesComm prefs)
        {
            this.Add(prefs);
        }

        /// <summary>
        /// Determines application specific rules about adding child commbase
        /// </summary>
        /// <param name="itemComm">The child to check</param>
        /// <returns>True if the child can be added now</returns>
        [LaunchableMethod("MainApplication")]
        public override bool CanAddObject(ICommBase itemComm)
        {
            // Only one libraries container and one preferences child are admitted ahead of the
            // base rules; a second one falls through to base.CanAddObject.
            if ((itemComm is LibraryContainerComm && !Contains("Libraries")) ||
                (itemComm is IPreferencesComm && !Contains("Preferences")))
            {
                return true;
            }
            return base.CanAddObject(itemComm);
        }

        /// <summary>
        /// Gets the best string to display from the original data using the current user's display preferences.
        /// </summary>
        /// <param name="data">the value</param>
        /// <param name="quantity">the quantity</param>
        /// <param name="context">the context</param>
        /// <returns>The preferred string to display</returns>
        public virtual String GetPreferredDisplayString(double data, String quantity, ICommContext context)
        {
            // An empty quantity yields empty units, so no conversion is done and no suffix is
            // added.
            return GetDisplayStringForUnits(data, quantity, String.IsNullOrEmpty(quantity) ? "" : GetPreferredUnitsForQuantity(quantity, context), context);
        }

        /// <summary>
        /// Gets the string to display from the original data using the current user's display preferences and the given units
        /// </summary>
        /// <param name="data">the value</param>
        /// <param name="quantity">quantity the data represents</param>
        /// <param name="units">units to display the data in</param>
        /// <param name="context">the context</param>
        /// <returns>The string to display</returns>
        public virtual String GetDisplayStringForUnits(double data, String quantity, String units, ICommContext context)
        {
            // Values with magnitude below 1e-10 are shown as the literal "0" and skip preferences
            // and unit conversion entirely, so tiny noise such as 3e-17 never prints in exponent
            // form.
            bool zeroCheck = System.Math.Abs(data) < 1e-10;

            String ret = "0";
            if (!zeroCheck) // no zeros
            {
                IPreferencesComm pc = (IPreferencesComm)this["Preferences"];

                //force sci notation depending on data value
                bool numTest = System.Math.Abs(data) > 1000 && System.Math.Abs(data) < 1e10;
                // Eight digits for the mid range, otherwise six unless the preference overrides
                // it; with G6, 1234567 would fall back to "1.23457E+06".
                int numFormat = numTest ? 8 : 6;
                bool caseFormat = true;
                double convertedData = data;
                if (!String.IsNullOrEmpty(units))
                {
                    // convert from default units to display units
                    string baseUnits = UnitsManager.Instance.GetQuantityBaseUnits(quantity);
                    // Data is assumed to be stored in the quantity's base units and is converted
                    // to the requested display units before formatting.
                    convertedData = UnitsManager.Instance.ConvertDouble(data, quantity, baseUnits, units);
                }

                // The uppercase and digit preferences are only read when "Significant Digits"
                // exists, so a preferences store lacking that key keeps uppercase "G" even if "Use
                // Uppercase Letters" is set.
                if (pc != null && pc.HasPreference("General/Number Format", "Significant Digits", CurrentContext))
                {
                    caseFormat = pc.GetPreferenceAsBool("General/Number Format", "Use Uppercase Letters", CurrentContext);
                    if (!numTest)
                    {
                        numFormat = pc.GetPreferenceAsInt("General/Number Format", "Significant Digits", CurrentContext);
                    }
                }

                // The format string is "G" or "g" followed by the digit count, such as "G6" or
                // "g8"; the letter case only changes whether an exponent prints as "E+06" or
                // "e+06".
                ret = convertedData.ToString(String.Format("{0}{1}",caseFormat ? "G" : "g", numFormat), Config.Instance.NumberProvider);
            }

            // The units suffix is appended even when the value was forced to "0", giving for
            // example "0 m".
            if (!String.IsNullOrEmpty(units))
            {
                ret = ret + " " + units;
            }
            return ret;
        }

        /// <summary>
        /// Reads the associated config file and attempts to process the input.
        /// </summary>
        /// <param name="name">The name of the config file.</param>
        /// <param name="context">the context</param>
        protected virtual void processConfigFile(String name, ICommContext context)
        {
            // potential paths with the config file
            List<String> paths = new List<String>();

            // ENV environment setch
            String envPath = Environment.GetEnvironmentVariable("WELVORO_COMM_CONFIG");
            // Directory.Exists returns false for a null or missing variable, so an unset variable
            // just drops this candidate.
            if (Directory.Exists(envPath))
            {
                paths.Add(envPath);
            }

            // current directory
            paths.Add(System.Environment.CurrentDirectory);

            // working directory
            paths.Add(this.GetWorkingDirectory(context));

            // session directory (subdirectory of working)
            paths.Add(this.GetSessionDirectory(context));

            // esystem directory (for config files)
            paths.Add(this.GetApplicationDirectory(context));

            // If no candidate directory holds the file, the bare name is kept and tested relative
            // to the current directory, which then normally fails and returns early.
            String filePath = name + ".ini";
            foreach (String path in paths)
            {
                String testPath = System.IO.Path.Combine(path, name + ".ini");
                if (File.Exists(testPath))
                {
                    filePath = testPath;
                    break;
                }
            }

            Dictionary<String, Dictionary<String, CBPair<String, bool>>> dataDic = new Dictionary<string, Dictionary<string, CBPair<string, bool>>>();

            if (!File.Exists(filePath))
            {
                return;
            }

            // attempt to open and parse file
            IniFile iniFile = new IniFile(filePath);
            if (!iniFile.Load())
            {
                return;
            }

                // copy all contents into the dictionary, all pairs aren't "used"
            foreach (String section in iniFile.Keys)
                {
                dataDic.Add(section, new Dictionary<string, CBPair<string, bool>>());
                IniSection curSec = iniFile[section];
                foreach (String entry in curSec.Keys)
                {
                    // Each value is paired with a false "used" flag; processConfigItem sets it to
                    // true for entries it consumes, so overrides can see which entries are still
                    // untouched.
                    dataDic[section][entry] = new CBPair<String, bool>(curSec[entry], false);
                }
            }

            // now process each section
            processConfigItem(dataDic, context);
        }

        /// <summary>
        /// Processes the general dictionary containing the filters pulled out of the config file.
        /// Method is stand alone to be overridden in order to add in entirely customizable methods.
        /// Only override providing virtuals.
        /// </summary>
        /// <param name="data">The dictionary of the ini file entries.</param>
        /// <param name="context">the context</param>
        protected virtual void processConfigItem(Dictionary<String, Dictionary<String, CBPair<String, bool>>> data, ICommContext context)
        {
            foreach (String section in data.Keys)
            {
                // Section names match without regard to case; only entries whose keys start
                // with "ARG", in any case, have their values appended to the argument list.
                if (section.ToUpper() == "ARGS")
                {
                    foreach (string arg in data[section].Keys.ToList())
                    {
                        if (arg.ToUpper().StartsWith("ARG"))
                        {
                            // Appending through addArg keeps the handled list in step with the
                            // argument list.
                            this.addArg(data[section][arg].First, context);

                            data[section][arg] = new CBPair<String, bool>(data[section][arg].First, true);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Called at the start of the application to configure the system in preparation for 
        /// running the startup, which occurs before the first screen comes up, and the 
        /// initialize, which occurs just before the first screen comes up.
        /// </summary>
        /// <param name="context">Context system</param>
        [LaunchableMethod("MainApplication")]
        public override void PreInitializeApplication(ICommContext context)
        {
            // Arguments already marked handled are skipped, so this pass and InitializeApplication
            // do not both act on the same "-logevents" entry.
            if (this.m_commandLineArgs.Count > 0)
            {
                for (int i = 0; i < m_commandLineArgs.Count; ++i)
                {
                    // The handled list must be at least as long as the argument list; the
                    // CommandLineArguments setter and addArg keep the two lists in step.
                    if (!m_commandLineArgHandled[i])
                    {
                        // enable logging of events
                        if (m_commandLineArgs[i] == "-logevents")
                        {
                            string applicationDir = GetApplicationDirectory(context);
                            string sessionDir = GetSessionDirectory(context);
                            if (!Directory.Exists(applicationDir))
                            {
                                IMessageComm msg = MessageComm.CreateNewMessage(Welvoro.Comm.Extensions.MessageKey.Warning,
                                        "No Working Directory", "Cannot find working directory:\n " + "\"" + applicationDir + "\".", 5);
                                if (Contains("Messages"))
                                {
                                    MessageLibrary messages = (MessageLibrary)this["Messages"];
                                    messages.Add(msg);
                                }
                                else
                                {
                                    this.StartupMessages.Add(msg);
                                }
                            }
                            else
                            {
                                // construct file name
                                String filePath = System.IO.Path.Combine(sessionDir,
                                    String.Format("{4}_{0}{1}{2}{3}_events.txt",
                                    DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, (int)(DateTime.Now.TimeOfDay.TotalMinutes),GetProductName()));

                                // save file name
                                this.m_eventLogPath = filePath;

                                // open steram to file
                                ApplicationComm.m_eventOut = new StreamWriter(this.m_eventLogPath, true, System.Text.Encoding.UTF8);


                                this.AttachRecorder();
                            }
                            // The argument is marked handled even when the directory check failed,
                            // so a warning is raised once and the later pass does not retry it.
                            this.setArgHandled(i, true, Session.CurrentContext);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Called after the first start screen comes up...
        /// </summary>
        /// <param name="context">Context system</param>
        [LaunchableMethod("MainApplication")]
        public override void InitializeApplication(ICommContext context)
        {
            // initialize preferences
            InitializePreferences(context);

            // reinitialize debug mode
            if (ApplicationComm.m_debugOut != null)
            {
                this.SetIsRunningInDebugMode(true, context);
            }

            // basic appcomm initialization and startup ini file parse
            base.InitializeApplication(context);

            // move along with process config file
            processConfigFile(System.Reflection.Assembly.GetEntryAssembly().GetName().Name, context);
           
            

            if (this.m_commandLineArgs.Count > 0)
            {
                for (int i = 0; i < m_commandLineArgs.Count; ++i)
                {
                    if (!m_commandLineArgHandled[i])
                    {
                        // preferences clean option
                        if (m_commandLineArgs[i] == "-clean" && i < m_commandLineArgs.Count - 1)
                        {
                            // The value token is consumed by the pre-increment, so the loop's own
                            // increment then moves past it; the handled flag is set on the value
                            // position, not on "-clean".
                            if (m_commandLineArgs[++i].ToLower() == "preferences")
                            {
                                IPreferencesComm prefComm = (IPreferencesComm)this["Preferences"];
                                prefComm.CleanPreferences(context);
                                // The old preferences object must be removed before
                                // InitializePreferences, because CanAddObject only accepts a
                                // preferences child while none named "Preferences" exists.
                                this.Remove(prefComm);
                                this.InitializePreferences(context);
                                this.setArgHandled(i, true, Session.CurrentContext);
                            }
                        }
                        // load plugin
                        else if (m_commandLineArgs[i] == "-plugin" && i < m_commandLineArgs.Count - 1)
                        {
                            String exceptionData = String.Empty;
                            // "-plugin" and the file name the pre-increment consumes are both
                            // marked handled, so neither is taken for a file to open.
                            this.setArgHandled(i, true, Session.CurrentContext);
                            String filename = m_commandLineArgs[++i];
                            this.setArgHandled(i, true, Session.CurrentContext);
                            String loadedFilename = "";
                            // A path that exists as given is used directly; otherwise ".dll" is
                            // appended and the name is searched for in the environment, current,
                            // working, session and application directories, in that order, with
                            // the first match winning.
                            if (File.Exists(filename))
                            {
                                loadedFilename = filename;
                            }
                            else
                            {
                                if (!filename.EndsWith(".dll"))
                                {
                                    filename += ".dll";
                                }
                                List<String> possPaths = new List<String>();

                                String envPath = Environment.GetEnvironmentVariable("WELVORO_COMM_PLUGINS");
                                if (Directory.Exists(envPath))
                                {
                                    possPaths.Add(envPath);
                                }

                                // current directory
                                possPaths.Add(System.Environment.CurrentDirectory);

                                // working directory
                                possPaths.Add(this.GetWorkingDirectory(context));

                                // session directory (subdirectory of working)
                                possPaths.Add(this.GetSessionDirectory(context));

                                // esystem directory (for plugins)
                                possPaths.Add(this.GetApplicationDirectory(context));

                                foreach (string possPath in possPaths)
                                {
                                    string possPluginPath = System.IO.Path.Combine(possPath, filename);
                                    if (File.Exists(possPluginPath))
                                    {
                                        loadedFilename = possPluginPath;
                                        break;
                                    }
                                }
                            }
                            if (!String.IsNullOrEmpty(loadedFilename))
                            {
                                // load actual assembly
                                Assembly pluginAssembly = Assembly.LoadFile(loadedFilename);
                                if (pluginAssembly != null)
                                {
                                    // A plugin's entry point must be a type named "<assembly
                                    // name>.LocalCommHandler"; creating an instance is the only
                                    // registration step done here, so any hookup has to happen in
                                    // its constructor.
                                    Type pluginHandlerType = pluginAssembly.GetType(pluginAssembly.GetName().Name + ".LocalCommHandler");
                                    if (pluginHandlerType != null)
                                    {
                                        if (Activator.CreateInstance(pluginHandlerType) == null)
                                        {
                                            exceptionData = "Could not CreateInstance on plugin: " + pluginAssembly.GetName().Name + ".LocalCommHandler" + Environment.NewLine;
                                        }
                                    }
                                    else
                                    {
                                        exceptionData = "Could not find plugin entry point: " + pluginAssembly.GetName().Name + ".LocalCommHandler" + Environment.NewLine;
                                    }
                                }
                                else
                                {
                                    exceptionData = "Found plugin, but could not load: " + loadedFilename + ".LocalCommHandler" + Environment.NewLine;
                                }
                            }
                            else
                            {
                                // loadedFilename is always empty on this branch, so the message
                                // shows only the name passed in the preceding format arguments.
                                exceptionData = "Could not find plugin: " + Environment.NewLine + loadedFilename;
                            }
                            if (!String.IsNullOrEmpty(exceptionData))
                            {
                                IMessageComm msg = MessageComm.CreateNewMessage(Welvoro.Comm.Extensions.MessageKey.Warning,
                                        "Problem Loading Plugin",
                                        String.Format("Cannot open:{0} \"{1}\"{0}{2}", Environment.NewLine, filename, exceptionData), 5);
                                // Warnings go to the message library when one exists, otherwise
                                // into startup messages to be shown later.
                                if (Contains("Messages"))
                                {
                                    MessageLibrary messages = (MessageLibrary)this["Messages"];
                                    messages.Add(msg);
                                }
                                else
                                {
                                    context.CurrentApplication.StartupMessages.Add(msg);
                                }
                            }
                        }
                        // enable logging of events
                        else if (m_commandLineArgs[i] == "-logevents")
                        {
                            string applicationDir = GetApplicationDirectory(context);
                            string sessionDir = GetSessionDirectory(context);
                            if (!Directory.Exists(applicationDir))
                            {
                                IMessageComm msg = MessageComm.CreateNewMessage(Welvoro.Comm.Extensions.MessageKey.Warning,
                                        "No Working Directory", "Cannot find working directory:\n " + "\"" + applicationDir + "\".", 5);
                                if (Contains("Messages"))
                                {
                                    MessageLibrary messages = (MessageLibrary)this["Messages"];
                                    messages.Add(msg);
                                }
                                else
                                {
                                    this.StartupMessages.Add(msg);
                                }
                            }
                            else
                            {
                                // construct file name
                                String filePath = System.IO.Path.Combine(sessionDir,
                                    String.Format("{4}_{0}{1}{2}{3}_events.txt",
                                    DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, (int)(DateTime.Now.TimeOfDay.TotalMinutes), GetProductName()));

                                // save file name
                                this.m_eventLogPath = filePath;

                                // open steram to file
                                ApplicationComm.m_eventOut = new StreamWriter(this.m_eventLogPath, true, System.Text.Encoding.UTF8);

                                this.AttachRecorder();
                            }
                            this.setArgHandled(i, true, Session.CurrentContext);
                        }
                        // enable debugging
                        else if (m_commandLineArgs[i].StartsWith("-debug"))
                        {
                            SetIsRunningInDebugMode(true, context);
                            string applicationDir = GetApplicationDirectory(context);
                            string sessionDir = GetSessionDirectory(context);
                            if (!Directory.Exists(applicationDir))
                            {
                                IMessageComm msg = MessageComm.CreateNewMessage(Welvoro.Comm.Extensions.MessageKey.Warning,
                                        "No Working Directory", "Cannot find working directory:\n " + "\"" + applicationDir + "\".", 5);
                                if (Contains("Messages"))
                                {
                                    MessageLibrary messages = (MessageLibrary)this["Messages"];
                                    messages.Add(msg);
                                }
                                else
                                {
                                    context.CurrentApplication.StartupMessages.Add(msg);
                                }
                            }
                            else
                            {
                                // The text after "-debug" must be an integer, as in "-debug2"
                                // giving mode 2; a bare "-debug" or a non-numeric suffix makes
                                // int.Parse throw.
                                this.m_debugMode = int.Parse(m_commandLineArgs[i].Substring(6));

                                // construct file name
                                this.m_debugLogPath = System.IO.Path.Combine(sessionDir,
                                    String.Format("{4}_{0}{1}{2}{3}_debug{5}.txt",
                                    DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, (int)(DateTime.Now.TimeOfDay.TotalMinutes), GetProductName(), this.m_debugMode));

                                // open steram to file
                                ApplicationComm.m_debugOut = new StreamWriter(this.m_debugLogPath, true, System.Text.Encoding.UTF8);

                                this.InitializeXmlTrace(context);
                            }
                            this.setArgHandled(i, true, Session.CurrentContext);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Called to initialize the preferences
        /// </summary>
        /// <param name="context">the context</param>
        [LaunchableMethod("MainApplication")]
        public virtual void InitializePreferences(ICommContext context)
        {
            PreferencesComm prefComm = new PreferencesComm();
            prefComm.Name = "Preferences";
            this.AddPreferences(prefComm);
            // The preferences object is added before it loads, so loading already runs with it
            // attached to this application.
            prefComm.LoadPreferences(context);

            // since we are sitting on a Preferences Comm module set the ContainerNotStoredInDB attribute
            prefComm.ContainerNotStoredInDB = true;
        }

        /// <summary>
        /// Last occasion to write cache to disk.
        /// </summary>
        /// <param name="context">the context</param>
        [LaunchableMethod("MainApplication")]
        public override void CloseOut(ICommContext context)
        {
            base.CloseOut(context);
            // save preferences
            if (this.Contains("Preferences"))
            {
                ((IPreferencesComm)this["Preferences"]).SavePreferences(context);
            }

            this.CloseStreams(context);

            // Library connections kept for reuse are closed, so no embedded database engine thread
            // keeps the process from ending.
            FirebirdSql.Data.FirebirdClient.FbConnection.ClearAllPools();
        }

        /// <summary>
        /// Gets the current preferred unit system
        /// </summary>
        /// <param name="context">the context to query</param>
        /// <returns>the preferred unit system string</returns>
        [LaunchableMethod("MainApplication")]
        public virtual String GetPreferredUnitSystem(ICommContext context)
        {
            // This throws if no "Preferences" child exists, so InitializePreferences must have run
            // first.
            IPreferencesComm pc = (IPreferencesComm)this["Preferences"];

            if (pc.HasPreference("General/Units", "Default Unit System", context))
            {
                return pc.GetPreferenceAsString("General/Units", "Default Unit System", context);
            }
            else
            {
                // "SI" is the fallback when no default system is stored.
                return "SI";
            }
        }

        /// <summary>
        /// Gets a list of strings that represent the possible units for the given quantity with the
        /// current MainApplication's unit category.
        /// </summary>
        /// <param name="quantity">the quantity to get the possible conversion units for</param>
        /// <param name="context">the context</param>
        /// <returns>the strings that are the available converstion units for the quantity</returns>
        [LaunchableMethod("MainApplication")]
        public virtual List<string> GetAllAvailableUnitsForQuanitity(String quantity, ICommContext context)
        {
            return UnitsManager.Instance.GetUnits(quantity, UnitsCategory);
        }

        /// <summary>
        /// Gets the units that should be used for a quantity under current condition.
        /// For example if the user is under English, the system would return FT_US but under
        /// SI would return m.
        /// </summary>
        /// <param name="quantity">The quantity</param>
        /// <param name="context">the context</param>
        /// <returns>the appropriate unit</returns>
        [LaunchableMethod("MainApplication")]
        public virtual String GetPreferredUnitsForQuantity(String quantity, ICommContext context)
        {
            return this.GetPreferredUnitsForQuantity(quantity, context, this.UnitsCategory);
        }

        /// <summary>
        /// Get units for a string given the application id 
        /// </summary>
        /// <param name="repId">the application id</param>
        /// <param name="units">the units</param>
        /// <param name="quantity">the quantity</param>
        /// <param name="system">the unit system</param>
        /// <param name="category">the unit category</param>
        /// <returns>the units representation</returns>
        [LaunchableMethod("MainApplication")]
        public virtual String GetUnitsRepresentation(String repId, String units,
            String quantity, String system, String category)
        {
            return UnitsManager.Instance.GetUnitsRepresentation(repId, units, quantity, system, category);
        }

        /// <summary>
        /// Gets the units specified for a specific application id.
        /// </summary>
        /// <param name="appId">the application id</param>
        /// <param name="units">the units</param>
        /// <param name="quantity">the quantity</param>
        /// <param name="context">the context</param>
        /// <returns>the application specific units</returns>
        [LaunchableMethod("MainApplication")]
        public virtual String GetApplicationSpecificUnits(String appId, String units, String quantity, ICommContext context)
        {
            return GetApplicationSpecificUnits(appId, units, quantity, this.GetPreferredUnitSystem(context), context);
        }

        /// <summary>
        /// Gets the units specified for a specific application id.
        /// </summary>
        /// <param name="appId">the application id</param>
        /// <param name="units">the units</param>
        /// <param name="quantity">the quantity</param>
        /// <param name="system">the unit system</param>
        /// <param name="context">the context</param>
        /// <returns>the application specific units</returns>
        [LaunchableMethod("MainApplication")]
        public virtual String GetApplicationSpecificUnits(String appId, String units, String quantity, String system, ICommContext context)
        {
            return GetApplicationSpecificUnits(appId, units, quantity, system, this.UnitsCategory, context);
        }

        /// <summary>
        /// Gets the units specified for a specific application id.
        /// </summary>
        /// <param name="appId">the application id</param>
        /// <param name="units">the units</param>
        /// <param name="quantity">the quantity</param>
        /// <param name="system">the unit system</param>
        /// <param name="category">the unit category</param>
        /// <param name="context">the context</param>
        /// <returns>the application specific units</returns>
        [LaunchableMethod("MainApplication")]
        public virtual String GetApplicationSpecificUnits(String appId, String units, String quantity, String system, String category, ICommContext context)
        {
            return UnitsManager.Instance.GetUnitsRepresentation(appId, units, quantity, system, category);
        }

        /// <summary>
        /// Get the units and equivalence units available for this 
        /// given unit.  IE: unit: FT
        /// Return from method with keys: Iso, English, Local and
        /// their values.
        /// </summary>
        /// <param name="units">The value of the unit to retrieve from</param>
        /// <param name="quantity">The quantity to retrieve the units from</param>
        /// <param name="context">The context</param>
        /// <returns>The dictionary of units, the original unit with a key of "Local" will
        /// also be returned.</returns>
        [LaunchableMethod("MainApplication")]
        public virtual Dictionary<String, String> GetAllEquivalenceUnits(String units, String quantity, String system, String category, ICommContext context)
        {
            Dictionary<String, String> retDic = UnitsManager.Instance.GetAllEquivalenceUnits(quantity, units, system, category);
            
            // add local
            retDic.Add("Local", units);

            return retDic;
        }

        /// <summary>
        /// Gets the units that should be used for a quantity using the supplied unit category.
        /// For example if the user is under English, the system would return FT_US but under
        /// SI would return m.
        /// </summary>
        /// <param name="quantity">The quantity</param>
        /// <param name="context">the context</param>
        /// <param name="category">the unit category</param>
        /// <returns>the appropriate unit</returns>
        [LaunchableMethod("MainApplication")]
        public virtual String GetPreferredUnitsForQuantity(String quantity, ICommContext context, String category)
        {
            IPreferencesComm pc = (IPreferencesComm)this["Preferences"];
            String system = GetPreferredUnitSystem(context);

            // check if custom, otherwise look in units
            if (system == "Custom Units")
            {
                return pc.GetPreferenceAsString("General/Units", quantity, context);
            }

            return GetUnitsForQuantitySystemAndCategory(quantity, system, category, context);
        }

        [LaunchableMethod("MainApplication")]
        public virtual String GetUnitsForQuantityFromPreferrence(String quantity, String origUnits, ICommContext context, String category)
        {
            bool forceDefault = ((IPreferencesComm)this["Preferences"]).GetPreferenceAsBool("General/Units", "Force Default Units", context);
            String prefSys = GetPreferredUnitSystem(context);

            // With forced defaults the application's own category is used and the category
            // argument is ignored; origUnits is not used on either path.
            if (forceDefault)
            {
                return context.CurrentMainApplication.GetPreferredUnitsForQuantity(quantity, context);
            }


            // get system
            return this.GetPreferredUnitsForQuantity(quantity, context, category);
        }

        /// <summary>
        /// Gets the units for a given quantity, preferred system, and category.
        /// </summary>
        /// <param name="quantity">the quantity</param>
        /// <param name="prefSystem">the system</param>
        /// <param name="category">the category</param>
        /// <param name="context">the context</param>
        /// <returns>the units for the quantity</returns>
        [LaunchableMethod("MainApplication")]
        public virtual String GetUnitsForQuantitySystemAndCategory(String quantity, String prefSystem, String category, ICommContext context)
        { 
            return UnitsManager.Instance.GetQuantityUnits(quantity, prefSystem, category);
        }

        /// <summary>
        /// Creates a new <see cref="LibraryComm"/> with the given name and Library path.  Also
        /// creates a new data file and writes the library.xml file for the library.
        /// </summary>
        /// <param name="name">the library name</param>
        /// <param name="path">the parent directory to create the library diretory called "name"</param>
        /// <param name="context">the context</param>
        /// <returns>The newly created library</returns>
        [LaunchableMethod("MainApplication")]
        public virtual ILibraryComm CreateLibrary(String name, String path, bool overwrite, ICommContext context)
        {
            // make library directory
            String libPath = path + System.IO.Path.DirectorySeparatorChar + name;

            // make xml path for file
            String xmlPath = libPath + System.IO.Path.DirectorySeparatorChar + "library.xml";

            // create comm
            ILibraryComm libComm = null;

            // create library comm
            libComm = new LibraryComm() {Name = name };

            // create actual directory and file
            if (!Directory.Exists(libPath))
            {
                Directory.CreateDirectory(libPath);
            }

            // clear the directory attributes
            DirectoryInfo info = new DirectoryInfo(libPath);
            // Setting the attributes to 0 clears flags such as read-only and hidden on the library
            // directory.
            info.Attributes = 0;

            var properties = new Dictionary<string, string>()
            {
                ["path"] = libPath,
                ["dbName"] = name,
                ["username"] = "SYSDBA",
                ["password"] = "masterkey",
                ["overwrite"] = (overwrite) ? "True" : "False",
            };

            // create connection
            libComm.ConnectionString = DatabaseManager.Instance.Provider.GetConnectionString(properties);

            // set path
            libComm.LibraryPath = libPath;

            // set table name = library name
            libComm.TableName = name;

            // create db
            DatabaseManager.Instance.Provider.CreateDatabase(libComm.ConnectionString, true);

            // save comm
            CommFactory.SaveCommToDisk(xmlPath, libComm, context);

            // Add the library.
            this.AddLibrary(libComm);

            return libComm;
        }

 
        
        /// <summary>
        /// Gets a list of the libraries
        /// </summary>
        /// <returns>the libraries</returns>
        [LaunchableMethod("MainApplication")]
        public virtual List<ILibraryComm> GetLibraries()
        {
            LibraryContainerComm cont = null;
            if (!this.Contains("Libraries"))
            {
                cont = new LibraryContainerComm();
                cont.Name = "Libraries";
                this.Add(cont);
            }
            else
            {
                cont = (LibraryContainerComm)this["Libraries"];
            }

            // The container is created here if it is missing, so an application with no libraries
            // returns an empty list rather than null.
            return cont.GetCommChildren<ILibraryComm>(true);
        }

        /// <summary>
        /// Check if a package is savable.
        /// </summary>
        /// <param name="package">the package</param>
        /// <param name="notify">whether to notify</param>
        /// <param name="context">the context</param>
        /// <returns>True is package is OK to close</returns>
        [LaunchableMethod("MainApplication")]
        public virtual bool IsOkToClosePackage(IPackageComm package, bool notify, ICommContext context)
        {
            return true;
        }
       
        #endregion

    }
}
