/*
 * Gives the duct its geometry, naming and teardown helpers. Baffle and duct extents are flattened
 * into the plane at right angles to a chosen axis, and a parametric test then finds where a baffle
 * segment crosses a duct edge, mapping the crossing back into 3D. Names are built by walking
 * GetGeometryParent upward and joining duct names with underscores, in one form with every
 * enclosing duct and one that leaves out the duct sitting directly in a Room. CloseOut on the root
 * duct closes direct-edit dialog entries tagged with any of its geometry children, and the two
 * Subducts walkers re-link or strip child geometry recursively.
 */
using System.Collections.Generic;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Graphics.Base;
using Welvoro.Comm;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using System.Numerics;
using static Welvoro.CoolSim.Comms.Baffle;
using Welvoro.RSFLib;
using Welvoro.CoolSimRSFLib;

namespace Welvoro.CoolSim.Comms
{
    public partial class NewDuct : GeometryBrickComm
    {
        public enum DuctRepairMode
        {
            Translate,
            ModifySize
        }


        /// <summary>
        /// Returns two points taken from the baffle's rotated min/max bounds, keeping only the two
        /// coordinates that lie across the rotation axis.
        /// </summary>
        private List<TripletComm> getBaffle1DCornerPoints(Baffle baffle)
        {
            List<DoubleTriple> aquireBounds = baffle.GetRotatedBaffleMinMaxPoints();

            TripletComm point1 = new TripletComm();
            TripletComm point2 = new TripletComm();

            // The coordinate along the rotation axis is never assigned, so both points keep
            // whatever a new TripletComm holds there. The switch has no default, so any other axis
            // value leaves both points unset.
            switch (baffle.GetRotationAxis())
            {
                case Axis.X:
                case Axis.NEG_X:
                    point1.Y.Value = aquireBounds[0].Y;
                    point1.Z.Value = aquireBounds[0].Z;
                    point2.Y.Value = aquireBounds[1].Y;
                    point2.Z.Value = aquireBounds[1].Z;
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    point1.X.Value = aquireBounds[0].X;
                    point1.Z.Value = aquireBounds[0].Z;
                    point2.X.Value = aquireBounds[1].X;
                    point2.Z.Value = aquireBounds[1].Z;
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    point1.X.Value = aquireBounds[0].X;
                    point1.Y.Value = aquireBounds[0].Y;
                    point2.X.Value = aquireBounds[1].X;
                    point2.Y.Value = aquireBounds[1].Y;
                    break;
            }

            return new List<TripletComm> { point1, point2 };
        }


        /// <summary>
        /// Builds the duct's rectangle in the plane at right angles to axis from getObjectStart and
        /// getObjectEnd, again leaving the axis coordinate unassigned.
        /// </summary>
        private List<TripletComm> getDuct2DCornerPoints(Axis axis, ICommContext context)
        {
            List<TripletComm> returnList = new List<TripletComm>();
            TripletComm point1 = new TripletComm();
            TripletComm point2 = new TripletComm();
            TripletComm point3 = new TripletComm();
            TripletComm point4 = new TripletComm();
            TripletComm ductStart = getObjectStart(this);
            TripletComm ductEnd = getObjectEnd(this);

            // Corners go start/start, start/end, end/end, end/start, so each pair of neighbours,
            // and the last with the first, shares one coordinate and forms one edge of the
            // rectangle.
            switch (axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    point1.Y.Value = ductStart.Y.Value;
                    point1.Z.Value = ductStart.Z.Value;
                    point2.Y.Value = ductStart.Y.Value;
                    point2.Z.Value = ductEnd.Z.Value;
                    point3.Y.Value = ductEnd.Y.Value;
                    point3.Z.Value = ductEnd.Z.Value;
                    point4.Y.Value = ductEnd.Y.Value;
                    point4.Z.Value = ductStart.Z.Value;
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    point1.X.Value = ductStart.X.Value;
                    point1.Z.Value = ductStart.Z.Value;
                    point2.X.Value = ductStart.X.Value;
                    point2.Z.Value = ductEnd.Z.Value;
                    point3.X.Value = ductEnd.X.Value;
                    point3.Z.Value = ductEnd.Z.Value;
                    point4.X.Value = ductEnd.X.Value;
                    point4.Z.Value = ductStart.Z.Value;
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    point1.X.Value = ductStart.X.Value;
                    point1.Y.Value = ductStart.Y.Value;
                    point2.X.Value = ductStart.X.Value;
                    point2.Y.Value = ductEnd.Y.Value;
                    point3.X.Value = ductEnd.X.Value;
                    point3.Y.Value = ductEnd.Y.Value;
                    point4.X.Value = ductEnd.X.Value;
                    point4.Y.Value = ductStart.Y.Value;
                    break;
            }

            returnList.Add(point1);
            returnList.Add(point2);
            returnList.Add(point3);
            returnList.Add(point4);

            return returnList;
        }


