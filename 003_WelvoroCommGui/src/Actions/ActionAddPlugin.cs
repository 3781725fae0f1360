/*
 * Loads a plugin assembly and creates its handler, reporting any failure as a notice message.
 * addPlugin first tries the path exactly as given. Failing that, it adds ".dll" and probes the
 * session, working, application and current directories, plus an optional environment-variable
 * folder, taking the first hit. The loaded assembly must contain a type named after the assembly's
 * simple name with ".LocalCommHandler" appended. The run override does nothing.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Reflection;
    using Base;
    using Commands;
    using Containers;
    using Context;
    using Extensions;


    public class ActionAddPlugin : ActionPathPropertyApply
    {
        private string m_pluginName;

        [StateProperty(FieldTypes.Text)]
        public virtual string PluginName
        {
            get { return m_pluginName; }
            set { m_pluginName = value; }
        }

        /// <summary>
        /// pluginpath may be rewritten with a ".dll" suffix, and the rewritten name is the one
        /// quoted in any error message.
        /// </summary>
        protected virtual void addPlugin(string pluginpath, Context.ICommContext context)
        {
            string errorMessage = string.Empty;
            IApplicationComm app = context.CurrentApplication;
            string path_to_use = "";
            if (File.Exists(pluginpath))
            {
                path_to_use = pluginpath;
            }
            else
            {
                // Example: "Charts" becomes "Charts.dll" and "Charts.dll" stays as it is, but
                // "Charts.DLL" becomes "Charts.DLL.dll" because the check is case-sensitive.
                if (!pluginpath.EndsWith(".dll"))
                {
                    pluginpath = pluginpath + ".dll";
                }

                var paths = new List<string>();
                // The probe order matters: the first directory holding the file wins, so a session
                // copy shadows one in the application directory.
                paths.Add(app.GetSessionDirectory(context));
                paths.Add(app.GetWorkingDirectory(context));
                paths.Add(app.GetApplicationDirectory(context));
                paths.Add(Environment.CurrentDirectory);
                // Directory.Exists returns false for null, so an unset variable adds no folder to
                // the search.
                var env = Environment.GetEnvironmentVariable("WELVORO_COMM_PLUGINS");
                if (Directory.Exists(env))
                {
                    paths.Add(env);
                }

                foreach (var dir in paths)
                {
                    var filepath = System.IO.Path.Combine(dir, pluginpath);
                    if (File.Exists(filepath))
                    {
                        path_to_use = filepath;
                        break;
                    }
                }
            }

            if (!string.IsNullOrEmpty(path_to_use))
            {
                Assembly currentAssembly = Assembly.LoadFile(path_to_use);
                if (currentAssembly != null)
                {
                    // The entry type name is derived from the assembly name; for example, assembly
                    // "Charts" needs a type "Charts.LocalCommHandler".
                    System.Type type = currentAssembly.GetType(currentAssembly.GetName().Name + ".LocalCommHandler");
                    if (type != null)
                    {
                        // The plugin is only constructed; the created instance is not stored
                        // anywhere.
                        if (Activator.CreateInstance(type) == null)
                        {
                            errorMessage = "Could not CreateInstance on plugin: " + currentAssembly.GetName().Name + ".LocalCommHandler" + Environment.NewLine;
                        }
                    }
                    else
                    {
                        errorMessage = "Could not find plugin entry point: " + currentAssembly.GetName().Name + ".LocalCommHandler" + Environment.NewLine;
                    }
                }
                else
                {
                    errorMessage = "Found plugin, but could not load: " + path_to_use + ".LocalCommHandler" + Environment.NewLine;
                }
            }
            else
            {
                errorMessage = "Could not find plugin: " + Environment.NewLine + path_to_use;
            }
            // Errors go to the application's "Messages" library when that item exists, and
            // otherwise are queued on StartupMessages.
            if (!string.IsNullOrEmpty(errorMessage))
            {
                var newMessage = Comm.Extensions.MessageComm.CreateNewMessage(Comm.Extensions.MessageKey.Notice, "Problem Loading Plugin", "Cannot open:" + Environment.NewLine + " \"" + pluginpath + "\"" + Environment.NewLine + errorMessage, 5);
                if (app.Contains("Messages"))
                {
                    ((Comm.Extensions.MessageLibrary)app["Messages"]).Add(newMessage);
                }
                else
                {
                    app.StartupMessages.Add(newMessage);
                }
            }
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
        }
    }
}
