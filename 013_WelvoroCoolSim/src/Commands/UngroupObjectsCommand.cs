/*
 * Ungroups the groups containing the selected objects one level deep. Each affected group's direct
 * subgroups that still hold items are re-added to the document root as standalone groups, and the
 * group itself is removed. Items are resolved as follows: command or event-data selection group,
 * row items matched by the GUID of their first rack or tile, first matching group in the
 * GeometryGroupContainer. After each group is removed, VelocityIO devices found among its items
 * get UpdateEngine called, and finally the Graphics selections are cleared.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Commands;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Containers;
using Welvoro.Graphics.Interfaces;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Commands
{
    public class UngroupObjectsCommand : UngroupSelectedObjectsCommand
    {
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            GraphicsComm graphicsComm = (GraphicsComm)((IContainerComm)args.Context.CurrentApplication)["GraphicsEngine"];
            IGraphicsEngine graphicsEngine = graphicsComm.Engine;
            IRootDocumentComm doc = args.Context.CurrentRootDocument;
            string selectionGroup = this.SelectionGroup;
            if (string.IsNullOrEmpty(selectionGroup))
            {
                // The command's SelectionGroup takes precedence, then a "SelectionGroup" data
                // entry, then the graphics comm's current selection name.
                selectionGroup = (!args.Data.ContainsKey("SelectionGroup")) ? graphicsComm.SelectionName : ((string)args.Data["SelectionGroup"]);
            }
            graphicsComm.FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            // Marks the early-return path as already resumed so the catch does not fire
            // EndSuspendAllGraphicsViews twice.
            bool viewsResumed = false;
            try
            {
            graphicsEngine.UnGroupSelected();
            graphicsEngine.DeselectAll();
            IGeometryDocument geometryRoot = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);
            Welvoro.Comm.Containers.ISelectionComm selection = geometryRoot.GetSelection(selectionGroup, true, args.Context);
            if (selection != null)
            {
                if (selection.Count > 0)
                {
                    // Requires at least one GeometryGroupContainer child of the document; [0]
                    // throws otherwise.
                    GeometryGroupContainer groupContainer = (GeometryGroupContainer)doc.GetCommChildrenByType("GeometryGroupContainer", false)[0];
                    if (groupContainer.Count <= 0)
                    {
                        viewsResumed = true;
                        graphicsComm.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                        this.RaiseEvent(sender, args.Context);
                        return;
                    }
                    HashSet<GeometryGroup> uniqueGroups = new HashSet<GeometryGroup>();
                    HashSet<IGeometryComm> uniqueObjs = new HashSet<IGeometryComm>();
                    foreach (ISelectionComm selectionItem in selection.GetCommChildren<ISelectionComm>(false))
                    {
                        string guidOfItem = selectionItem.DataPath;

                        ICommBase childObject = geometryRoot.FindObject<ICommBase>(selectionItem.DataPath, args.Context);
                        // Rows are looked up by their first rack's or tile's GUID; an empty row
                        // throws on [0].
                        if (childObject is RackRow)
                        {
                          guidOfItem = ((IGuidComm)((RackRow)childObject).Racks[0]).GUID;
                        }
                        else if (childObject is TileRow)
                        {
                            guidOfItem = ((IGuidComm)((TileRow)childObject).Tiles[0]).GUID;
                        }
                  
                        GeometryGroup group = null;
                        // Only the first group reporting ContainsItem is used.
                        foreach (GeometryGroup item in groupContainer.Cast<GeometryGroup>())
                        {
                            if (item.ContainsItem(guidOfItem))
                            {
                                group = item;
                                break;
                            }
                        }
                        // The set ensures each group is processed once, however many of its items
                        // were selected.
                        if (group != null)
                        {
                            uniqueGroups.Add(group);
                        }
                        else
                        {
                            uniqueObjs.Add((IGeometryComm)childObject);
                        }
                    }

                    foreach (var group in uniqueGroups)
                    {
                        // Only the subgroups of the current group are added to the root.
                        List<GeometryGroup> groupList = new List<GeometryGroup>();
                        // The parent's structure is updated with false before its subgroups are
                        // promoted; each promoted subgroup is updated with true after it is added
                        // to the root.
                        graphicsComm.updateGroupStructure(group, args.Context, false);
                        foreach (GeometryGroup item in group.GroupItems.Cast<GeometryGroup>())
                        {
                            // Only subgroups with items are promoted. For example, for group A
                            // with subgroups B (3 items) and C (none), B is added to the root and
                            // C is not.
                            if (item.GetAllItems().Count > 0)
                            {
                                groupList.Add(item);
                            }
                            graphicsEngine.DeselectAll();
                        }
                        foreach (GeometryGroup item in groupList)
                        {
                            geometryRoot.AddGeometryObject(item, true, false, args.Context);
                            graphicsComm.updateGroupStructure(item, args.Context, true);
                        }
                        IGeometryComm groupObj = group;
                        List<string> deviceNames = new List<string>();
                        // Device names are gathered before the group is detached. Each item is
                        // cast to GeometryGroup, and only items whose data path resolves to a
                        // VelocityIO contribute a name.
                        var items = group.GetAllItems();
                        foreach (GeometryGroup itemGroup in items)
                        {
                            ICommBase unGroupedChildItem = geometryRoot.FindObject<ICommBase>(itemGroup.DataPath.Value, this.CurrentContext);
                            if (unGroupedChildItem is VelocityIO)
                            {
                                deviceNames.Add(unGroupedChildItem.Name);
                            }
                        }
                        // Snapshot taken before detaching, with the group's current geometry
                        // parent.
                        args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotRemove(args.Context.CurrentRootDocument, groupObj, groupObj.GetGeometryParent(args.Context), true, new Dictionary<string, object>(), args.Context);
                        Dictionary<string, object> eventArgsData = new Dictionary<string, object>
                                                                            {
                                                                                {"RemovedObjectType", groupObj.Type},
                                                                                {"RemovedObjectName", groupObj.Name},
                                                                                {"RemovedObjectGuid", ((IGuidComm) groupObj).GUID}
                                                                            };
                        string target = buildTarget("ObjectRemoved", this.CurrentContext);
                        CommandEventArgs eventArgs = new CommandEventArgs("ObjectRemoved", target, args.Context, eventArgsData, "", CommandMode.Targeted);
                        this.RaiseEvent(this, eventArgs);
                        groupObj.DetachObject(true, args.Context);
                        groupObj.CloseOut(args.Context);
                        groupObj.DetachObject(true, args.Context);
                        groupObj.CloseOut(args.Context);
                        // Assumes a VelocityIOContainer exists somewhere under the root ([0]).
                        // Devices are matched by name, so any same-named device in that container
                        // also gets UpdateEngine(false).
                        VelocityIOContainer velocityIOContainer = (VelocityIOContainer)geometryRoot.GetCommChildrenByType("VelocityIOContainer", true)[0];

                        if (velocityIOContainer.Count > 0)
                        {
                            foreach (VelocityIO container in velocityIOContainer)
                            {
                                if (deviceNames.Contains(container.Name))
                                {
                                    container.UpdateEngine(args.Context, false);
                                }
                            }
                        }
                    }
                }
                graphicsEngine.DeselectAll();
                // Reached only when a selection object exists; clears the document's Graphics
                // selections in addition to the engine's.
                doc.RemoveSelections("Graphics", args.Context);

            }
            }
            catch
            {
                if (!viewsResumed)
                {
                    graphicsComm.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                }
                throw;
            }

            graphicsComm.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
            this.RaiseEvent(sender, args.Context);
        }


    }
}
