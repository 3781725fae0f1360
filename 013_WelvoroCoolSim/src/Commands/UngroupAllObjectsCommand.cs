/*
 * Ungroups every group that contains a selected object, together with all its nested subgroups.
 * run resolves the selection group name, suspends graphics views, and lets the engine ungroup and
 * deselect. It then maps each selected item to the first group in the document's
 * GeometryGroupContainer that contains it, and passes each distinct group once to ungroupObject.
 * ungroupObject recurses depth first into subgroups that still have items, so inner groups are
 * removed before their parent. Each removal takes a recycle-library snapshot, raises an
 * ObjectRemoved event, then detaches and closes the group.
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
    public class UngroupAllObjectsCommand : UngroupSelectedObjectsCommand
    {
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            GraphicsComm graphicsComm = (GraphicsComm)((IContainerComm)args.Context.CurrentApplication)["GraphicsEngine"];
            IGraphicsEngine graphicsEngine = graphicsComm.Engine;
            IRootDocumentComm doc = args.Context.CurrentRootDocument;
            // The command's own SelectionGroup wins; otherwise a "SelectionGroup" entry in the
            // event data is used, otherwise the graphics comm's current selection name.
            string selectionGroup = this.SelectionGroup;
            if (string.IsNullOrEmpty(selectionGroup))
            {
                selectionGroup = (!args.Data.ContainsKey("SelectionGroup")) ? graphicsComm.SelectionName : ((string)args.Data["SelectionGroup"]);
            }
            // Graphics views are suspended while objects change and are resumed on every return
            // path below, including when an exception is thrown in between.
            graphicsComm.FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            // Set only on the early return, so the catch block does not fire the resume event a
            // second time.
            bool viewsResumed = false;
            try
            {
            graphicsEngine.UnGroupSelected();
            graphicsEngine.DeselectAll();
            IGeometryDocument geometryRoot = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);
            Welvoro.Comm.Containers.ISelectionComm selection = geometryRoot.GetSelection(selectionGroup, true, args.Context);
            if (selection != null)
            {
                if (selection.Count>0)
                {   
                    // Assumes the document has at least one GeometryGroupContainer child; indexing
                    // [0] throws otherwise.
                    GeometryGroupContainer groupContainer = (GeometryGroupContainer) doc.GetCommChildrenByType("GeometryGroupContainer", false)[0];
                    // With no groups there is nothing to ungroup, so the views are resumed and the
                    // event is raised before returning.
                    if (groupContainer.Count <= 0)
                    {
                        viewsResumed = true;
                        graphicsComm.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                        this.RaiseEvent(sender, args.Context);
                        return;
                    }
                    HashSet<GeometryGroup> uniqueGroups = new HashSet<GeometryGroup>();
                    HashSet<IGeometryComm> uniqueObjs = new HashSet<IGeometryComm>();
                    foreach (ISelectionComm selectionItem in  selection.GetCommChildren<ISelectionComm>(false))
                    {
                        // The item's data path is the lookup key unless the item is a row.
                        string guidOfItem = selectionItem.DataPath;

                        ICommBase childObject = geometryRoot.FindObject<ICommBase>(selectionItem.DataPath, args.Context);
                        // Rows are matched by the GUID of their first rack or tile, so a row
                        // counts as grouped when its first member is in a group; an empty row
                        // makes the [0] index throw.
                        if (childObject is RackRow)
                        {
                            guidOfItem = ((IGuidComm)((RackRow)childObject).Racks[0]).GUID;
                        }
                        else if (childObject is TileRow)
                        {
                            guidOfItem = ((IGuidComm)((TileRow)childObject).Tiles[0]).GUID;
                        }

                        GeometryGroup group = null;
                        // The first matching group wins, so an item contained in two groups is
                        // attributed only to the earlier one.
                        foreach (GeometryGroup item in groupContainer.Cast<GeometryGroup>())
                        {                       
                            if (item.ContainsItem(guidOfItem))
                            {
                                group = item;
                                break;
                            }
                        }
                        // The HashSet collapses duplicates, so a group hit by several selected
                        // items is ungrouped only once.
                        if (group != null)
                        {
                            uniqueGroups.Add(group);
                        }
                        else
                        {
                            uniqueObjs.Add((IGeometryComm) childObject);
                        }
                    }

                    List<GeometryGroup> groupList = new List<GeometryGroup>();
                   
                    foreach (var group in uniqueGroups)
                    {
                        ungroupObject(group, geometryRoot, graphicsComm, graphicsEngine, args.Context);
                    }
                }
                // Clears any selection left by the ungrouping, including when the selection was
                // empty.
                graphicsEngine.DeselectAll();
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


        /// <summary>
        /// Removes group after first recursing into each child group that still has items; empty
        /// child groups are not visited. For example, group A holding B (with items) and C (empty)
        /// removes B first, then A.
        /// </summary>
        private void ungroupObject(GeometryGroup group, IGeometryDocument doc, GraphicsComm graphics, IGraphicsEngine engine, ICommContext context)
        {
            List<GeometryGroup> leaverGroups = new List<GeometryGroup>();
            foreach (GeometryGroup item in group.GroupItems.Cast<GeometryGroup>())
            {
                if (item.GetAllItems().Count > 0)
                {
                    leaverGroups.Add(item);
                }
                engine.DeselectAll();
            }
            foreach (GeometryGroup item in leaverGroups)
            {
                ungroupObject(item, doc, graphics, engine, context);
            }
            
            // The snapshot is taken while the group is still attached to its geometry parent,
            // which is passed in.
            context.CurrentApplication.GetRecycleLibrary().TakeSnapShotRemove(context.CurrentRootDocument, group, ((IGeometryComm)group).GetGeometryParent(context), true, new Dictionary<string, object>(), context);
            // Type, name and GUID are captured before the group is detached and closed.
            Dictionary<string, object> eventArgsData = new Dictionary<string, object>
            {
                {"RemovedObjectType", group.Type},
                {"RemovedObjectName", group.Name},
                {"RemovedObjectGuid", group.GUID}
            };
            // A targeted ObjectRemoved event addressed through buildTarget for this command's
            // context.
            string target = buildTarget("ObjectRemoved", this.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("ObjectRemoved", target, context, eventArgsData, "", CommandMode.Targeted);
            this.RaiseEvent(this, eventArgs);
            group.DetachObject(true, context);
            group.CloseOut(context);
        }
    }
}
