/*
 * Pastes copied geometry into the current document in two runs. The first run happens when no
 * paste position is set, meaning X or Y is below zero. It registers the command as an event
 * handler on its parent system, stores a data item and asks the viewer for the mouse position,
 * then returns. A later run with both coordinates non-negative does the paste. It collects the
 * objects named by DataPath, expanding groups into their members. It duplicates them, their root
 * ducts or their row parents, and maps group members to their copies. It places the copies at the
 * position read from the command data, rebuilds copied groups, and resets the position to -1.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Graphics.Commands;


namespace Welvoro.CoolSim.Commands
{
    class PasteCopiedObjectsCommand : PasteObjectsCommand
    {
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            ISpecSystem parent = GetCommParent<ISpecSystem>();
            ICommContext ctx = args.Context;
            // The wait starts only once: while IsWaitingForPastePosition is set, a run with a
            // negative coordinate falls through and does nothing.
            if (!IsWaitingForPastePosition)
            {
                // One negative coordinate is enough to count as no position. For example, X 5 and
                // Y -1 still starts the wait.
                if (PastePosition.X.Value < 0 || PastePosition.Y.Value < 0)
                {
                    parent.AddEventHandler(this);
                    parent.AddEventHandlerToCache(this);
                    args.Context.CurrentApplication.GetDataSystem(args.Context).AddDataItem("SendMouseInViewerEvent", "PasteObjectsCommand", GUID, args.Context);
                    IsWaitingForPastePosition = true;
                    fireGetMouseInViewerEvent(args.Context);
                    return;
                }
            }
            // This is reached on a re-run after the viewer supplied a position, or at once when a
            // position was set before the first run.
            if (PastePosition.X.Value >= 0 && PastePosition.Y.Value >= 0)
            {
                fireStartLongOperationEvent(args.Context);

                // The handlers registered in the waiting phase are removed, so later viewer events
                // no longer reach this command.
                parent.RemoveEventHandler(this);
                parent.RemoveEventHandlerFromCache(this);

                IRootDocumentComm doc = args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
                doc.GetSelections("Graphics", args.Context);
                doc.RemoveSelections("Graphics", args.Context);

                IGeometryDocument geo = (IGeometryDocument)doc;
                List<IGeometryComm> objectsToPaste = new List<IGeometryComm>();
                List<GeometryGroup> groupsToPaste = new List<GeometryGroup>();
                Dictionary<IGeometryComm, IGeometryComm> oldToNewObjectMap = new Dictionary<IGeometryComm, IGeometryComm>();
                // DataPath can hold several comma-separated paths, and each path can match several
                // objects.
                foreach (string p in DataPath.SplitByComma())
                {
                    foreach (ICommBase copiedCommObject in PathComm.FindObjects(p, args.Context))
                    {
                        // A group contributes its members, looked up in the document by each
                        // item's data path, and is kept so it can be duplicated after placement.
                        // Items that don't resolve to geometry are skipped.
                        if (copiedCommObject is GeometryGroup)
                        {
                            GeometryGroup grp = (GeometryGroup)copiedCommObject;
                            groupsToPaste.Add(grp);
                            foreach (GeometryGroup item in grp.GetAllItems())
                            {
                                ICommBase comm = geo.FindObject<ICommBase>(item.DataPath.Value, args.Context);
                                if (comm is IGeometryComm)
                                {
                                    objectsToPaste.Add((IGeometryComm)comm);
                                    // Members are seeded with a null copy that the loop below
                                    // fills in; only keys of this map take part in group
                                    // rebuilding. Dictionary.Add requires each member to be
                                    // reached only once across all groups.
                                    oldToNewObjectMap.Add((IGeometryComm)comm, null);
                                }
                            }
                        }
                        else if (copiedCommObject is IGeometryComm)
                        {
                            // Ungrouped geometry is pasted without an entry in the old-to-new map.
                            objectsToPaste.Add((IGeometryComm)copiedCommObject);
                        }
                    }
                }


                // The target point comes from the command data, and each key must hold a boxed
                // double for these casts.
                double placementX = (double)args.Data["PositionX"];
                double placementY = (double)args.Data["PositionY"];
                double placementZ = (double)args.Data["PositionZ"];
                // Center and size are taken from the bounding box of the originals before any copy
                // exists, so placement can shift all copies as one block.
                CBTuple<DoubleTriple> centerAndSize = NumericUtilities.GetCenterAndSizeFromBoundingBox(
                    GeometryComm.GetBoundingBox(objectsToPaste));

                doc.GetSelections("Graphics", ctx);
                doc.RemoveSelections("Graphics", args.Context);
                geo.GraphicsEngine.DeselectAll();

                // parentsAndChildren groups hidden children by their original geometry parent, so
                // each parent is duplicated once. newObjectsByParent maps an original object or
                // parent to its copy.
                Dictionary<IGeometryComm, List<IGeometryComm>> parentsAndChildren = new Dictionary<IGeometryComm, List<IGeometryComm>>();
                Dictionary<IGeometryComm, IGeometryComm> newObjectsByParent = new Dictionary<IGeometryComm, IGeometryComm>();
                // newObjs gathers what placement moves. parents lists the ducts and root ducts
                // already duplicated, so repeats reuse the first copy.
                List<IGeometryComm> newObjs = new List<IGeometryComm>();
                List<IGeometryComm> parents = new List<IGeometryComm>();
                foreach (IGeometryComm instanceToCopy in objectsToPaste)
                {
                    // Objects selectable on their own, other than ducts, are duplicated under
                    // their own name and added to the document straight away.
                    if (instanceToCopy.CanBeSelectedIndividually)
                    {
                        if (!(instanceToCopy is NewDuct))
                        {
                            IGeometryComm newInstance = (IGeometryComm)instanceToCopy.Duplicate(instanceToCopy.Name);
                            newObjs.Add(newInstance);
                            geo.AddGeometryObject(newInstance, true, false, true, args.Context);
                            newObjectsByParent[instanceToCopy] = (newInstance);
                            if (oldToNewObjectMap.ContainsKey(instanceToCopy))
                            {
                                oldToNewObjectMap[instanceToCopy] = newInstance;
                            }
                        }
                        else if (!parents.Contains(instanceToCopy))
                        {
                            // A selectable duct seen for the first time is duplicated and recorded
                            // in parents, so a second entry for the same duct makes no second
                            // copy.
                            IGeometryComm newInstance = (IGeometryComm)instanceToCopy.Duplicate(instanceToCopy.Name);
                            newObjs.Add(newInstance);
                            geo.AddGeometryObject(newInstance, true, false, true, args.Context);
                            parents.Add(instanceToCopy);
                            if (oldToNewObjectMap.ContainsKey(instanceToCopy))
                            {
                                oldToNewObjectMap[instanceToCopy] = newInstance;
                            }
                        }
                        else
                        {
                            // For a duct that is already copied, the map points at a geometry
                            // child of the original duct that has the same name.
                            foreach (IGeometryComm child in instanceToCopy.GetAllGeometryChildren(ctx))
                            {
                                if (child.Name == instanceToCopy.Name)
                                {
                                    oldToNewObjectMap[instanceToCopy] = child;
                                }
                            }
                        }
                    }
                    else if (instanceToCopy is NewDuct || instanceToCopy is Diffuser)
                    {
                        // Ducts and diffusers that can't be selected on their own are pasted by
                        // duplicating their whole root duct. A diffuser reaches its root through
                        // its geometry parent, which the cast requires to be a NewDuct.
                        IGeometryComm childComm = null;
                        if (instanceToCopy is NewDuct)
                        {
                            childComm = (instanceToCopy as NewDuct).GetRootDuct(instanceToCopy as NewDuct, ctx);
                        }
                        else
                        {
                            NewDuct d = (NewDuct)(instanceToCopy as Diffuser).GetGeometryParent(ctx);
                            childComm = d.GetRootDuct(d, ctx);
                        }
                        // Each root duct is duplicated once, however many of its parts appear
                        // among the copied objects.
                        if (!parents.Contains(childComm))
                        {
                            IGeometryComm newInstance = (IGeometryComm)childComm.Duplicate(childComm.Name);
                            newObjs.Add(newInstance);
                            geo.AddGeometryObject(newInstance, true, false, true, args.Context);
                            parents.Add(childComm);
                            if (oldToNewObjectMap.ContainsKey(childComm))
                            {
                                oldToNewObjectMap[childComm] = newInstance;
                            }
                        }
                        else
                        {
                            // A later part of an already copied root is matched against the
                            // children of that root's copy, using names with the root-duct part
                            // stripped. The lookup expects the root duct to be a key of the map.
                            // If either stripped name is null, the full names are compared
                            // instead.
                            if (oldToNewObjectMap.Count > 0)
                            {
                                foreach (IGeometryComm child in (oldToNewObjectMap[childComm]).GetAllGeometryChildren(ctx))
                                {
                                    string origChildName = null;
                                    string newChildName = null;
                                    if (child is NewDuct)
                                    {
                                        origChildName = (child as NewDuct).GetNameWithoutRootDuct(ctx);
                                    }
                                    else if (child is Diffuser)
                                    {
                                        origChildName = (child as Diffuser).GetNameWithoutRootDuct(ctx);
                                    }
                                    if (instanceToCopy is NewDuct)
                                    {
                                        newChildName = (instanceToCopy as NewDuct).GetNameWithoutRootDuct(ctx);
                                    }
                                    else if (instanceToCopy is Diffuser)
                                    {
                                        newChildName = (instanceToCopy as Diffuser).GetNameWithoutRootDuct(ctx);
                                    }
                                    if (newChildName != null && origChildName != null)
                                    {
                                        if (newChildName == origChildName)
                                        {
                                            oldToNewObjectMap[instanceToCopy] = child;
                                        }
                                    }
                                    else if (child.Name == instanceToCopy.Name)
                                    {
                                        oldToNewObjectMap[instanceToCopy] = child;
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // Other objects that can't be selected alone are copied through their
                        // geometry parent. The first child met for a parent duplicates the whole
                        // parent, and later children reuse that copy.
                        IGeometryComm geometryParent = instanceToCopy.GetGeometryParent(args.Context);
                        if (geometryParent != null)
                        {
                            IGeometryComm newParent = null;
                            if (!parentsAndChildren.ContainsKey(geometryParent))
                            {
                                // parent is first or only child encountered of this class type
                                parentsAndChildren[geometryParent] = new List<IGeometryComm>();
                                // This parent copy is not added to the document here; the loop
                                // after this one adds copies that have no Parent.
                                newParent = (IGeometryComm)geometryParent.Duplicate(geometryParent.Name);
                                newObjs.Add(newParent);
                                newObjectsByParent[geometryParent] = newParent;
                            }
                            parentsAndChildren[geometryParent].Add(instanceToCopy);

                            // When the parent copy is a rack row, the rack with the original's
                            // name becomes the mapped copy and replaces the row in newObjs, so
                            // placement moves that rack. This happens only for group members,
                            // because only they are keys of the map.
                            if (newObjectsByParent[geometryParent] is RackRow)
                            {
                                RackRow rt = (RackRow)newObjectsByParent[geometryParent];
                                foreach (Rack r in rt.Racks)
                                {
                                    if (r.Name == instanceToCopy.Name && oldToNewObjectMap.ContainsKey(instanceToCopy))
                                    {
                                        oldToNewObjectMap[instanceToCopy] = r;
                                        newObjs.Remove(rt);
                                        newObjs.Add(r);
                                    }
                                }
                            }
                            // Tile rows follow the same rule as rack rows: the tile whose name
                            // matches the original becomes the mapped copy and replaces the row in
                            // newObjs.
                            if (newObjectsByParent[geometryParent] is TileRow)
                            {
                                TileRow nt = (TileRow)newObjectsByParent[geometryParent];
                                foreach (Tile t in nt.Tiles)
                                {
                                    if (t.Name == instanceToCopy.Name && oldToNewObjectMap.ContainsKey(instanceToCopy))
                                    {
                                        oldToNewObjectMap[instanceToCopy] = t;
                                        newObjs.Remove(nt);
                                        newObjs.Add(t);
                                    }
                                }
                            }
                        }
                    }
                }
                // Every copy stored by parent is visited. Those without a Parent are added to the
                // document, and supplemental coolers get port names built from their own name.
                foreach (IGeometryComm newObject in newObjectsByParent.Values)
                {
                    // Copies of objects selectable on their own were added above already.
                    if (newObject.Parent == null)
                        geo.AddGeometryObject(newObject, true, false, true, args.Context);

                    if (newObject is SupplementalCooler)
                    {
                        SupplementalCooler newSC = (SupplementalCooler)newObject;
                        // One make has a single inlet and outlet. Any other make is expected to
                        // have two of each, and the indexing requires those children to exist. For
                        // example, a copy named C2 gets inlet_1_C2, inlet_2_C2, outlet_C2 and
                        // outlet_1_C2.
                        if (newSC.Make.Value == "Liebert-XDV")
                        {
                            newSC.Inlets.Children[0].Name = "inlet_" + newSC.Name;
                            newSC.Outlets.Children[0].Name = "outlet_" + newSC.Name;

                        }
                        else
                        {
                            newSC.Inlets.Children[0].Name = "inlet_1_" + newSC.Name;
                            newSC.Outlets.Children[0].Name = "outlet_" + newSC.Name;
                            newSC.Inlets.Children[1].Name = "inlet_2_" + newSC.Name;
                            newSC.Outlets.Children[1].Name = "outlet_1_" + newSC.Name;

                        }
                    }
                }

                // Mapped copies not already queued, such as duct children found by name, are added
                // so placement moves them too.
                if (oldToNewObjectMap.Count > 0)
                {
                    foreach (IGeometryComm geoItem in oldToNewObjectMap.Values)
                    {
                        if (!newObjs.Contains(geoItem))
                        {
                            newObjs.Add(geoItem);
                        }
                    }
                }

                IPreferencesComm pref = (IPreferencesComm)args.Context.CurrentMainApplication["Preferences"];
                // The insert-position preference must name a member of
                // ObjectInsertPlacementAdjustment. That member decides how the originals'
                // bounding-box center and size are aligned to the target point when every object
                // in newObjs is moved.
                GeometryComm.DoPlacementAdjustmentManual(
                    (ObjectInsertPlacementAdjustment)Enum.Parse(typeof(ObjectInsertPlacementAdjustment), pref.GetPreferenceAsString("General", "Object Insert Position", args.Context)),
                    new CBTriplet<double, double, double>(placementX, placementY, placementZ),
                    new CBTriplet<double, double, double>(
                        centerAndSize.First.First,
                        centerAndSize.First.Second,
                        centerAndSize.First.Third),
                    new CBTriplet<double, double, double>(
                        centerAndSize.Second.First,
                        centerAndSize.Second.Second,
                        centerAndSize.Second.Third),
                    newObjs,
                    true,
                    args.Context);

                if (groupsToPaste.Count > 0)
                {
                    List<GeometryGroup> newGropus = new List<GeometryGroup>();
                    // Each group is duplicated, and every item that matches a mapped original's
                    // GUID is repointed to the copy's GUID. That copy is then refreshed and
                    // selected.
                    foreach (GeometryGroup group in groupsToPaste)
                    {
                        GeometryGroup copiedGroup = group.Duplicate();
                        newGropus.Add(copiedGroup);
                        List<IGeometryComm> groupObjs = new List<IGeometryComm>();
                        foreach (IGeometryComm copy in oldToNewObjectMap.Keys)
                        {
                            GeometryGroup groupObj = copiedGroup.GetItem(copy.GUID);
                            if (groupObj != null)
                            {
                                groupObj.Name = oldToNewObjectMap[copy].GUID;
                                groupObj.DataPath.Value = oldToNewObjectMap[copy].GUID;
                                groupObjs.Add(copy);
                                oldToNewObjectMap[copy].RefreshObject(ctx);
                                doc.AddSelection(oldToNewObjectMap[copy], "Graphics", false, args.Context);
                                geo.FindObject<IGeometryComm>(groupObj.DataPath.Value, args.Context);
                            }
                        }

                        // Originals matched to this group are removed from the map after the scan,
                        // so a later group can't claim them again.
                        foreach (IGeometryComm geoComm in groupObjs)
                        {
                            oldToNewObjectMap.Remove(geoComm);
                        }
                        groupObjs.Clear();

                        copiedGroup.UpdateGeometryProperties(args.Context);
                        // The clone is flagged and repaired before it is added to the document.
                        copiedGroup.isCloned = true;
                        copiedGroup.Repair(CurrentContext);
                        geo.AddGeometryObject(copiedGroup, true, false, args.Context);
                    }
                }
                else
                {
                    // Without groups, every placed object is repaired and refreshed instead.
                    foreach (IGeometryComm geoComm in newObjs)
                    {
                        geoComm.Repair(ctx);
                        geoComm.RefreshObject(ctx);
                    }
                }

                // Setting both coordinates to -1 makes the next run wait for a viewer position
                // again.
                PastePosition.X.Value = -1;
                PastePosition.Y.Value = -1;

                fireEndLongOperationEvent(args.Context);
            }
        }
    }
}
