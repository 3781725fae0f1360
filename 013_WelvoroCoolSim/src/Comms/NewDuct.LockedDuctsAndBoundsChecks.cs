/*
 * Decides which geometry moves, and which locked ducts move with it, when this duct is
 * repositioned or resized, and measures whether the result still fits its surroundings. Objects
 * are first split into unlocked objects and locked ducts. Both lists are then narrowed by the
 * current RepairMode, the moving face or translation axis, and by whether a locked duct sits
 * between an object and this duct in the parent chain. In ModifySize the locked-duct filter reads
 * the movable list, so the movable list has to be built first. The bound checks return a flag and
 * a TripletComm of signed per-axis distances: one for the root duct against the room, and two for
 * this duct against its parent duct on the axes across its own.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Containers;
using c = Welvoro.Comm;
using System.Windows.Forms;
using System.Xml.Linq;
using Welvoro.RSFLib;

namespace Welvoro.CoolSim.Comms
{
    public partial class NewDuct : c.Graphics.Geometry.GeometryBrickComm
    {
        /// <summary>
        /// Builds the list of objects that move along with this duct. In Translate it filters the
        /// given list by the lock chain. In ModifySize it starts from this duct's own Subducts and
        /// Diffusers and then adds their descendants. Any other RepairMode returns the empty list
        /// created below.
        /// </summary>
        private List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm> getValidTranslableObjects(List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm> allTranslableObjects, Welvoro.Comm.Context.ICommContext context)
        {
            List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm> validTranslableObjects = new List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm>();
            if(RepairMode == DuctRepairMode.Translate)
            {
                // An object is kept when no locked duct lies between it and this duct, so locking
                // a duct holds back its whole subtree.
                foreach (Welvoro.Comm.Graphics.Interfaces.IGeometryComm geom in allTranslableObjects)
                    if (isAnyDuctLockedInParentHierarchy(geom, context) == false)
                        validTranslableObjects.Add(geom);
            }
            else if(RepairMode == DuctRepairMode.ModifySize)
            {
                // Subducts and diffusers are matched against this face to decide whether they ride
                // with the resize.
                DuctFace translatingFace = getTranslatingFace();
                List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm> initialTargetObjects = new List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm>();
                // The foreach casts every subduct to NewDuct, so a subduct of another type would
                // throw InvalidCastException here.
                foreach (NewDuct geom in this.Subducts)
                {
                    // Locked subducts are skipped here, so their children are not reached through
                    // this loop.
                    if (geom.LockState == false)
                    {
                        // This reads the parent of this duct, not of the subduct, so a single rule
                        // applies to every subduct: one rule when this duct hangs under another
                        // duct, another when it does not.
                        Welvoro.Comm.Graphics.Interfaces.IGeometryComm parent = GetGeometryParent(context);
                        if (parent is NewDuct)
                        {
                            // Under a parent duct, a subduct on the same Axis as this duct is
                            // taken whatever face it connects by. A subduct on any other axis is
                            // taken only if it connects on the moving face.
                            if(Axis == geom.Axis)
                                initialTargetObjects.Add(geom);
                            else if (geom.ConnectedFace == translatingFace && geom.LockState == false)
                                initialTargetObjects.Add(geom);
                        }
                        else
                        {
                            // With no parent duct above this one, only subducts attached to the
                            // moving face are taken, whatever their axis.
                            if (geom.ConnectedFace == translatingFace && geom.LockState == false)
                                initialTargetObjects.Add(geom);
                        }
                    }
                }
                // Diffusers have no lock test. One is taken only when it connects on the moving
                // face, and the foreach cast expects every entry to be a Diffuser.
                foreach (Diffuser geom in this.Diffusers)
                    if (geom.ConnectedFace == translatingFace)
                        initialTargetObjects.Add(geom);

                // Each target is added first and then its descendants; a descendant is dropped
                // when it is itself locked or when a locked duct sits above it.
                foreach (Welvoro.Comm.Graphics.Interfaces.IGeometryComm geom in initialTargetObjects)
                {
                    validTranslableObjects.Add(geom);
                    // The children walk is scoped to one target, so each target's descendants are
                    // collected separately.
                    foreach(Welvoro.Comm.Graphics.Interfaces.IGeometryComm geomChild in geom.GetAllGeometryChildren(context))
                    {
                        if (geomChild is NewDuct)
                        {
                            // A locked child is dropped outright. An unlocked one still needs a
                            // clear chain up to this duct.
                            if (((NewDuct)geomChild).LockState == false)
                            {
                                if (isAnyDuctLockedInParentHierarchy(geomChild, context) == false)
                                    validTranslableObjects.Add(geomChild);
                            }
                        }
                        else
                        {
                            // Objects that are not ducts cannot be locked themselves, so only
                            // their ancestors are tested.
                            if (isAnyDuctLockedInParentHierarchy(geomChild, context) == false)
                                validTranslableObjects.Add(geomChild);
                        }
                    }
                }
            }
            // Entries appear in order: each target, then its descendants.
            return validTranslableObjects;
        }
        /// <summary>
        /// Picks which locked ducts still move with this duct. Locked ducts normally stay in place,
        /// so this list goes beside the movable objects. In ModifySize a deeper locked duct
        /// qualifies through validTranslableObjects, so that list must come from
        /// getValidTranslableObjects first. Any other RepairMode returns an empty list.
        /// </summary>
        private List<NewDuct> getValidLockedDucts(List<NewDuct> allLockedDucts, List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm> validTranslableObjects, Welvoro.Comm.Context.ICommContext context)
        {
            List<NewDuct> validLockedDucts = new List<NewDuct>();
            if (RepairMode == DuctRepairMode.Translate)
            {
                // The sign of the axis is ignored below. Only the line of travel matters.
                Welvoro.Graphics.Base.Axis trackdir = getTranslationAxis();
            	// For Reposition, a locked duct is kept only when the face it connects by lies on
            	// the translation axis, in either direction, and no other locked duct sits above
            	// it.
            	foreach (NewDuct geom in allLockedDucts)
            	{
                    bool condition = false;
                    // A ConnectedFace that is none of the six cases matches no branch and leaves
                    // condition false, so such a duct is dropped.
                    switch (geom.ConnectedFace)
                    {
                        case DuctFace.XMinFace:
                        case DuctFace.XMaxFace:
                            // Example: a locked duct on XMaxFace with trackdir NEG_X passes this
                            // test, while the same duct with trackdir Y does not.
                            if (trackdir == Welvoro.Graphics.Base.Axis.X || trackdir == Welvoro.Graphics.Base.Axis.NEG_X)
                                condition = true;
                            break;
                        case DuctFace.YMinFace:
                        case DuctFace.YMaxFace:
                            if (trackdir == Welvoro.Graphics.Base.Axis.Y || trackdir == Welvoro.Graphics.Base.Axis.NEG_Y)
                                condition = true;
                            break;
                        case DuctFace.ZMinFace:
                        case DuctFace.ZMaxFace:
                            if (trackdir == Welvoro.Graphics.Base.Axis.Z || trackdir == Welvoro.Graphics.Base.Axis.NEG_Z)
                                condition = true;
                            break;
                    }
                    if (condition == true)
                    {
                        // Even a matching duct is dropped when another locked duct above it
                        // already holds it in place.
                        if(isAnyDuctLockedInParentHierarchy(geom, context) == false)
                            validLockedDucts.Add(geom);
                    }
                }
            }
            else if (RepairMode == DuctRepairMode.ModifySize)
            {
                // Example for the test below: with moving face XMaxFace, a locked duct on XMinFace
                // qualifies. With moving face XMinFace, no locked duct qualifies on any axis.
                DuctFace translatingFace = getTranslatingFace();
                foreach (NewDuct geom in allLockedDucts)
                {
                    // For ModifySize, a locked duct is considered only when the moving face is a
                    // max face and the duct connects on that same axis.
                    if ((((geom.ConnectedFace == DuctFace.XMaxFace || geom.ConnectedFace == DuctFace.XMinFace) && translatingFace == DuctFace.XMaxFace) ||
                        ((geom.ConnectedFace == DuctFace.YMaxFace || geom.ConnectedFace == DuctFace.YMinFace) && translatingFace == DuctFace.YMaxFace) ||
                         ((geom.ConnectedFace == DuctFace.ZMaxFace || geom.ConnectedFace == DuctFace.ZMinFace) && translatingFace == DuctFace.ZMaxFace)))
                    {
                        if(isAnyDuctLockedInParentHierarchy(geom, context) == false)
                        {
                            // The duct's own parent decides which rule applies: a direct child of
                            // this duct, or a deeper descendant.
                            Welvoro.Comm.Graphics.Interfaces.IGeometryComm _geomParent = geom.GetGeometryParent(context);
                            // A direct child of this duct is kept when it shares this duct's axis
                            // and either connects by the same face as this duct or this duct is
                            // the root. A child on a different axis is kept only if it connects by
                            // the moving face.
                            if(_geomParent == this)
                            {
                                if (this.Axis == geom.Axis)
                                {
                                    // Inside this branch the parent is this duct itself, so the
                                    // cast cannot fail.
                                    NewDuct lockedDuctParent = (_geomParent as NewDuct);
                                    // The root is found from this duct. The test below then keeps
                                    // a same-axis child when this duct is the top of the tree,
                                    // even if its face differs from this duct's ConnectedFace.
                                    NewDuct _rootDuct = lockedDuctParent.GetRootDuct(lockedDuctParent, context);
                                    if (lockedDuctParent.ConnectedFace == geom.ConnectedFace || _rootDuct == this)
                                        validLockedDucts.Add(geom);
                                }
                                else
                                {
                                    // Same rule as for unlocked subducts on another axis: only a
                                    // duct attached to the moving face is taken.
                                    if (geom.ConnectedFace == translatingFace)
                                        validLockedDucts.Add(geom);
                                }
                            }
                            else
                            {
                                // A deeper locked duct follows only when its parent is already in
                                // the list of objects being moved.
                                if (validTranslableObjects.Contains(_geomParent))
                                    validLockedDucts.Add(geom);
                            }
                        }
                    }
                }
            }
            // The list holds no duct that has a locked duct above it below this one.
            return validLockedDucts;
        }
        /// <summary>
        /// Returns every object that is not a NewDuct plus each unlocked NewDuct, in input order.
        /// Together with getAllLockedDucts, each duct in allObjects lands in exactly one of the two
        /// lists.
        /// </summary>
        private List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm> getAllTranslableObjects(List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm> allObjects, Welvoro.Comm.Context.ICommContext context)
        {
            List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm> allTranslableObjects = new List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm>();
            foreach (Welvoro.Comm.Graphics.Interfaces.IGeometryComm geom in allObjects)
            {
                if(geom is NewDuct)
                {
                    if (((NewDuct)geom).LockState == false)
                        allTranslableObjects.Add(geom);
                }
                else
                    allTranslableObjects.Add(geom);
            }
            return allTranslableObjects;
        }
        /// <summary>
        /// Returns only the locked NewDucts from allObjects. Objects of any other type are left
        /// out, since they carry no lock.
        /// </summary>
        private List<NewDuct> getAllLockedDucts(List<Welvoro.Comm.Graphics.Interfaces.IGeometryComm> allObjects, Welvoro.Comm.Context.ICommContext context)
        {
            List<NewDuct> allTranslableObjects = new List<NewDuct>();
            foreach (Welvoro.Comm.Graphics.Interfaces.IGeometryComm geom in allObjects)
            {
                if (geom is NewDuct)
                {
                    if (((NewDuct)geom).LockState == true)
                        allTranslableObjects.Add((NewDuct)geom);
                }
            }
            return allTranslableObjects;
        }

        /// <summary>
        /// Walks up the geometry parents of geom and returns true at the first locked NewDuct. The
        /// walk stops with false on reaching this duct or a parent that is not a NewDuct, so this
        /// duct's own lock state and anything above it are never checked. Recursion depth equals
        /// the length of the parent chain.
        /// </summary>
        private bool isAnyDuctLockedInParentHierarchy(Welvoro.Comm.Graphics.Interfaces.IGeometryComm geom, Welvoro.Comm.Context.ICommContext context)
        {
            // A null parent also fails the is test below, so the walk ends with false.
            Welvoro.Comm.Graphics.Interfaces.IGeometryComm _geomParent = geom.GetGeometryParent(context);
            if (_geomParent == this)
                return false;
            else if (_geomParent is NewDuct)
            {
                NewDuct lockedDuctParent = (_geomParent as NewDuct);
                if (lockedDuctParent.LockState == true)
                    return true;
                else
                    return isAnyDuctLockedInParentHierarchy(lockedDuctParent, context);
            }
            return false;
        }
        /// <summary>
        /// Grows obj by offset and moves its centre back by half the offset, so the max face stays
        /// where it was and only the min face moves. Example: size 2 centred at 5 spans 4..6;
        /// offset 1 gives size 3 centred at 4.5, spanning 3..6.
        /// </summary>
        private void setSizeWithOffset(Welvoro.Comm.Graphics.Interfaces.IGeometryComm obj, Welvoro.Comm.AtomLists.TripletComm offset, Welvoro.Comm.Context.ICommContext context)
        {
            //Set new size
            obj.Size.X.Value = obj.Size.X.Value + offset.X.Value;
            // A negative offset shrinks the object and moves the centre forward, again pinning the
            // max face. For example, size 3 at 4.5 with offset -1 gives size 2 at 5.
            obj.Size.Y.Value = obj.Size.Y.Value + offset.Y.Value;
            obj.Size.Z.Value = obj.Size.Z.Value + offset.Z.Value;
            //Set new translation
            obj.Transform.Translation.X.Value = obj.Transform.Translation.X.Value - offset.X.Value * 0.5;
            obj.Transform.Translation.Y.Value = obj.Transform.Translation.Y.Value - offset.Y.Value * 0.5;
            obj.Transform.Translation.Z.Value = obj.Transform.Translation.Z.Value - offset.Z.Value * 0.5;

            // The cast result may be null if obj is not a GeometryComm; refreshObject gets it as
            // it is.
            Welvoro.Comm.Graphics.Geometry.GeometryComm _geomCmp = obj as Welvoro.Comm.Graphics.Geometry.GeometryComm;
            refreshObject(_geomCmp, context);
        }
        /// <summary>
        /// Checks the root duct of this tree against the bounds of the room that owns it. It sets
        /// outsideDiff per axis to the signed shift that would move the root back inside. Without a
        /// room it returns false with all components at zero.
        /// </summary>
        private bool isBoundOutsideRoom(out Welvoro.Comm.AtomLists.TripletComm outsideDiff ,Welvoro.Comm.Context.ICommContext context)
        {
            outsideDiff = new Welvoro.Comm.AtomLists.TripletComm();
            bool isOutside = false;
            // The room comes first from the nearest CoolSimDoc ancestor. The geometry parent id is
            // used only when no such document is found.
            Welvoro.Comm.Base.IContainerComm containerCoolSim = this.GetNextCommParentByType("CoolSimDoc");
            Room _room = null;
            if (containerCoolSim is CoolSimDoc)
            {
                _room = ((CoolSimDoc)containerCoolSim).GetRoom();
            }
            else if (String.IsNullOrEmpty(this.GeometryParent) == false)
            {
                // The id lookup is used only if it yields a Room. Any other object leaves _room
                // null, and the method then reports not outside.
                Welvoro.Comm.Graphics.Interfaces.IGeometryComm geomCmp = Welvoro.Comm.Singletons.SearchManager.Instance.GetGuidById<Welvoro.Comm.Graphics.Interfaces.IGeometryComm>(this.GeometryParent, context);
                if (geomCmp != null && geomCmp is Room)
                    _room = (Room)geomCmp;
            }
            // The whole tree is judged by its root duct's bounds, so the result is the same
            // whichever duct in the tree calls this.
            NewDuct rootDuct = GetRootDuct(this, context);
            if (_room != null)
            {
                // Each comparison below uses First as the minimum corner and Second as the maximum
                // corner.
                Welvoro.Comm.Base.CBTuple<Welvoro.Comm.Utils.DoubleTriple> roomBounds = _room.GetRoomBounds(context); // minpt = first, maxpt = second
                // With a ceiling return the full bounds are used instead, and the second component
                // of the minimum point is forced to 0.0 before any comparison.
                if (_room.CeilingReturn == true)
                {
                    roomBounds = _room.GetAllBounds(context);
                    roomBounds.First.Second = 0.0;
                }
                // Each axis is tested at both ends; when both ends fail, the max-side value is the
                // one left in outsideDiff. Example: room min X 0, root min X -0.3 gives X = 0.3.
                if (rootDuct.Bounds.MinCorner.X.Value < roomBounds.First.X)
                {
                    outsideDiff.X.Value = roomBounds.First.X - rootDuct.Bounds.MinCorner.X.Value;
                    // Overshoots of 0.0001 or less are not counted and that component is reset to
                    // zero, so rounding noise does not flag the duct.
                    if (Math.Abs(outsideDiff.X.Value) - 0.0001 > 0.0)
                        isOutside = true;
                    else
                        outsideDiff.X.Value = 0.0;
                }
                if (rootDuct.Bounds.MaxCorner.X.Value > roomBounds.Second.X)
                {
                    // On the max side the value is negative. Example: room max X 10, root max X
                    // 10.2 gives X = -0.2.
                    outsideDiff.X.Value = roomBounds.Second.X - rootDuct.Bounds.MaxCorner.X.Value;
                    if (Math.Abs(outsideDiff.X.Value) - 0.0001 > 0.0)
                        isOutside = true;
                    else
                        outsideDiff.X.Value = 0.0;
                }
                if (rootDuct.Bounds.MinCorner.Y.Value < roomBounds.First.Y)
                {
                    // The Y and Z blocks repeat the X rule: positive for a min-side overshoot,
                    // negative for a max-side one, with the same 0.0001 cutoff.
                    outsideDiff.Y.Value = roomBounds.First.Y - rootDuct.Bounds.MinCorner.Y.Value;
                    if (Math.Abs(outsideDiff.Y.Value) - 0.0001 > 0.0)
                        isOutside = true;
                    else
                        outsideDiff.Y.Value = 0.0;
                }
                if (rootDuct.Bounds.MaxCorner.Y.Value > roomBounds.Second.Y)
                {
                    outsideDiff.Y.Value = roomBounds.Second.Y - rootDuct.Bounds.MaxCorner.Y.Value;
                    if (Math.Abs(outsideDiff.Y.Value) - 0.0001 > 0.0)
                        isOutside = true;
                    else
                        outsideDiff.Y.Value = 0.0;
                }
                if (rootDuct.Bounds.MinCorner.Z.Value < roomBounds.First.Z)
                {
                    outsideDiff.Z.Value = roomBounds.First.Z - rootDuct.Bounds.MinCorner.Z.Value;
                    if (Math.Abs(outsideDiff.Z.Value) - 0.0001 > 0.0)
                        isOutside = true;
                    else
                        outsideDiff.Z.Value = 0.0;
                }
                if (rootDuct.Bounds.MaxCorner.Z.Value > roomBounds.Second.Z)
                {
                    outsideDiff.Z.Value = roomBounds.Second.Z - rootDuct.Bounds.MaxCorner.Z.Value;
                    if (Math.Abs(outsideDiff.Z.Value) - 0.0001 > 0.0)
                        isOutside = true;
                    else
                        outsideDiff.Z.Value = 0.0;
                }
            }
            // isOutside stays true once any component has passed the cutoff, even if a later test
            // on the same axis resets that component to zero.
            return isOutside;
        }
        /// <summary>
        /// Checks whether this duct still overlaps its parent duct by at least m_continuityDistance
        /// on each axis other than its own. outsideDiff gets the signed shift that would restore
        /// that overlap. When the parent is not a NewDuct, the result is false with a zero triplet.
        /// </summary>
        private bool isDettachFromParent(out Welvoro.Comm.AtomLists.TripletComm outsideDiff, Welvoro.Comm.Context.ICommContext context)
        {
            outsideDiff = new Welvoro.Comm.AtomLists.TripletComm();
            bool isDettached = false;
            Welvoro.Comm.Graphics.Interfaces.IGeometryComm parentGeom = this.GetGeometryParent(context);
            if(parentGeom != null && parentGeom is NewDuct)
            {
                // Corners are derived from the centre translation and half the size, so they
                // assume the translation is the box centre.
                Welvoro.Comm.AtomLists.TripletComm parentMinPoint = new Welvoro.Comm.AtomLists.TripletComm();
                parentMinPoint.X.Value = parentGeom.Transform.Translation.X.Value - parentGeom.Size.X.Value * 0.5;
                parentMinPoint.Y.Value = parentGeom.Transform.Translation.Y.Value - parentGeom.Size.Y.Value * 0.5;
                parentMinPoint.Z.Value = parentGeom.Transform.Translation.Z.Value - parentGeom.Size.Z.Value * 0.5;

                Welvoro.Comm.AtomLists.TripletComm objMaxPoint = new Welvoro.Comm.AtomLists.TripletComm();
                objMaxPoint.X.Value = this.Transform.Translation.X.Value + this.Size.X.Value * 0.5;
                objMaxPoint.Y.Value = this.Transform.Translation.Y.Value + this.Size.Y.Value * 0.5;
                objMaxPoint.Z.Value = this.Transform.Translation.Z.Value + this.Size.Z.Value * 0.5;

                // X and NEG_X both count as the duct's own axis. Along its own axis the duct runs
                // away from the parent, so that axis is skipped, and only the cross axes are
                // tested.
                if (this.Axis != Welvoro.Graphics.Base.Axis.X && this.Axis != Welvoro.Graphics.Base.Axis.NEG_X)
                {
                    // Also true when the ends touch or overlap by less than the continuity
                    // distance. Example: parent min X 0, this max X 0.02, continuity 0.05 gives X
                    // = 0.03, the shift that restores the required overlap.
                    if (objMaxPoint.X.Value < parentMinPoint.X.Value || (objMaxPoint.X.Value - parentMinPoint.X.Value) < m_continuityDistance)
                    {
                        outsideDiff.X.Value = (parentMinPoint.X.Value - objMaxPoint.X.Value) + m_continuityDistance;
                        isDettached = true;
                    }
                }
                if (this.Axis != Welvoro.Graphics.Base.Axis.Y && this.Axis != Welvoro.Graphics.Base.Axis.NEG_Y)
                {
                    if (objMaxPoint.Y.Value < parentMinPoint.Y.Value || (objMaxPoint.Y.Value - parentMinPoint.Y.Value) < m_continuityDistance)
                    {
                        outsideDiff.Y.Value = (parentMinPoint.Y.Value - objMaxPoint.Y.Value) + m_continuityDistance;
                        isDettached = true;
                    }
                }
                if (this.Axis != Welvoro.Graphics.Base.Axis.Z && this.Axis != Welvoro.Graphics.Base.Axis.NEG_Z)
                {
                    if (objMaxPoint.Z.Value < parentMinPoint.Z.Value || (objMaxPoint.Z.Value - parentMinPoint.Z.Value) < m_continuityDistance)
                    {
                        outsideDiff.Z.Value = (parentMinPoint.Z.Value - objMaxPoint.Z.Value) + m_continuityDistance;
                        isDettached = true;
                    }
                }
                // The parent's max side is examined only when every min-side test passed, so
                // outsideDiff never mixes values from both sides.
                if (isDettached == false)
                {
                    // The mirror test: this duct's min end must sit at least the continuity
                    // distance inside the parent's max end.
                    Welvoro.Comm.AtomLists.TripletComm parentMaxPoint = new Welvoro.Comm.AtomLists.TripletComm();
                    parentMaxPoint.X.Value = parentGeom.Transform.Translation.X.Value + parentGeom.Size.X.Value * 0.5;
                    parentMaxPoint.Y.Value = parentGeom.Transform.Translation.Y.Value + parentGeom.Size.Y.Value * 0.5;
                    parentMaxPoint.Z.Value = parentGeom.Transform.Translation.Z.Value + parentGeom.Size.Z.Value * 0.5;

                    Welvoro.Comm.AtomLists.TripletComm objMinPoint = new Welvoro.Comm.AtomLists.TripletComm();
                    objMinPoint.X.Value = this.Transform.Translation.X.Value - this.Size.X.Value * 0.5;
                    objMinPoint.Y.Value = this.Transform.Translation.Y.Value - this.Size.Y.Value * 0.5;
                    objMinPoint.Z.Value = this.Transform.Translation.Z.Value - this.Size.Z.Value * 0.5;

                    if (this.Axis != Welvoro.Graphics.Base.Axis.X && this.Axis != Welvoro.Graphics.Base.Axis.NEG_X)
                    {
                        if (objMinPoint.X.Value > parentMaxPoint.X.Value || (parentMaxPoint.X.Value - objMinPoint.X.Value) < m_continuityDistance)
                        {
                            // Here the value comes out negative, moving this duct back toward the
                            // parent's min side.
                            outsideDiff.X.Value = (parentMaxPoint.X.Value - objMinPoint.X.Value) - m_continuityDistance;
                            isDettached = true;
                        }
                    }
                    if (this.Axis != Welvoro.Graphics.Base.Axis.Y && this.Axis != Welvoro.Graphics.Base.Axis.NEG_Y)
                    {
                        if (objMinPoint.Y.Value > parentMaxPoint.Y.Value || (parentMaxPoint.Y.Value - objMinPoint.Y.Value) < m_continuityDistance)
                        {
                            // Example: parent max Y 10, this min Y 9.98, continuity 0.05. The
                            // overlap 0.02 is too small, so Y = 0.02 - 0.05 = -0.03.
                            outsideDiff.Y.Value = (parentMaxPoint.Y.Value - objMinPoint.Y.Value) - m_continuityDistance;
                            isDettached = true;
                        }
                    }
                    if (this.Axis != Welvoro.Graphics.Base.Axis.Z && this.Axis != Welvoro.Graphics.Base.Axis.NEG_Z)
                    {
                        if (objMinPoint.Z.Value > parentMaxPoint.Z.Value || (parentMaxPoint.Z.Value - objMinPoint.Z.Value) < m_continuityDistance)
                        {
                            outsideDiff.Z.Value = (parentMaxPoint.Z.Value - objMinPoint.Z.Value) - m_continuityDistance;
                            isDettached = true;
                        }
                    }
                }
            }
            // True means at least one cross axis has a nonzero entry in outsideDiff. Axes that
            // passed stay at zero.
            return isDettached;
        }
        /// <summary>
        /// Checks that this duct lies within its parent duct's extent on the cross axes, with
        /// 0.0001 slack. This asks for containment, not overlap, so no continuity distance is
        /// added. outsideDiff is the signed shift back inside. For a parent that is not a NewDuct,
        /// the result is false with zeros.
        /// </summary>
        private bool isOutSideParentBounds(out Welvoro.Comm.AtomLists.TripletComm outsideDiff, Welvoro.Comm.Context.ICommContext context)
        {
            outsideDiff = new Welvoro.Comm.AtomLists.TripletComm();
            bool isDettached = false;
            Welvoro.Comm.Graphics.Interfaces.IGeometryComm parentGeom = this.GetGeometryParent(context);
            // Overruns up to this size are treated as on the boundary and not reported.
            double tolerance = 0.0001;
            if (parentGeom != null && parentGeom is NewDuct)
            {
                // Ends here come from getObjectStart and getObjectEnd, not from the centre
                // arithmetic used in isDettachFromParent.
                Welvoro.Comm.AtomLists.TripletComm parentMinPoint = getObjectStart(parentGeom);
                Welvoro.Comm.AtomLists.TripletComm objMinPoint = getObjectStart(this);

                if (this.Axis != Welvoro.Graphics.Base.Axis.X && this.Axis != Welvoro.Graphics.Base.Axis.NEG_X)
                {
                    if (objMinPoint.X.Value < (parentMinPoint.X.Value - tolerance))
                    {
                        // Example: parent min Y 2, this min Y 1.9 gives Y = 0.1, a positive shift
                        // toward the parent.
                        outsideDiff.X.Value = parentMinPoint.X.Value - objMinPoint.X.Value;
                        isDettached = true;
                    }
                }
                if (this.Axis != Welvoro.Graphics.Base.Axis.Y && this.Axis != Welvoro.Graphics.Base.Axis.NEG_Y)
                {
                    if (objMinPoint.Y.Value < (parentMinPoint.Y.Value - tolerance))
                    {
                        outsideDiff.Y.Value = parentMinPoint.Y.Value - objMinPoint.Y.Value;
                        isDettached = true;
                    }
                }
                if (this.Axis != Welvoro.Graphics.Base.Axis.Z && this.Axis != Welvoro.Graphics.Base.Axis.NEG_Z)
                {
                    if (objMinPoint.Z.Value < (parentMinPoint.Z.Value - tolerance))
                    {
                        outsideDiff.Z.Value = parentMinPoint.Z.Value - objMinPoint.Z.Value;
                        isDettached = true;
                    }
                }
                // As in isDettachFromParent, the max side is checked only if no min-side overrun
                // was found.
                if (!isDettached)
                {
                    // This is reached only when no min-side overrun was found, so outsideDiff
                    // holds values from one side only.
                    Welvoro.Comm.AtomLists.TripletComm parentMaxPoint = getObjectEnd(parentGeom);
                    Welvoro.Comm.AtomLists.TripletComm objMaxPoint = getObjectEnd(this);
                    if (this.Axis != Welvoro.Graphics.Base.Axis.X && this.Axis != Welvoro.Graphics.Base.Axis.NEG_X)
                    {
                        if (objMaxPoint.X.Value > (parentMaxPoint.X.Value + tolerance))
                        {
                            // Example: parent max X 5, this max X 5.2 gives X = -0.2, a negative
                            // shift back inside.
                            outsideDiff.X.Value = parentMaxPoint.X.Value - objMaxPoint.X.Value;
                            isDettached = true;
                        }
                    }
                    if (this.Axis != Welvoro.Graphics.Base.Axis.Y && this.Axis != Welvoro.Graphics.Base.Axis.NEG_Y)
                    {
                        if (objMaxPoint.Y.Value > (parentMaxPoint.Y.Value + tolerance))
                        {
                            outsideDiff.Y.Value = parentMaxPoint.Y.Value - objMaxPoint.Y.Value;
                            isDettached = true;
                        }
                    }
                    if (this.Axis != Welvoro.Graphics.Base.Axis.Z && this.Axis != Welvoro.Graphics.Base.Axis.NEG_Z)
                    {
                        if (objMaxPoint.Z.Value > (parentMaxPoint.Z.Value + tolerance))
                        {
                            outsideDiff.Z.Value = parentMaxPoint.Z.Value - objMaxPoint.Z.Value;
                            isDettached = true;
                        }
                    }
                }
            }
            // The flag keeps the name used in isDettachFromParent, but here it means this duct
            // reaches past its parent's extent.
            return isDettached;
        }
    }
}
