/*
 * Extends GraphicsComm for the cooling simulation. It registers a "GeometryTransformedEnd" data
 * item at system start, reacts to a fixed set of named command events, places a newly added Crac
 * relative to the room, and routes editor opening through a shared action. HandleCommandEvent
 * tests args.CommandName against each handled name in turn; every matched branch returns, and any
 * other name goes to the base handler. The transform branch gathers the rows of moved racks and
 * tiles, then repairs and refreshes them, syncs their open editors and takes redo snapshots. The
 * visibility branches set fill and line alpha and visibility flags on rows, their children, rack
 * servers and ducts, then take a snapshot or update the selection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim;

using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Atoms;








using Welvoro.Comm.AtomLists;


using Welvoro.Comm.Context;

using Welvoro.Comm.Gui;
using Welvoro.Comm.Extensions;
using Welvoro.CoolSim.ExecutionContainers;
using Welvoro.CoolSim.Singletons;
using Welvoro.CoolSim.Actions;
using Welvoro.Comm.Commands;
using Welvoro.Graphics;


namespace Welvoro.CoolSim.Extensions
{
    /// <summary>
    /// GraphicsComm
    /// </summary>
    public class CoolSimGraphicsComm : GraphicsComm
    {
        [LaunchableMethod("System")]
        public override void InitializeSystem(Welvoro.Comm.Context.ICommContext context)
        {
            // The base initialization runs first. After that, a "GeometryTransformedEnd" item is
            // added under "GraphicsComm" in the application's data system, tagged with this comm's
            // GUID. That is the same name as the first command HandleCommandEvent tests for.
            base.InitializeSystem(context);
            context.CurrentApplication.GetDataSystem(context).AddDataItem("GeometryTransformedEnd", "GraphicsComm", this.GUID, context);
        }

        //This receives command events fired by this comm.
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Runs after a move ends. The moved objects are found from the "Ids" string, each
            // moved object is classified by its geometry parent, and then the affected TileRow and
            // RackRow are repaired, refreshed and snapshotted in that order.
            if(args.CommandName == "GeometryTransformedEnd")
            {
                // args.Data must hold an "Ids" string. Any other shape throws a cast or key
                // exception here.
                List<ICommBase> objects = PathComm.FindObjects((string)args.Data["Ids"], args.Context);

                // Starts true and is cleared only when two moved racks have different parents. For
                // example, with racks A and B in row R1 and rack C in R2, meeting C sets it to
                // false and ends the loop.
                bool geometryTransformedRack = true;

                // Holds the RackRow of the first moved rack. It stays null when no rack was moved,
                // which skips all rack-row handling below.
                RackRow rackParent = null;
                // Holds the TileRow of the first moved tile. It stays null when no tile was moved.
                TileRow tileParent = null;
                    
                // Works like the rack flag above, but for tiles: it is cleared once two moved
                // tiles report different parent rows.
                bool geometryTransformedTile = true;

                // Only the first found object's nearest IPackageComm ancestor is marked modified.
                // An empty list marks nothing and skips this step.
                if (objects.Count > 0)
                {
                    IPackageComm parentPackage = objects[0].GetNextParentByType<IPackageComm>();
                    if (parentPackage != null)
                    {
                        parentPackage.IsModified = true;
                    }
                        
                }

                

                List<IGeometryComm> allAffectedChildren = new List<IGeometryComm>();
                Dictionary<IGeometryComm, List<IGeometryComm>> affectedGeomsTree = new Dictionary<IGeometryComm, List<IGeometryComm>>();
                List<IGeometryComm> updatedGrooups = new List<IGeometryComm>();

                // Takes the first GeometryGroupContainer directly under the root document.
                // Indexing [0] requires at least one such child to exist.
                GeometryGroupContainer geomsContainer = (GeometryGroupContainer)args.Context.CurrentRootDocument.GetCommChildrenByType("GeometryGroupContainer", false)[0];
                // Becomes true when any moved object that is not a direct Room child belongs to
                // some GeometryGroup. When true, it suppresses Repair and RefreshObject on the
                // rows below, while invalidation, editor sync and snapshots still run.
                bool canSnap = false;

                // The foreach casts each found object to IGeometryComm, so a found object that is
                // not geometry throws InvalidCastException.
                foreach (IGeometryComm geom in objects)
                {

                    // Objects whose geometry parent is not the Room, such as racks and tiles
                    // inside rows, go through the group and row checks. Objects parented directly
                    // by the Room get a redo snapshot instead.
                    if (!(geom.GetGeometryParent(args.Context) is Room))
                    {
                        if (geomsContainer.Count > 0)
                        {
                            // The scan continues through all groups after a match. Only whether
                            // any group contains the GUID matters.
                            foreach (GeometryGroup grp in geomsContainer)
                            {
                                if (grp.ContainsItem(geom.GUID))
                                {
                                    canSnap = true;
                                }
                            }
                        }

                        // The Rack test comes before the Tile test, so each object is classified
                        // once. Geometry that is neither a rack nor a tile only contributes to
                        // canSnap.
                        if (geom is Rack)
                        {
                            if (rackParent == null)
                            {
                                // The cast requires a rack's geometry parent to be a RackRow; any
                                // other parent type throws InvalidCastException.
                                rackParent = (RackRow)((Rack)geom).GetGeometryParent(args.Context);
                            }
                            else
                            {
                                // This is a reference comparison against the first rack's row, so
                                // two different RackRow instances count as a mismatch.
                                if (rackParent != ((Rack)geom).GetGeometryParent(args.Context))
                                {
                                    geometryTransformedRack = false;
                                    // The break ends the whole foreach. Later objects get no group
                                    // check, no classification and no snapshot. The tile flag
                                    // stays true, so a tileParent found before the break is still
                                    // processed.
                                    break;
                                }
                            }
                        }
                        else if (geom is Tile)
                        {
                            if (tileParent == null)
                            {
                                // The cast requires a tile's geometry parent to be a TileRow.
                                tileParent = (TileRow)((Tile)geom).GetGeometryParent(args.Context);
                            }
                            else
                            {
                                if (tileParent != ((Tile)geom).GetGeometryParent(args.Context))
                                {
                                    geometryTransformedTile = false;
                                    // Same early exit as for racks. A tile mismatch leaves
                                    // geometryTransformedRack untouched, so a rack row found
                                    // earlier is still handled.
                                    break;
                                }
                            }
                        }
                    }
                    else
                    {                        // the proc on the else is for the ducts added to the graphics object parenting system.
                        // For ducts, the snapshot is taken of the root duct returned by
                        // GetRootDuct rather than the moved segment. The root is also flagged
                        // IsParentableGeom.
                        if (geom is NewDuct)
                        {
                        // need to traverse to get the easiest parent of the duct so the snapshot is taken with the params
                            NewDuct easyParent = (geom as NewDuct).GetRootDuct((geom as NewDuct), args.Context);
                            args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotToRedu(easyParent.RootDocument, easyParent, null, new Dictionary<string, object>(), args.Context);
                            easyParent.IsParentableGeom = true;
                        }
                        else
                        {
                            // Any other direct Room child is snapshotted on its own, with its own
                            // root document, an empty parameter dictionary and a null third
                            // argument.
                            args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotToRedu(geom.RootDocument, geom, null, new Dictionary<string, object>(), args.Context);
                        }
                    }
                }

                // Tiles are handled before racks; a move that includes both tiles and racks goes on
                // to the RackRow.
                if (geometryTransformedTile)
                {
                    // Tile rows are processed only when every moved tile shared one row, and only
                    // when at least one tile was moved.
                    if (tileParent != null)
                    {
                        if (!canSnap)
                        {
                            // Repair receives the whole command data dictionary, including "Ids".
                            tileParent.Repair(args.Data, args.Context);
                        }

                        // Child geometry is invalidated whether or not canSnap is set.
                        tileParent.InvalidateLocalChildGeometry(args.Context);

                        // When findEditor returns null, the editor sync is skipped and the refresh
                        // and snapshot below still run.
                        IEditorViewSpec editor = findEditor(tileParent.GUID, args.Context);

                        if (editor != null)
                        {
                            // Both the front copy and the front default must be non-null before
                            // any values are written.
                            IGeometryComm copy = (IGeometryComm)editor.GetGuiAid().GetFrontCopy(args.Context);
                            IGeometryComm df = (IGeometryComm)editor.GetGuiAid().GetFrontDefault(args.Context);

                            if (copy != null && df != null)
                            {
                                //Copy the front copy over to the front default.
                                df.Transform.Translation.X.Value = copy.Transform.Translation.X.Value = tileParent.Transform.Translation.X.Value;
                                df.Transform.Translation.Y.Value = copy.Transform.Translation.Y.Value = tileParent.Transform.Translation.Y.Value;
                                df.Transform.Translation.Z.Value = copy.Transform.Translation.Z.Value = tileParent.Transform.Translation.Z.Value;
                                
                                ((TileRow)df).RefreshChildLocations(args.Context);
                                ((TileRow)copy).RefreshChildLocations(args.Context);
                                
                                // Runs only after both objects have refreshed their child
                                // locations from the new translation, so the editor reloads
                                // positions that are already updated.
                                editor.RefreshValuesFromCopy(args.Context, true);
                            }
                        }
                        if (!canSnap)
                        {
                            // When canSnap is true, this refresh is skipped, just like Repair
                            // above.
                            tileParent.RefreshObject(args.Context);
                        }
                        // The redo snapshot is taken only after repair, invalidation and the
                        // editor sync, so it captures the row's final state.
                        args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotToRedu(tileParent.RootDocument, tileParent, null, new Dictionary<string, object>(), args.Context);
                        // The row's doSnap flag is set after the snapshot.
                        tileParent.doSnap = true;
                    }
                }


                // A rack mismatch ends the command here. Tile handling above has already run.
                if (!geometryTransformedRack)
                {
                    return;
                }

                if (rackParent != null)
                {

                    if (!canSnap)
                    {
                        // As with tiles, Repair is skipped when any moved object belongs to a
                        // geometry group.
                        rackParent.Repair(args.Data, args.Context);
                    }

                    // Invalidation runs regardless of canSnap.
                    rackParent.InvalidateLocalChildGeometry(args.Context);

                        


                
                    // When findEditor returns null, the editor update is skipped, but the refresh
                    // and snapshot below still run.
                    IEditorViewSpec entryEditor = findEditor(rackParent.GUID, args.Context);

                    //update editor

                    if( entryEditor != null)
                    {
                
                        IGeometryComm copy = (IGeometryComm)entryEditor.GetGuiAid().GetFrontCopy(args.Context);
                        // Both the copy and the default must be non-null for the translation to be
                        // synced.
                        IGeometryComm df = (IGeometryComm)entryEditor.GetGuiAid().GetFrontDefault(args.Context);

                        if (copy != null && df != null)
                        {
                            //Copy the front copy over to the front default.
                            df.Transform.Translation.X.Value = copy.Transform.Translation.X.Value = rackParent.Transform.Translation.X.Value;
                            df.Transform.Translation.Y.Value = copy.Transform.Translation.Y.Value = rackParent.Transform.Translation.Y.Value;
                            df.Transform.Translation.Z.Value = copy.Transform.Translation.Z.Value = rackParent.Transform.Translation.Z.Value;
                        
                            ((RackRow)df).RefreshChildLocations(args.Context);
                            ((RackRow)copy).RefreshChildLocations(args.Context);
                        
                            // Called after RefreshChildLocations on both objects, so the editor
                            // reads positions that are already updated.
                            entryEditor.RefreshValuesFromCopy(args.Context, true);
                        }
                    }
                
                    if (!canSnap)
                    {
                        // Skipped when canSnap is true, matching the tile branch.
                        rackParent.RefreshObject(args.Context);
                    }
                    // The snapshot follows all rack-row updates, and then doSnap is set.
                    args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotToRedu(rackParent.RootDocument, rackParent, null, new Dictionary<string, object>(), args.Context);
                    rackParent.doSnap = true;
                }

                return;
            }

            // Hides the one object named by "DataPath" by setting alpha to 0 and visibility to
            // false. Rows hide all their children, and ducts hide their whole root-duct tree.
            if (args.CommandName == "HideSelectedObjects")
            {
                // Without a "DataPath" key the command does nothing, and no invalidate event is
                // fired.
                if (!args.Data.ContainsKey("DataPath"))
                {
                    return;
                }


                IGeometryDocument doc = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);

                string path = (string)args.Data["DataPath"];

                // The lookup uses the comm's CurrentContext, not args.Context. The cast requires
                // the found object to be geometry.
                IGeometryComm geom = (IGeometryComm)args.Context.CurrentDocument.FindObject<ICommBase>(path, CurrentContext);
                if (geom == null)
                {
                    // A path that resolves to nothing ends the command without refreshing or
                    // firing an event.
                    return;
                }

                // Rows are hidden through their children. Each child gets fill alpha 0, line alpha
                // 0, visibility false and a refresh.
                if (geom is RackRow || geom is TileRow)
                {
                    foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                    {
                        eech.Color.A.Value = 0;
                        eech.LineColor.A.Value = 0;
                        eech.IsGeometryVisible = false;
                        eech.RefreshObject(args.Context);
                        if (eech is Rack)
                        {
                            // Rack servers get the same alpha and visibility changes, but
                            // RefreshObject is not called on each server individually.
                            if (((Rack)eech).Servers.Count > 0)
                            {
                                foreach (ICommBase server in ((Rack)eech).Servers)
                                {
                                    // Every entry in Servers must be a ServerBase, or the cast
                                    // throws.
                                    GeometryComm sergeom = ((ServerBase)server);
                                    sergeom.Color.A.Value = 0;
                                    sergeom.LineColor.A.Value = 0;
                                    sergeom.IsGeometryVisible = false;
                                }
                            }
                        }
                    }
                }
                else if(geom is NewDuct)
                {
                    // Whichever duct segment was chosen, the hide starts from its root duct. That
                    // covers every child of the root plus the root itself.
                    NewDuct easyParent = (geom as NewDuct).GetRootDuct((geom as NewDuct), args.Context);

                    foreach (IGeometryComm eech in easyParent.GetAllGeometryChildren(args.Context))
                    {
                        eech.Color.A.Value = 0;
                        eech.LineColor.A.Value = 0;
                        eech.IsGeometryVisible = false;
                        eech.RefreshObject(args.Context);
                    }
                    easyParent.Color.A.Value = 0;
                    easyParent.LineColor.A.Value = 0;
                    easyParent.IsGeometryVisible = false;
                    easyParent.RefreshObject(args.Context);
                }
                else
                {
                    // For other geometry only the fill alpha and visibility change; the line alpha
                    // keeps its value.
                    geom.IsGeometryVisible = false;
                    geom.Color.A.Value = 0;
                }

                // Refreshes the selected object again. For a duct segment, this may be a different
                // object from the root refreshed above.
                geom.RefreshObject(args.Context);

                // A single invalidate event is fired after all changes, with an empty string
                // payload.
                FireSimpleEvent("InvalidateGraphicsView", "");

                return;
            }

            //Pull info from the command
            if (args.CommandName == "HideGraphicsObjects")
            {
                // Clears the engine's selection before any changes are made.
                m_engine.DeselectAll();

                // "ForObjectType" is read without a ContainsKey check, unlike the branches that
                // take "DataPath".
                string forObjType = (string)args.Data["ForObjectType"];

                IGeometryDocument doc = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);

                // Starts from the document's geometric root and visits what GetAllGeometryChildren
                // returns for it.
                IGeometryComm mainGeom = doc.GetGeometricRoot(args.Context);

                // geobranches are the objects that are selected from the tree.  this is nessisary for deselecting the entire tree if needed.
                List<IGeometryComm> geobranches = new List<IGeometryComm>();

                foreach (IGeometryComm geom in mainGeom.GetAllGeometryChildren(args.Context))
                {
                    if (geom != null)
                    {
                        // Only children whose runtime type CommFactory.IsOfType accepts for the
                        // requested type name are changed.
                        if (CommFactory.IsOfType(geom.GetType(), forObjType))
                        {
                                if (geom is RackRow || geom is TileRow)
                                {
                                    foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                                    {
                                        eech.Color.A.Value = 0;
                                        eech.LineColor.A.Value = 0;
                                        eech.IsGeometryVisible = false;
                                        eech.RefreshObject(args.Context);
                                        if (eech is Rack)
                                        {
                                            if (((Rack)eech).Servers.Count > 0)
                                            {
                                                foreach (ICommBase server in ((Rack)eech).Servers)
                                                {
                                                    GeometryComm sergeom = ((ServerBase)server);
                                                    sergeom.Color.A.Value = 0;
                                                    sergeom.LineColor.A.Value = 0;
                                                    sergeom.IsGeometryVisible = false;
                                                }
                                            }
                                        }
                                    }
                                }
                                else if (geom is NewDuct)
                                {
                                    // Here a duct is hidden starting from the matched object
                                    // itself, not from its root duct.
                                    foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                                    {
                                        eech.Color.A.Value = 0;
                                        eech.LineColor.A.Value = 0;
                                        eech.IsGeometryVisible = false;
                                        eech.RefreshObject(args.Context);
                                    }
                                    geom.Color.A.Value = 0;
                                    geom.LineColor.A.Value = 0;
                                    geom.IsGeometryVisible = false;
                                    geom.RefreshObject(args.Context);
                                }
                                else
                                {
                                    // Non-row, non-duct matches only lose fill alpha and
                                    // visibility; the line alpha is unchanged.
                                    geom.IsGeometryVisible = false;
                                    geom.Color.A.Value = 0;
                                }

                                geom.RefreshObject(args.Context);
                        }
                    }
                }
                // Unlike the transform branch, this takes a plain TakeSnapShot of the whole
                // document, with the document passed as both the first and second arguments.
                args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShot(doc, doc, null, new Dictionary<string, object>(), args.Context, null);

                // A single invalidate event is fired after every match has been updated.
                FireSimpleEvent("InvalidateGraphicsView", "");

                return;
            }


                        //Pull info from the command
            if (args.CommandName == "NearlyHideSelectedGraphicsObjects")
            {
                // Makes the object named by "DataPath" translucent but still visible. Rows and
                // servers get alpha .2, ducts get .3. A missing key returns silently.
                if (!args.Data.ContainsKey("DataPath"))
                {
                    return;
                }

                IGeometryDocument doc = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);

                string path = (string)args.Data["DataPath"];

                // The lookup and its null check work the same as in HideSelectedObjects.
                IGeometryComm geom = (IGeometryComm)args.Context.CurrentDocument.FindObject<ICommBase>(path, CurrentContext);
                if (geom == null)
                {
                    return;
                }

                if (geom is RackRow || geom is TileRow)
                {

                    foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                    {
                        // Child fill and line alpha are set to .2 and visibility is forced back
                        // on, so this can also reveal hidden children.
                        eech.Color.A.Value = .2;
                        eech.LineColor.A.Value = .2;
                        eech.IsGeometryVisible = true;
                        eech.RefreshObject(args.Context);
                        if (eech is Rack)
                        {
                            if (((Rack)eech).Servers.Count > 0)
                            {
                                foreach (ICommBase server in ((Rack)eech).Servers)
                                {
                                    GeometryComm sergeom = ((ServerBase)server);
                                    sergeom.Color.A.Value = .2;
                                    sergeom.LineColor.A.Value = .2;
                                    sergeom.IsGeometryVisible = true;
                                }
                            }
                        }
                    }
                }
                else if (geom is NewDuct)
                {

                    // This branch starts from the selected duct object rather than its root duct.
                    foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                    {
                        // Ducts use .3 rather than the .2 used elsewhere in this branch.
                        eech.Color.A.Value = .3;
                        eech.LineColor.A.Value = .3;
                        eech.IsGeometryVisible = true;
                        eech.RefreshObject(args.Context);
                    }
                    geom.Color.A.Value = .3;
                    geom.LineColor.A.Value = .3;
                    geom.IsGeometryVisible = true;
                    geom.RefreshObject(args.Context);
                }
                else
                {
                    // Only fill alpha and visibility change for other geometry.
                    geom.Color.A.Value = .2;
                    geom.IsGeometryVisible = true;
                }

                geom.RefreshObject(args.Context);

                // Instead of an invalidate event, this branch ends by adding the object to the
                // graphics selection.
                FireSelectAddGraphicsObject(geom.GUID);
            
                return;
            }


            //Pull info from the command
            if (args.CommandName == "NearlyHideGraphicsObjects")
            {
                // Type-filtered version of the translucent command. It deselects everything first,
                // matches types the same way as HideGraphicsObjects, and then snapshots and
                // invalidates.
                m_engine.DeselectAll();

                // The same requirement as HideGraphicsObjects applies: "ForObjectType" must be
                // present.
                string forObjType = (string)args.Data["ForObjectType"];

                IGeometryDocument doc = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);

                IGeometryComm mainGeom = doc.GetGeometricRoot(args.Context);

                // geobranches are the objects that are selected from the tree.  this is nessisary for deselecting the entire tree if needed.
                List<IGeometryComm> geobranches = new List<IGeometryComm>();

                foreach (IGeometryComm geom in mainGeom.GetAllGeometryChildren(args.Context))
                {
                    if (geom != null)
                    {
                        // Type filter, applied in the same way as the hide command.
                        if (CommFactory.IsOfType(geom.GetType(), forObjType))
                        {
                            if (geom is RackRow || geom is TileRow)
                            {
                                foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                                {
                                    // Children and rack servers get alpha .2 and are made visible.
                                    eech.Color.A.Value = .2;
                                    eech.LineColor.A.Value = .2;
                                    eech.IsGeometryVisible = true;
                                    eech.RefreshObject(args.Context);
                                    if (eech is Rack)
                                    {
                                        if (((Rack)eech).Servers.Count > 0)
                                        {
                                            foreach (ICommBase server in ((Rack)eech).Servers)
                                            {
                                                GeometryComm sergeom = ((ServerBase)server);
                                                sergeom.Color.A.Value = .2;
                                                sergeom.LineColor.A.Value = .2;
                                                sergeom.IsGeometryVisible = true;
                                            }
                                        }
                                    }
                                }
                            }
                            else if (geom is NewDuct)
                            {
                                // to be safe, go to the rootduct and go from there.
                                // If something has been deselected, the rootduct should still have the last rule outcomes
                                NewDuct easyParent = (geom as NewDuct).GetRootDuct((geom as NewDuct), args.Context);

                                // Here a matched duct resolves to its root duct first, and the
                                // root's whole tree gets alpha .3.
                                foreach (IGeometryComm eech in easyParent.GetAllGeometryChildren(args.Context))
                                {
                                    eech.Color.A.Value = .3;
                                    eech.LineColor.A.Value = .3;
                                    eech.IsGeometryVisible = true;
                                    eech.RefreshObject(args.Context);
                                }
                                easyParent.Color.A.Value = .3;
                                easyParent.LineColor.A.Value = .3;
                                easyParent.IsGeometryVisible = true;
                                easyParent.RefreshObject(args.Context);
                            }
                            else
                            {
                                // Other matches get fill alpha .2 and are made visible.
                                geom.Color.A.Value = .2;
                                geom.IsGeometryVisible = true;
                            }

                            geom.RefreshObject(args.Context);
                        }
                    }
                }
                // Whole-document snapshot after the loop, the same as in HideGraphicsObjects.
                args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShot(doc, doc, null, new Dictionary<string, object>(), args.Context, null);

                FireSimpleEvent("InvalidateGraphicsView", "");

                return;
            }


            //Pull info from the command
            if (args.CommandName == "ShowGraphicsObjects")
            {
                // Restores matching objects to full opacity. Unlike the hide commands, the
                // selection is not cleared first.
                string forObjType = (string)args.Data["ForObjectType"];

                IGeometryDocument doc = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);

                IGeometryComm mainGeom = doc.GetGeometricRoot(args.Context);

                List<IGeometryComm> allAffectedComms = new List<IGeometryComm>();
                foreach (IGeometryComm geom in mainGeom.GetAllGeometryChildren(args.Context))
                {

                    // The outer if has no braces; its body is only the type-filter if that
                    // follows.
                    if (geom != null)
                        if (CommFactory.IsOfType(geom.GetType(), forObjType))
                        {
                            if (geom is RackRow || geom is TileRow)
                            {
                                foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                                {
                                    // Row children and rack servers return to fill and line alpha
                                    // 1.
                                    eech.Color.A.Value = 1;
                                    eech.LineColor.A.Value = 1;
                                    eech.IsGeometryVisible = true;
                                    eech.RefreshObject(args.Context);
                                    allAffectedComms.Add(eech);
                                    if (eech is Rack)
                                    {
                                        if (((Rack)eech).Servers.Count > 0)
                                        {
                                            foreach (ICommBase server in ((Rack)eech).Servers)
                                            {
                                                GeometryComm sergeom = ((ServerBase)server);
                                                sergeom.Color.A.Value = 1;
                                                sergeom.LineColor.A.Value = 1;
                                                sergeom.IsGeometryVisible = true;
                                            }
                                        }
                                    }
                                }
                            }
                            else if (geom is NewDuct)
                            {
                                foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                                {
                                    // Duct fill alpha comes from the "Duct" entry in
                                    // CoolSimColors.Instance rather than 1, so ducts go back to
                                    // that configured value. Line alpha still goes to 1.
                                    eech.Color.A.Value = (CoolSimColors.Instance["Duct"]).A.Value;
                                    eech.LineColor.A.Value = 1;
                                    eech.IsGeometryVisible = true;
                                    eech.RefreshObject(args.Context);
                                }
                                geom.Color.A.Value = (CoolSimColors.Instance["Duct"]).A.Value;
                                geom.LineColor.A.Value = 1;
                                geom.IsGeometryVisible = true;
                                geom.RefreshObject(args.Context);
                            }
                            else
                            {
                                // Other matches get fill alpha 1 and visibility; line alpha is
                                // left as it was.
                                geom.Color.A.Value = 1;
                                geom.IsGeometryVisible = true;
                                allAffectedComms.Add(geom);
                            }

                            geom.RefreshObject(args.Context);
                        }
                }

                // Whole-document snapshot and invalidate event, as in the hide commands.
                args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShot(doc, doc, null, new Dictionary<string, object>(), args.Context, null);
                FireSimpleEvent("InvalidateGraphicsView", "");

                return;
            }

            //Pull info from the command
            if (args.CommandName == "ShowAllObjects")
            {

                // Deselects everything, then restores every child of the root without any type
                // filter.
                m_engine.DeselectAll();

                IGeometryDocument doc = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);

                IGeometryComm mainGeom = doc.GetGeometricRoot(args.Context);
                // Changes apply only when the geometric root is a Room. For any other root,
                // nothing is changed, but the snapshot and invalidate event below still happen.
                if(mainGeom is Room) 
                {
                    foreach (IGeometryComm geom in mainGeom.GetAllGeometryChildren(args.Context))
                    {
                        if (geom is RackRow || geom is TileRow)
                        {
                            foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                            {
                                // The same full-opacity restore as in ShowGraphicsObjects, applied
                                // to every row.
                                eech.Color.A.Value = 1;
                                eech.LineColor.A.Value = 1;
                                eech.IsGeometryVisible = true;
                                eech.RefreshObject(args.Context);
                                if (eech is Rack)
                                {
                                    if (((Rack)eech).Servers.Count > 0)
                                    {
                                        foreach (ICommBase server in ((Rack)eech).Servers)
                                        {
                                            GeometryComm sergeom = ((ServerBase)server);
                                            sergeom.Color.A.Value = 1;
                                            sergeom.LineColor.A.Value = 1;
                                            sergeom.IsGeometryVisible = true;
                                        }
                                    }
                                }
                            }
                        }
                        else if (geom is NewDuct)
                        {
                            foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                            {
                                // Ducts go back to the configured "Duct" fill alpha.
                                eech.Color.A.Value = (CoolSimColors.Instance["Duct"]).A.Value;
                                eech.LineColor.A.Value = 1;
                                eech.IsGeometryVisible = true;
                                eech.RefreshObject(args.Context);
                            }
                            geom.Color.A.Value = (CoolSimColors.Instance["Duct"]).A.Value;
                            geom.LineColor.A.Value = 1;
                            geom.IsGeometryVisible = true;
                            geom.RefreshObject(args.Context);
                        }
                        else
                        {
                            // Other children regain fill alpha 1 and visibility.
                            geom.Color.A.Value = 1;
                            geom.IsGeometryVisible = true;
                        }

                        geom.RefreshObject(args.Context);
                    }
                }

                // The snapshot is taken even when no changes were made because the root was not a
                // Room.
                args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShot(doc, doc, null, new Dictionary<string, object>(), args.Context, null);

                FireSimpleEvent("InvalidateGraphicsView", "");

                return;
            }


            //Pull info from the command
            if (args.CommandName == "ShowIndividualObject")
            {

                // Restores the single object named by "DataPath". Without the key, or when the
                // path resolves to nothing, the invalidate event is still fired below.
                if (args.Data.ContainsKey("DataPath"))
                {
                    IGeometryDocument doc = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);

                    string path = (string)args.Data["DataPath"];

                    // Looked up with CurrentContext, the same as the other single-object commands.
                    IGeometryComm geom = (IGeometryComm)args.Context.CurrentDocument.FindObject<ICommBase>(path, CurrentContext);

                    if (geom != null)
                        {
                
                            if (geom is RackRow || geom is TileRow)
                            {
                                foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                                {
                                    // Row children and rack servers return to alpha 1 and become
                                    // visible.
                                    eech.Color.A.Value = 1;
                                    eech.LineColor.A.Value = 1;
                                    eech.IsGeometryVisible = true;
                                    eech.RefreshObject(args.Context);
                                    if (eech is Rack)
                                    {
                                        if (((Rack)eech).Servers.Count > 0)
                                        {
                                            foreach (ICommBase server in ((Rack)eech).Servers)
                                            {
                                                GeometryComm sergeom = ((ServerBase)server);
                                                sergeom.Color.A.Value = 1;
                                                sergeom.LineColor.A.Value = 1;
                                                sergeom.IsGeometryVisible = true;
                                            }
                                        }
                                    }
                                }
                            }
                            else if (geom is NewDuct)
                            {
                                foreach (IGeometryComm eech in geom.GetAllGeometryChildren(args.Context))
                                {
                                    // Ducts start from the object itself and use the configured
                                    // "Duct" fill alpha.
                                    eech.Color.A.Value = (CoolSimColors.Instance["Duct"]).A.Value;
                                    eech.LineColor.A.Value = 1;
                                    eech.IsGeometryVisible = true;
                                    eech.RefreshObject(args.Context);
                                }
                                geom.Color.A.Value = (CoolSimColors.Instance["Duct"]).A.Value;
                                geom.LineColor.A.Value = 1;
                                geom.IsGeometryVisible = true;
                                geom.RefreshObject(args.Context);
                            }
                            else
                            {
                                geom.Color.A.Value = 1;
                                geom.IsGeometryVisible = true;
                            }

                            geom.RefreshObject(args.Context);
                            // The restored object is added to the graphics selection.
                            FireSelectAddGraphicsObject(geom.GUID);
                    }
                }

                // Fired even when no object was found.
                FireSimpleEvent("InvalidateGraphicsView", "");

                return;
            }
            // Only names that none of the branches above handled reach the base handler.
            base.HandleCommandEvent(sender, args);
        }

        protected override void postAddObject(IGeometryDocument doc, IGeometryComm geom, ICommContext context)
        {
            // Base handling runs before the Crac placement.
            base.postAddObject(doc, geom, context);

            if(geom is Crac)
            {
                // place the crac so that it stands half its height above the lower bound of the room.
                if (geom.IsInheriting)
                {
                    // Translation Y is updated in place through the DoubleComm reference.
                    DoubleComm translationY = geom.Transform.Translation.Y;
                    // Requires the document to be a CoolSimDoc, which supplies the room's bounds;
                    // First holds the lower corner used here.
                    CBTuple<DoubleTriple> roomBounds = ((CoolSimDoc)doc).GetRoom().GetRoomBounds(context);
                    // For example, with a lower room bound Y of 0 and a Crac height of 2, the
                    // translation Y becomes 0 + 2 * 0.5 = 1.
                    translationY.Value = roomBounds.First.Y + (geom.Size.Y.Value * 0.5);
                }
            }
        }

        public override void OpenEditor(IGeometryDocument doc, IGeometryComm geom, ICommContext context)
        {
            IApplicationComm theApplication = context.CurrentApplication;

            // Does nothing unless the application is a CoolSimApplication.
            if (!(theApplication is CoolSimApplication)) { return; }

            ActionOpenEditor openEditorAction = null;

            // The action is found along the path GeometryTasks, then the geometry type, then
            // "PassedActions", then "OpenEditor". A type mismatch at any step leaves
            // openEditorAction null, and the method returns at the check below.
            ICommBase geometryTasks = ((CoolSimApplication)theApplication).GetChildByName("GeometryTasks");

            if (geometryTasks is GraphicsObjectActionSystem)
            {
                GraphicsObjectActionSystem geomSys = (GraphicsObjectActionSystem)geometryTasks;

                string geomType = geom.Type;

                // Every IBlock except those whose Type string is "PDU" shares the container
                // registered under "IBlock". PDUs use their own type's container.
                if (geom is IBlock && geom.Type != "PDU")
                {
                    geomType = "IBlock";
                }

                // The container is looked up by name using the ContainerComm indexer.
                ICommBase geomobj = ((ContainerComm)geomSys)[geomType];

                if (geomobj is GraphicsObjectExecutionContainer)
                {
                    ICommBase actcon = ((ContainerComm)((GraphicsObjectExecutionContainer)geomobj))["PassedActions"];
                    if (actcon is SimpleContainerComm)
                    {
                        ICommBase fromActcon = ((ContainerComm)((SimpleContainerComm)actcon))["OpenEditor"];
                        if (fromActcon is ActionOpenEditor)
                        {
                            openEditorAction = (ActionOpenEditor)fromActcon;
                        }
                    }

                }

            }
            if(openEditorAction == null) { return; }

            // openType starts as the object's own Type and is read only when building the rule
            // paths below.
            string openType = geom.Type;
            openEditorAction.DataPath = geom.GUID;
            // The editor's view spec is tied to this graphics comm through its GUID.
            openEditorAction.ViewSpecObjectId = GUID;

            if (geom is RackRow)
            {
                // A RackRow is mapped to the "Rack" editor type.
                openType = "Rack";
            }
            else if (geom is IBlock && !(geom is PDU) && !(geom is SupplementalCooler))
            {
                // Any IBlock that is neither a PDU nor a SupplementalCooler is mapped to the
                // "Block" editor type.
                openType = "Block";
            }
            else if (geom is Rack || geom is Tile)
            {
                // Racks and tiles open their parent row's editor, so DataPath is replaced with the
                // parent's GUID.
                openEditorAction.DataPath = geom.GetGeometryParent(context).GUID;
                if(geom is Tile)
                {
                    // For tiles, the editor type and all four rule paths come from the parent
                    // row's Type. For example, if that Type were "T", RuleApplyPath would be
                    // "$(CurrentApplication)/Rules/Main/Editors/T ApplyValues".
                    openType = geom.GetGeometryParent(context).Type;
                    openEditorAction.RuleApplyPath = @"$(CurrentApplication)/Rules/Main/Editors/"+openType+" ApplyValues";
                    openEditorAction.RuleRefreshPath = @"$(CurrentApplication)/Rules/Main/Editors/" + openType + " RefreshValues";
                    openEditorAction.RuleBuildSpecPath = @"$(CurrentApplication)/Rules/Main/Editors/" + openType;
                    openEditorAction.RuleValidatePath = @"$(CurrentApplication)/Rules/Main/Editors/" + openType + " ValidateValues";
                }
                
            }
            else if (geom is SupplementalCooler)
            {
                // This assignment feeds the IBlock rule paths built next.
                openType = "SupplementalCooler";
            }
            // Blocks and coolers share the IBlock action, so each open sets the rules of its own
            // editor; left as the cooler's, they built the cooler's editor for the next block.
            if (geom is IBlock && !(geom is PDU))
            {
                // For example, a generic block gets
                // "$(CurrentApplication)/Rules/Main/Editors/Block ApplyValues", and a
                // SupplementalCooler gets ".../SupplementalCooler ApplyValues".
                openEditorAction.RuleApplyPath = @"$(CurrentApplication)/Rules/Main/Editors/" + openType + " ApplyValues";
                openEditorAction.RuleRefreshPath = @"$(CurrentApplication)/Rules/Main/Editors/" + openType + " RefreshValues";
                openEditorAction.RuleBuildSpecPath = @"$(CurrentApplication)/Rules/Main/Editors/" + openType;
                openEditorAction.RuleValidatePath = @"$(CurrentApplication)/Rules/Main/Editors/" + openType + " ValidateValues";
            }

            // The action is shared and kept inside the application tree. ClearAll empties what the
            // run added to it; its paths stay until the next open sets them.
            openEditorAction.Run(this, new CommandEventArgs(openEditorAction.CommandKey, doc, context, new Dictionary<string, object>()));
            // Runs the action with its own CommandKey, the document, the context and an empty data
            // dictionary, and then clears it.
            openEditorAction.ClearAll();
        }
    }
}