        /// <summary>
        /// Tests two 2D segments, each given by the first two entries of its list. On a hit it
        /// returns true and writes the crossing into intersectingPoint. On a miss it returns false
        /// and leaves that point as newly constructed.
        /// </summary>
        private bool isIntersecting(List<TripletComm> baffleLine, List<TripletComm> ductLine, Axis axis, out TripletComm intersectingPoint){
            intersectingPoint = new TripletComm();

            PairComm p1 = new PairComm();
            PairComm p2 = new PairComm();

            PairComm p3 = new PairComm();
            PairComm p4 = new PairComm();

            // Projects both segments into the same two coordinates used by the corner helpers,
            // with p1-p2 as the baffle segment and p3-p4 as the duct segment.
            switch (axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    p1.X.Value = baffleLine[0].Y.Value;
                    p1.Y.Value = baffleLine[0].Z.Value;
                    p2.X.Value = baffleLine[1].Y.Value;
                    p2.Y.Value = baffleLine[1].Z.Value;

                    p3.X.Value = ductLine[0].Y.Value;
                    p3.Y.Value = ductLine[0].Z.Value;
                    p4.X.Value = ductLine[1].Y.Value;
                    p4.Y.Value = ductLine[1].Z.Value;
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    p1.X.Value = baffleLine[0].X.Value;
                    p1.Y.Value = baffleLine[0].Z.Value;
                    p2.X.Value = baffleLine[1].X.Value;
                    p2.Y.Value = baffleLine[1].Z.Value;

                    p3.X.Value = ductLine[0].X.Value;
                    p3.Y.Value = ductLine[0].Z.Value;
                    p4.X.Value = ductLine[1].X.Value;
                    p4.Y.Value = ductLine[1].Z.Value;
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    p1.X.Value = baffleLine[0].X.Value;
                    p1.Y.Value = baffleLine[0].Y.Value;
                    p2.X.Value = baffleLine[1].X.Value;
                    p2.Y.Value = baffleLine[1].Y.Value;

                    p3.X.Value = ductLine[0].X.Value;
                    p3.Y.Value = ductLine[0].Y.Value;
                    p4.X.Value = ductLine[1].X.Value;
                    p4.Y.Value = ductLine[1].Y.Value;
                    break;
            }


            // This is the 2D cross product of the two direction vectors. Zero means the segments
            // are parallel or collinear, and that case is reported as no intersection, even for
            // overlapping collinear segments.
            double denominator = ((p4.Y.Value - p3.Y.Value) * (p2.X.Value - p1.X.Value)) - ((p4.X.Value - p3.X.Value) * (p2.Y.Value - p1.Y.Value));
            if (denominator == 0)
            {
                return false;
            }

            // ua and ub are the fractions along the baffle and duct segments where the infinite
            // lines meet. For baffle (0,0)-(2,2) and duct (0,2)-(2,0), the denominator is -8 and
            // ua = ub = -4 / -8 = 0.5.
            double ua = (((p4.X.Value - p3.X.Value) * (p1.Y.Value - p3.Y.Value)) - ((p4.Y.Value - p3.Y.Value) * (p1.X.Value - p3.X.Value))) / denominator;
            double ub = (((p2.X.Value - p1.X.Value) * (p1.Y.Value - p3.Y.Value)) - ((p2.Y.Value - p1.Y.Value) * (p1.X.Value - p3.X.Value))) / denominator;

            // The bounds are inclusive, so a crossing exactly at a segment endpoint (0 or 1) still
            // counts as an intersection.
            if (ua < 0 || ua > 1)
            {
                return false;
            }

            if (ub < 0 || ub > 1)
            {
                return false;
            }

            // Interpolates along the baffle segment. In the example above this gives x = 0 + 0.5*2
            // = 1 and y = 1.
            double x = p1.X.Value + ua * (p2.X.Value - p1.X.Value);
            double y = p1.Y.Value + ua * (p2.Y.Value - p1.Y.Value);

            // Writes the 2D result back into the same two coordinates it was read from. The axis
            // coordinate is left as constructed.
            switch (axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    intersectingPoint.Y.Value = x;
                    intersectingPoint.Z.Value = y;
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    intersectingPoint.X.Value = x;
                    intersectingPoint.Z.Value = y;
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    intersectingPoint.X.Value = x;
                    intersectingPoint.Y.Value = y;
                    break;
            }
            return true;
        }


