/*
 * Builds the context-menu commands for a selection of several objects in a geometry document. Run
 * reads the run result and the target object from the context. It sorts each selected item into
 * either the first geometry group that contains its data path or a set of ungrouped items, and
 * notes whether any item resolves to a SupplementalCooler. From those sets it appends Group,
 * Ungroup, separator and Ungroup All commands to the run result. Unless a supplemental cooler is
 * selected, it then adds Align and Close Gaps submenus filled from the static choice lists on
 * AlignAndCloseGapCommand.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Graphics.Base;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Commands;

namespace Welvoro.CoolSim.Extensions
{
    public class MultiSelectionMenuComm : MultiselectionComm
    {
        // Is it positive that the GeometryGroupContainer is always named the same as its type?!
        // Watch out for renaming geometryGroupContainer!

        public void Run(ICommContext context)
        {
            // The cast requires "CurrentRun" to hold a RunResultComm; every command below is
            // appended to it, so menu order follows the order of the Add calls.
            RunResultComm result = (RunResultComm)context.GetObject("CurrentRun");

            // forObject is later cast to IGeometryComm, and its GUID becomes both the DataPath and
            // the TargetPaths of every grouping command.
            ICommBase forObject = context.GetObject("ForObjectId");

            IGeometryDocument currentGeometryDocument = (IGeometryDocument)context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;

            /// Check if any of the items to be joined already belong
            /// to geometry groups or whether they are in the same group.
            /// In either case we will want to add or remove grouping commands.

            ISelectionComm currentSelection = currentGeometryDocument.GetSelection("Graphics", true, context);
            // Takes the first child whose type name matches the string; indexing [0] requires at
            // least one such container to exist in the document.
            GeometryGroupContainer geometryGroupContainer = (GeometryGroupContainer)currentGeometryDocument.GetCommChildrenByType("GeometryGroupContainer", false)[0];


            // HashSets let several selected members of the same group count as a single group.
            HashSet<GeometryGroup> selectedGroups = new HashSet<GeometryGroup>();
            HashSet<ISelectionComm> selectedIndividualItems = new HashSet<ISelectionComm>();

            bool hasSupplementalCooler = false;


            foreach (ISelectionComm item in currentSelection.GetCommChildren<ISelectionComm>(false))
            {
                // With no groups in the container, every selected item is treated as individual.
                if (geometryGroupContainer.Count > 0)
                {
                    GeometryGroup itemGroup = null;
                    // The first group that contains the item wins, so each item is assigned to at
                    // most one group.
                    foreach (GeometryGroup group in geometryGroupContainer)
                    {
                        if (group.ContainsItem(item.DataPath))
                        {
                            itemGroup = group;
                            break;
                        }
                    }
                    if (itemGroup != null)
                    {
                        // selected item belongs to a group
                        selectedGroups.Add(itemGroup);
                    }
                    else
                    {
                        // selected item does not belong to any groups
                        selectedIndividualItems.Add(item);
                    }
                }
                else
                {
                    // group container is empty
                    selectedIndividualItems.Add(item);
                }

                // Checked for every item, grouped or not; a single cooler anywhere in the
                // selection suppresses the Align and Close Gaps menus below.
                if (currentGeometryDocument.FindObject<IGeometryComm>(item.DataPath, context) is SupplementalCooler)
                {
                    hasSupplementalCooler = true;
                }
            }

            // Only grouped items are selected. For example, two members of group A and one of
            // group B give two selected groups and zero individual items, so Group, Ungroup, a
            // separator and Ungroup All are offered.
            if (selectedGroups.Count > 0 && selectedIndividualItems.Count == 0)
            {
                /// Only groups are selected
                GroupObjectsCommand groupObjectsCommand = new GroupObjectsCommand();
                groupObjectsCommand.Name = "Group";
                groupObjectsCommand.ForObjectType = forObject.FullType;
                groupObjectsCommand.DataPath = ((IGeometryComm)forObject).GUID;
                groupObjectsCommand.TargetPaths = ((IGeometryComm)forObject).GUID;
                result.Add(groupObjectsCommand);


                UngroupObjectsCommand ungroupObjectsCommand = new UngroupObjectsCommand();
                ungroupObjectsCommand.Name = "Ungroup";
                ungroupObjectsCommand.ForObjectType = forObject.FullType;
                ungroupObjectsCommand.DataPath = ((IGeometryComm)forObject).GUID;
                ungroupObjectsCommand.TargetPaths = ((IGeometryComm)forObject).GUID;
                result.Add(ungroupObjectsCommand);

                Welvoro.Comm.Commands.NullCommand nullCommand = new Welvoro.Comm.Commands.NullCommand();
                // This separator's data path is the GUID of the ungroup command, not of forObject.
                nullCommand.DataPath = ungroupObjectsCommand.GUID;
                nullCommand.Name = "Separator";
                result.Add(nullCommand);


                UngroupAllObjectsCommand ungroupAllObjectsCommand = new UngroupAllObjectsCommand();
                ungroupAllObjectsCommand.Name = "Ungroup All";
                ungroupAllObjectsCommand.ForObjectType = forObject.FullType;
                ungroupAllObjectsCommand.DataPath = ((IGeometryComm)forObject).GUID;
                ungroupAllObjectsCommand.TargetPaths = ((IGeometryComm)forObject).GUID;
                result.Add(ungroupAllObjectsCommand);
            }

            else if (selectedGroups.Count > 0 && selectedIndividualItems.Count > 0 ||
                selectedIndividualItems.Count > 0)
            {
                // The condition reduces to "at least one ungrouped item is selected", so any mix
                // that includes ungrouped items gets only Group. An empty selection matches
                // neither branch and adds no grouping commands.
                GroupObjectsCommand groupObjectsCommand = new GroupObjectsCommand();
                groupObjectsCommand.Name = "Group";
                groupObjectsCommand.ForObjectType = forObject.FullType;
                groupObjectsCommand.DataPath = ((IGeometryComm)forObject).GUID;
                groupObjectsCommand.TargetPaths = ((IGeometryComm)forObject).GUID;
                result.Add(groupObjectsCommand);
            }
            // Runs independently of the grouping branches, including when the selection is empty.
            if (!hasSupplementalCooler)
            {
                Welvoro.Comm.Commands.NullCommand separatorCommand = new Welvoro.Comm.Commands.NullCommand();
                separatorCommand.DataPath = ((IGeometryComm)forObject).GUID;
                separatorCommand.Name = "Separator";
                result.Add(separatorCommand);

                // The Align container takes forObject's GUID as its data path, while the Close
                // Gaps container below takes Tag.
                Welvoro.Comm.Commands.CommandContainer alignChoicesCommand = new Welvoro.Comm.Commands.CommandContainer();
                alignChoicesCommand.DataPath = ((IGeometryComm)forObject).GUID;
                alignChoicesCommand.Name = "Align";
                result.Add(alignChoicesCommand);

                // Adds one Align entry for each (Name, Direction) pair in AlignChoices, with the
                // direction stored in AlignAlong.
                foreach ((string Name, AlignFaces Direction) in AlignAndCloseGapCommand.AlignChoices)
                {
                    alignChoicesCommand.Add(new AlignAndCloseGapCommand
                    {
                        Name = Name,
                        CommandKey = "AlignAndCloseGap",
                        DataPath = Tag.ToString(),                  // we want the Tag value
                        Operation = AlignAndCloseGapCommand.OperationType.Align,
                        AlignAlong = Direction,
                    });
                }

                Welvoro.Comm.Commands.CommandContainer closeGapChoicesCommand = new Welvoro.Comm.Commands.CommandContainer();
                closeGapChoicesCommand.DataPath = Tag.ToString();                   // we want the Tag value
                closeGapChoicesCommand.Name = "Close Gaps";
                result.Add(closeGapChoicesCommand);

                // Mirrors the Align loop for CloseGapChoices, setting AlongAxis and the CloseGaps
                // operation instead.
                foreach ((string Name, AxisDirection Direction) in AlignAndCloseGapCommand.CloseGapChoices)
                {
                    closeGapChoicesCommand.Add(new AlignAndCloseGapCommand
                    {
                        Name = Name,
                        CommandKey = "AlignAndCloseGap",
                        DataPath = Tag.ToString(),                  // we want the Tag value
                        Operation = AlignAndCloseGapCommand.OperationType.CloseGaps,
                        AlongAxis = Direction,
                    });
                }
            }
        }
    }
}
