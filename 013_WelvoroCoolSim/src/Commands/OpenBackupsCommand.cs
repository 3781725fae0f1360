using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Welvoro.Comm.Context;
using System.IO.Compression;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Commands
{
  /// <summary>
  /// Command to let the user open the backups directory using Explorer.exe
  /// </summary>
  internal class OpenBackupsCommand : ModelCommand
  {
    #region Constructor
    /// <summary>
    /// Constructor
    /// </summary>
    public OpenBackupsCommand()
    {
      // Key under which this command is registered and fired; it must match the key used by menus
      // and callers.
      CommandKey = "OpenBackups";
    }
    #endregion Constructor

    #region Opening Backups

    /// <summary>
    /// Override the getArgs method to return a Command Args to pass to OpenBackups
    /// Includes a Context which WILL be used.
    /// </summary>
    /// <param name="context">Context passed to the command; not used.</param>
    /// <returns>CommandEventArgs(Include a CurrentContext to use for this OpenBackupsCommand</returns>
    protected override CommandEventArgs getArgs(ICommContext context)
    {
      // An empty data dictionary: this command takes no arguments.
      Dictionary<string, object> args = new Dictionary<string, object>();
      // Uses the command's own CurrentContext instead of the context parameter, and names the
      // event "OpenBackupsStatus" for listeners.
      return new CommandEventArgs("OpenBackupsStatus", this, CurrentContext, args);
    }

    /// <summary>
    /// Run explorer.exe to open the location of the backups.
    /// </summary>
    /// <param name="sender">Object sending this command (should always be null in this case)</param>
    /// <param name="args">Arguments to send to the command.</param>
    protected override void run(ICommBase sender, CommandEventArgs args)
    {

      // Backups live under the application's working directory, in Sessions\Backups.
      string workingDirectory = args.Context.CurrentApplication.GetWorkingDirectory(args.Context);
      string sessionsBackupDirectory = System.IO.Path.Combine(workingDirectory, "Sessions");

      // Sessions and Backups are created together only when Sessions is missing; if Sessions
      // exists without Backups, Backups is not created.
      if (!Directory.Exists(sessionsBackupDirectory))
      {
        // No Sessions directory - create it and Backups directory
        if (!Directory.Exists(System.IO.Path.Combine(sessionsBackupDirectory, "Backups")))
        {
          // CreateDirectory also creates the missing Sessions parent, so Explorer below opens an
          // existing folder.
          Directory.CreateDirectory(System.IO.Path.Combine(sessionsBackupDirectory, "Backups"));
        }
      }
      // Explorer opens the Sessions folder, not Backups, so the user sees every session subfolder.
      // Explorer is Windows's own; elsewhere the desktop's opener (xdg-open) shows the folder.
      Process.Start(Environment.OSVersion.Platform == PlatformID.Unix ? "xdg-open" : "explorer.exe", sessionsBackupDirectory);
      // Tells listeners the folder was shown; the call comes after Process.Start, so it is skipped
      // if starting Explorer throws.
      RaiseEvent(this, args.Context);
    }
    #endregion Opening Backups
  }
}
