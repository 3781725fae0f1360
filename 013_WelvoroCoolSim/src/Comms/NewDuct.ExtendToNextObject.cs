/*
 * Lengthens a duct along its own axis until it meets the nearest other geometry in its room, and
 * can optionally snap its cross-section onto that object and record the connection.
 * ExtendToNextObject first saves the current translation and size. It then resolves the room,
 * gathers the room's geometry plus the children of every duct in it, and hands the list to the X,
 * Y or Z routine chosen by Axis. Each routine picks the closest facing bound and rewrites Size and
 * Translation so the leading end moves while the trailing end stays put; when modifySize is set it
 * then calls connectToIntersectingObject. That call restores the saved values when the duct would
 * come detached from its parent, so ExtendToNextObject must run first.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.RSFLib;
using System;

namespace Welvoro.CoolSim.Comms
{
    public partial class NewDuct : GeometryBrickComm
    {
        /// <summary>
        /// Treats Translation as the duct's centre and writes a box extending half the size on each
        /// side into Bounds. For example, a centre X of 5 and a size X of 2 give an X range from 4
        /// to 6.
        /// </summary>
        private void populateBoundingBox(NewDuct duct)
        {
            duct.Bounds.MinCorner.X.Value = duct.Transform.Translation.X.Value - ((duct.Size.X.Value) * 0.5);
            duct.Bounds.MinCorner.Y.Value = duct.Transform.Translation.Y.Value - ((duct.Size.Y.Value) * 0.5);
            duct.Bounds.MinCorner.Z.Value = duct.Transform.Translation.Z.Value - ((duct.Size.Z.Value) * 0.5);

            duct.Bounds.MaxCorner.X.Value = duct.Transform.Translation.X.Value + ((duct.Size.X.Value) * 0.5);
            duct.Bounds.MaxCorner.Y.Value = duct.Transform.Translation.Y.Value + ((duct.Size.Y.Value) * 0.5);
            duct.Bounds.MaxCorner.Z.Value = duct.Transform.Translation.Z.Value + ((duct.Size.Z.Value) * 0.5);
        }

        /// <summary>
        /// Depth-first search over the subduct tree that stops at the first locked duct at any
        /// depth. An empty Subducts list gives false. The Count check only skips a recursive call
        /// that would return false anyway.
        /// </summary>
        private bool isAnySubDuctLocked(NewDuct duct)
        {
            bool lockState = false;
            foreach (NewDuct subDuct in duct.Subducts)
            {
                if (subDuct.LockState is true)
                {
                    lockState = true;
                    break;
                }
                if (subDuct.Subducts.Count > 0 && isAnySubDuctLocked(subDuct))
                {
                    lockState = true;
                    break;
                }
            }
            return lockState;
        }

        /// <summary>
        /// In this function we shall extend this ducts along respective axis till we find an intersecting geometry along that axis.
        /// We shall then decide the maximum or minimum co-ordinate along that axis where we can stop the extension.
        /// </summary>
        /// <returns>returns true if able to successfully extend till intersecting axis</returns>
        public bool ExtendToNextObject(bool extendToRoomBoundary, bool modifySize, bool makeConnected, ICommContext context)
        {
            // These saved values are the restore point used by connectToIntersectingObject. They
            // are taken before anything moves, so a failed connection puts the duct back exactly
            // as it was on entry.
            OldTranslation.X.Value = Transform.Translation.X.Value;
            OldTranslation.Y.Value = Transform.Translation.Y.Value;
            OldTranslation.Z.Value = Transform.Translation.Z.Value;
            OldSize.X.Value = Size.X.Value;
            OldSize.Y.Value = Size.Y.Value;
            OldSize.Z.Value = Size.Z.Value;
            //get all areas that we shall consider for collision detection
            var parentObject = GetNextCommParentByType("CoolSimDoc");
            // The room comes from the nearest CoolSimDoc ancestor when there is one, otherwise
            // from looking up GeometryParent by id. A lookup result that is not a Room leaves
            // Parent null.
            Room Parent = null;
            if (parentObject is CoolSimDoc)
            {
                Parent = ((CoolSimDoc)parentObject).GetRoom();
            }
            else
            {
                if (!string.IsNullOrEmpty(GeometryParent))
                {
                    IGeometryComm parentRoom = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                    if (parentRoom != null)
                    {
                        if (parentRoom is Room)
                        {
                            Parent = (Room)parentRoom;
                        }
                    }
                }
            }
            // Without a room there is nothing to test against, so the duct is left unchanged and
            // false is returned.
            if (Parent == null)
            {
                return false;
            }
            List<IGeometryComm> allGeometries = Parent.GetAllGeometryChildren(context);
            List<IGeometryComm> allSubGeometries = new List<IGeometryComm>();
            // Ducts hold their own subducts as geometry children, so those children are added to
            // the candidates too. Children of other object types are not collected here.
            foreach (IGeometryComm geometry in allGeometries)
            {
                if (geometry is NewDuct)
                {
                    var subGeometries = geometry.GetAllGeometryChildren(context);
                    allSubGeometries.AddRange(subGeometries);
                }
            }
            allGeometries.AddRange(allSubGeometries);
            // Removes the duct itself so it cannot be picked as its own obstacle. List.Remove
            // drops only the first match.
            allGeometries.Remove(this);
            bool intersectionFound = false;
            // A positive axis and its negative share one routine, which branches on Axis
            // internally.
            switch (Axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    intersectionFound = extendObjectAlongXAxis(allGeometries, modifySize, makeConnected, context);
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    intersectionFound = extendObjectAlongYAxis(allGeometries, modifySize, makeConnected, context);
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    intersectionFound = extendObjectAlongZAxis(allGeometries, modifySize, makeConnected, context);
                    break;
            }
            // A false result from a failed connection also reaches this branch, so the
            // room-boundary call still runs after a rollback. The value returned stays false even
            // when that call changes the duct.
            if (!intersectionFound & extendToRoomBoundary)
            {
                increaseAxisAlongSizeToRoomEnd(Parent, context);
            }
            return intersectionFound;
        }

        /// <summary>
        /// Finds the nearest candidate face ahead of the duct along X and moves only the leading
        /// end to it. When modifySize is false the result is true as soon as an obstacle is chosen;
        /// otherwise it is the result of connectToIntersectingObject.
        /// </summary>
        private bool extendObjectAlongXAxis(List<IGeometryComm> allGeometries, bool modifySize, bool makeConnected, ICommContext context)
        {
            List<IGeometryComm> possibleIntersectionObjects = new List<IGeometryComm>();
            possibleIntersectionObjects = getPossibleIntersectionsAlongXAxis(allGeometries, context);
            if (possibleIntersectionObjects.Count == 0)
            {
                return false;
            }
            // Initially if we consider the duct Axis is in +x, the minimum X of the instance is considered the max X that we can go for current object.
            //we then go through all geometries for which there is an intesection along the corresponding axis & find out the minimum X out of it.
            //Next if we consider -x axis then we consider a  max X for that point and try to find out a minimum X from all geometries.
            double maxExtensionAlongAxis = Axis == Axis.X ? Double.MaxValue : Double.MinValue;
            IGeometryComm intersectingObj = null;
            //Code to Extend
            double startX = Transform.Translation.X.Value - ((Size.X.Value) * 0.5);
            // startX and endX are the duct's current extents; a centre of 3 and a size of 2 give 2
            // and 4.
            double endX = Transform.Translation.X.Value + ((Size.X.Value) * 0.5);
            // maxExtensionAlongAxis starts at a value any real bound beats. For +X that is the
            // largest double and the smallest lower face wins; for -X it is the smallest double
            // and the largest upper face wins.
            foreach (IGeometryComm geometry in possibleIntersectionObjects)
            {
                var bounds = geometry.GetBounds(context);
                if (Axis == Axis.X)
                {
                    // Because | binds tighter than &&, this reads: the face is nearer than the
                    // best so far, and either the duct does not already touch it within 0.001 or
                    // makeConnected is set. Without makeConnected, an object the duct already
                    // touches is skipped so a farther one can be chosen.
                    if (bounds.First.X < maxExtensionAlongAxis &&
                        !(Math.Abs(endX - bounds.First.X) < 0.001) | makeConnected)
                    {
                        maxExtensionAlongAxis = bounds.First.X;
                        intersectingObj = geometry;
                    }
                }
                else if (Axis == Axis.NEG_X)
                {
                    // Mirror of the +X test, using the candidate's upper face against the duct's
                    // start with a tolerance of 0.0001.
                    if (bounds.Second.X > maxExtensionAlongAxis &&
                        !(Math.Abs(startX - bounds.Second.X) < 0.0001) | makeConnected)
                    {
                        maxExtensionAlongAxis = bounds.Second.X;
                        intersectingObj = geometry;
                    }
                }
            }
            //if intersecting object not found then simply return
            if (intersectingObj == null)
            {
                return false;
            }
            if (Axis == Axis.X)
            {
                // Keeps startX and moves the far end to the face. With startX 2 and a face at 10,
                // the size becomes 8 and the centre 6.
                Size.X.Value = maxExtensionAlongAxis - startX;
                Transform.Translation.X.Value = startX + (Size.X.Value * 0.5);
            }
            else if (Axis == Axis.NEG_X)
            {
                // Keeps endX and moves the near end down to the face. With endX 4 and a face at 0,
                // the size becomes 4 and the centre 2.
                Size.X.Value = endX - maxExtensionAlongAxis;
                Transform.Translation.X.Value = endX - (Size.X.Value * 0.5);
            }
            //connect to the intersecting object if modify size is true.
            return !modifySize || intersectingObj == null || connectToIntersectingObject(intersectingObj, context);
        }
        /// <summary>
        /// Returns the larger of two interval starts, which is where their overlap begins; [1,5]
        /// and [3,8] give 3.
        /// </summary>
        private double getStartOverLapPoint(double p, double q)
        {
            double overLapPoint = 0.0;
            if (p < q)
            {
                overLapPoint = q;
            }
            else
            {
                overLapPoint = p;
            }
            return overLapPoint;
        }

        /// <summary>
        /// Returns the smaller of two interval ends, which is where their overlap ends; [1,5] and
        /// [3,8] give 5, so that overlap is 2 long. For disjoint intervals the end falls below the
        /// start, so the computed length is negative.
        /// </summary>
        private double getEndOverLapPoint(double pend, double qend)
        {
            double overLapPoint = 0.0;
            if (pend < qend)
            {
                overLapPoint = pend;
            }
            else
            {
                overLapPoint = qend;
            }
            return overLapPoint;
        }

        /// <summary>
        /// Follows the X routine, plus a tie-break between equally near faces when moving down and
        /// a ceiling-return fallback when moving up with nothing in the way. There is no early
        /// return on an empty candidate list, so that case goes straight to the fallback.
        /// </summary>
        private bool extendObjectAlongYAxis(List<IGeometryComm> allGeometries, bool modifySize, bool makeConnected, ICommContext context)
        {
            List<IGeometryComm> possibleIntersectionObjects = new List<IGeometryComm>();
            possibleIntersectionObjects = getPossibleIntersectionsAlongYAxis(allGeometries, context);
            //we then go through all geometries for which there is an intesection along the corresponding axis & find out the minimum Y out of it.
            double maxExtensionAlongAxis = Axis == Axis.Y ? Double.MaxValue : Double.MinValue;
            IGeometryComm intersectingObj = null;
            //Code to Extend
            double startY = Transform.Translation.Y.Value - ((Size.Y.Value) * 0.5);
            double endY = Transform.Translation.Y.Value + ((Size.Y.Value) * 0.5);
            foreach (IGeometryComm geometry in possibleIntersectionObjects)
            {
                var bounds = geometry.GetBounds(context);
                if (Axis == Axis.Y)
                {
                    // Same leading-face test as +X, with a 0.0001 tolerance.
                    if (bounds.First.Y < maxExtensionAlongAxis
                        && !(Math.Abs(endY - bounds.First.Y) < 0.0001)
                         | makeConnected)
                    {
                        maxExtensionAlongAxis = bounds.First.Y;
                        intersectingObj = geometry;
                    }

                }
                else if (Axis == Axis.NEG_Y)
                {
                    //special case to check for putting objects perfectly under a ceiling duct.
                    if (bounds.Second.Y - maxExtensionAlongAxis < 0.0001 &&
                        bounds.Second.Y - maxExtensionAlongAxis > -0.0001)
                    {
                        //Here we are checking custom case that we are able to place one ceiling duct under other perfectly without gap
                        var prevGeometryBounds = intersectingObj.GetBounds(context);
                        // Reached when the candidate's top face is level, within 0.0001, with the
                        // best face found so far. A tie can only happen after a candidate has been
                        // chosen, because maxExtensionAlongAxis changes only together with
                        // intersectingObj, so prevGeometryBounds comes from a real object.
                        TripletComm thisDuctStart = getObjectStart(this);
                        TripletComm thisDuctEnd = getObjectEnd(this);
                        // The tie-break is tried only when the candidate's X range overlaps the
                        // duct's X range.
                        if (bounds.First.X < thisDuctEnd.X.Value && bounds.Second.X > thisDuctStart.X.Value)
                        {
                            var overlapStartX = getStartOverLapPoint(bounds.First.X, thisDuctStart.X.Value);
                            var overlapStartZ = getStartOverLapPoint(bounds.First.Z, thisDuctStart.Z.Value);
                            var overlapEndX = getEndOverLapPoint(bounds.Second.X, thisDuctEnd.X.Value);
                            var overlapEndZ = getEndOverLapPoint(bounds.Second.Z, thisDuctEnd.Z.Value);
                            // This is the area of the candidate's top face lying under the duct's
                            // XZ footprint. With the duct on X 0..4, Z 0..2 and a candidate on X
                            // 2..6, Z 0..2, the overlap is 2 by 2, giving an area of 4.
                            var thisOverlapArea = (overlapEndZ - overlapStartZ) * (overlapEndX - overlapStartX);
                            var prevOverlapStartX = getStartOverLapPoint(prevGeometryBounds.First.X, thisDuctStart.X.Value);
                            var prevOverlapStartZ = getStartOverLapPoint(prevGeometryBounds.First.Z, thisDuctStart.Z.Value);
                            var prevOverlapEndX = getEndOverLapPoint(prevGeometryBounds.Second.X, thisDuctEnd.X.Value);
                            var prevOverlapEndZ = getEndOverLapPoint(prevGeometryBounds.Second.Z, thisDuctEnd.Z.Value);
                            var prevOverlapArea = (prevOverlapEndZ - prevOverlapStartZ) * (prevOverlapEndX - prevOverlapStartX);
                            // The object covering more of the footprint becomes the one to connect
                            // to. maxExtensionAlongAxis is left alone because the faces are level.
                            if (thisOverlapArea > prevOverlapArea)
                            {
                                intersectingObj = geometry;
                            }
                        }
                    }

                    // The regular -Y test still runs after a tie, so a face that is higher than
                    // the best by even a tiny amount replaces the tie-break's choice.
                    if (bounds.Second.Y > maxExtensionAlongAxis
                        && !(Math.Abs(startY - bounds.Second.Y) < 0.0001)
                         | makeConnected)
                    {
                        maxExtensionAlongAxis = bounds.Second.Y;
                        intersectingObj = geometry;
                    }
                }
            }
            //if intersecting object not found then simply return
            if (intersectingObj == null)
            {
                //find the parent object and check if there is a ceiling return and room if needed
                var parentObject = GetNextCommParentByType("CoolSimDoc");
                // Nothing blocks the path, so the room is resolved again with the same lookup
                // ExtendToNextObject used. That method has already returned early when the lookup
                // found no room.
                Room Parent = null;
                if (parentObject is CoolSimDoc)
                {
                    Parent = ((CoolSimDoc)parentObject).GetRoom();
                }
                else
                {
                    if (!string.IsNullOrEmpty(GeometryParent))
                    {
                        IGeometryComm parentRoom =
                            SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                        if (parentRoom != null)
                        {
                            if (parentRoom is Room)
                            {
                                Parent = (Room)parentRoom;
                            }
                        }
                    }
                }
                // Only upward travel uses the ceiling return. Downward travel with no obstacle
                // reports false and leaves the duct unchanged.
                if (Axis != Axis.Y)
                {
                    return false;
                }
                if (Parent.CeilingReturn is false)
                {
                    return false;
                }
                // Three cases follow. If the duct top touches the underside of the ceiling return,
                // the duct grows through to the return's upper face. If the top already sits at
                // that upper face, nothing changes and true is returned. Otherwise the top goes up
                // to the room height, with Parent.Size.Y used as a Y coordinate. Example: startY
                // 0, endY 2.5 and a return from 2.5 to 3.0 give size 3.0 and centre 1.5.
                var ceilingReturnBoundsEnd = Parent.GetCeilingReturnBounds(context);
                if (Math.Abs(endY - ceilingReturnBoundsEnd.First.Y) < 0.0001)
                {
                    maxExtensionAlongAxis = ceilingReturnBoundsEnd.Second.Y;
                }
                else if (!(Math.Abs(endY - ceilingReturnBoundsEnd.Second.Y) > 0.0001))
                {
                    return true;
                }
                else
                {
                    maxExtensionAlongAxis = Parent.Size.Y.Value;
                }
            }
            //connect to the intersecting object if modify size is true.
            if (Axis == Axis.Y)
            {
                Size.Y.Value = maxExtensionAlongAxis - startY;
                Transform.Translation.Y.Value = startY + (Size.Y.Value * 0.5);
            }
            else if (Axis == Axis.NEG_Y)
            {
                Size.Y.Value = endY - maxExtensionAlongAxis;
                Transform.Translation.Y.Value = endY - (Size.Y.Value * 0.5);
            }
            // When the fallback was taken, intersectingObj is still null, so this returns true
            // without any connection.
            return !modifySize || intersectingObj == null || connectToIntersectingObject(intersectingObj, context);
        }

        /// <summary>
        /// Same scheme for Z. The +Z branch breaks ties between level faces by their overlap with
        /// the duct's XY cross-section, while -Z has no tie-break. An empty candidate list returns
        /// false before any change.
        /// </summary>
        private bool extendObjectAlongZAxis(List<IGeometryComm> allGeometries, bool modifySize, bool makeConnected, ICommContext context)
        {
            List<IGeometryComm> possibleIntersectionObjects = new List<IGeometryComm>();
            possibleIntersectionObjects = getPossibleIntersectionsAlongZAxis(allGeometries, context);
            if (possibleIntersectionObjects.Count == 0)
            {
                return false;
            }
            //Code to Extend Z
            double maxExtensionAlongAxis = Axis == Axis.Z ? Double.MaxValue : Double.MinValue;
            IGeometryComm intersectingObj = null;
            double startZ = Transform.Translation.Z.Value - ((Size.Z.Value) * 0.5);
            double endZ = Transform.Translation.Z.Value + ((Size.Z.Value) * 0.5);
            foreach (IGeometryComm geometry in possibleIntersectionObjects)
            {
                var bounds = geometry.GetBounds(context);
                if (Axis == Axis.Z)
                {
                    // Tie between this candidate's near face and the best one so far; as in the Y
                    // routine, intersectingObj is always set whenever this holds. No overlap test
                    // on a single axis guards the area comparison here.
                    if (bounds.First.Z - maxExtensionAlongAxis < 0.0001 && bounds.First.Z - maxExtensionAlongAxis > -0.0001)
                    {
                        TripletComm startComm = getObjectStart(this);
                        TripletComm endComm = getObjectEnd(this);
                        var prevGeometryBounds = intersectingObj.GetBounds(context);
                        var overlapStartX = getStartOverLapPoint(bounds.First.X, startComm.X.Value);
                        var overlapStartY = getStartOverLapPoint(bounds.First.Y, startComm.Y.Value);
                        var overlapEndX = getEndOverLapPoint(bounds.Second.X, endComm.X.Value);
                        var overlapEndY = getEndOverLapPoint(bounds.Second.Y, endComm.Y.Value);
                        // This is the XY overlap area between the candidate and the duct. The
                        // candidate covering more wins the tie without moving
                        // maxExtensionAlongAxis.
                        var thisOverlapArea = (overlapEndY - overlapStartY) * (overlapEndX - overlapStartX);
                        var prevOverlapStartX = getStartOverLapPoint(prevGeometryBounds.First.X, startComm.X.Value);
                        var prevOverlapStartY = getStartOverLapPoint(prevGeometryBounds.First.Y, startComm.Y.Value);
                        var prevOverlapEndX = getEndOverLapPoint(prevGeometryBounds.Second.X, endComm.X.Value);
                        var prevOverlapEndY = getEndOverLapPoint(prevGeometryBounds.Second.Y, endComm.Y.Value);
                        var prevOverlapArea = (prevOverlapEndY - prevOverlapStartY) * (prevOverlapEndX - prevOverlapStartX);
                        if (thisOverlapArea > prevOverlapArea)
                        {
                            intersectingObj = geometry;
                        }
                    }
                    // Same grouping as the X routine: the face is nearer, and either the duct is
                    // not already touching it or makeConnected is set.
                    if (bounds.First.Z < maxExtensionAlongAxis && !(Math.Abs(endZ - bounds.First.Z) < 0.0001) | makeConnected)
                    {
                        maxExtensionAlongAxis = bounds.First.Z;
                        intersectingObj = geometry;
                    }
                }
                else if (Axis == Axis.NEG_Z && bounds.Second.Z > maxExtensionAlongAxis && !(Math.Abs(startZ - bounds.Second.Z) < 0.0001) | makeConnected)
                {
                    // For -Z, the highest upper face wins, with && and | grouped as in the +Z
                    // test.
                    maxExtensionAlongAxis = bounds.Second.Z;
                    intersectingObj = geometry;
                }
            }
            //if intersecting object not found then simply return
            if (intersectingObj == null)
            {
                return false;
            }
            if (Axis == Axis.Z)
            {
                // Keeps startZ fixed; startZ 1 and a face at 7 give size 6 and centre 4.
                Size.Z.Value = maxExtensionAlongAxis - startZ;
                Transform.Translation.Z.Value = startZ + (Size.Z.Value * 0.5);
            }
            else if (Axis == Axis.NEG_Z)
            {
                Size.Z.Value = endZ - maxExtensionAlongAxis;
                Transform.Translation.Z.Value = endZ - (Size.Z.Value * 0.5);
            }
            //connect to the intersecting object if modify size is true.
            return !modifySize || intersectingObj == null || connectToIntersectingObject(intersectingObj, context);
        }

        /// <summary>
        /// Snaps the duct's cross-section to the intersecting object's extent on the two axes
        /// across the duct's own axis, keeps the length along that axis, and then records the
        /// connection. It relies on OldTranslation and OldSize having been saved by
        /// ExtendToNextObject.
        /// </summary>
        private bool connectToIntersectingObject(IGeometryComm intersectingObj, ICommContext context)
        {
            TripletComm thisDuctStart = getObjectStart(this);
            TripletComm thisDuctEnd = getObjectEnd(this);
            TripletComm intersectingObjStart = getObjectStart(intersectingObj);
            TripletComm intersectingObjEnd = getObjectEnd(intersectingObj);
            TripletComm changedSize = new TripletComm();

            switch (Axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    // For an X duct, the Y and Z start and end are copied from the object. A duct
                    // on Y 1..2 meeting an object on Y 0..3 ends up 3 tall with a Y centre of 1.5.
                    thisDuctStart.Y.Value = intersectingObjStart.Y.Value;
                    thisDuctStart.Z.Value = intersectingObjStart.Z.Value;
                    thisDuctEnd.Y.Value = intersectingObjEnd.Y.Value;
                    thisDuctEnd.Z.Value = intersectingObjEnd.Z.Value;
                    changedSize.X.Value = Size.X.Value;
                    changedSize.Y.Value = thisDuctEnd.Y.Value - thisDuctStart.Y.Value;
                    changedSize.Z.Value = thisDuctEnd.Z.Value - thisDuctStart.Z.Value;
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    thisDuctStart.X.Value = intersectingObjStart.X.Value;
                    thisDuctStart.Z.Value = intersectingObjStart.Z.Value;
                    thisDuctEnd.X.Value = intersectingObjEnd.X.Value;
                    thisDuctEnd.Z.Value = intersectingObjEnd.Z.Value;
                    changedSize.X.Value = thisDuctEnd.X.Value - thisDuctStart.X.Value;
                    changedSize.Y.Value = Size.Y.Value;
                    changedSize.Z.Value = thisDuctEnd.Z.Value - thisDuctStart.Z.Value;
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    thisDuctStart.X.Value = intersectingObjStart.X.Value;
                    thisDuctStart.Y.Value = intersectingObjStart.Y.Value;
                    thisDuctEnd.X.Value = intersectingObjEnd.X.Value;
                    thisDuctEnd.Y.Value = intersectingObjEnd.Y.Value;
                    changedSize.X.Value = thisDuctEnd.X.Value - thisDuctStart.X.Value;
                    changedSize.Y.Value = thisDuctEnd.Y.Value - thisDuctStart.Y.Value;
                    changedSize.Z.Value = Size.Z.Value;
                    break;
            }
            // Size is written before Translation because each centre is computed as the new start
            // plus half the new size.
            Size.X.Value = changedSize.X.Value;
            Size.Y.Value = changedSize.Y.Value;
            Size.Z.Value = changedSize.Z.Value;
            Transform.Translation.X.Value = thisDuctStart.X.Value + (Size.X.Value * 0.5);
            Transform.Translation.Y.Value = thisDuctStart.Y.Value + (Size.Y.Value * 0.5);
            Transform.Translation.Z.Value = thisDuctStart.Z.Value + (Size.Z.Value * 0.5);
            // Only the boolean result of isDettachFromParent is used; the triplet it returns
            // through the out parameter is discarded.
            TripletComm dummy = new TripletComm();
            if (isDettachFromParent(out dummy, context))
            {
                // The rollback clears the connection and restores the translation and size saved
                // on entry to ExtendToNextObject, so the extension along the axis is undone as
                // well as the snap.
                ConnectedState = false;
                ConnectedObject = "";
                Transform.Translation.X.Value = OldTranslation.X.Value;
                Transform.Translation.Y.Value = OldTranslation.Y.Value;
                Transform.Translation.Z.Value = OldTranslation.Z.Value;
                Size.X.Value = OldSize.X.Value;
                Size.Y.Value = OldSize.Y.Value;
                Size.Z.Value = OldSize.Z.Value;
                return false;
            }
            // ConnectedObject stores the GUID of the object the duct now meets.
            ConnectedState = true;
            ConnectedObject = intersectingObj.GUID;
            return true;
        }
    }
}