        /// <summary>
        /// Prefixes the name with each ancestor that is a NewDuct, recursing until the parent is
        /// something else. For root A holding B holding C, calling this on C with "C" yields "B_C"
        /// and then "A_B_C".
        /// </summary>
        private string getFullName(NewDuct duct, string name, ICommContext context)
        {
            string returnString = name;

            IGeometryComm parent = duct.GetGeometryParent(context);

            if(parent is NewDuct)
            {
                returnString = parent.Name + "_" + returnString;
                returnString = getFullName((NewDuct) parent, returnString, context);
            }

            return returnString;
        }


        /// <summary>
        /// Starts the root-skipping name walk from this duct's own Name.
        /// </summary>
        public string GetNameWithoutRootDuct(ICommContext context)
        {
            return getFullNameWithoutRootDuct(this, this.Name, context);
        }



        /// <summary>
        /// Works like getFullName but adds no prefix for a parent whose own parent is a Room. With
        /// A in a Room holding B holding C, C gives "B_C". If the top duct is not in a Room, its
        /// name is still included.
        /// </summary>
        private string getFullNameWithoutRootDuct(NewDuct duct, string name, ICommContext context)
        {
            string returnString = name;

            IGeometryComm parent = duct.GetGeometryParent(context);

            if(parent is NewDuct)
            {
                // The parent is skipped from the name, but the recursion still continues through
                // it.
                if (!(parent.GetGeometryParent(context) is Room))
                {
                    returnString = parent.Name + "_" + returnString;
                }
                returnString = getFullNameWithoutRootDuct((NewDuct)parent, returnString, context);
            }

            return returnString;
        }

        protected override string getBaseName()
        {
            return "DT";
        }


        /// <summary>
        /// Only the root duct clears dialog entries. Every duct, root or not, then finishes with
        /// base.closeOut.
        /// </summary>
        public override void CloseOut(ICommContext context)
        {
            NewDuct root = GetRootDuct(this, context);
            if (root == this)
            {
                List<ICommBase> toRemove = new List<ICommBase>();
                // Takes the first entry of the application's "Dialogs" item and reads its
                // "DirectEditDialogs" view. The explicit casts throw if any of these objects has a
                // different type.
                List<ICommBase> pickablesInDialogs = ((IViewSpec)((IViewSpec)((IGuiSpecSystem)context.CurrentApplication["Dialogs"])[0])["DirectEditDialogs"]).GetCommChildren<ICommBase>(true);

                // Nested scan: each geometry child under the root is compared by GUID with every
                // dialog pickable's Tag.
                foreach (IGeometryComm child in root.GetAllGeometryChildren(context))
                {
                    foreach(ICommBase pickable in pickablesInDialogs)
                    {
                        if(pickable.Tag != null)
                        {
                            // A Tag that is not an ICommBase becomes null here and fails the
                            // IGuidComm check, so it is skipped.
                            ICommBase pickableTag = pickable.Tag as ICommBase;
                            if (pickableTag is IGuidComm)
                            {
                                if (((IGuidComm)pickableTag).GUID == child.GUID)
                                {
                                    toRemove.Add(pickable);
                                }
                            }
                        }
                    }
                }

                // Matches are gathered first and closed afterwards, so no pickable's CloseOut runs
                // while the nested loops are still enumerating.
                foreach(ICommBase rem in toRemove)
                {
                    rem.CloseOut(context);
                }
            }
            
            base.closeOut(context);
        }


        /// <summary>
        /// Depth-first over Subducts.Children. Each nested duct re-links its own subtree before its
        /// GeometryParent is set to this duct's GUID. Subducts is not null-checked here.
        /// </summary>
        public void SetParentforDucts()
        {
            foreach (IGeometryComm child in Subducts.Children)
            {
                if (child is NewDuct)
                    ((NewDuct)child).SetParentforDucts();
                
                child.GeometryParent = this.GUID;
            }
        }


        /// <summary>
        /// Returns at once when Subducts is null. Otherwise, for each child, it re-links the
        /// child's own subducts and then detaches the child through Remove and RemoveChildGeometry
        /// by its GUID.
        /// </summary>
        public void RemoveWholeDuctHierarchy()
        {
            if (Subducts == null)
                return;
            
            foreach (IGeometryComm child in Subducts.Children)
            {
                if (child is NewDuct)
                    ((NewDuct)child).SetParentforDucts();

                Remove(child);
                RemoveChildGeometry(child.GUID);
                // ClearAll runs once per child inside the loop, not once after it.
                ClearAll();
            }
        }
    }
}
