/*
 * Keeps a tree of group entries whose leaves point, by a stored path, at geometry objects in a
 * document, and keeps those objects and the group's own transform in step. Leaves are found by
 * recursive walks such as GetAllItems and GetItem, then resolved through the document's
 * FindObject. UpdateGeometryProperties centres the group on its members' bounding box and writes
 * that centre into static fields shared by every instance. Moves reach the members as the
 * difference between Transform and OldTranslation, which PostChanges resets. Export embeds copies
 * of the objects tagged with a GroupRelation path, and StabilizeGroup uses those tags to add the
 * copies to the document and repoint the leaves.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;
using Welvoro.RSFLib;
using Microsoft.VisualBasic.Devices;
using Microsoft.VisualBasic.Logging;
using Microsoft.Win32;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Forms;
using System.Windows.Input;
using System.Windows.Media;
using static Welvoro.Comm.Base.CommFactory;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// A group whose leaf entries (entries with no GroupItems of their own) name target objects by
    /// path, while entries with children act as nested subgroups.
    /// </summary>
    public class GeometryGroup : GeometryComm, IGeometryGroup
    {
        /// <summary>
        /// The path of the object this entry stands for, stored under the "TargetPath" key.
        /// addItem, Duplicate and the export code set it to the target's GUID. Only a leaf's path
        /// is ever resolved.
        /// </summary>
        public virtual Welvoro.Comm.Atoms.StringComm DataPath
        {
            get
            {
                return (Welvoro.Comm.Atoms.StringComm)this["TargetPath"];
            }
        }

        /// <summary>
        /// Cleared by the constructor and again at the end of either branch of clipGroup; nothing
        /// in this class sets it to true.
        /// </summary>
        public bool isCloned { get; set; }

        /// <summary>
        /// These centre coordinates are static, so every group writes to the same three values. The
        /// last UpdateGeometryProperties call that resolved at least two members wins.
        /// </summary>
        public static double zcenter = 0;
        public static double xcenter = 0;
        public static double ycenter = 0;
        /// <summary>
        /// Set true when UpdateGeometryProperties computes a new centre, and set back to false at
        /// the end of repair.
        /// </summary>
        public static bool isRotate = false;

        /// <summary>
        /// Maps a member object's Name to the centre of the group it was last placed in. All
        /// members from one call share the same TripletComm instance, so they see the same centre.
        /// </summary>
        public static Dictionary<string, TripletComm> ObjectWithCenter = new Dictionary<string, TripletComm>();
        /// <summary>
        /// The direct children of this group, stored under the "GroupsItem" key. Walks cast each
        /// entry to GeometryGroup.
        /// </summary>
        public virtual GeometryGroupContainer GroupItems
        {
            get
            {
                return (GeometryGroupContainer)this["GroupsItem"];
            }
        }
        /// <summary>
        /// Every group registers its four named children on construction, so the DataPath and
        /// GroupItems casts always find an entry. New groups start hidden.
        /// </summary>
        public GeometryGroup()
        {
            Add("GroupsItem", new GeometryGroupContainer());
            Add("TargetPath", new StringComm());
            Add("ModelName", new StringComm("UserDefined"));
            Add("MakerName", new StringComm("User"));
            isCloned = false;
            IsGeometryVisible = false;
        }
        /// <summary>
        /// Returns true when any leaf under this group has the given path. A group with children
        /// never compares its own path, and a childless group compares only its own path.
        /// </summary>
        public bool ContainsItem(string name)
        {
            if (GroupItems.Count > 0)
            {
                foreach (var item in GroupItems)
                {
                    // Entries that are not GeometryGroup are skipped. A child leaf answers through
                    // the else branch of its own call.
                    if (item is GeometryGroup)
                        if (((GeometryGroup)item).ContainsItem(name))
                        {
                            return true;
                        }
                }
            }
            else
            {
                if (DataPath.Value == name)
                    return true;
            }
            return false;
        }
        /// <summary>
        /// Overwritten on every GetAllItems call, nested calls included, so it holds the leaf list
        /// of the most recent outermost walk.
        /// </summary>
        public static List<Welvoro.Comm.Graphics.Interfaces.IGeometryGroup> velocitygroupGeoms = new List<IGeometryGroup>();
        /// <summary>
        /// The group's centre and size are set only when at least two members resolve. Otherwise
        /// the stored centre for each member is a fresh, unset triplet. Either way the centre it
        /// keeps (also one restored from its state before its members are back) is its old position.
        /// </summary>
        public void UpdateGeometryProperties(ICommContext context)
        {
            
            // The document may be null. In that case no member resolves, the list stays empty, and
            // only PostChanges runs.
            IGeometryDocument doc = (IGeometryDocument)context.CurrentRootDocument;
            var groups = GetAllItems();
            var list = new List<IGeometryComm>();
            try 
            {
                // Resolves each leaf's path to a document object and keeps only the geometry
                // objects. Paths that resolve to nothing, or to something else, are dropped
                // silently.
                foreach (GeometryGroup item in groups)
                {
                    if (doc != null)
                    {
                        var obj = doc.FindObject<ICommBase>(item.DataPath.Value, this.CurrentContext);
                        if (obj is IGeometryComm)
                        {
                            list.Add((IGeometryComm)obj);
                        }
                    }
                }
                // With fewer than two resolved members this stays a fresh triplet. Those members
                // are still mapped to it below, while the group's Transform, Size and the static
                // centre keep their previous values.
                var doubletripletList = new TripletComm();
                if (list.Count > 1)
                {
                    // The bounding box of all members gives the centre (First) and size (Second).
                    // The centre becomes the group's translation, the shared static centre and the
                    // triplet stored for each member.
                    var centerAndSize = Welvoro.Comm.Utils.NumericUtilities.GetCenterAndSizeFromBoundingBox(GeometryComm.GetBoundingBox(list));
                    Transform.Translation.X.Value = centerAndSize.First.X;
                    Transform.Translation.Y.Value = centerAndSize.First.Y;
                    Transform.Translation.Z.Value = centerAndSize.First.Z;
                    Size.X.Value = centerAndSize.Second.X;
                    Size.Y.Value = centerAndSize.Second.Y;
                    Size.Z.Value = centerAndSize.Second.Z;
                    xcenter = centerAndSize.First.X;
                    zcenter = centerAndSize.First.Z;
                    ycenter = centerAndSize.First.Y;
                    isRotate = true;
                    doubletripletList.X.Value = centerAndSize.First.X;
                    doubletripletList.Z.Value = centerAndSize.First.Z;
                    doubletripletList.Y.Value = centerAndSize.First.Y;
                }
                // Copies the new translation into OldTranslation, so a later RefreshChildLocations
                // sees a zero offset and does not move the members because of this recentring.
                PostChanges(context);
                // Either adds a member's entry or replaces it with this call's centre, so a member
                // that belongs to several groups keeps the centre from whichever group ran last.
                foreach (GeometryComm item in list)
                {
                    if (ObjectWithCenter.ContainsKey(item.Name) == false)
                    {
                        ObjectWithCenter.Add(item.Name, doubletripletList);
                    }
                    else
                    {
                        ObjectWithCenter[item.Name] = doubletripletList;
                    }
                }
                // Pushes each member to the engine with the false flag before the parent bounds
                // are rebuilt.
                foreach (var item in list)
                {
                    ((GeometryComm)item).UpdateEngine(context, false);
                }
                // Resolves each leaf again and, for parentable objects, refreshes the bounds of
                // their geometry parent so it encloses the current member positions.
                foreach (GeometryGroup item in groups)
                {
                    if (doc != null)
                    {
                        var obj = doc.FindObject<ICommBase>(item.DataPath.Value, this.CurrentContext);
                        if (obj is IGeometryComm && ((IGeometryComm)obj).IsParentableNode)
                        {
                            var objs = (obj as IGeometryComm).GetGeometryParent(this.CurrentContext);
                            objs.UpdateBounds(this.CurrentContext);
                        }
                    }
                }
            }
           
            catch(Exception)
            {
                // Any exception in the steps above is absorbed here. Its only effect is to mark
                // the document's model as not loaded.
                CoolSimDoc.isLoadedModel = false;
            }
        }

        /// <summary>
        /// Recomputes centres for the groups of the first GeometryGroupContainer found in the
        /// document and records them in ObjectWithCenter. It leaves every group's Transform and
        /// Size untouched.
        /// </summary>
        public void demo(ICommContext context)
        {
            IGeometryDocument doc = (IGeometryDocument)context.CurrentRootDocument;
            var groups = doc.GetCommChildrenByType("GeometryGroupContainer",false);
            // Returns when the document has no container, or when the first match is not a
            // GeometryGroupContainer.
            if (groups.Count <= 0) { return; }
            ICommBase cgeom = groups[0];
            if (!(cgeom is GeometryGroupContainer)) { return; }
            foreach (GeometryGroup group in (GeometryGroupContainer)cgeom)
            {
                var items = group.GetAllItems();
                var list = new List<IGeometryComm>();
                foreach (GeometryGroup item in items)
                {
                    var obj = doc.FindObject<ICommBase>(item.DataPath.Value, this.CurrentContext);
                    if (obj is IGeometryComm)
                    {
                        list.Add((IGeometryComm)obj);
                    }
                }
                var doubletripletList = new TripletComm();
                // Unlike UpdateGeometryProperties, groups with fewer than two resolved members
                // leave ObjectWithCenter unchanged here.
                if (list.Count > 1)
                {
                    var centerAndSize = Welvoro.Comm.Utils.NumericUtilities.GetCenterAndSizeFromBoundingBox(GeometryComm.GetBoundingBox(list));
                    doubletripletList.X.Value = centerAndSize.First.X;
                    doubletripletList.Z.Value = centerAndSize.First.Z;
                    doubletripletList.Y.Value = centerAndSize.First.Y;
                    foreach (GeometryComm item in list)
                    {
                        if (ObjectWithCenter.ContainsKey(item.Name) == false)
                        {
                            ObjectWithCenter.Add(item.Name, doubletripletList);
                        }
                        else
                        {
                            ObjectWithCenter[item.Name] = doubletripletList;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Expands duct and diffuser members into their whole duct tree, for every nested subgroup.
        /// It runs before UpdateGeometryProperties so that the bounds include every expanded piece.
        /// </summary>
        public void updateGroup(ICommContext context)
        {
            var doc = context.CurrentRootDocument;
            // Without a root document in the context, the first leaf that has a RootDocument
            // supplies it.
            if (doc == null)
            {
                foreach (IGeometryGroup item in GetAllItems())
                {
                    doc = (item as GeometryGroup).RootDocument;
                    if (doc != null)
                        break;
                }
            }
            IGeometryDocument geometryDocument = (IGeometryDocument)doc;
            if (doc != null)
            {
                var geom = doc.GetCommChildrenByType("GeometryGroupContainer",false);
            }
            // The mapping pairs each nested group with the group that holds it; the root itself
            // has no entry. An empty group therefore does nothing here.
            foreach (KeyValuePair<GeometryGroup, GeometryGroup> item in CreateParentMapping(this))
            {
                recursiveGroupUpdate(item.Key, item.Value, geometryDocument, context);
            }
        }

        /// <summary>
        /// Builds a child-to-parent dictionary for every group below root, at any depth.
        /// </summary>
        private Dictionary<GeometryGroup, GeometryGroup> CreateParentMapping(GeometryGroup root)
        {
            var mapping = new Dictionary<GeometryGroup, GeometryGroup>();
            AddChildParentMapping(root, mapping);
            return mapping;
        }
        private void AddChildParentMapping(GeometryGroup parent, Dictionary<GeometryGroup, GeometryGroup> mapping)
        {
            foreach (GeometryGroup child in parent.GroupItems)
            {
                // Keyed by the child instance, so the same child object reached under two parents
                // keeps only the last parent it was seen under.
                mapping[child] = parent; 
                if (child.GroupItems.Count > 0)
                {
                    AddChildParentMapping(child, mapping);
                }
            }
        }

        /// <summary>
        /// Replaces duct and diffuser members with entries for every duct and diffuser under the
        /// root of their duct tree. Leaves under Childgroup are handled against Childgroup itself.
        /// When Childgroup is itself a leaf, it is handled against ParentGroup.
        /// </summary>
        public void recursiveGroupUpdate(GeometryGroup Childgroup, GeometryGroup ParentGroup, Welvoro.Comm.Graphics.Interfaces.IGeometryDocument doc, ICommContext context)
        {
            // This is a new list, so removing entries from GroupItems below does not disturb the
            // loop.
            var items = Childgroup.GetAllItems();
            foreach (GeometryGroup item in items)
            {
                var obj = doc.FindObject<ICommBase>(item.DataPath.Value, this.CurrentContext);
                // A duct leaf is removed. If the duct has a geometry parent, the tree from its
                // root duct is added back in its place; a duct with no parent is simply dropped.
                if (obj is IGeometryComm && obj.ObjectType == "NewDuct")
                {
                    NewDuct duct = (obj as NewDuct);
                    NewDuct rootduct = duct.GetRootDuct(duct, context);
                    Childgroup.GroupItems.Remove(item);
                    if (duct.GetGeometryParent(context) != null)
                    {
                        ductChilds(rootduct, Childgroup, context);
                    }
                }
                else if (obj is IGeometryComm && obj.ObjectType == "Diffuser")
                {
                    // A diffuser leaf is removed, and the root duct tree is added only when the
                    // diffuser's parent is a NewDuct.
                    GeometryComm geometry = (Diffuser)obj;
                    NewDuct parentDuct = geometry.GetGeometryParent(this.CurrentContext) as NewDuct;
                    Childgroup.GroupItems.Remove(item);
                    if (parentDuct != null)
                    {
                        NewDuct rootduct = parentDuct.GetRootDuct(parentDuct, context);
                        ductChilds(rootduct, Childgroup, context);
                    }

                }
            }

            // A leaf passed in as Childgroup removes itself from its parent, and the expansion
            // goes into the parent instead.
            if (items.Count == 0)
            {
                var item = doc.FindObject<ICommBase>(Childgroup.DataPath.Value, this.CurrentContext);

                if (item is IGeometryComm && item.ObjectType == "NewDuct")
                {
                    NewDuct duct = (NewDuct)item;
                    var rootduct = duct.GetRootDuct(duct, context);
                    ParentGroup.GroupItems.Remove(Childgroup);
                    if (duct.GetGeometryParent(context) != null)
                    {
                        ductChilds(rootduct, ParentGroup, context);
                    }

                }
                else if (item is IGeometryComm && item.ObjectType == "Diffuser")
                {
                    GeometryComm geometry = (Diffuser)item;
                    // The parent is cast to NewDuct directly here, before the null check on the
                    // parent.
                    var parentDuct = (NewDuct)geometry.GetGeometryParent(this.CurrentContext);
                    ParentGroup.GroupItems.Remove(Childgroup);
                    if (geometry.GetGeometryParent(context) != null)
                    {
                        NewDuct rootduct = parentDuct.GetRootDuct(parentDuct, context);
                        ductChilds(rootduct, ParentGroup, context);
                    }

                }
            }
        }

        /// <summary>
        /// Adds the duct, each subduct at any depth, and each duct's diffusers to parentGroup. A
        /// subduct is passed to addItem both in this loop and at the start of its own recursive
        /// call; addItem's path check drops the repeat.
        /// </summary>
        public void ductChilds(NewDuct duct, GeometryGroup parentGroup, ICommContext context)
        {
            addItem(duct, parentGroup, context);
            foreach (NewDuct item in duct.Subducts)
            {
                addItem(item, parentGroup, context);
                ductChilds(item, parentGroup, context);
            }
            foreach (Diffuser item in duct.Diffusers)
            {
                addItem(item, parentGroup, context);
            }
        }

        /// <summary>
        /// Turns an object into leaf entries named by GUID and turns off its auto-snap, since a
        /// grouped object should not snap by itself. A RackRow or TileRow adds one leaf per rack or
        /// tile rather than one for the row.
        /// </summary>
        private void addItem(ICommBase baseComm, GeometryGroup parentGroup, ICommContext context)
        {
            if (baseComm is RackRow)
            {
                foreach (Rack item in ((RackRow)baseComm).Racks)
                {
                    // Null racks are skipped. Tiles have no such check, and neither rows nor tiles
                    // are checked for an existing entry.
                    if (item != null)
                    {
                        item.IsAutoSnap = false;
                        item.UsePreferencesForSnap = false;
                        GeometryGroup group = new GeometryGroup();
                        group.Name = item.GUID;
                        group.DataPath.Value = item.GUID;
                        group.Description = item.ToString();
                        parentGroup.GroupItems.Add(group);
                    }
                }
            }
            else if (baseComm is TileRow)
            {
                foreach (Tile item in ((TileRow)baseComm).Tiles)
                {
                    item.IsAutoSnap = false;
                    item.UsePreferencesForSnap = false;
                    GeometryGroup group = new GeometryGroup();
                    group.Name = item.GUID;
                    group.DataPath.Value = item.GUID;
                    group.Description = item.ToString();
                    parentGroup.GroupItems.Add(group);
                }
            }
            else if (baseComm is IGeometryComm)
            {
                var baseItem = baseComm as IGeometryComm;
                baseItem.IsAutoSnap = false;
                baseItem.UsePreferencesForSnap = false;
                GeometryGroup group = new GeometryGroup();
                group.Name = baseItem.GUID;
                group.DataPath.Value = baseItem.GUID;
                group.Description = baseComm.ToString();
                // Only the direct children of parentGroup are compared, so a path already held
                // deeper in the tree can still be added here.
                bool isExist = false;
                foreach (GeometryGroup item in parentGroup.GroupItems)
                {
                    if (item.DataPath.Value == baseItem.GUID)
                        isExist = true;
                }
                if (!isExist)
                    parentGroup.GroupItems.Add(group);
            }
        }

        /// <summary>
        /// Flattens the tree into its leaves in depth-first order. For example, children [A, G(B,
        /// C)] give [A, B, C]. The subgroup G itself is left out.
        /// </summary>
        public List<IGeometryGroup> GetAllItems()
        {
            List<IGeometryGroup> groups = new List<IGeometryGroup>();
            foreach (GeometryGroup item in GroupItems)
            {
                if (item != null)
                {
                    if (item.GroupItems.Count > 0)
                    {
                        foreach (GeometryGroup child in item.GetAllItems())
                        {
                            groups.Add(child);
                        }

                    }
                    else
                    {
                        groups.Add(item);
                    }
                }
            }
            // Side effect: publishes the result in the shared static list.
            velocitygroupGeoms = groups;
            return groups;
        }
        /// <summary>
        /// Like GetAllItems, but subgroups are also listed, each placed before its own descendants.
        /// For example, [A, G(B, H(C))] gives A, G, B, H, C.
        /// </summary>
        public List<GeometryGroup> GetAllGroups()
        {
            List<GeometryGroup> items = new List<GeometryGroup>();
            foreach (GeometryGroup item in GroupItems)
            {
                if (item != null)
                {
                    if (item.GroupItems.Count > 0)
                    {
                        items.Add(item);
                        foreach (GeometryGroup child in item.GetAllGroups())
                        {
                            items.Add(child);
                        }
                    }
                    else
                    {
                        items.Add(item);
                    }
                }
            }
            return items;
        }
        /// <summary>
        /// Copies the group structure but not the target objects. The new root takes its own GUID
        /// as name and path, and each copied leaf keeps its source's name and path.
        /// </summary>
        public GeometryGroup Duplicate()
        {
            GeometryGroup item = new GeometryGroup();
            item.Name = item.GUID;
            item.DataPath.Value = item.GUID;
            if (GroupItems.Count > 0)
            {
                var items = new List<GeometryGroup>();
                // Copied subgroups are appended first, and the leaves are collected and appended
                // after them. A mixed child order such as [A, G] therefore comes out as [G', A'].
                foreach (GeometryGroup i in GroupItems)
                {
                    if (i.GroupItems.Count > 0)
                    {
                        GeometryGroup childCopy = i.Duplicate();
                        item.GroupItems.Add(childCopy);
                    }
                    else
                    {
                        items.Add(i);
                    }
                }
                foreach (var i in items)
                {
                    GeometryGroup copy = new GeometryGroup();
                    copy.Name = i.Name;
                    copy.DataPath.Value = i.DataPath.Value;
                    item.GroupItems.Add(copy);
                }
                return item;
            }
            else
            {
                GeometryGroup copy = new GeometryGroup();
                copy.Name = Name;
                copy.DataPath.Value = DataPath.Value;
                item.GroupItems.Add(copy);
                return copy;
            }
        }
        /// <summary>
        /// Depth-first search that returns the first leaf whose path equals name, or this group
        /// when it is itself a matching leaf. It returns null when nothing matches.
        /// </summary>
        public GeometryGroup GetItem(string name)
        {
            GeometryGroup groupItem = null;
            if (GroupItems.Count > 0)
            {
                foreach (var item in GroupItems)
                {
                    if (item is GeometryGroup)
                    {
                        var grp = ((GeometryGroup)item);
                        if (grp.GroupItems.Count > 0)
                        {
                            groupItem = grp.GetItem(name);
                            if (groupItem != null)
                                return groupItem;
                        }
                        else
                        {
                            if (grp.DataPath.Value == name)
                                return grp;
                        }
                    }
                }
                return groupItem;
            }
            else
            {
                if (DataPath.Value == name)
                    return this;
            }
            return groupItem;
        }

        /// <summary>
        /// Public entry point that forwards to the protected updateEngine override.
        /// </summary>
        public void UpadteEngine(IGraphicsEngine engine, ICommContext context)
        {
            updateEngine(engine, context);
        }
        /// <summary>
        /// Moves every resolved member by how far the group moved since the last PostChanges. For
        /// example, OldTranslation (1,0,0) and Translation (3,0,2) give the offset (2,0,2), which
        /// is added to each member.
        /// </summary>
        public override void RefreshChildLocations(ICommContext context)
        {
            var offsets = new Welvoro.Comm.AtomLists.TripletComm();
            offsets.X.Value = Transform.Translation.X.Value - OldTranslation.X.Value;
            offsets.Y.Value = Transform.Translation.Y.Value - OldTranslation.Y.Value;
            offsets.Z.Value = Transform.Translation.Z.Value - OldTranslation.Z.Value;
            foreach (IGeometryGroup group in GetAllItems())
            {
                // The member is looked up in the current document, not the root document, and its
                // value is used without a null check.
                var item = context.CurrentDocument.FindObject<IGeometryComm>(group.DataPath.Value, context);
                item.Transform.Translation.X.Value += offsets.X.Value;
                item.Transform.Translation.Y.Value += offsets.Y.Value;
                item.Transform.Translation.Z.Value += offsets.Z.Value;
            }
        }
        /// <summary>
        /// Group membership is expanded first, so that the centre and size are computed over the
        /// expanded member set.
        /// </summary>
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            updateGroup(context);
            UpdateGeometryProperties(context);
        }
        /// <summary>
        /// Recentres the group, shifts it back inside the room if needed, then recentres again on
        /// the shifted members. isRotate is cleared at the end.
        /// </summary>
        protected override void repair(System.Collections.Generic.Dictionary<string, object> data, ICommContext context)
        {
            if (GetAllItems().Count >= 0)
            {
                UpdateGeometryProperties(context);
                clipGroup(context);
                UpdateGeometryProperties(context);
                isRotate = false;
            }
        }

        /// <summary>
        /// Finds the room the group belongs to and, if the group's bounds extend past the room in X
        /// or Z, shifts the group and all its members back inside it. Y is never compared, so
        /// shiftY stays 0.
        /// </summary>
        private void clipGroup(ICommContext context)
        {
            var currDoc = context.CurrentDocument;
            Room room = null;
            // The room is taken from a CoolSimDoc first, then from the group's GeometryParent id.
            // The context's "Room" object is the last fallback; with no room the method does
            // nothing.
            if (currDoc is CoolSimDoc) { room = (currDoc as CoolSimDoc).GetRoom(); }
            else if (!String.IsNullOrEmpty(this.GeometryParent))
            {
                var parent = SearchManager.Instance.GetGuidById<IGeometryComm>(this.GeometryParent,
                    context);
                if (parent != null && parent is Room)
                {
                    room = (Room)parent;
                }
            }
            if (room == null && context.GetObject("Room") != null)
            {
                room = (Room)context.GetObject("Room");
            }
            if (room == null) { return; }
            var roombounds = room.GetAllBounds(context);
            var groupBounds = GetBounds(context);
            double shiftX = 0, shiftY = 0, shiftZ = 0;
            // For each axis the low side is checked before the high side, so the high side wins
            // when both overflow. For example, group X -1..3 inside room 0..10 gives shiftX = 1 (0
            // - -1).
            if (groupBounds.First.X < roombounds.First.X)
            {
                shiftX = roombounds.First.X - groupBounds.First.X;
            }
            if (groupBounds.Second.X > roombounds.Second.X)
            {
                shiftX = roombounds.Second.X - groupBounds.Second.X;
            }
            if (groupBounds.First.Z < roombounds.First.Z)
            {
                shiftZ = roombounds.First.Z - groupBounds.First.Z;
            }
            if (groupBounds.Second.Z > roombounds.Second.Z)
            {
                shiftZ = roombounds.Second.Z - groupBounds.Second.Z;
            }
            if (shiftX != 0 || shiftY != 0 || shiftZ != 0)
            {
                var items = GetAllItems();
                var list = new List<IGeometryComm>();
                foreach (GeometryGroup item in items)
                {
                    var obj = currDoc.FindObject<ICommBase>(item.DataPath.Value, this.CurrentContext);
                    if (obj is IGeometryComm)
                    {
                        IGeometryComm comm = (IGeometryComm)obj;
                        list.Add(comm);
                    }
                }
                // Records each member's offset from the group translation before the group moves,
                // so the members can be placed again at the same offsets afterwards.
                var translations = new Dictionary<IGeometryComm, TransformComm>();
                foreach (var member in list)
                {
                    TransformComm subtransform = new TransformComm();
                    subtransform.Translation.X.Value = member.Transform.Translation.X.Value - Transform.Translation.X.Value;
                    subtransform.Translation.Y.Value = member.Transform.Translation.Y.Value - Transform.Translation.Y.Value;
                    subtransform.Translation.Z.Value = member.Transform.Translation.Z.Value - Transform.Translation.Z.Value;

                    translations.Add(member,subtransform);
                }
                Transform.Translation.X.Value = Transform.Translation.X.Value + shiftX;
                Transform.Translation.Y.Value = Transform.Translation.Y.Value + shiftY;
                Transform.Translation.Z.Value = Transform.Translation.Z.Value + shiftZ;
                foreach (var member in list)
                { 
                    // Repair runs before the translation is written back, so the offset position
                    // set below overrides any position Repair leaves behind. Each member ends up
                    // moved by exactly the shift.
                    member.Repair(this.CurrentContext);
                    var subtransform = translations[member];
                    member.Transform.Translation.X.Value = Transform.Translation.X.Value + subtransform.Translation.X.Value;
                    member.Transform.Translation.Y.Value = Transform.Translation.Y.Value + subtransform.Translation.Y.Value;
                    member.Transform.Translation.Z.Value = Transform.Translation.Z.Value + subtransform.Translation.Z.Value;
                    // Irregular polygon blocks also get SetTranslation with the new coordinates,
                    // beyond the plain Translation field update.
                    if (member is IrregularPolygonBlock)
                    {
                        member.SetTranslation(member.Transform.Translation.X.Value, member.Transform.Translation.Y.Value, member.Transform.Translation.Z.Value);
                    }
                    member.RefreshObject(this.CurrentContext);
                }
                isCloned = false;
            }
            else
            {
                var items = GetAllItems();
                var list = new List<IGeometryComm>();
                foreach (GeometryGroup item in items)
                {
                    var obj = currDoc.FindObject<ICommBase>(item.DataPath.Value, this.CurrentContext);
                    if (obj is IGeometryComm)
                    {
                        IGeometryComm comm = (IGeometryComm)obj;
                        list.Add(comm);
                    }
                }
                if (!isCloned)
                {
                    foreach (var member in list)
                    {
                        member.RefreshObject(this.CurrentContext);
                    }
                }
                else
                {
                    foreach (var member in list)
                    {
                        member.RefreshObject(this.CurrentContext);
                    }
                    isCloned = false;
                }
            }
        }
        /// <summary>
        /// Adds the GUID and the maker and model names to the fields the base class lists.
        /// </summary>
        protected override System.Collections.Generic.List<string> getListableFields()
        {
            var fields = base.getListableFields();
            fields.Add("GUID");
            fields.Add("MakerName");
            fields.Add("ModelName");
            return fields;
        }
        /// <summary>
        /// Maker and model names are also offered as filter columns, on top of the base list.
        /// </summary>
        protected override System.Collections.Generic.List<string> getWhereByColumnFields()
        {
            var fields = base.getWhereByColumnFields();
            fields.Add("MakerName");
            fields.Add("ModelName");
            return fields;
        }
        /// <summary>
        /// Only the maker and model names are compared between groups; the base list is replaced
        /// rather than extended.
        /// </summary>
        protected override System.Collections.Generic.List<string> getComparableProperties()
        {
            return new List<string>()
          {
            "MakerName",
            "ModelName"
          };
        }
        /// <summary>
        /// Saves an export copy built by GetGroupForExport, not this instance, so the file holds
        /// duplicated objects and leaves that point at them.
        /// </summary>
        public override void SaveComm(string filename)
        {
            var group = GetGroupForExport(this, this.CurrentContext);
            CommFactory.SaveCommToDisk(filename, group, this.CurrentContext);
        }
        /// <summary>
        /// Builds a standalone copy: a duplicated group tree plus duplicates of the target objects,
        /// added as children of the copy. Each duplicated leaf is repointed to its new object, and
        /// that object is tagged with a GroupRelation holding the leaf's path. doneItems holds the
        /// GUIDs of rows and root ducts already copied, so each is copied once even when several of
        /// its pieces are members.
        /// </summary>
        public GeometryGroup GetGroupForExport(GeometryGroup group, ICommContext context)
        {
            GeometryGroup groupItem = group.Duplicate();
            var doc = (IGeometryDocument)context.CurrentDocument;
            var gitems = group.GetAllItems();
            var doneItems = new List<string>();
            foreach (GeometryGroup item in gitems)
            {
                var obj = doc.FindObject<ICommBase>(item.DataPath.Value, context);
                if (obj != null)
                {
                    IGeometryComm duplicate = obj.Duplicate(context) as IGeometryComm;
                    // A rack leaf copies its whole RackRow and repairs the copy. It then pairs
                    // original and copied racks by index to repoint every rack leaf of that row.
                    if (duplicate is Rack)
                    {
                        RackRow parent = ((IGeometryComm)obj).GetGeometryParent(context) as RackRow;
                        if (!doneItems.Contains(parent.GUID))
                        {
                            RackRow duplicateParent = parent.Duplicate(context) as RackRow;
                            duplicateParent.Repair(context);
                            groupItem.Add(duplicateParent);
                            doneItems.Add(parent.GUID);
                            int i = 0;
                            foreach (Rack rack in parent.Racks)
                            {
                                IGeometryComm dcomm = duplicateParent.Racks[i] as IGeometryComm;
                                if (dcomm != null) addItemToGroup(groupItem, rack, dcomm);
                                i++;
                            }
                        }
                    }
                    else if (duplicate is Tile)
                    {
                        TileRow parent = ((IGeometryComm)obj).GetGeometryParent(context) as TileRow;
                        if (!doneItems.Contains(parent.GUID))
                        {
                            TileRow duplicateParent = parent.Duplicate(context) as TileRow;
                            groupItem.Add(duplicateParent);
                            doneItems.Add(parent.GUID);
                            int i = 0;
                            foreach (Tile tile in parent.Tiles)
                            {
                                IGeometryComm dcomm = duplicateParent.Tiles[i] as IGeometryComm;
                                if (dcomm != null) addItemToGroup(groupItem, tile, dcomm);
                                i++;
                            }
                        }
                    }
                    else if (duplicate is NewDuct || duplicate is Diffuser)
                    {
                        if (!(duplicate is Diffuser))
                        {
                            NewDuct ductparent = ((NewDuct)obj).GetRootDuct((NewDuct)obj, context);
                            if (!doneItems.Contains(ductparent.GUID))
                            {

                                NewDuct duplicateParent = ductparent.Duplicate(ductparent.Name) as NewDuct;
                                var ductchilds = ductparent.GetAllGeometryChildren(context);
                                var duplicateducts = duplicateParent.GetAllGeometryChildren(context);
                                // The root duct's own leaf is repointed before its children's
                                // leaves.
                                addItemToGroup(groupItem, ductparent, duplicateParent);
                                groupItem.Add(duplicateParent);
                                for (int i = 0; i < ductchilds.Count; i++)
                                {
                                    var ductChild = ductchilds[i];
                                    var dcomm = duplicateducts[i];
                                    if (dcomm != null) addItemToGroup(groupItem, ductChild, dcomm);
                                }
                                doneItems.Add(ductparent.GUID);
                            }
                        }
                    }
                    else
                    {
                        // Every other object is copied by itself. Its leaf is found by the
                        // original GUID, then set to the copy's GUID, which is also written into
                        // the copy's GroupRelation tag.
                        if (!(duplicate is Diffuser))
                        {
                            groupItem.Add(duplicate);
                            var groupitem = groupItem.GetItem(((IGuidComm)(IGeometryComm)obj).GUID);
                            groupitem.DataPath.Value = duplicate.GUID;
                            groupitem.Name = duplicate.GUID;
                            duplicate.Add("GroupRelation", new StringComm(groupitem.DataPath.Value));
                        }
                    }
                }
            }
            return groupItem;
        }
        /// <summary>
        /// Repoints the leaf for comm to duplicateComm and tags the copy with the leaf's new name,
        /// which equals its path. Objects without a leaf in the group are skipped.
        /// </summary>
        private void addItemToGroup(GeometryGroup duplicateGroup, IGeometryComm comm, IGeometryComm duplicateComm)
        {
            var groupitem = duplicateGroup.GetItem(comm.GUID);
            if (groupitem == null) return;
            groupitem.DataPath.Value = duplicateComm.GUID;
            groupitem.Name = duplicateComm.GUID;
            duplicateComm.Add("GroupRelation", new StringComm(groupitem.Name));
        }
        /// <summary>
        /// Moves the objects embedded in an exported group into the document. Each embedded object
        /// is copied and added as a geometry object, and leaves are repointed through the copies'
        /// GroupRelation tags. Only after all copies exist are the embedded originals removed from
        /// the group.
        /// </summary>
        public void StabilizeGroup(GeometryGroup groupComm, ICommContext context)
        {
            List<IGeometryComm> deleteItems = groupComm.GetCommChildren<IGeometryComm>(false);
            foreach (IGeometryComm item in deleteItems)
            {
                if (item is RackRow)
                {
                    // For rows, the copy is added to the document first, and then each rack or
                    // tile in it has its leaf repointed.
                    var copy = item.Duplicate(item.Name) as IGeometryComm;
                    ((CoolSimDoc)context.CurrentDocument).AddGeometryObject(copy, true, false, true, context);
                    foreach (Rack rack in (copy as RackRow).Racks)
                    {
                        validateGroupItem(rack, groupComm);
                    }
                }
                else if (item is TileRow)
                {
                    var copy = item.Duplicate(item.Name) as IGeometryComm;
                    ((CoolSimDoc)context.CurrentDocument).AddGeometryObject(copy, true, false, true, context);
                    foreach (Tile tile in (copy as TileRow).Tiles)
                    {
                        validateGroupItem(tile, groupComm);
                    }
                }
                else if (item is NewDuct)
                {
                    // A duct copy has its leaf and every geometry child's leaf repointed before
                    // its bounds are updated and it is added to the document. It is added with the
                    // last flag false, unlike the other kinds.
                    var ductCopy = item.Duplicate(item.Name) as IGeometryComm;
                    NewDuct duct = ductCopy as NewDuct;
                    validateGroupItem(duct, groupComm);
                    foreach(var child in duct.GetAllGeometryChildren(context))
                    {
                        validateGroupItem(child, groupComm);
                    }
                    duct.updateBounds(context);
                    duct.RefreshObject(context);
                    ((CoolSimDoc)context.CurrentDocument).AddGeometryObject(ductCopy, true, false, false, context);

                }
                else
                {
                    var copy = item.Duplicate(item.Name) as IGeometryComm;
                    ((CoolSimDoc)context.CurrentDocument).AddGeometryObject(copy, true, false, true, context);
                    validateGroupItem(copy, groupComm);
                }
            }
            // Whole duct hierarchies are removed before the embedded object is dropped both as a
            // child and as child geometry.
            for (int i = 0; i < deleteItems.Count; i++)
            {
                if (deleteItems[i] is NewDuct)
                {
                    (deleteItems[i] as NewDuct).RemoveWholeDuctHierarchy();
                }
                groupComm.Remove(deleteItems[i]);
                groupComm.RemoveChildGeometry(deleteItems[i].GUID);
            }
        }
        /// <summary>
        /// Takes the first GroupRelation on comm, finds the leaf with that path, repoints the leaf
        /// to comm's GUID and removes the tag. When no leaf matches, the tag is kept.
        /// </summary>
        private void validateGroupItem(IGeometryComm comm, GeometryGroup groupComm)
        {
            var relations = comm.GetCommChildrenByName<StringComm>("GroupRelation", false);
            var gitem = groupComm.GetItem(relations[0].Value);
            if(gitem!=null)
            {
                gitem.Name = comm.GUID;
                gitem.DataPath.Value = comm.GUID;
                comm.Remove(relations[0]);
            }
        }
        /// <summary>
        /// After an undo, each member moves by Translation minus OldTranslation and is refreshed.
        /// For example, OldTranslation (1,0,0) and Translation (3,0,0) give offsets (-2,0,0), so
        /// each member's X grows by 2.
        /// </summary>
        public override void PostUndo(RLSnapShot next, ICommContext context)
        {
            var offsets = new Welvoro.Comm.AtomLists.TripletComm();
            offsets.X.Value = OldTranslation.X.Value - Transform.Translation.X.Value;
            offsets.Y.Value = OldTranslation.Y.Value - Transform.Translation.Y.Value;
            offsets.Z.Value = OldTranslation.Z.Value - Transform.Translation.Z.Value;
            foreach (IGeometryGroup group in GetAllItems())
            {
                var item = context.CurrentDocument.FindObject<IGeometryComm>(group.DataPath.Value, context);
                item.Transform.Translation.X.Value -= offsets.X.Value;
                item.Transform.Translation.Y.Value -= offsets.Y.Value;
                item.Transform.Translation.Z.Value -= offsets.Z.Value;
                item.RefreshObject(context);
            }
        }
        /// <summary>
        /// Records the current translation as the baseline for later RefreshChildLocations and
        /// PostUndo offsets.
        /// </summary>
        public override void PostChanges(ICommContext context)
        {
            OldTranslation.X.Value = Transform.Translation.X.Value;
            OldTranslation.Y.Value = Transform.Translation.Y.Value;
            OldTranslation.Z.Value = Transform.Translation.Z.Value;
        }

        /// <summary>
        /// "Group" is the base name this override supplies.
        /// </summary>
        protected override string getBaseName()
        {
            return "Group";
        }
    }
}
