using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.Comms;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Commands
{
    /// <summary>Provides a command used to group the selected objects in a geometry view.</summary>
    internal class GroupObjectsCommand : Welvoro.Comm.Graphics.Commands.GroupSelectedObjectsCommand
    {
        /// <summary>Initializes an instance of the command class.</summary>
        public GroupObjectsCommand() { }

        /// <summary>Implements the run method of the command.</summary>
        /// <param name="sender">The sender of the command.</param>
        /// <param name="args">The arguments for the command.</param>
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // Fetch the graphics engine component.
            GraphicsComm engine = (GraphicsComm)((IContainerComm)args.Context.CurrentApplication)["GraphicsEngine"];

            // Fetch the domain engine object.
            IGraphicsEngine e = engine.Engine;

            // Fetch the root document.
            IRootDocumentComm rd = args.Context.CurrentRootDocument;

            // Set the selection name.
            string sel = this.SelectionGroup;

            // Check to see if a selection group was specified.
            if (string.IsNullOrEmpty(sel))
            {
                // Check to see if if the group was specified in the event arguments.
                sel = !args.Data.ContainsKey("SelectionGroup") ? engine.SelectionName : (string)(args.Data["SelectionGroup"]);
            }

            // Throw a suspend-graphics event.
            engine.FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            try
            {

            // Clear the view's selection; the document's is cleared once the group is made.
            e.DeselectAll();

            // The root document is cast to a geometry document so the named selection and object
            // lookups can be made.
            Welvoro.Comm.Graphics.Interfaces.IGeometryDocument doc = (Welvoro.Comm.Graphics.Interfaces.IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            ISelectionComm selectionContainer = doc.GetSelection(sel, true, args.Context);
            // A single selected item or none makes no group; only two or more are grouped.
            if (selectionContainer.Count > 1)
            {
                // Assumes the root document always holds a GeometryGroupContainer; index 0 throws
                // otherwise.
                GeometryGroupContainer groupContainer = (GeometryGroupContainer)rd.GetCommChildrenByType("GeometryGroupContainer", false)[0];
                // When groups already exist, selected items that belong to one are merged as whole
                // groups instead of being added twice.
                if (groupContainer.Count > 0)
                {
                    //First check selected items for groups
                    HashSet<GeometryGroup> foundGroups = new HashSet<GeometryGroup>();
                    HashSet<ISelectionComm> nonGroupSelection = new HashSet<ISelectionComm>();
                    foreach (ISelectionComm s in selectionContainer.GetCommChildren<ISelectionComm>(false))
                    {
                        // Get the geometry path (DataPath will the DataAccessPath which is not the geometry path)
                        string path = s.DataPath;
                        ICommBase comm = doc.FindObject<ICommBase>(s.DataPath, args.Context);

                        // We need to know if the geometry is part of a rackrow or tilerow
                        if (comm is RackRow)
                        {
                            // Groups record rows by their first rack's GUID, so that GUID is the
                            // one looked up; an empty row would throw here.
                            path = ((GuidComm)((RackRow)comm).Racks[0]).GUID;
                        }
                        else if (comm is TileRow)
                        {
                            path = ((GuidComm)((TileRow)comm).Tiles[0]).GUID;
                        }

                        // look for a group with the selected item, stop at first group
                        GeometryGroup item = null;
                        // Only the first matching group is taken, so an item in nested groups is
                        // matched to whichever the container yields first.
                        foreach (GeometryGroup g in groupContainer)
                        {
                            if (g.ContainsItem(path))
                            {
                                item = g;
                                break;
                            }
                        }

                        // validate some data
                        if (item != null)
                        {
                            // The HashSet keeps a group that several selected items share from
                            // being added more than once.
                            foundGroups.Add(item);
                        }
                        else
                        {
                            nonGroupSelection.Add(s);
                        }
                    }

                    // We found one or more items to create a new group
                    if (foundGroups.Count > 0 || nonGroupSelection.Count > 0)
                    {
                        GeometryGroup newGroup = new GeometryGroup();
                        // The selection GUID serves as name and data path, so two groups made from
                        // the same selection share a name.
                        newGroup.Name = selectionContainer.GUID;
                        newGroup.DataPath.Value = selectionContainer.GUID;
                        newGroup.Description = selectionContainer.GUID + "_Group";

                        // Add the other groups first
                        foreach (GeometryGroup g in foundGroups)
                        {
                            newGroup.GroupItems.Add(g);
                        }

                        // Add the selected comm items
                        foreach (ISelectionComm s in nonGroupSelection)
                        {
                            ICommBase comm = doc.FindObject<ICommBase>(s.DataPath, args.Context);
                            addItem(comm, newGroup, args.Context);

                            // Tell the geometry parent that the child is changing so the color can update
                            if (comm is Tile || comm is Welvoro.CoolSim.Comms.Rack)
                            {
                                Welvoro.Comm.Graphics.Interfaces.IGeometryComm geo = (Welvoro.Comm.Graphics.Interfaces.IGeometryComm)comm;
                                // The parent is fetched but not used.
                                var parent = geo.GetGeometryParent(args.Context);
                            }
                        }

                        // Add the new group
                        doc.AddGeometryObject(newGroup, true, false, args.Context);
                        engine.updateGroupStructure(newGroup, args.Context, true);
                    }
                }
                else
                {
                    // With no existing groups every selected item goes straight into one new
                    // group.
                    GeometryGroup group = new GeometryGroup();
                    group.Name = selectionContainer.GUID;
                    group.DataPath.Value = selectionContainer.GUID;
                    group.Description = selectionContainer.GUID + "_Group";

                    // Add the selected comm items
                    foreach (ISelectionComm s in selectionContainer.GetCommChildren<ISelectionComm>(false))
                    {
                        ICommBase comm = doc.FindObject<ICommBase>(s.DataPath, args.Context);
                        addItem(comm, group, args.Context);

                        // Tell the geometry parent that the child is changing so the color can update
                        if (comm is Tile || comm is Welvoro.CoolSim.Comms.Rack)
                        {
                            Welvoro.Comm.Graphics.Interfaces.IGeometryComm geo = (Welvoro.Comm.Graphics.Interfaces.IGeometryComm)comm;
                            var parent = geo.GetGeometryParent(args.Context);
                        }
                    }
                    
                    // Called only on this branch; the merge branch above does not update the
                    // group's geometry properties.
                    group.UpdateGeometryProperties(args.Context);

                    // Add the new groups
                    doc.AddGeometryObject(group, true, false, args.Context);
                    engine.updateGroupStructure(group, args.Context, true);
                }
            }

            selectionContainer.ClearAll();

            }
            finally
            {
            // Throw a unsuspend-graphics event.
            engine.FireSimpleEvent("EndSuspendAllGraphicsViews", "");      
            }
        }

        /// <summary>
        /// Wraps each item in a one-item group keyed by GUID; rows are split into their racks or
        /// tiles. Snapping is turned off on each item added.
        /// </summary>
        private void addItem(ICommBase baseComm, GeometryGroup parentGroup, ICommContext context)
        {
            // RackRows are special, add the individual racks
            if (baseComm is RackRow)
            {
                RackRow rackRow = baseComm as RackRow;                
                foreach (Welvoro.CoolSim.Comms.Rack r in rackRow.Racks)
                {
                    // sometimes there are null racks
                    if (r != null)
                    {
                        // Turn off snaps                        
                        r.IsAutoSnap = false;
                        r.UsePreferencesForSnap = false;                        
                        GeometryGroup group = new GeometryGroup();
                        group.Name = r.GUID;
                        group.DataPath.Value = r.GUID; 
                        group.Description = r.ToString();
                        parentGroup.GroupItems.Add(group);
                    }
                }
            }
            // Add the individual tiles
            else if (baseComm is TileRow)
            {
                TileRow tileRow = baseComm as TileRow;
                foreach (Tile t in tileRow.Tiles)
                {
                    // Turn off snaps                
                    t.IsAutoSnap = false;
                    t.UsePreferencesForSnap = false;                    
                    GeometryGroup group = new GeometryGroup();
                    group.Name = t.GUID;
                    group.DataPath.Value = t.GUID; 
                    group.Description = t.ToString();                     
                    parentGroup.GroupItems.Add(group);
                }
            }
            // Any other geometry type
            else if (baseComm is Welvoro.Comm.Graphics.Interfaces.IGeometryComm)
            {
                GeometryGroup group = new GeometryGroup();
                Welvoro.Comm.Graphics.Interfaces.IGeometryComm geo = baseComm as Welvoro.Comm.Graphics.Interfaces.IGeometryComm;
                    
                // Turn off snaps                
                geo.IsAutoSnap = false;
                geo.UsePreferencesForSnap = false;                               
                group.Name = geo.GUID;
                group.DataPath.Value = geo.GUID; 
                group.Description = baseComm.ToString();                     
                parentGroup.GroupItems.Add(group);
            }
        }
    }
}
