/*
 * Opens the group editor on one geometry group. For the "OpenEditor" command name, run finds the
 * group by an "Id" in args.Data, or else by matching "SelectedObjectName" against the group names.
 * For any other command name, it takes the first group that contains a selected geometry. The
 * chosen group, or null, is stored as "Component" before the GroupEditor is built on that context
 * and loaded.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Comms;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Commands
{
    public class EditGroupCommand : Welvoro.Comm.Commands.ModelCommand
    {
        /// <summary>
        /// The EditGroupCommand constructor.
        /// </summary>
        public EditGroupCommand()
        {
            CommandKey = "EditGroup";
            m_dataArgPropertyNames = "TargetPaths";
        }

        /// <summary>
        /// The public entry forwards straight to run with the same arguments.
        /// </summary>
        public override void Run(ICommBase sender, CommandEventArgs args)
        {
            run(sender, args);
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            var rootDoc = (RootDocumentComm)args.Context.CurrentRootDocument;
            var selections = rootDoc.GetSelections("Graphics", args.Context);
            // Uses the first GeometryGroupContainer found directly under the root document.
            var groupContainer = (GeometryGroupContainer)rootDoc.GetCommChildrenByType("GeometryGroupContainer", false)[0];
            GeometryGroup selectedGroup = null;
            // On "OpenEditor" the group is looked up by its id (the Model Tree) or by name in
            // args.Data; otherwise it is the first group holding any selected geometry.
            if (args.CommandName == "OpenEditor" && args.Data.ContainsKey("Id"))
                selectedGroup = rootDoc.FindObject<GeometryGroup>((string)args.Data["Id"], args.Context);
            else if (args.CommandName == "OpenEditor")
            {
                List<GeometryGroup> groups = rootDoc.GetChildrenUnderRoot<GeometryGroup>(args.Context);
                string selectedName = args.Data["SelectedObjectName"].ToString();
                var groupNames = new List<string>();
                for (int i = 0; i < groups.Count; i++)
                {
                    // The name is cut before its first '[' and has its spaces removed, so "Group 1
                    // [3]" becomes "Group1". A name with no '[' gives IndexOf -1, and Substring
                    // then throws ArgumentOutOfRangeException.
                    string name = groups[i].ToString();
                    name = name.Substring(0, name.IndexOf("["));
                    name = name.Replace(" ", "");
                    groupNames.Add(name);
                }
                // When no group name matches SelectedObjectName, index is -1 and groups[-1] throws
                // ArgumentOutOfRangeException.
                int index = groupNames.IndexOf(selectedName);
                selectedGroup = groups[index];
            }
            else if (groupContainer.Count > 0)
            {
                // found breaks out of all three loops at the first hit. When a geometry belongs to
                // several groups, the order of the selections and of the container decides which
                // group is chosen.
                bool found = false;
                foreach (string key in selections.Keys)
                {
                    foreach (IDocumentComm item in selections[key])
                    {
                        if (item is IGeometryComm)
                        {
                            var geometry = (IGeometryComm)item;
                            foreach (GeometryGroup group in groupContainer)
                            {
                                if (group.ContainsItem(geometry.GUID))
                                {
                                    selectedGroup = group;
                                    found = true;
                                    break;
                                }
                            }
                            if (found)
                                break;
                        }
                    }
                    if (found)
                        break;
                }
            }
            // selectedGroup is still null if the container is empty or no selected geometry
            // belongs to a group, and that null is stored and handed to the editor.
            args.Context.AddDataItem("Component", selectedGroup);
            var editor = new Welvoro.CoolSim.Forms.GroupEditor(args.Context);
            editor.Load();
        }
    }
}
