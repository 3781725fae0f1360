/*
 * Exports the current CoolSim package to a fresh folder and starts the Airpak viewer on it. run
 * creates a randomly named folder under the session directory with an "Export" subfolder. It
 * writes para.py and then model there, and launches the viewer only after both generators succeed;
 * a failure is instead reported through the message library. launchAirpak finds airpak.exe under
 * the running executable's folder and starts it through cmd.exe, with AIRPAK_ROOT set only for
 * that command line. The job-status event built by getArgs is raised at the start and at the end
 * of run.
 */
using System;
using System.IO;
using System.Text;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using System.Diagnostics;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Commands
{
    public class ExportAndLaunchAirpackCommand : ModelCommand
    {
        public ExportAndLaunchAirpackCommand()
        {
            CommandKey = "ExportAndLaunchAirpack";
        }

        /// <summary>
        /// Text is written as ASCII, so any character outside 7-bit ASCII becomes '?'; an existing
        /// file is overwritten.
        /// </summary>
        public void writeStringToFile(string filename, string data)
        {
            // Encode the string 
            byte[] bytes = Encoding.ASCII.GetBytes(data);

            // Write the data to the file 
            File.WriteAllBytes(filename, bytes);
        }

        protected override CommandEventArgs getArgs(ICommContext context)
        {
            var items = new Dictionary<string, object>();

            // The arguments carry the "JobStatusEvent" name and an empty item dictionary.
            return new CommandEventArgs("JobStatusEvent", this, context, items);
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            this.RaiseEvent(this, args.Context);

            CoolSimApplication coolapp = args.Context.CurrentApplication as CoolSimApplication;

            if (coolapp != null)
            {
                CoolSimPackage currentCsoPackage = (CoolSimPackage)(coolapp.CurrentContext.CurrentPackage);

                string sessionDir = coolapp.GetSessionDirectory(args.Context);
                // A random folder name gives each run its own directory, so earlier exports in the
                // same session are not overwritten.
                string airpakDir = System.IO.Path.Combine(sessionDir, System.IO.Path.GetRandomFileName());
                string exportDir = System.IO.Path.Combine(airpakDir, "Export");

                Directory.CreateDirectory(exportDir);

                string para;
                // The model is generated only after para succeeds, and the viewer starts only once
                // both files are written.
                if (currentCsoPackage.GeneratePara(out para, args.Context))
                {
                    string paraFile = System.IO.Path.Combine(exportDir, "para.py");
                    writeStringToFile(paraFile, para);

                    string model;
                    if (currentCsoPackage.GenerateModel(out model, args.Context))
                    {
                        string modelFile = System.IO.Path.Combine(exportDir, "model");

                        writeStringToFile(modelFile, model);

                        launchAirpak(airpakDir, args.Context);
                    }
                    else
                    {
                        args.Context.CurrentApplication.GetMessageLibrary().AddError("Model Error", "Model file failed to execute properly.", args.Context);
                    }
                }
                else
                {
                    // The package's own ParaProblem text is preferred, with a generic message used
                    // when it is null.
                    args.Context.CurrentApplication.GetMessageLibrary().AddError("Para Error", currentCsoPackage.ParaProblem ?? "Para file failed to execute properly.", args.Context);
                }
            }
            // Raised a second time on every path, including when the application is not a
            // CoolSimApplication or a generator failed.
            this.RaiseEvent(this, args.Context);
        }

        protected void launchAirpak(string path, ICommContext context)
        {
            string airpakRoot = "";
            string envVar = Environment.GetEnvironmentVariable("AIRPAK_ROOT");

            // client-version
            // override of environment variable if someone has it set incorrectly
            envVar = "";

            if (String.IsNullOrEmpty(envVar))
            {
                // The viewer is expected at the executable's folder plus
                // Fluent.Inc\Viewer\bin.win40\airpak.exe, for example
                // App\Fluent.Inc\Viewer\bin.win40\airpak.exe for an app installed in App.
                string dir = System.IO.Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName);
                airpakRoot = System.IO.Path.Combine(dir, "Fluent.Inc", "Viewer");
                // The variable is set in the launching command line below, for the viewer alone.
            }
            else
            {
                airpakRoot = envVar;
            }

            string airpakPath = System.IO.Path.Combine(airpakRoot, "bin.win40", "airpak.exe");
            if (!File.Exists(airpakPath))
            {
                context.CurrentApplication.GetMessageLibrary().AddError("Airpak Execution Error", "Failed to execute " + airpakPath + ". Expected to find airpak.exe", context);
            }
            else
            {
                ProcessStartInfo startInfo = new ProcessStartInfo();
                startInfo.FileName = "cmd.exe";
                startInfo.WorkingDirectory = path;
                // The /s switch makes cmd strip only the outermost pair of quotes, so the quoted
                // folder, variable assignment and exe path survive. The trailing "Export" resolves
                // against the working directory, which is the folder whose Export subfolder run
                // filled.
                startInfo.Arguments = "/s /c \"cd /d \"" + path + "\" && set \"AIRPAK_ROOT=" + airpakRoot + "\" && \"" + airpakPath + "\" -viewer Export\"";
                startInfo.WindowStyle = ProcessWindowStyle.Hidden;
                // The "runas" verb asks the shell to start cmd.exe elevated.
                startInfo.Verb = "runas";

                Process.Start(startInfo);
            }

            // Clear the environment variable again.
            Environment.SetEnvironmentVariable("AIRPAK_ROOT", envVar);
        }
    }
}
