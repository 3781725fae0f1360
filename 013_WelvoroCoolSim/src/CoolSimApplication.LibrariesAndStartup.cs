/*
 * Finds the application and user library folders, loads their libraries, builds the startup, tasks
 * and attention systems, and turns command-line tokens into settings, queued scripts and library
 * actions. InitializeApplication drives startup. It creates the script to-do lists and the
 * datastore, shell, startup and workflow systems, runs the base initialization, and then calls
 * processArgs, so -nosplash can reach the splash spec built beforehand. Library folders come from
 * a fallback chain: a preference, then an environment variable, then the working directory, and
 * last a Libraries folder under the process's current directory, which is created if absent.
 * Command-line tokens already marked handled are skipped, and each recognized directive marks the
 * tokens it consumes.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Specs;
using Welvoro.Graphics.Interfaces;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace Welvoro.CoolSim
{
    /// <summary>
    /// The main application.
    /// </summary>
    public partial class CoolSimApplication : MainApplicationComm, Welvoro.Comm.Graphics.Interfaces.IEngineHolder
    {
        #region Main Methods

        /// <summary>
        /// Returns the library path.
        /// </summary>
        public override string GetLibraryPath(ICommContext context)
        {
            // The base call's return value is not used; the path returned is always resolved by
            // the chain below.
            base.GetLibraryPath(context);

            // if defined in the system preferences, use it as the app's working path.
            string audit = "";
            // The Preferences child may be absent or of another type, so the cast uses as. On null
            // the preference step is skipped and audit stays empty for the fallbacks.
            Welvoro.Comm.Containers.IPreferencesComm pref = this["Preferences"] as Welvoro.Comm.Containers.IPreferencesComm;
            if (pref != null)
            {
                // The stored preference is expanded as a template before use, so it may hold
                // placeholders. The result only counts if it names an existing directory.
                audit = TemplateComm.RunTemplate(pref.GetPreferenceAsString("General", "CoolSim Library Path", context), context);
            }

            // or publish the libraries as defined via an environment variable.
            if (string.IsNullOrEmpty(audit) || !System.IO.Directory.Exists(audit))
            {
                // Read only when the preference gave nothing or a folder that doesn't exist. An
                // unset variable yields null, which the next check treats as empty.
                audit = System.Environment.GetEnvironmentVariable("COOLSIM_LIBRARIES");
            }

            // default to the app working directory.
            string work = this.GetWorkingDirectory(context);
            // Second fallback: the application's own working directory, taken only when neither
            // earlier source named an existing folder.
            if (string.IsNullOrEmpty(audit) || !System.IO.Directory.Exists(audit))
            {
                audit = work;
            }

            // Last resort. The warning below quotes the last rejected candidate, which may be an
            // empty string when every source was empty.
            if (string.IsNullOrEmpty(audit) || !System.IO.Directory.Exists(audit))
            {
                // The warning is only recorded when a Messages library exists; otherwise this
                // fallback is silent.
                if (this.Contains("Messages"))
                    (this["Messages"] as Welvoro.Comm.Extensions.MessageLibrary).AddWarning
                        ("Invalid library directory", "Cannot find library directory '" + audit + "'.",
                        this.Session.CurrentContext);

                // Example: with the current directory C:\run, the result is C:\run\Libraries,
                // whether or not that folder exists yet.
                audit = System.IO.Path.Combine(System.Environment.CurrentDirectory, "Libraries");
            }

            // or, create a libraries directory on the fly, if it doesn't exist.
            if (!System.IO.Directory.Exists(audit))
            {
                // Ensures the caller gets an existing folder. CreateDirectory throws, for example
                // on denied access, and nothing here catches it.
                System.IO.Directory.CreateDirectory(audit);
            }

            // The returned folder is where InitializeLibraries looks for the bundled library
            // subfolder.
            return audit;
        }

        /// <summary>
        ///  Return the user library path
        /// </summary>
        public override string GetUserLibraryPath(ICommContext context)
        {
            // The working directory here comes from the context's current main application, not
            // from this instance as in GetLibraryPath.
            IMainApplicationComm mainApp = context.CurrentMainApplication;

            // if defined in the system preferences, use it as the app's working path.
            string library = "";
            // Same null-tolerant preference lookup as in GetLibraryPath, but keyed on the user
            // library setting.
            Welvoro.Comm.Containers.IPreferencesComm pref = this["Preferences"] as Welvoro.Comm.Containers.IPreferencesComm;
            if (pref != null)
            {
                // Expanded as a template, so the stored preference may contain placeholders. It is
                // kept only if it names an existing directory.
                library = TemplateComm.RunTemplate(pref.GetPreferenceAsString("General", "User Library Path", context), context);
            }

            // or publish the libraries as defined via an environment variable.
            if (string.IsNullOrEmpty(library) || !System.IO.Directory.Exists(library))
            {
                // A separate environment variable from the application library one, so the two
                // folders can be pointed at different places.
                library = System.Environment.GetEnvironmentVariable("COOLSIM_USER_LIBRARIES");
            }

            if (string.IsNullOrEmpty(library) || !System.IO.Directory.Exists(library))
            {
                // Unlike GetLibraryPath, this fallback is a Libraries subfolder of the working
                // directory. It is only taken when the working directory exists, and the subfolder
                // itself may still be missing, which the next check catches.
                if (System.IO.Directory.Exists(mainApp.GetWorkingDirectory(context)))
                {
                    library = System.IO.Path.Combine(mainApp.GetWorkingDirectory(context), "Libraries");
                }
            }

            // Reached when every earlier candidate is empty or missing. The warning names the
            // rejected path.
            if (string.IsNullOrEmpty(library) || !System.IO.Directory.Exists(library))
            {
                if (this.Contains("Messages"))
                    (this["Messages"] as Welvoro.Comm.Extensions.MessageLibrary).AddWarning
                        ("Invalid library directory", "Cannot find library directory '" + library + "'.",
                        this.Session.CurrentContext);
                // Example: with the current directory C:\run, this also resolves to
                // C:\run\Libraries, so both library paths can end up in the same folder.
                library = System.IO.Path.Combine(System.Environment.CurrentDirectory, "Libraries");
            }

            // or, create a libraries directory on the fly, if it doesn't exist.
            if (!System.IO.Directory.Exists(library))
            {
                // Guarantees an existing folder to InitializeLibraries, which immediately changes
                // its attributes.
                System.IO.Directory.CreateDirectory(library);
            }

            // Callers such as InitializeLibraries append User_Library to this path.
            return library;
        }

        /// <summary>
        /// Loads the user library and the application library.
        /// </summary>
        public virtual void InitializeLibraries(ICommContext context)
        {
            // The flag is set by the -nolibs token in processArgs. When it is set, neither the
            // user library nor the bundled library is loaded.
            if (m_dontLoadLibraries) return;

            // Always an existing directory, because GetUserLibraryPath creates its final
            // candidate.
            string userLibraryPath = this.GetUserLibraryPath(context);
            // default(FileAttributes) is zero, so assigning it clears flags such as ReadOnly on
            // the folder itself. Files inside keep their attributes.
            new DirectoryInfo(userLibraryPath).Attributes = default(FileAttributes); // clear any readonly attribution 

            // The user library is expected as User_Library/library.xml under the user library
            // path.
            string userLibraryFolder = System.IO.Path.Combine(userLibraryPath, "User_Library");
            string userLibraryFile = System.IO.Path.Combine(userLibraryFolder, "library.xml");
            if (System.IO.File.Exists(userLibraryFile))
            {
                // An existing library is deserialized from its XML file through the comm factory.
                ICommBase comm = CommFactory.LoadCommFromDisk(userLibraryFile, context);
                m_appLibrary = comm as Welvoro.Comm.Containers.LibraryComm;
                // LibraryPath is reset to the folder the file was actually found in, so the
                // library follows wherever the user path resolves on this run.
                m_appLibrary.LibraryPath = userLibraryFolder;
                this.AddLibrary(m_appLibrary);
                // Runs after LibraryPath is assigned and after the library is added. The index is
                // then built only when it is missing.
                m_appLibrary.RefreshConnectionString(context);
                m_appLibrary.BuildIndexIfMissing(context);
            }
            else
            {
                // With no library file present, a fresh library named User_Library is created
                // under the user path instead.
                m_appLibrary = CreateLibrary("User_Library", userLibraryPath, true, context);
            }

            // Catalogs are seeded only when the library has no tables, as in a newly created
            // library. An existing library keeps its own catalogs untouched.
            if (m_appLibrary.GetCommChildren<Welvoro.Comm.Containers.ILibraryTableComm>(false).Count == 0)
            {
                // create some special catalogs.
                var general = new Welvoro.Comm.Containers.LibraryTableComm();
                general.Name = "General";
                // Tables are added to the library by name, and each AddTable is followed by
                // Publish. Five catalogs result: General, CRAC, RACK, TILE and GROUP.
                m_appLibrary.AddTable("General", context);
                general.HasCreatedTable = true;
                m_appLibrary.Publish(context);

                var cracs = new Welvoro.Comm.Containers.LibraryTableComm();
                cracs.Name = "CRAC";
                // Publishing after each addition keeps the published state current after every
                // catalog rather than only at the end.
                m_appLibrary.AddTable("CRAC", context);
                cracs.HasCreatedTable = true;
                m_appLibrary.Publish(context);

                var racks = new Welvoro.Comm.Containers.LibraryTableComm()
                {
                    Name = "RACK"
                };
                m_appLibrary.AddTable("RACK", context);
                racks.HasCreatedTable = true;
                m_appLibrary.Publish(context);

                // The same object is renamed before the remaining two tables are added by name.
                racks.Name = "TILE";
                racks.HasCreatedTable = true;
                m_appLibrary.AddTable("TILE", context);
                m_appLibrary.Publish(context);

                racks.Name = "GROUP";
                racks.HasCreatedTable = true;
                m_appLibrary.AddTable("GROUP", context);
                m_appLibrary.Publish(context);
            }

            // load the file
            var libraryPath = this.GetLibraryPath(context);
            // The bundled library lives in its own subfolder with a library.xml under the
            // application library path from GetLibraryPath.
            var bundledLibraryFolder = System.IO.Path.Combine(libraryPath, "CoolSim_Library");
            var bundledLibraryFile = System.IO.Path.Combine(bundledLibraryFolder, "library.xml");
            // A missing bundled library is not fatal. The else branch only reports a warning, and
            // startup goes on with the user library alone.
            if (System.IO.File.Exists(bundledLibraryFile))
            {
                Welvoro.Comm.Containers.ILibraryComm bundledLibrary =
                    CommFactory.LoadCommFromDisk(bundledLibraryFile, context) as Welvoro.Comm.Containers.ILibraryComm;
                // As with the user library, LibraryPath is set to the folder where the file was
                // found.
                bundledLibrary.LibraryPath = bundledLibraryFolder;                

                // The connection parameters are passed as a key-value map to the shared database
                // provider, which turns them into a connection string. The path key points at the
                // bundled folder, so the database is opened from there.
                Dictionary<string, string> adic = new Dictionary<string, string>();
                adic["path"] = bundledLibraryFolder;
                adic["dbName"] = "CoolSim_Library";
                adic["username"] = "SYSDBA";
                adic["password"] = "<database-password>";

                // Assigned before BuildIndexIfMissing, so index building can use this connection.
                bundledLibrary.ConnectionString = Welvoro.Comm.Singletons.DatabaseManager.Instance.Provider.GetConnectionString(adic);
                bundledLibrary.BuildIndexIfMissing(context);
                
                // Every catalog of the bundled library is marked as not removable, keeping the
                // shipped catalogs in place. This applies only to catalogs present at load time.
                foreach (Welvoro.Comm.Containers.ILibraryTableComm child in bundledLibrary.GetCommChildren<Welvoro.Comm.Containers.ILibraryTableComm>(false))
                {
                    child.CanRemoveCatalog = false; 
                }

                // Added after its connection and catalog flags are set, so the application
                // receives a ready library.
                this.AddLibrary(bundledLibrary);
            }
            else
            {
                // Something catastrophic happened; issue a message with more information.
                IMessageComm message = MessageComm.CreateNewMessage
                    (Welvoro.Comm.Extensions.MessageKey.Warning,
                    "Cannot find library", "Cannot find " + bundledLibraryFile + ".", 5);

                // Routed to the Messages library when one exists. Otherwise the message is held in
                // StartupMessages.
                if (this.Contains("Messages"))
                    (this["Messages"] as MessageLibrary).Add(message);
                else
                    this.StartupMessages.Add(message);
            }
        }

        /// <summary>
        /// Creates the application systems and processes the command line.
        /// </summary>
        public override void InitializeApplication(ICommContext context)
        {
            // start out with various "to do' ilsts
            m_scriptsEarly = new List<Action<ICommContext>>();
            // One list per run phase. processArgs fills these lists from -run tokens, and the
            // early list is run at the end of this method.
            m_scriptsAfterStartup = new List<Action<ICommContext>>();
            m_scriptsBeforePlay = new List<Action<ICommContext>>();
            m_scriptsLate = new List<Action<ICommContext>>();
            // Created empty here. Nothing in this method fills them.
            m_openPaths = new List<string>();
            m_libraryPaths = new List<string>();

            // if defined, create the datastore system.
            m_dataStoreSystem = this.CreateDataStoreSystem(context);
            // Each system is initialized right after creation, before the next one is built.
            m_dataStoreSystem.InitializeSystem(context);

            // create the shell.
            m_shellSystem = CreateShellSystem(context);
            // The shell exists before the startup and workflow systems are created.
            m_shellSystem.InitializeSystem(context);

            // create the startup system.
            m_appStartupSystem = CreateStartupSystem(context);

            // create the workflows.
            m_workflowSystem = CreateWorkflowSystem(context);
            // Workflows are initialized before the base initialization and before argument
            // processing.
            m_workflowSystem.InitializeSystem(context);

            // Runs between the early systems and processArgs, so tokens are handled after the base
            // setup.
            base.InitializeApplication(context);

            // Scan the args for directives, and process libraries etc.            
            processArgs();

            // after processing args, create all the rest of the systems.
            m_stateAppliersSystem = CreateStateAppliersSystem(this.CurrentContext);
            // Created after processArgs, using CurrentContext rather than the parameter, so -env
            // settings made by the arguments are already in place.
            m_objectCacheSystem = CreateObjectCachesSystem(this.CurrentContext);

            // Preferences are looked up through the context's current application and are used
            // below without a null check.
            Welvoro.Comm.Containers.IPreferencesComm prefs = context.CurrentApplication["Preferences"] as Welvoro.Comm.Containers.IPreferencesComm;

            // add the welcome panel.
            prefs.AddPreferenceBooleanValue("Messages/Read Messages", "Welcome Message", false, false, context);

            // The welcome lookup happens only while this preference reads false.
            if (!prefs.GetPreferenceAsBool("Messages/Read Messages", "Welcome Message", context))
            {
                // if message has never been acknowledged, look up the welcome message.
                (this["Messages"] as Welvoro.Comm.Containers.IApplicationLibraryComm).HasItem("c1ed9490-8cbf-449a-b3b5-2c6308711105");
            }

            // Afterwards the preference is recorded as true, following the earlier registration
            // with false.
            prefs.AddPreferenceBooleanValue("Messages/Read Messages", "Welcome Message", true, true, context);

            // execute listed scripts, if any.
            runScripts(m_scriptsEarly, CurrentContext);
        }

        /// <summary>
        /// Walks the command-line tokens once, from left to right. Each directive marks the tokens
        /// it consumes as handled and usually advances count past its operands, so operands are not
        /// read again as directives. Tokens already marked handled are skipped.
        /// </summary>
        protected virtual void processArgs()
        {
            //  process arguments for open startup, libraries, etc.
            List<string> values = new List<string>(this.CommandLineArguments);
            // No tokens means nothing to do. The loop below would also run zero times.
            if (values.Count <= 0) return;

            // count is changed inside the loop body by several directives to skip their operands.
            for (int count = 0; count < values.Count; count++)
            {
                // skip if the argument has already been handled.
                if (getIsArgHandled(count, this.Session.CurrentContext)) continue;

                // normal scnearios.
                if (values[count] == "-nosplash")
                {
                    // Each link is checked for null. The Splash entry is the spec
                    // CreateStartupSystem adds to the startup root.
                    if (this.m_appStartupSystem != null && m_appStartupSystem.Root != null && m_appStartupSystem.Root["Splash"] != null)
                    {
                        ((m_appStartupSystem.Root["Splash"] as IViewSpec) as IGuiSpec).Enabled = false;
                    }
                    // The token counts as handled even when no splash spec was found.
                    setArgHandled(count, true, this.Session.CurrentContext);
                }
                else if (values[count].ToLower() == "-nolibs")
                {
                    // Matched case-insensitively, unlike -nosplash and -env, which must match
                    // exactly.
                    m_dontLoadLibraries = true;
                    setArgHandled(count, true, this.Session.CurrentContext);
                }
                // suppress the GUI entirely.
                else if (values[count].ToLower() == "-nogui")
                {
                    // Only the flag is set here. Nothing in this file reads it.
                    m_suppressGui = true;
                    setArgHandled(count, true, this.Session.CurrentContext);
                }
                // override environment settings.
                else if (values[count] == "-env" && count < values.Count - 2)
                {
                    // -env NAME VALUE sets a process environment variable, which later reads in
                    // this process will see. Example: with tokens [-env, A, B], count 0 is less
                    // than 3 - 2 = 1, so both operands exist.
                    System.Environment.SetEnvironmentVariable(values[count + 1], values[count + 2]);
                    setArgHandled(count, true, this.Session.CurrentContext);
                    setArgHandled(count + 1, true, this.Session.CurrentContext);
                    setArgHandled(count + 2, true, this.Session.CurrentContext);
                    // Skips the name and value so they are not read as directives.
                    count += 2;
                }
                // run  FlowCommand or IronPython.
                else if (values[count] == "-run" && count < values.Count - 2
                    && System.IO.File.Exists(values[count + 2]))
                {
                    // Only .py and .dll files are queued, and the file must exist. For any other
                    // extension nothing is marked or skipped, and the loop goes on with the next
                    // token.
                    if (values[count + 2].ToLower().EndsWith(".py") || values[count + 2].ToLower().EndsWith(".dll"))
                    {
                        Action<ICommContext> script = loadRunFile(values[count + 2]);
                        // The phase word "early" is compared case-sensitively, while the other
                        // phase words are lowercased first.
                        if (values[count + 1] == "early")
                        {
                            // The early list is run at the end of InitializeApplication.
                            m_scriptsEarly.Add(script);
                            setArgHandled(count + 0, true, this.Session.CurrentContext);
                            setArgHandled(count + 1, true, this.Session.CurrentContext);
                            setArgHandled(count + 2, true, this.Session.CurrentContext);
                        }
                        else if (values[count + 1].ToLower() == "now")
                        {
                            // execute it now; don't have to remember it for later.
                            script(this.CurrentContext);
                            // A "now" script has already run synchronously with CurrentContext,
                            // during argument processing.
                            setArgHandled(count + 0, true, this.Session.CurrentContext);
                            setArgHandled(count + 1, true, this.Session.CurrentContext);
                            setArgHandled(count + 2, true, this.Session.CurrentContext);
                        }
                        else if (values[count + 1].ToLower() == "startup")
                        {
                            // Queued for the startup phase. The list is only stored here.
                            m_scriptsAfterStartup.Add(script);
                            setArgHandled(count + 0, true, this.Session.CurrentContext);
                            setArgHandled(count + 1, true, this.Session.CurrentContext);
                            setArgHandled(count + 2, true, this.Session.CurrentContext);
                        }
                        else if (values[count + 1].ToLower() == "beforeplay")
                        {
                            // Queued for the before-play phase. This list is also only stored
                            // here.
                            m_scriptsBeforePlay.Add(script);
                            setArgHandled(count + 0, true, this.Session.CurrentContext);
                            setArgHandled(count + 1, true, this.Session.CurrentContext);
                            setArgHandled(count + 2, true, this.Session.CurrentContext);
                        }
                        else
                        {
                            // Any phase word other than early, now, startup or beforeplay puts the
                            // script in the late list.
                            m_scriptsLate.Add(script);
                            setArgHandled(count + 0, true, this.Session.CurrentContext);
                            setArgHandled(count + 1, true, this.Session.CurrentContext);
                            setArgHandled(count + 2, true, this.Session.CurrentContext);
                        }
                        // consume entire phase argument set.
                        count += 2;
                    }
                }
                // open a startup file; only one.
                else if ((values[count] == "-open" && count < values.Count - 1) ||
                    (count < 2 && values.Count < 3 && System.IO.File.Exists(values[count]) && values[count].ToLower().EndsWith(".csp")))
                {
                    // The path is either the token itself, for a bare .csp file, or the operand
                    // after -open. A bare file only counts with at most two tokens and in the
                    // first two positions. Example: for [model.csp], count 0 < 2 and Count 1 < 3.
                    string path = values[count];
                    if (path == "-open") path = values[count + 1];
                    // If the file is missing, nothing is marked, but the count++ below still skips
                    // the next token.
                    if (System.IO.File.Exists(path))
                    {
                        // For a bare file, count+1 marks the token after it, if any, as handled
                        // too.
                        setArgHandled(count + 0, true, this.Session.CurrentContext);
                        setArgHandled(count + 1, true, this.Session.CurrentContext);

                        // create poke model applying runcommand triggers to any open command.
                        RootNodeViewSpec root = m_appStartupSystem.Root;
                        // Nothing is opened directly here. A menu item is added to the startup
                        // root, with a FileName child holding the path and a PlayTrigger that runs
                        // the OpenFile command on the OpenWorkflow target.
                        MenuItemViewSpec poke = new MenuItemViewSpec()
                        {
                            Name = "OpenItem",
                            Label = "Open",
                            PassEventsToActions = true,
                            DataPath = "$(CurrentPackage)"
                        };
                        // Added to the startup root, so it lives in the startup system created
                        // before processArgs runs.
                        root.Add(poke);

                        StringComm comm = new Welvoro.Comm.Atoms.StringComm();
                        comm.Name = "FileName";
                        comm.Value = path;
                        // The file path travels as a named child of the menu item, alongside its
                        // DataPath.
                        poke.Add(comm);

                        ActionRunCommand brc = new ActionRunCommand();
                        // The target is given as a templated path into the application's command
                        // tree.
                        brc.TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/OpenWorkflow";
                        brc.CommandKey = "OpenFile";

                        List<ICommandBase> runCommands = new List<ICommandBase>();
                        runCommands.Add(brc);

                        ActionRunTrigger art = new ActionRunTrigger();
                        art.Name = "PlayTrigger";
                        // The trigger is bound to the single run-command action collected in
                        // runCommands.
                        poke.AddTrigger(art, runCommands);

                        // note that "-open" and its file pair are handled.
                        setArgHandled(count + 0, true, this.Session.CurrentContext);
                        // These repeat the marks made above for the same two positions.
                        setArgHandled(count + 1, true, this.Session.CurrentContext);
                    }
                    // Skips the operand after -open. For a bare file this also skips the token
                    // after it.
                    count++;
                }
                // add a library or catalog.
                else if (values[count] == "-add" && count < values.Count - 1)
                {
                    // Pre-incrementing moves count onto the subcommand word, which is lowercased,
                    // so library, catalog and newlibrary match in any case.
                    string add = values[++count].ToLower();
                    switch (add)
                    {
                        case "library":
                            // library needs one more token after the subcommand word.
                            if (count < values.Count - 1)
                            {
                                setArgHandled(count, true, this.Session.CurrentContext);
                                setArgHandled(count + 1, true, this.Session.CurrentContext);

                                // Pre-increment moves count onto the library name or file, so the
                                // loop resumes after it.
                                string name = values[++count];
                                string path = name;
                                // A token that isn't an existing file is treated as a library
                                // name. Example: the name Cooling with the working directory D:\w
                                // gives D:\w\Libraries\Cooling\library.xml.
                                if (!System.IO.File.Exists(path))
                                {
                                    // Uses the Working Directory preference, expanded as a
                                    // template, not the library path resolution chain.
                                    path = TemplateComm.RunTemplate((this["Preferences"] as IPreferencesComm).GetPreferenceAsString("General", "Working Directory", this.CurrentContext), this.CurrentContext);
                                    path = path + System.IO.Path.DirectorySeparatorChar + "Libraries" + System.IO.Path.DirectorySeparatorChar + name + System.IO.Path.DirectorySeparatorChar + "library.xml";
                                }

                                Welvoro.Comm.Containers.ILibraryComm comm;
                                if (System.IO.File.Exists(path))
                                {
                                    comm = (
                                        CommFactory.LoadCommFromDisk(path, this.Session.CurrentContext) as
                                        Welvoro.Comm.Containers.ILibraryComm);
                                    // LibraryPath is set to the directory that holds the loaded
                                    // library.xml.
                                    comm.LibraryPath = System.IO.Path.GetDirectoryName(path);
                                    this.AddLibrary(comm);
                                }
                                else
                                {
                                    // A missing file only produces a warning. The tokens are
                                    // already marked handled, so they are not retried.
                                    IMessageComm message = MessageComm.CreateNewMessage
                                        (Welvoro.Comm.Extensions.MessageKey.Warning,
                                        "Library Failed To Load", "Cannot find library file:\n \"" + path + "\".", 8);

                                    // Same routing as elsewhere: the Messages library if present,
                                    // otherwise StartupMessages.
                                    if (this.Contains("Messages"))
                                        (this["Messages"] as MessageLibrary).Add(message);
                                    else
                                        this.StartupMessages.Add(message);
                                }
                            }
                            break;

                        case "catalog":
                            // At this point count indexes "catalog", so this check makes sure two
                            // more tokens exist. The next two pre-increments read those two tokens.
                            if (count < values.Count - 2)
                            {
                                // Marks catalog, the library name and the catalog name before
                                // reading them.
                                setArgHandled(count, true, this.Session.CurrentContext);
                                setArgHandled(count + 1, true, this.Session.CurrentContext);
                                setArgHandled(count + 2, true, this.Session.CurrentContext);

                                string libname = values[++count];
                                string catname = values[++count];

                                // An unknown library name is ignored silently.
                                if (this.GetLibrary(libname) != null)
                                {
                                    Welvoro.Comm.Containers.ILibraryComm library = this.GetLibrary(libname);
                                    // The table is added only if absent, so repeating the token
                                    // does not create duplicates.
                                    if (library.GetTable(catname, this.Session.CurrentContext) == null)
                                    {
                                        library.AddTable(catname, this.Session.CurrentContext);
                                        // Publishing right after the addition makes the new
                                        // catalog part of the published library.
                                        library.Publish(this.Session.CurrentContext);
                                    }
                                }
                            }
                            break;

                        case "newlibrary":
                            // newlibrary needs two more tokens: a name and a target path.
                            if (count < values.Count - 2)
                            {
                                setArgHandled(count, true, this.Session.CurrentContext);
                                setArgHandled(count + 1, true, this.Session.CurrentContext);
                                setArgHandled(count + 2, true, this.Session.CurrentContext);

                                // Pre-incrementing twice leaves count on the path, so the loop
                                // resumes after it.
                                string name = values[++count];
                                string path = values[++count];

                                Welvoro.Comm.Containers.ILibraryComm comm =
                                    CreateLibrary(name, path, true, this.Session.CurrentContext);
                                // Published right after creation.
                                comm.Publish(this.Session.CurrentContext);
                            }
                            break;

                        // Unknown subcommand words are consumed without effect and are not marked
                        // handled.
                        default: break;
                    }
                }

                // clean install.
                else if (values[count] == "-clean" && count < values.Count - 1)
                {
                    // Pre-increment consumes the subcommand word. Only library is acted on, and
                    // any other word is skipped silently.
                    switch (values[++count].ToLower())
                    {
                        case "library":
                            // Needs the library name token. Without it the subcommand word is
                            // consumed and nothing else happens.
                            if (count < values.Count - 1)
                            {
                                string libname = values[++count];
                                string wpath = TemplateComm.RunTemplate((this["Preferences"] as IPreferencesComm).
                                    GetPreferenceAsString("General", "Working Directory", this.CurrentContext),
                                    this.CurrentContext);
                                // Always uses the working-directory Libraries folder, never the
                                // COOLSIM_* environment variables or the library-path
                                // preferences.
                                string dirpath = wpath + System.IO.Path.DirectorySeparatorChar + "Libraries" + System.IO.Path.DirectorySeparatorChar + libname;
                                // Only a folder that contains library.xml is cleaned.
                                string filepath = dirpath + System.IO.Path.DirectorySeparatorChar + "library.xml";

                                if (System.IO.File.Exists(filepath))
                                {
                                    // Moves the whole library folder to a random name in the temp
                                    // directory instead of deleting it.
                                    string temp = System.IO.Path.GetTempPath() + System.IO.Path.GetRandomFileName();
                                    try
                                    {
                                        // Any exception from the move, such as a locked file or a
                                        // temp folder on another volume, goes to the catch block
                                        // below.
                                        Directory.Move(dirpath, temp);

                                        // mark our arguments handled.
                                        setArgHandled(count - 2, true, this.Session.CurrentContext);
                                        // count indexes the library name here, so count-2 and
                                        // count-1 are -clean and library. The tokens are marked
                                        // only after a successful move.
                                        setArgHandled(count - 1, true, this.Session.CurrentContext);
                                        setArgHandled(count - 0, true, this.Session.CurrentContext);
                                    }
                                    catch (Exception e)
                                    {
                                        // Reports the failure with the exception text. The tokens
                                        // stay unmarked in this case.
                                        IMessageComm message = Welvoro.Comm.Extensions.MessageComm.CreateNewMessage
                                            (Welvoro.Comm.Extensions.MessageKey.Warning,
                                            "Library Failed To Load", "Cannot find library file:\n \"" + filepath +
                                            "\".\n" + e.Message + "\n", 5);

                                        // Routed to the Messages library when present, otherwise
                                        // kept in StartupMessages.
                                        if (this.Contains("Messages"))
                                            (this["Messages"] as MessageLibrary).Add(message);
                                        else
                                            this.StartupMessages.Add(message);
                                    }
                                }
                            }
                            break;
                    }
                }
            }
        }

        #endregion

        /// <summary>
        /// Create a startup GUI specification system.
        /// </summary>
        /// <param name="context">The input <see cref="ICommContext" />.</param>
        public virtual IGuiSpecSystem CreateStartupSystem(ICommContext context)
        {
            // The version and company text on the splash come from this application instance.
            IApplicationComm app = context.CurrentApplication;

            // crearte starup comm system and load it:
            IGuiSpecSystem startup = new Welvoro.Comm.Gui.Extensions.GuiSpecSystem();
            // ManualSetup is set before the system is named and populated.
            startup.ManualSetup = true;
            startup.Name = "Startup";
            // processArgs later adds an open menu item to this same root.
            RootNodeViewSpec root = startup.Root;

            // Upon startup, show the splash; -nosplash on the command line disables it.
            m_splash = new Welvoro.Comm.Gui.ViewSpecs.SplashViewSpec();
            // processArgs finds the splash by this name to disable it for -nosplash.
            m_splash.Name = "Splash";
            m_splash.ResourceId = "PelneRenSplash.png";
            m_splash.SetTextAt(0, 0, "PelneRen 5.4.180 preview 12");
            m_splash.SetTextAt(1, 0, "Copyright © 2026");
            // Combines the fixed text with the application's product version.
            m_splash.SetTextAt(1, 1, "v " + app.GetProductVersion());
            m_splash.SetTextAt(2, 0, app.GetCompanyName());
            m_splash.SetTextAt(0, 1, "www.vendor.example");
            // Enabled by default. Only the -nosplash token turns it off.
            m_splash.Enabled = true;
            root.Add(m_splash);

            // Registered through AddSystem, so it is part of the application before processArgs
            // reads m_appStartupSystem.
            app.AddSystem(startup);
            return startup;
        }

        /// <summary>
        /// Create a tasks GUI specification system.
        /// </summary>
        /// <param name="context">The input <see cref="ICommContext" />.</param>
        public virtual IGuiSpecSystem CreateTasksSystem(ICommContext context)
        {
            IApplicationComm app = context.CurrentApplication;
            // Set up manually like the startup system.
            GuiSpecSystem tasks = new GuiSpecSystem();
            tasks.ManualSetup = true;
            tasks.Name = "Tasks";
            LinkRootViewSpec linker = new LinkRootViewSpec();
            // The tasks view hangs under a link root stored as TasksLink, docked to fill its area.
            tasks.Root.Add("TasksLink", linker);
            linker.Add(new PelneRenCurrentTasksViewSpec()
            {
                Name = "TasksGroup",
                Label = "Tasks",
                Dock = AlignmentTypes.DockFill
            });

            // Added through Add rather than AddSystem, unlike the startup system.
            app.Add(tasks);
            return tasks;
        }


        #region Create Attention Systems

        /// <summary>
        /// Creates the application attention systems; the proxies system is added
        /// to the application, the others are returned.
        /// </summary>
        /// <param name="context">The input <see cref="ICommContext" />.</param>
        public virtual List<IApplicationAttentionSystem> CreateAttentionSystems(ICommContext context)
        {
            // Collects the systems that are handed back to the caller.
            List<IApplicationAttentionSystem> results = new List<IApplicationAttentionSystem>();
            IApplicationComm app = context.CurrentApplication;

            var proxiesSystem = new ApplicationAttentionSystem();
            proxiesSystem.ManualSetup = true;
            proxiesSystem.Name = "Proxies";
            // Proxies is the only attention system attached to the application here. The three
            // below are only returned.
            app.Add(proxiesSystem);

            results.Add(new ApplicationAttentionSystem()
            {
                ManualSetup = true,
                Name = "Selections"
            });

            results.Add(new ApplicationAttentionSystem()
            {
                ManualSetup = true,
                Name = "PropertyChanges"
            });

            results.Add(new ApplicationAttentionSystem()
            {
                ManualSetup = true,
                Name = "ChildrenAddedOrRemoved"
            });

            // The caller receives Selections, PropertyChanges and ChildrenAddedOrRemoved, in that
            // order, and decides where they go.
            return results;
        }

        #endregion
    }
}
