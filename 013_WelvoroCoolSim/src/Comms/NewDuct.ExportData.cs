/*
 * Builds the baffles that a NewDuct contributes to export, as one part of the class. GetExportData
 * finds the room that holds the duct. It adds a ceiling opening when the duct crosses the room's
 * top, then asks the axis-specific intersection helpers which room objects the duct passes
 * through. Unrotated baffles among them are copied and clipped to the duct's box. Rotated ones go
 * through getNewAngledBaffle, which intersects the baffle's line with the duct's cross-section and
 * builds a new baffle spanning it. Each baffle is set fully open and its name carries the duct's
 * export name from GetExportName.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Graphics.Base;

namespace Welvoro.CoolSim.Comms
{
    public partial class NewDuct : GeometryBrickComm
    {
        /// <summary>
        /// Returns the openings the duct cuts through the room: possibly one ceiling opening plus
        /// one entry per intersecting baffle. Objects that are not baffles are ignored. An empty
        /// list means no room was found or nothing qualified.
        /// </summary>
        public List<Baffle> GetExportData(ICommContext context)
        {
            IContainerComm parent = GetNextCommParentByType("CoolSimDoc");
            Room room = null;
            // The room comes from the enclosing CoolSimDoc if there is one, otherwise from the
            // GeometryParent id. If neither is found, an empty list is returned.
            if (parent is CoolSimDoc)
                room = (parent as CoolSimDoc).GetRoom();
            else if (!string.IsNullOrEmpty(GeometryParent))
            {
                IGeometryComm r = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (r != null && r is Room)
                    room = r as Room;
            }

            if (room == null) return new List<Baffle>();

            List<Baffle> baffles = new List<Baffle>();

            // ductStart and ductEnd act as the low and high corners of the duct's box; every
            // overlap and clipping test below compares against them.
            TripletComm ductStart = getObjectStart(this);
            TripletComm ductEnd = getObjectEnd(this);

            // The duct must straddle the ceiling height. Example: room height 3, duct Y from 2.5
            // to 3.5 gives 3.5 > 3 and 2.5 < 3, so an opening is added; a duct lying wholly below
            // or wholly above adds none.
            if(ductEnd.Y.Value > room.Size.Y.Value && ductStart.Y.Value < room.Size.Y.Value)
            {
                // The ceiling opening is a horizontal XZ baffle with the duct's X/Z footprint and
                // centre, placed at the room's height.
                Baffle ceilling = new Baffle();
                ceilling.Plane = BafflePlane.XZ;
                ceilling.AllowFlow.Value = true;
                ceilling.PercentOpenArea.Value = 100;
                string name = GetExportName(context);
                ceilling.Name = @"Ceilling_Opening_" + name;
                ceilling.Size.X.Value = Size.X.Value;
                ceilling.Size.Z.Value = Size.Z.Value;
                ceilling.Transform.Translation.X.Value = Transform.Translation.X.Value;
                ceilling.Transform.Translation.Y.Value = room.Size.Y.Value;
                ceilling.Transform.Translation.Z.Value = Transform.Translation.Z.Value;
                baffles.Add(ceilling);
            }

            // The duct is removed from the candidates so the intersection search cannot report the
            // duct itself.
            List<IGeometryComm> objs = room.GetAllGeometryChildren(context);
            objs.Remove(this);
            List<IGeometryComm> objIntersections = new List<IGeometryComm>();
            // The duct's own Axis picks the helper; positive and negative directions share one
            // search. If Axis matches no case, the list stays empty and the method returns at the
            // next check.
            switch (Axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    objIntersections = getIntersectionsAlongXAxis(objs, context);
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    objIntersections = getIntersectionsAlongYAxis(objs, context);
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    objIntersections = getIntersectionsAlongZAxis(objs, context);
                    break;
            }

            // With no intersections, the ceiling opening, if any, is returned without the
            // clip-and-rename pass below.
            if (objIntersections.Count <= 0) return baffles;

            foreach (IGeometryComm obj in objIntersections)
            {
                if (obj is Baffle)
                {
                    Baffle bafflecheck = obj as Baffle;
                    // A zero angle marks an axis-aligned baffle, which can be handled by box
                    // overlap; any other angle needs the line-intersection path.
                    if (bafflecheck.Transform.Angle.Value == 0)
                    {
                        TripletComm point1 = getObjectStart(obj);
                        TripletComm point2 = getObjectEnd(obj);
                        // Strict box-overlap test on each axis; touching counts as no overlap.
                        // Example: a baffle ending at X=2 against a duct starting at X=2 fails
                        // point2.X <= ductStart.X and is skipped.
                        if (point2.X.Value <= ductStart.X.Value) continue;
                        if (point1.X.Value >= ductEnd.X.Value) continue;

                        if (point2.Y.Value <= ductStart.Y.Value) continue;
                        if (point1.Y.Value >= ductEnd.Y.Value) continue;

                        if (point2.Z.Value <= ductStart.Z.Value) continue;
                        if (point1.Z.Value >= ductEnd.Z.Value) continue;

                        // The copy keeps the original baffle's name. Only a Baffle result is kept;
                        // a null or non-Baffle result is dropped.
                        ICommBase c = bafflecheck.Duplicate(obj.Name);
                        if (c != null && c is Baffle)
                            baffles.Add((Baffle)c);
                    }
                    else
                    {
                        // A null result means the baffle's line meets no edge of the duct's
                        // cross-section, and nothing is added.
                        Baffle baffle  = getNewAngledBaffle(bafflecheck, context);
                        if (baffle != null)
                            baffles.Add(baffle);
                    }
                }
            }

            // Clips each axis-aligned baffle in the list to the duct's box. Baffles with a nonzero
            // angle are left as they are here; the ones built by getNewAngledBaffle are already
            // sized, placed and renamed.
            foreach (Baffle baffle in baffles)
            {
                if (baffle.Transform.Angle.Value == 0)
                {
                    TripletComm point1 = getObjectStart(baffle);
                    TripletComm point2 = getObjectEnd(baffle);
                    // Raising the low corner and lowering the high corner gives the intersection
                    // of the two boxes. Example: baffle X from 0 to 10 in a duct from 2 to 6
                    // becomes 2 to 6.
                    if (point1.X.Value < ductStart.X.Value)
                        point1.X.Value = ductStart.X.Value;
                    if (point1.Y.Value < ductStart.Y.Value)
                        point1.Y.Value = ductStart.Y.Value;
                    if (point1.Z.Value < ductStart.Z.Value)
                        point1.Z.Value = ductStart.Z.Value;

                    if (point2.X.Value > ductEnd.X.Value)
                        point2.X.Value = ductEnd.X.Value;
                    if (point2.Y.Value > ductEnd.Y.Value)
                        point2.Y.Value = ductEnd.Y.Value;
                    if (point2.Z.Value > ductEnd.Z.Value)
                        point2.Z.Value = ductEnd.Z.Value;

                    // Size is recomputed from the clipped corners; in the example above Size.X
                    // becomes 6 - 2 = 4.
                    baffle.Size.X.Value = point2.X.Value - point1.X.Value;
                    baffle.Size.Y.Value = point2.Y.Value - point1.Y.Value;
                    baffle.Size.Z.Value = point2.Z.Value - point1.Z.Value;

                    // Translation is the box centre, the low corner plus half the size; in the
                    // example X becomes 2 + 4 * 0.5 = 4.
                    baffle.Transform.Translation.X.Value = point1.X.Value + baffle.Size.X.Value * 0.5; 
                    baffle.Transform.Translation.Y.Value = point1.Y.Value + baffle.Size.Y.Value * 0.5;
                    baffle.Transform.Translation.Z.Value = point1.Z.Value + baffle.Size.Z.Value * 0.5;

                    baffle.AllowFlow.Value = true;
                    baffle.PercentOpenArea.Value = 100;
                    string name = GetExportName(context);
                    // The duct's export name is appended to the baffle's existing name. The
                    // ceiling opening, which also passes through here when its angle is zero,
                    // already carries that name once.
                    baffle.Name = baffle.Name + "_" + name;

                }

            }

            return baffles;
        }

        /// <summary>
        /// Gives the duct's full name through getFullName, using its Name and the context. The
        /// result is appended to exported baffle names.
        /// </summary>
        public string GetExportName(ICommContext context)
        {
            return getFullName(this, Name, context);
        }

        /// <summary>
        /// Rebuilds a rotated baffle as the part that lies inside the duct, or returns null when
        /// its line misses the duct's cross-section. Along the rotation axis it keeps the baffle's
        /// extent clipped to the duct. Across that axis it spans the chord between the intersection
        /// or corner points found.
        /// </summary>
        private Baffle getNewAngledBaffle(Baffle baffle, ICommContext context)
        {
            Axis axis = baffle.GetRotationAxis();

            // The duct's four cross-section corners and the baffle's end points are taken in the
            // plane across the rotation axis. The indexing below needs at least four duct corners
            // and two baffle points.
            List<TripletComm> ductCorners = getDuct2DCornerPoints(axis, context);
            List<TripletComm> baffleCorners = getBaffle1DCornerPoints(baffle);

            List<TripletComm> IntersectionPnts = new List<TripletComm>();

            // Edge i runs from corner i to corner i + 1, and the last edge wraps from corner 3
            // back to corner 0 to close the rectangle.
            for (int i = 0; i < 4; i++)
            {
                List<TripletComm> ductEdge = new List<TripletComm>();
                ductEdge.Add(ductCorners[i]);
                if (i + 1 == 4)
                    ductEdge.Add(ductCorners[0]);
                else
                    ductEdge.Add(ductCorners[i + 1]);

                TripletComm intersections = new TripletComm();
                // isIntersecting supplies the crossing point through its out parameter, which
                // replaces the TripletComm built just above.
                if (isIntersecting(baffleCorners, ductEdge, axis, out intersections))
                    IntersectionPnts.Add(intersections);
            }

            TripletComm cornerA = baffle.GetBaffleStartPoint();
            TripletComm ductStart = getObjectStart(this);
            TripletComm ductEnd = getObjectEnd(this);

            TripletComm newStart = new TripletComm();
            TripletComm newEnd = new TripletComm();
            TripletComm p1 = new TripletComm();
            TripletComm p2 = new TripletComm();
            TripletComm baffleSize = new TripletComm();

            if (IntersectionPnts.Count == 0)
            {
                return null;
            }
            else if (IntersectionPnts.Count == 1)
            {
                newStart.X.Value = IntersectionPnts[0].X.Value;
                newStart.Y.Value = IntersectionPnts[0].Y.Value;
                newStart.Z.Value = IntersectionPnts[0].Z.Value;

                switch (axis)
                {
                    case Axis.X:
                    case Axis.NEG_X:
                        if (cornerA.Y.Value >= ductStart.Y.Value &&
                            cornerA.Y.Value <= ductEnd.Y.Value &&
                            cornerA.Z.Value >= ductStart.Z.Value &&
                            cornerA.Z.Value <= ductEnd.Z.Value)
                        {
                            p2.Y.Value = cornerA.Y.Value;
                            p2.Z.Value = cornerA.Z.Value;
                        }
                        else
                        {
                            p2.Y.Value = baffleCorners[1].Y.Value;
                            p2.Z.Value = baffleCorners[1].Z.Value;
                        }
                        break;
                    case Axis.Y:
                    case Axis.NEG_Y:
                        if (cornerA.X.Value >= ductStart.X.Value &&
                            cornerA.X.Value <= ductEnd.X.Value &&
                            cornerA.Z.Value >= ductStart.Z.Value &&
                            cornerA.Z.Value <= ductEnd.Z.Value)
                        {
                            p2.X.Value = cornerA.X.Value;
                            p2.Z.Value = cornerA.Z.Value;
                        }
                        else
                        {
                            p2.X.Value = baffleCorners[1].X.Value;
                            p2.Z.Value = baffleCorners[1].Z.Value;
                        }
                        break;
                    case Axis.Z:
                    case Axis.NEG_Z:
                        if (cornerA.X.Value >= ductStart.X.Value &&
                            cornerA.X.Value <= ductEnd.X.Value &&
                            cornerA.Y.Value >= ductStart.Y.Value &&
                            cornerA.Y.Value <= ductEnd.Y.Value)
                        {
                            p2.X.Value = cornerA.X.Value;
                            p2.Y.Value = cornerA.Y.Value;
                        }
                        else
                        {
                            p2.X.Value = baffleCorners[1].X.Value;
                            p2.Y.Value = baffleCorners[1].Y.Value;
                        }
                        break;
                }



            }
            else if (IntersectionPnts.Count == 2)
            {
                newStart.X.Value = IntersectionPnts[0].X.Value;
                newStart.Y.Value = IntersectionPnts[0].Y.Value;
                newStart.Z.Value = IntersectionPnts[0].Z.Value;

                p2.X.Value = IntersectionPnts[1].X.Value;
                p2.Y.Value = IntersectionPnts[1].Y.Value;
                p2.Z.Value = IntersectionPnts[1].Z.Value;
            }
            // newStart and p2 are the two in-plane ends at the axial start; p1 and newEnd copy
            // their cross-section coordinates at the axial end. The axial range cornerA to cornerA
            // + Size is clipped to the duct. Example: cornerA.X = 1, Size.X = 10, duct X from 3 to
            // 8 gives start 3, end 8, size 5.
            switch (axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    newStart.X.Value = cornerA.X.Value;
                    p2.X.Value = cornerA.X.Value;
                    p1.X.Value = cornerA.X.Value + baffle.Size.X.Value;
                    newEnd.X.Value = cornerA.X.Value + baffle.Size.X.Value;

                    p1.Y.Value = p2.Y.Value;
                    p1.Z.Value = p2.Z.Value;

                    newEnd.Y.Value = newStart.Y.Value;
                    newEnd.Z.Value = newStart.Z.Value;

                    if (ductStart.X.Value > newStart.X.Value)
                    {
                        newStart.X.Value = ductStart.X.Value;
                        p2.X.Value = ductStart.X.Value;
                    }
                    if (ductEnd.X.Value < p1.X.Value)
                    {
                        p1.X.Value = ductEnd.X.Value;
                        newEnd.X.Value = ductEnd.X.Value;
                    }

                    baffleSize.X.Value = Math.Abs(newEnd.X.Value - newStart.X.Value);
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    newStart.Y.Value = cornerA.Y.Value;
                    p2.Y.Value = cornerA.Y.Value;
                    p1.Y.Value = cornerA.Y.Value + baffle.Size.Y.Value;
                    newEnd.Y.Value = cornerA.Y.Value + baffle.Size.Y.Value;

                    p1.X.Value = p2.X.Value;
                    p1.Z.Value = p2.Z.Value;

                    newEnd.X.Value = newStart.X.Value;
                    newEnd.Z.Value = newStart.Z.Value;

                    if (ductStart.Y.Value > newStart.Y.Value)
                    {
                        newStart.Y.Value = ductStart.Y.Value;
                        p2.Y.Value = ductStart.Y.Value;
                    }
                    if (ductEnd.Y.Value < p1.Y.Value)
                    {
                        p1.Y.Value = ductEnd.Y.Value;
                        newEnd.Y.Value = ductEnd.Y.Value;
                    }

                    baffleSize.Y.Value = Math.Abs(newEnd.Y.Value - newStart.Y.Value);
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    newStart.Z.Value = cornerA.Z.Value;
                    p2.Z.Value = cornerA.Z.Value;
                    p1.Z.Value = cornerA.Z.Value + baffle.Size.Z.Value;
                    newEnd.Z.Value = cornerA.Z.Value + baffle.Size.Z.Value;

                    p1.X.Value = p2.X.Value;
                    p1.Y.Value = p2.Y.Value;

                    newEnd.X.Value = newStart.X.Value;
                    newEnd.Y.Value = newStart.Y.Value;

                    if (ductStart.Z.Value > newStart.Z.Value)
                    {
                        newStart.Z.Value = ductStart.Z.Value;
                        p2.Z.Value = ductStart.Z.Value;
                    }
                    if (ductEnd.Z.Value < p1.Z.Value)
                    {
                        p1.Z.Value = ductEnd.Z.Value;
                        newEnd.Z.Value = ductEnd.Z.Value;
                    }

                    baffleSize.Z.Value = Math.Abs(newEnd.Z.Value - newStart.Z.Value);

                    break;
            }

            // newStart and p2 share the axial coordinate, so this distance is the chord across the
            // duct. Example: (0,1,2) to (0,4,6) gives sqrt(0 + 9 + 16) = 5.
            double distXYZ = Math.Sqrt((p2.X.Value - newStart.X.Value) * (p2.X.Value - newStart.X.Value) +
                    (p2.Y.Value - newStart.Y.Value) * (p2.Y.Value - newStart.Y.Value) +
                    (p2.Z.Value - newStart.Z.Value) * (p2.Z.Value - newStart.Z.Value));
                    
            // The chord length goes into one cross-axis size and the other is set to zero, giving
            // a flat baffle. The baffle's Plane picks which: for X or Y rotation an XY plane uses
            // the other in-plane axis; for Z rotation an XZ plane uses X.
            switch (axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    if (baffle.Plane == BafflePlane.XY)
                    {
                        baffleSize.Y.Value = distXYZ;
                        baffleSize.Z.Value = 0;
                    }
                    else
                    {
                        baffleSize.Y.Value = 0;
                        baffleSize.Z.Value = distXYZ;
                    }

                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    if (baffle.Plane == BafflePlane.XY)
                    {
                        baffleSize.X.Value = distXYZ;
                        baffleSize.Z.Value = 0;
                    }
                    else
                    {
                        baffleSize.X.Value = 0;
                        baffleSize.Z.Value = distXYZ;
                    }

                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    if (baffle.Plane == BafflePlane.XZ)
                    {
                        baffleSize.X.Value = distXYZ;
                        baffleSize.Y.Value = 0;
                    }
                    else
                    {
                        baffleSize.X.Value = 0;
                        baffleSize.Y.Value = distXYZ;
                    }

                    break;
            }


            //Create new Baffle. Keep the center on the duct intersection
            TripletComm newTrans = new TripletComm();
            // newStart and p1 are opposite corners of the rebuilt rectangle, one at the axial
            // start and one at the axial end, so their midpoint is its centre.
            newTrans.X.Value = (p1.X.Value + newStart.X.Value) / 2;
            newTrans.Y.Value = (p1.Y.Value + newStart.Y.Value) / 2;
            newTrans.Z.Value = (p1.Z.Value + newStart.Z.Value) / 2;

            string name = GetExportName(context);
            // The copy keeps the original's settings except for the size, position, flow and open
            // area set below; its name gets the duct's export name appended.
            Baffle baffleNew = baffle.Duplicate(baffle.Name + "_" + name) as Baffle;
            baffleNew.Size.X.Value = baffleSize.X.Value;
            baffleNew.Size.Y.Value = baffleSize.Y.Value;
            baffleNew.Size.Z.Value = baffleSize.Z.Value;
            baffleNew.Transform.Translation.X.Value = newTrans.X.Value;
            baffleNew.Transform.Translation.Y.Value = newTrans.Y.Value;
            baffleNew.Transform.Translation.Z.Value = newTrans.Z.Value;

            // Like the axis-aligned openings, the rebuilt baffle is fully open and lets flow
            // through.
            baffleNew.AllowFlow.Value = true;
            baffleNew.PercentOpenArea.Value = 100;

            return baffleNew;

        }


    }
}
