/*
 * Computes box geometry for a duct that runs along one of six signed axes. Every object is treated
 * as an axis-aligned box centred on Transform.Translation with extents Size. getObjectStart and
 * getObjectEnd turn centre and size into the box's low and high corners, and most other methods
 * build on them. The intersection finders reduce a list of geometries to those whose cross-section
 * overlaps the duct, optionally keeping only those ahead of it along Axis, and they skip the
 * duct's geometry parent. The resizing methods write Size and Translation together so the box
 * stays consistent, either clipping the duct to its room's cross-section or stretching it to the
 * room's end.
 */
using System;
using ACL = Welvoro.Comm.AtomLists;
using AB = Welvoro.Comm.Base;
using ACI = Welvoro.Comm.Context;
using AG = Welvoro.Graphics;
using AGI = Welvoro.Graphics.Interfaces;

using System.Collections.Generic;

using ACG = Welvoro.Comm.Graphics;
using ACGI = Welvoro.Comm.Graphics.Interfaces;
using ACGG = Welvoro.Comm.Graphics.Geometry;
using System.Windows.Media;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Comms
{
    public partial class NewDuct : ACGG.GeometryBrickComm
    {
        /// <summary>
        /// Clips the duct's cross-section to the parent's box and leaves its length along Axis
        /// untouched, then clears the connection. For example, with Axis X, a duct spanning Y from
        /// -1 to 3 in a room spanning Y from 0 to 2 is clamped to Y 0..2, so Size.Y becomes 2 and
        /// Translation.Y becomes 1. Only a low side below the room is raised and only a high side
        /// above it is lowered, so a duct already inside the room keeps its size.
        /// </summary>
        private void disconnectDuctFromConnectedObject(ACI.ICommContext context)
        {
            // The parent is used without a check, and getObjectStart reads its Transform and
            // Size, so a duct with no geometry parent fails here.
            var roomcomm = GetGeometryParent(context);

            // get room and duct start and end
            var roomStart = getObjectStart(roomcomm);
            var roomEnd = getObjectEnd(roomcomm);
            // getObjectStart and getObjectEnd return new triplets, so the clamping below does not
            // move the duct until Size and Translation are written back.
            var ductStart = getObjectStart(this);
            var ductEnd = getObjectEnd(this);

            // intersect duct with room regarding the Axis
            switch (this.Axis)
            {
                case AG.Base.Axis.X:
                case AG.Base.Axis.NEG_X:
                    if (ductStart.Y.Value < roomStart.Y.Value) { ductStart.Y.Value = roomStart.Y.Value; }
                    if (ductStart.Z.Value < roomStart.Z.Value) { ductStart.Z.Value = roomStart.Z.Value; }

                    if (ductEnd.Y.Value > roomEnd.Y.Value) { ductEnd.Y.Value = roomEnd.Y.Value; }
                    if (ductEnd.Z.Value > roomEnd.Z.Value) { ductEnd.Z.Value = roomEnd.Z.Value; }

                    // Size is written first because the new centre is computed from it: the centre
                    // is the clamped start plus half the clamped width.
                    Size.Y.Value = ductEnd.Y.Value - ductStart.Y.Value;
                    Size.Z.Value = ductEnd.Z.Value - ductStart.Z.Value;

                    Transform.Translation.Y.Value = ductStart.Y.Value + Size.Y.Value * 0.5;
                    Transform.Translation.Z.Value = ductStart.Z.Value + Size.Z.Value * 0.5;
                    break;
                case AG.Base.Axis.Y:
                case AG.Base.Axis.NEG_Y:
                    if (ductStart.X.Value < roomStart.X.Value) { ductStart.X.Value = roomStart.X.Value; }
                    if (ductStart.Z.Value < roomStart.Z.Value) { ductStart.Z.Value = roomStart.Z.Value; }

                    if (ductEnd.X.Value > roomEnd.X.Value) { ductEnd.X.Value = roomEnd.X.Value; }
                    if (ductEnd.Z.Value > roomEnd.Z.Value) { ductEnd.Z.Value = roomEnd.Z.Value; }

                    Size.X.Value = ductEnd.X.Value - ductStart.X.Value;
                    Size.Z.Value = ductEnd.Z.Value - ductStart.Z.Value;

                    Transform.Translation.X.Value = ductStart.X.Value + Size.X.Value * 0.5;
                    Transform.Translation.Z.Value = ductStart.Z.Value + Size.Z.Value * 0.5;
                    break;
                case AG.Base.Axis.Z:
                case AG.Base.Axis.NEG_Z:
                    if (ductStart.X.Value < roomStart.X.Value) { ductStart.X.Value = roomStart.X.Value; }
                    if (ductStart.Y.Value < roomStart.Y.Value) { ductStart.Y.Value = roomStart.Y.Value; }

                    if (ductEnd.X.Value > roomEnd.X.Value) { ductEnd.X.Value = roomEnd.X.Value; }
                    if (ductEnd.Y.Value > roomEnd.Y.Value) { ductEnd.Y.Value = roomEnd.Y.Value; }

                    Size.X.Value = ductEnd.X.Value - ductStart.X.Value;
                    Size.Y.Value = ductEnd.Y.Value - ductStart.Y.Value;

                    Transform.Translation.X.Value = ductStart.X.Value + Size.X.Value * 0.5;
                    Transform.Translation.Y.Value = ductStart.Y.Value + Size.Y.Value * 0.5;
                    break;
            }

            // remove reference to previous connected object
            context.CurrentDocument.FindObject<ACGI.IGeometryComm>(this.ConnectedObject, context);
            // An empty string marks that no object is connected, and ConnectedState is cleared
            // along with it.
            this.ConnectedObject = "";
            this.ConnectedState = false;

        }
        /// <summary>
        /// Returns geometries whose Y and Z ranges overlap the duct's and that start at or beyond
        /// the duct's end in the direction of Axis. Only X and NEG_X add entries, so for any other
        /// Axis the list is empty.
        /// </summary>
        private List<ACGI.IGeometryComm> getPossibleIntersectionsAlongXAxis(List<ACGI.IGeometryComm> geometries, ACI.ICommContext context)
        {
            var ductStart = getObjectStart(this);
            var ductEnd = getObjectEnd(this);

            List<ACGI.IGeometryComm> possibleIntersections = new List<ACGI.IGeometryComm>();
            foreach (var geometry in geometries)
            {
                var parent = GetGeometryParent(context);
                // The duct's own geometry parent is never a candidate. The != on an interface type
                // compares references. If there is no parent, every geometry is checked.
                if (parent == null || geometry != parent)
                {
                    var bounds = geometry.GetBounds(context);
                    // The overlap test uses strict inequalities, so boxes that only touch on a
                    // side face do not count. A box with Y from 2 to 4 against a duct with Y from
                    // 0 to 2 fails, because 2 < 2 is false.
                    if (bounds.First.Y < ductEnd.Y.Value && bounds.Second.Y > ductStart.Y.Value && bounds.First.Z < ductEnd.Z.Value && bounds.Second.Z > ductStart.Z.Value)
                    {
                        if (Axis == AG.Base.Axis.X)
                        {
                            // A candidate for positive X must begin at the duct's end, within
                            // 0.00001, or further out. With ductEnd.X = 5, a box starting at
                            // 5.000004 or at 7 is kept, and one starting at 4 is dropped.
                            if (Math.Abs(bounds.First.X - ductEnd.X.Value) < 0.00001 || ductEnd.X.Value < bounds.First.X)
                            {
                                possibleIntersections.Add(geometry);
                            }
                        }
                        if (Axis == AG.Base.Axis.NEG_X)
                        {
                            // This is the mirror case for NEG_X. The candidate's high X face must
                            // lie at or before the duct's start.
                            if (Math.Abs(ductStart.X.Value - bounds.Second.X) < 0.00001 || bounds.Second.X < ductStart.X.Value)
                            {
                                possibleIntersections.Add(geometry);
                            }
                        }
                    }
                }
            }
            return possibleIntersections;
        }
        /// <summary>
        /// Runs the same test as the X version with the axes rotated: the overlap is in X and Z,
        /// and the direction check is along Y or NEG_Y. For any other Axis the list is empty.
        /// </summary>
        private List<ACGI.IGeometryComm> getPossibleIntersectionsAlongYAxis(List<ACGI.IGeometryComm> geometries, ACI.ICommContext context)
        {
            var ductStart = getObjectStart(this);
            var ductEnd = getObjectEnd(this);

            List<ACGI.IGeometryComm> possibleIntersections = new List<ACGI.IGeometryComm>();
            foreach (var geometry in geometries)
            {
                var parent = GetGeometryParent(context);
                if (parent == null || geometry != parent)
                {
                    var bounds = geometry.GetBounds(context);
                    if (bounds.First.X < ductEnd.X.Value && bounds.Second.X > ductStart.X.Value && bounds.First.Z < ductEnd.Z.Value && bounds.Second.Z > ductStart.Z.Value)
                    {
                        if (Axis == AG.Base.Axis.Y)
                        {
                            if (Math.Abs(bounds.First.Y - ductEnd.Y.Value) < 0.00001 || ductEnd.Y.Value < bounds.First.Y)
                            {
                                possibleIntersections.Add(geometry);
                            }
                        }
                        if (Axis == AG.Base.Axis.NEG_Y)
                        {
                            if (Math.Abs(ductStart.Y.Value - bounds.Second.Y) < 0.00001 || bounds.Second.Y < ductStart.Y.Value)
                            {
                                possibleIntersections.Add(geometry);
                            }
                        }
                    }
                }
            }
            return possibleIntersections;
        }
        /// <summary>
        /// Runs the same test again, with the overlap in X and Y and the direction check along Z or
        /// NEG_Z. For any other Axis the list is empty.
        /// </summary>
        private List<ACGI.IGeometryComm> getPossibleIntersectionsAlongZAxis(List<ACGI.IGeometryComm> geometries, ACI.ICommContext context)
        {
            var ductStart = getObjectStart(this);
            var ductEnd = getObjectEnd(this);

            List<ACGI.IGeometryComm> possibleIntersections = new List<ACGI.IGeometryComm>();
            foreach (var geometry in geometries)
            {
                var parent = GetGeometryParent(context);
                if (parent == null || geometry != parent)
                {
                    var bounds = geometry.GetBounds(context);
                    if (bounds.First.X < ductEnd.X.Value && bounds.Second.X > ductStart.X.Value && bounds.First.Y < ductEnd.Y.Value && bounds.Second.Y > ductStart.Y.Value)
                    {
                        if (Axis == AG.Base.Axis.Z)
                        {
                            if (Math.Abs(bounds.First.Z - ductEnd.Z.Value) < 0.00001 || ductEnd.Z.Value < bounds.First.Z)
                            {
                                possibleIntersections.Add(geometry);
                            }
                        }
                        if (Axis == AG.Base.Axis.NEG_Z)
                        {
                            if (Math.Abs(ductStart.Z.Value - bounds.Second.Z) < 0.00001 || bounds.Second.Z < ductStart.Z.Value)
                            {
                                possibleIntersections.Add(geometry);
                            }
                        }
                    }
                }
            }
            return possibleIntersections;
        }

        /// <summary>
        /// Keeps every geometry whose Y and Z ranges overlap the duct's, wherever it lies along X
        /// and whatever Axis is. It skips only the geometry parent.
        /// </summary>
        private List<ACGI.IGeometryComm> getIntersectionsAlongXAxis(List<ACGI.IGeometryComm> geometries, ACI.ICommContext context)
        {
            var ductStart = getObjectStart(this);
            var ductEnd = getObjectEnd(this);

            List<ACGI.IGeometryComm> possibleIntersections = new List<ACGI.IGeometryComm>();
            foreach (var geometry in geometries)
            {
                var parent = GetGeometryParent(context);
                if (parent == null || geometry != parent)
                {
                    var bounds = geometry.GetBounds(context);
                    if (bounds.First.Y < ductEnd.Y.Value && bounds.Second.Y > ductStart.Y.Value && bounds.First.Z < ductEnd.Z.Value && bounds.Second.Z > ductStart.Z.Value)
                    {
                        possibleIntersections.Add(geometry);
                    }
                }
            }
            return possibleIntersections;
        }
        /// <summary>
        /// This is the Y counterpart: the overlap is in X and Z, with no check of position along Y.
        /// </summary>
        private List<ACGI.IGeometryComm> getIntersectionsAlongYAxis(List<ACGI.IGeometryComm> geometries, ACI.ICommContext context)
        {
            var ductStart = getObjectStart(this);
            var ductEnd = getObjectEnd(this);

            List<ACGI.IGeometryComm> possibleIntersections = new List<ACGI.IGeometryComm>();
            foreach (var geometry in geometries)
            {
                var parent = GetGeometryParent(context);
                if (parent == null || geometry != parent)
                {
                    var bounds = geometry.GetBounds(context);
                    if (bounds.First.X < ductEnd.X.Value && bounds.Second.X > ductStart.X.Value && bounds.First.Z < ductEnd.Z.Value && bounds.Second.Z > ductStart.Z.Value)
                    {
                        possibleIntersections.Add(geometry);
                    }
                }
            }
            return possibleIntersections;
        }
        /// <summary>
        /// This is the Z counterpart: the overlap is in X and Y, with no check of position along Z.
        /// </summary>
        private List<ACGI.IGeometryComm> getIntersectionsAlongZAxis(List<ACGI.IGeometryComm> geometries, ACI.ICommContext context)
        {
            var ductStart = getObjectStart(this);
            var ductEnd = getObjectEnd(this);

            List<ACGI.IGeometryComm> possibleIntersections = new List<ACGI.IGeometryComm>();
            foreach (var geometry in geometries)
            {
                var parent = GetGeometryParent(context);
                if (parent == null || geometry != parent)
                {
                    var bounds = geometry.GetBounds(context);
                    if (bounds.First.X < ductEnd.X.Value && bounds.Second.X > ductStart.X.Value && bounds.First.Y < ductEnd.Y.Value && bounds.Second.Y > ductStart.Y.Value)
                    {
                        possibleIntersections.Add(geometry);
                    }
                }
            }
            return possibleIntersections;
        }

        /// <summary>
        /// Stretches the duct along its axis and keeps the opposite face fixed. Translation moves
        /// by half of dt, so only the leading face moves. For a positive axis, the new end lands on
        /// the coordinate equal to room.Size on that axis. For a negative axis, the start moves to
        /// 0. Example for X: Size 2 and Translation 3 give an end of 4. With room.Size.X of 10, dt
        /// is 6, Size becomes 8 and Translation becomes 6, so the duct spans 2..10.
        /// </summary>
        private void increaseAxisAlongSizeToRoomEnd(Room room, ACI.ICommContext context)
        {
            var ductStart = getObjectStart(this);
            var ductEnd = getObjectEnd(this);

            double dt = 0;

            switch (this.Axis)
            {
                case AG.Base.Axis.X:
                    dt = room.Size.X.Value - ductEnd.X.Value;
                    this.Size.X.Value = this.Size.X.Value + dt;
                    this.Transform.Translation.X.Value = this.Transform.Translation.X.Value + dt * 0.5;
                    break;
                case AG.Base.Axis.Y:
                    dt = room.Size.Y.Value - ductEnd.Y.Value;
                    this.Size.Y.Value = this.Size.Y.Value + dt;
                    this.Transform.Translation.Y.Value = this.Transform.Translation.Y.Value + dt * 0.5;
                    break;
                case AG.Base.Axis.Z:
                    dt = room.Size.Z.Value - ductEnd.Z.Value;
                    this.Size.Z.Value = this.Size.Z.Value + dt;
                    this.Transform.Translation.Z.Value = this.Transform.Translation.Z.Value + dt * 0.5;
                    break;
                case AG.Base.Axis.NEG_X:
                    // dt equals the start coordinate, so the start moves to 0. Example: a start of
                    // 3, Size 4 and Translation 5 become Size 7 and Translation 3.5, so the duct
                    // spans 0..7.
                    dt = ductStart.X.Value;
                    this.Size.X.Value = this.Size.X.Value + dt;
                    this.Transform.Translation.X.Value = this.Transform.Translation.X.Value - dt * 0.5;
                    break;
                case AG.Base.Axis.NEG_Y:
                    dt = ductStart.Y.Value;
                    this.Size.Y.Value = this.Size.Y.Value + dt;
                    this.Transform.Translation.Y.Value = this.Transform.Translation.Y.Value - dt * 0.5;
                    break;
                case AG.Base.Axis.NEG_Z:
                    dt = ductStart.Z.Value;
                    this.Size.Z.Value = this.Size.Z.Value + dt;
                    this.Transform.Translation.Z.Value = this.Transform.Translation.Z.Value - dt * 0.5;
                    break;
            }
        }
        /// <summary>
        /// Computes the low corner as centre minus half size on each axis. Translation 5 with Size
        /// 4 gives 3. A negative Size would give a start above the end.
        /// </summary>
        private ACL.TripletComm getObjectStart(ACGI.IGeometryComm obj)
        {
            var result = new ACL.TripletComm();
            result.X.Value = obj.Transform.Translation.X.Value - obj.Size.X.Value * 0.5;
            result.Y.Value = obj.Transform.Translation.Y.Value - obj.Size.Y.Value * 0.5;
            result.Z.Value = obj.Transform.Translation.Z.Value - obj.Size.Z.Value * 0.5;
            return result;
        }
        /// <summary>
        /// Computes the high corner as centre plus half size. Translation 5 with Size 4 gives 7.
        /// </summary>
        private ACL.TripletComm getObjectEnd(ACGI.IGeometryComm obj)
        {
            var result = new ACL.TripletComm();
            result.X.Value = obj.Transform.Translation.X.Value + obj.Size.X.Value * 0.5;
            result.Y.Value = obj.Transform.Translation.Y.Value + obj.Size.Y.Value * 0.5;
            result.Z.Value = obj.Transform.Translation.Z.Value + obj.Size.Z.Value * 0.5;
            return result;
        }
        /// <summary>
        /// Recomputes the bounds with CurrentContext on every translation change, whatever the axis
        /// and the old value.
        /// </summary>
        private void NewDuct_OnTranslationChange(ACGI.AxisDirection axis, double oldValue)
        {
            updateBounds(CurrentContext);
        }
    }
}
