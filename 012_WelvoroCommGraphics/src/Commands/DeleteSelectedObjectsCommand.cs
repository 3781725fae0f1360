/*
 * Deletes every geometry object in the document's Graphics selections, widening the set where
 * needed. An object that cannot be picked on its own stands for its parent, and an object inside a
 * group pulls in the group and all of its members. Each resulting object is snapshotted to the
 * recycle library, removed, announced with a targeted ObjectRemoved event, then detached and
 * closed out; the groups go through similar steps afterwards. The ids recorded along the way are
 * stored in DeletedObjects before the command's own event is raised. All of this happens while the
 * graphics views are suspended inside a long operation.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Graphics.Interfaces;
using System.ComponentModel;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public class DeleteSelectedObjectsCommand : ModelCommand
    {
        /// <summary>
        /// Backing field of DeletedObjects; it is overwritten on each run with the recorded ids.
        /// </summary>
        private String m_deletedObjs = null;

        [StateProperty(FieldTypes.Text),CategoryAttribute("DeleteSelectedObjects"), DescriptionAttribute("")]
        public virtual String DeletedObjects
        {
            get { return m_deletedObjs; }
            set { m_deletedObjs = value; }
        }

        public DeleteSelectedObjectsCommand()
        {
            CommandKey = "DeleteSelectedObjects";
            m_dataArgPropertyNames = "TargetPaths,DeletedObjects";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            GraphicsComm gc = (GraphicsComm)args.Context.CurrentApplication["GraphicsEngine"];
            fireStartLongOperationEvent(args.Context);
            gc.FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            IRootDocumentComm doc = args.Context.CurrentRootDocument;
            // Holds the ids recorded by the first gathering loop: the GUID of each object deleted
            // directly, or the GeometryParent id of a parent deleted in its place. Group members
            // gathered later are not recorded here.
            List<string> affectedGeometryParents = new List<string>();


                // The selections are read before RemoveSelections clears them, so the loops below
                // iterate over this captured dictionary.
                Dictionary<string, List<IDocumentComm>> selections = doc.GetSelections("Graphics", args.Context);
                doc.RemoveSelections("Graphics", args.Context);

                List<string> deletedDocLaterals = new List<string>();
                List<IGeometryComm> objects = new List<IGeometryComm>();
                // HashSet is the most natural collection to guard against duplicates.
                var groupComms = new HashSet<IGeometryGroup>();
            IContainerComm groupContainer = null;
            // The group container is the first child found of type GeometryGroupContainer.
            List<ICommBase> groupCommss = doc.GetCommChildrenByType("GeometryGroupContainer",false);
            if (groupCommss[0] is IContainerComm)
            {
                groupContainer = (IContainerComm)groupCommss[0];
            }
                // Gather up the objects to be deleted
                foreach (String key in selections.Keys)
                {
                    foreach (IDocumentComm idoc in selections[key])
                    {
                        if (idoc is IGeometryComm)
                        {
                            // If it's in a group, we need to make a note of it, so we don't delete
                            // anything in the group, unless the group is one of the things targeted for deletion
                            IGeometryComm geo = (IGeometryComm)idoc;
                            if (groupContainer.Count > 0)
                            {
                                IGeometryGroup parentGroup = null;
                                // Membership is tested by GUID, and the first group that contains
                                // the object wins.
                                foreach (IGeometryGroup igroup in groupContainer)
                                {
                                    if (igroup.ContainsItem(geo.GUID))
                                    {
                                        parentGroup = igroup;
                                        break;
                                    }
                                }

                                if (parentGroup != null)
                                {
                                    if (groupComms.Contains(parentGroup))
                                    {
                                        // We've already addeded this group to the list,
                                        // so skip the whole thing
                                        continue;
                                    }
                                    else
                                    {
                                        // Adding the group here still lets this first member fall
                                        // through to the code below. Later members of the same
                                        // group are then skipped by the check above.
                                        groupComms.Add(parentGroup);
                                    }
                                }
                            }

                            // A non-individually selectable object is replaced by its parent only
                            // when it has both a parent and a grandparent; otherwise the object
                            // itself is deleted. For example, A inside B inside C is replaced by
                            // B, but A directly inside B with nothing above B is deleted itself.
                            if (!(geo).CanBeSelectedIndividually && (geo.GetGeometryParent(args.Context) != null && geo.GetGeometryParent(args.Context).GetGeometryParent(args.Context) != null))
                            {
                                // if the parent is colored black, then we're deleting the entire patch
                                if (!objects.Contains(geo.GetGeometryParent(args.Context)))
								{
                                    objects.Add(geo.GetGeometryParent(args.Context));
                                    affectedGeometryParents.Add(geo.GeometryParent);
                            }
                            }
                            else
                            {
								objects.Add(geo);
                                affectedGeometryParents.Add(geo.GUID);
                        }
                    }
                }
            }

                // Add the children of groups to the list
                foreach (IGeometryGroup group in groupComms)
                {
                    foreach (IGeometryGroup gg in group.GetAllItems())
                    {
                        // Each member of the group is resolved in the document from its DataPath
                        // value.
                        IGeometryComm geo = doc.FindObject<IGeometryComm>(gg.DataPath.Value, args.Context);
                    // If we couldn't find someone, don't worry
                    if (geo == null)
                        continue;

                    // If it's black, then it's the whole item.
                    if (!geo.CanBeSelectedIndividually)
                    {
                        IGeometryComm parent = geo.GetGeometryParent(args.Context);
                        // Parents, like individually selectable items below, are checked for
                        // duplicates before being added.
                        if (!objects.Contains(parent))
                            objects.Add(parent);
                    }
                    else
                    {
						if (!objects.Contains(geo))
							objects.Add(geo);
					}
                }
            }
   
                // We now have a list of objects to delete with no redundant items
                foreach (IGeometryComm icObj in objects)
                {
                    // The snapshot is taken before RemoveObject, while GetGeometryParent can still
                    // be asked for the object's parent.
                    args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotRemove(args.Context.CurrentRootDocument, icObj, icObj.GetGeometryParent(args.Context), true, new Dictionary<string, object>(), args.Context);
                    ((IGeometryDocument)doc).RemoveObject(icObj, args.Context);
                    // If we delete just the patch, we need to mark the legacy node as deleted.
                    Dictionary<string, object> docData = new Dictionary<string, object>();
                    // The event data is filled from the object before DetachObject and CloseOut
                    // run on it.
                    docData["RemovedObjectType"] = icObj.Type;
                    docData["RemovedObjectName"] = icObj.Name;
                    docData["RemovedObjectGuid"] = icObj.GUID;
                    String target = buildTarget("ObjectRemoved", this.CurrentContext);
                    // Each removal raises its own targeted ObjectRemoved event, whose target is
                    // built from this command's CurrentContext.
                    CommandEventArgs commandArgs = new CommandEventArgs("ObjectRemoved", target, args.Context, docData, "", Welvoro.Comm.Commands.CommandMode.Targeted);
                    this.RaiseEvent(this, commandArgs);
                    icObj.DetachObject(true, args.Context);
                    icObj.CloseOut(args.Context);
                }
            // groups need to be removed after we delete the objects contained in them.
            foreach (IGeometryComm icObj in groupComms)
            {
                // Each group is snapshotted, announced with an ObjectRemoved event, detached and
                // closed out.
                args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotRemove(args.Context.CurrentRootDocument, icObj, icObj.GetGeometryParent(args.Context), true, new Dictionary<string, object>(), args.Context);
                Dictionary<string, object> docData = new Dictionary<string, object>();
                docData["RemovedObjectType"] = icObj.Type;
                docData["RemovedObjectName"] = icObj.Name;
                docData["RemovedObjectGuid"] = icObj.GUID;
                String target = buildTarget("ObjectRemoved", this.CurrentContext);
            CommandEventArgs commandArgs = new CommandEventArgs("ObjectRemoved", target, args.Context, docData, "", Welvoro.Comm.Commands.CommandMode.Targeted);
                this.RaiseEvent(this, commandArgs);
                icObj.DetachObject(true, args.Context);
                icObj.CloseOut(args.Context);
            }

            // Set before RaiseEvent, so DeletedObjects is already current when the command's event
            // is raised.
            DeletedObjects = StringUtilities.JoinByComma(affectedGeometryParents);
            RaiseEvent(sender, args.Context);
            
            // The views resume and are invalidated only after all removals and their events.
            gc.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
            gc.FireSimpleEvent("InvalidateGraphicsView", "");
            // Pairs with fireStartLongOperationEvent at the start of run.
            fireEndLongOperationEvent(args.Context);
        }
    }
}
