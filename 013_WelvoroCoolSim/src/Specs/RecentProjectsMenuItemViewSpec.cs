/*
 * Fills a menu with the projects recorded under the "File/Recent List" group and opens the one the
 * user picks. GetEntries turns each recorded path into an entry whose Value is the full path.
 * Choose checks that the file still exists and offers to drop a missing one from the list.
 * Otherwise it hands the path to the OpenWorkflow command through its FileName argument and runs
 * that command.
 */
using System.Collections.Generic;
using System.IO;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Specs
{
    public class RecentProjectsMenuItemViewSpec : MenuItemViewSpec, IDynamicMenuItem
    {
        #region IDynamicMenuItem Methods

        public const string RecentGroup = "File/Recent List";

        public List<DynamicMenuEntry> GetEntries(ICommContext context)
        {
            var entries = new List<DynamicMenuEntry>();
            var recentList = ((CoolSimApplication)context.CurrentApplication).GetRecentList(RecentGroup, context);
            // Entries keep the list's order; the index i goes to MenuLabel, and the path itself
            // serves as both tooltip and value.
            for (int i = 0; i < recentList.Count; i++)
            {
                entries.Add(new DynamicMenuEntry
                {
                    Label = RecentFiles.MenuLabel(i, recentList[i]),
                    Hint = RecentFiles.ShortFolder(recentList[i]),
                    ToolTip = recentList[i],
                    Value = recentList[i]
                });
            }
            // An empty list yields one disabled placeholder with no Value, so the menu never shows
            // up blank.
            if (entries.Count == 0)
            {
                entries.Add(new DynamicMenuEntry { Label = "No recent projects", Enabled = false });
            }
            return entries;
        }

        private const string c_openWorkflowPath =
            "$(CurrentApplication)/Commands/[0]/CommonCommands/OpenWorkflow";

        public void Choose(DynamicMenuEntry entry, ICommContext context)
        {
            string fileName = entry.Value;
            // Covers the placeholder entry, which carries no path.
            if (string.IsNullOrEmpty(fileName))
            {
                return;
            }

            // If the project was moved or deleted since it was last opened, say what happened
            // and offer to drop it from the list.
            if (!File.Exists(fileName))
            {
                var answer = DaylightMessageBox.Show(
                    "CoolSim can't find this project. It may have been moved, renamed or deleted.\n\n" +
                    fileName + "\n\nRemove it from the recent list?",
                    "Open Recent", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation);
                // Any other answer keeps the entry; either way nothing is opened.
                if (answer == DialogResult.Yes)
                {
                    ((CoolSimApplication)context.CurrentApplication).RemoveFromRecentList(RecentGroup, fileName, context);
                }
                return;
            }

            // The OpenWorkflow command does the real work.
            var cmd = PathComm.FindObject(c_openWorkflowPath, context) as CommandBase;
            if (cmd == null)
            {
                return;
            }

            // The command must not open the dialog itself -- we already have the file.
            var container = cmd.Args;
            // The FileName atom is created only when the command's arguments lack it, so later
            // choices reuse that atom and only overwrite its value.
            if (container.GetPropertyOrAtomValue("FileName", false) == null)
            {
                var fileNameComm = CommFactory.ConvertToComm(fileName);
                fileNameComm.Name = "FileName";
                container.Add(fileNameComm);
            }
            container.SetPropertyOrAtomValue("FileName", fileName);

            // Runs the command with a "PostActivate" event and an empty dictionary; the file name
            // reaches it only through the command's Args.
            cmd.Run(this, new CommandEventArgs("PostActivate", cmd, context, new Dictionary<string, object>()));
        }

        #endregion
    }
}
