/*
 * Imports a legacy project file by starting an external utility process that writes a converted
 * file into the session directory, then finishes only when a matching TaskCompleted event arrives.
 * The run method resolves the source file name and confirms the current package may be discarded.
 * It then registers this command as an event handler on its parent, creates a placeholder package
 * and launches a RunProcessCommand. HandleCommandEvent picks out the matching completion,
 * unregisters, reports status, records the result and removes the placeholder. The two methods
 * share m_givenId, m_tempFilename and m_usingPackage, so run must come before the event.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;
using System.IO;
using System.Reflection;

namespace Welvoro.CoolSim.Commands
{
    public class ImportLegacyCommand : OpenCommand, ICommandHandler, IBasicCommandHandler
    {
        /// <summary>
        /// Per-run id of 32 hex characters. It names the process command, prefixes the data item
        /// key and is compared with the GivenId in the completion event.
        /// </summary>
        string m_givenId;
        [StateProperty(FieldTypes.Text)]
        public string GivenId
        {
            get { return m_givenId; }
            set { m_givenId = value; }
        }


        /// <summary>
        /// Output path handed to the utility, made unique in the session directory by run and
        /// reported as ResultData on success.
        /// </summary>
        string m_tempFilename;
        string m_originalImportName;
        /// <summary>
        /// Placeholder package created in run and removed and set back to null in
        /// HandleCommandEvent.
        /// </summary>
        IPackageComm m_usingPackage = null;

        public ImportLegacyCommand()
        {
            CommandKey = "ImportFile";
            m_currentStatus = OpenStatus.Idle;
            // The command is asynchronous: run returns after launching the process, and Completed
            // is only called from HandleCommandEvent.
            m_isAsync = true;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            var myparent = GetCommParent<ISpecSystem>();
            var thePath = DataPath;
            var fileName = FileName;
            // Find a filename
            if (sender is FileDialogViewSpec)
            {
                var myview = (FileDialogViewSpec)sender;
                fileName = myview.FileName;
            }
            // Check if the args contain the file name
            else if (args.Data.ContainsKey("FileName") && args.Data.ContainsKey("DataPath"))
            {
                thePath = (string)args.Data["DataPath"];
                fileName = (string)args.Data["FileName"];
            }
            // With no file name the command still goes through the full status cycle, OpenEnd then
            // Idle, with DataPath and ResultData cleared. Listeners therefore see an ended open
            // with no result, framed by long-operation events and a reporter push and pop.
            if (string.IsNullOrEmpty(fileName))
            {
                this.fireStartLongOperationEvent(args.Context);
                PushReporter(args.Context);
                Status = OpenStatus.OpenEnd;
                RaiseEvent(this, args.Context);
                Status = OpenStatus.Idle;
                RaiseEvent(this, args.Context);
                DataPath = "";
                ResultData = "";
                PopReporter(args.Context);
                this.fireEndLongOperationEvent(args.Context);
                return;
            }
            if (args.Context.CurrentPackage != null)
            {
                var current = args.Context.CurrentPackage;
                // Only a modified package is asked whether it may be removed. If it may, its
                // modified flags are cleared before it is closed below. If not, the same
                // empty-result cycle as above ends the command.
                if (current.IsModified)
                {
                    if (current.IsOkToRemove(true, args.Context))
                    {
                        current.IsModified = false;
                        current.IsPostModified = false;
                        current.IsModelModified = false;
                    }
                    else
                    {
                        this.fireStartLongOperationEvent(args.Context);
                        PushReporter(args.Context);
                        Status = OpenStatus.OpenEnd;
                        RaiseEvent(this, args.Context);
                        Status = OpenStatus.Idle;
                        RaiseEvent(this, args.Context);
                        DataPath = "";
                        ResultData = "";
                        PopReporter(args.Context);
                        this.fireEndLongOperationEvent(args.Context);
                        return;
                    }
                }
            }
            // Add myself to the parent to receive the completed event
            if (myparent != null)
            {
                // Registration has to happen before the process starts so that the TaskCompleted
                // event can reach HandleCommandEvent.
                myparent.AddEventHandler(this);
                myparent.AddEventHandlerToCache(this);
            }
            this.fireStartLongOperationEvent(args.Context);
            m_givenId = Guid.NewGuid().ToString().Replace("-", "");
            Status = OpenStatus.OpenStart;
            RaiseEvent(this, args.Context);
            if (!(args.Context.CurrentApplication is CoolSimApplication))
                    return;
            var myApp = (CoolSimApplication)args.Context.CurrentApplication;
            PushReporter(args.Context);
            // Close out the current package before creating a new one
            if (args.Context.CurrentPackage != null)
            {
                // In debug mode, a duplicate named with the suffix " Copy" goes to the recycle
                // library before the current package is detached and closed out.
                if (((IPreferencesComm)args.Context.CurrentMainApplication["Preferences"]).GetPreferenceAsBool("Debug", "Debug Mode", args.Context))
                {
                    myApp.GetRecycleLibrary().RecycleObject((IGuidComm)args.Context.CurrentPackage.Duplicate(args.Context.CurrentPackage.Name + " Copy"),
                        args.Context);
                }

                args.Context.CurrentPackage.DetachObject(true, args.Context);
                args.Context.CurrentPackage.CloseOut(args.Context);
            }
            // Create the new package
            m_usingPackage = myApp.AddPackage(args.Context);
            m_usingPackage.ClearAll();
            m_usingPackage.LastKnownUserSetFileLocation = "";
            m_usingPackage.Name = "Importing Project File";

            RunProcessCommand usingCommand = new RunProcessCommand();
            usingCommand.Name = m_givenId;
            usingCommand.ProcessFileName = "CoolSimUtility.exe";
            bool gotName = false;
            // The executable is looked up first in the directory named by the environment variable
            // and then beside the entry assembly. The first existing file wins. If neither exists,
            // the bare name "CoolSimUtility.exe" is left as it is.
            if (!string.IsNullOrEmpty(System.Environment.GetEnvironmentVariable("COOLSIM_RUNNING_EXE_DIRECTORY")))
            {
                string newProcessFileName = System.IO.Path.Combine(System.Environment.GetEnvironmentVariable("COOLSIM_RUNNING_EXE_DIRECTORY"), usingCommand.ProcessFileName);
                if (File.Exists(newProcessFileName))
                {
                    usingCommand.ProcessFileName = newProcessFileName;
                    gotName = true;
                }
            }

            if (!gotName)
            {
                string filename = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location), usingCommand.ProcessFileName);
                if (File.Exists(filename))
                {
                    usingCommand.ProcessFileName = filename;
                }
            }
            usingCommand.WorkingDir = args.Context.CurrentApplication.GetWorkingDirectory(args.Context);
            // Check if working directory exists
            if (!Directory.Exists(usingCommand.WorkingDir))
            {
                var warning = MessageComm.CreateNewMessage(MessageKey.Notice,
                "No Working Directory",
                "Cannot find working directory:\n \"" + args.Context.CurrentApplication.GetWorkingDirectory(args.Context) + "\".", 5);
                if (args.Context.CurrentApplication.Contains("Messages"))
                {
                    ((MessageLibrary)args.Context.CurrentApplication["Messages"]).Add(warning);
                }
                else
                {
                    args.Context.CurrentApplication.StartupMessages.Add(warning);
                }
            }
            usingCommand.ProgressPercent = ProgressPercent;
            var filenameWithoutExtension = System.IO.Path.GetFileNameWithoutExtension(fileName);
            m_tempFilename = System.IO.Path.Combine(args.Context.CurrentApplication.GetSessionDirectory(args.Context), filenameWithoutExtension + ".csp");
            // The output name is made unique in the session directory. For example, "plant.dat"
            // gives plant.csp, and if that exists, plant_1.csp, then plant_2.csp, and so on.
            int i = 1;
            while (File.Exists(m_tempFilename))
            {
                m_tempFilename = System.IO.Path.Combine(args.Context.CurrentApplication.GetSessionDirectory(args.Context), filenameWithoutExtension + "_" + i.ToString() + ".csp");
                i++;
            }
            m_originalImportName = fileName;
            // Placeholder {2} adds "-logevents -debug2 " before -nosplash only in debug GUI mode.
            // Otherwise the arguments read -nogui -nosplash -import "source" "output.csp".
            usingCommand.ProcessArgs = string.Format("-nogui {2}-nosplash -import \"{0}\" \"{1}\"", fileName, m_tempFilename, args.Context.CurrentApplication.IsRunningDebugGUIMode(args.Context) ? "-logevents -debug2 " : "");
            // Stores a data item named with the id plus ".TaskCompleted", whose value is this
            // command's GUID.
            args.Context.CurrentApplication.GetDataSystem(args.Context).AddDataItem(m_givenId + ".TaskCompleted", "ImportLegacyComm", this.GUID, args.Context);

            var newargs = new CommandEventArgs("RunProcessCommand", this, args.Context, new Dictionary<string, object>());
            usingCommand.Run(this, newargs);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            var current = (CoolSimApplication)args.Context.CurrentApplication;
            // Events that are not TaskCompleted, or that carry a different GivenId, are ignored.
            // This lets one handler share its parent with other imports.
            if (args.CommandName != "TaskCompleted" || !args.Data.ContainsKey("GivenId") || (string)args.Data["GivenId"] != m_givenId)
                return;

            // Balances the PushReporter done in run once the process has been launched.
            PopReporter(args.Context);
            var myparent = GetCommParent<ISpecSystem>();
            if (myparent != null)
            {
                myparent.RemoveEventHandler(this);
                myparent.RemoveEventHandlerFromCache(this);
            }

            // On error, OpenFailed is raised first and OpenEnd is still raised after it.
            if (args.Data.ContainsKey("ErrorString"))
            {
                Status = OpenStatus.OpenFailed;
                RaiseEvent(this, args.Context);
            }
            Status = OpenStatus.OpenEnd;
            RaiseEvent(this, args.Context);

            // A result is recorded only when the run was neither cancelled nor failed. DataPath
            // gets the placeholder package GUID, and ResultData gets the output path with any
            // ".dtc" text removed.
            if (!(bool)args.Data["Cancelled"] && !args.Data.ContainsKey("ErrorString"))
            {
                DataPath = m_usingPackage.GUID;
                ResultData = m_tempFilename.Replace(".dtc", "");
            }

            if (args.Data.ContainsKey("ErrorString"))
            {
                // The error text and the raw exception from the event data both go to the
                // application's message library.
                args.Context.CurrentApplication.GetMessageLibrary().AddException((Exception)args.Data["RawError"], (string)args.Data["ErrorString"], args.Context);
            }
            m_usingPackage.LastKnownUserSetFileLocation = "";
            // The placeholder package is removed in every outcome, including success, after its
            // GUID has been copied into DataPath.
            m_usingPackage.RemoveFromParent();
            m_usingPackage = null;

            this.fireEndLongOperationEvent(args.Context);

            // Idle is raised last, and only then is Completed signalled.
            Status = OpenStatus.Idle;
            RaiseEvent(this, args.Context);
            // All done tell everyone I'm finished.
            Completed(args.Context);
        }

    }
}
