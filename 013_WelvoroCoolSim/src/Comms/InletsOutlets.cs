/*
 * Models an inlet or outlet panel as a flat box inside a room: it loads size, position, colour and
 * flow settings from the legacy document, draws the panel with a frame and an optional edge
 * highlight, and lets the panel be tilted about one of its edges. Tilting runs through three
 * steps. computeCornerPointsWRTPlane fills m_cornerPoints and the pivot m_rotationEdgeMinPoint for
 * the current Plane and RotationEdge; rotatePoints turns those corners about the pivot using
 * GetRotationMatrix and MatrixMultiplication; computeBoundingBox reduces them to an axis-aligned
 * box. UpdateRotation, SetBaffleStartPoint and SetBaffleDimensions chain these steps, first
 * undoing the tilt with an angle of 0 and then reapplying it. repair and clipObject keep the panel
 * inside the room region chosen by Location and flatten it onto its Plane. The rotation edge lives
 * only as the "Rotation Edge" string child, so every read of RotationEdge parses it again.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// Geometry brick for one panel. The named child values added in the constructor hold the flow
    /// settings and the rotation edge, while Size and Transform describe the box the panel
    /// occupies.
    /// </summary>
    public class InletsOutlets : GeometryBrickComm
    {
        private const double m_virtualWidth = 0.0254;

        /// <summary>
        /// Pivot corner for the tilt. Each per-plane corner method copies one of its four corners
        /// here. rotatePoints subtracts it before rotating and adds it back after, so this corner
        /// stays fixed. The field is readonly, but its X, Y and Z values are overwritten in place
        /// on every corner computation.
        /// </summary>
        private readonly TripletComm m_rotationEdgeMinPoint = new TripletComm();
        /// <summary>
        /// Four unrotated corners, p1 to p4 in that order. The per-plane corner methods rebuild it
        /// by clearing the list and adding exactly four points. clipObject replaces it with the
        /// result of GetCornerPointsForRotatedBaffle, which is a fresh empty list at angle 0.
        /// rotatePoints then recomputes the corners the next time it finds the list empty.
        /// </summary>
        private List<TripletComm> m_cornerPoints = new List<TripletComm>();

        private InletsOutletsLocation m_inletsOutletsLocation;
        private InletsOutletsPlane m_inletsOutletsPlane;
        private bool m_useEndPoints;
        private int m_rotateSign;
        private Axis m_axis;
        private bool m_highlightRotationEdge;
        /// <summary>
        /// Axis-aligned box of the rotated corners, kept from the last UpdateRotation call on a
        /// non-Custom plane.
        /// </summary>
        private CBTuple<DoubleTriple> bBox;

        #region Properties

        /// <summary>
        /// Typed view of the "Allow Flow" child created in the constructor; RefreshFromLegacy fills
        /// it from the legacy allow-flow flag.
        /// </summary>
        public BoolComm AllowFlow
        {
            get { return (BoolComm) this["Allow Flow"]; }
        }

        /// <summary>
        /// Derives the sign from m_axis: X, Y or Z give 1, and NEG_X, NEG_Y or NEG_Z give -1. The
        /// getter writes that result back into m_rotateSign. For any other axis value it returns
        /// whatever was last stored, which is -1 from the constructor until the setter changes it.
        /// </summary>
        public int RotateSign
        {
            get
            {
                if (m_axis == Axis.X || m_axis == Axis.Y || m_axis == Axis.Z)
                {
                    return m_rotateSign = 1;
                }
                if (m_axis == Axis.NEG_X || m_axis == Axis.NEG_Y || m_axis == Axis.NEG_Z)
                {
                    return m_rotateSign = -1;
                }
                return m_rotateSign;
            }
            set { m_rotateSign = value; }
        }

        /// <summary>
        /// Open-area percentage. The constructor creates this child with a range of 0 to 100, and
        /// RefreshFromLegacy copies the legacy value into it.
        /// </summary>
        public DoubleComm PercentOpenArea
        {
            get { return (DoubleComm) this["Percent Open Area"]; }
        }


        /// <summary>
        ///     The InletsOutlets location.
        /// </summary>
        [Category("InletsOutlets")]
        [Description("The InletsOutlets location.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool UseEndPoints
        {
            // Plain backing field. The constructor starts it at false, and
            // getClassDefaultPropertyNames lists it as "UseEndPoints".
            get { return m_useEndPoints; }
            set { m_useEndPoints = value; }
        }

        /// <summary>
        ///     The InletsOutlets location.
        /// </summary>
        [Category("InletsOutlets")]
        [Description("The InletsOutlets location.")]
        [StateProperty(FieldTypes.Text)]
        public virtual InletsOutletsLocation Location
        {
            // Location picks the region the panel is kept within, both in isBoundOutsideRoom and
            // in repair. Custom uses the room's full bounds, InRoom the room bounds, InCeiling the
            // ceiling return bounds, and any other value the plenum supply bounds.
            get { return m_inletsOutletsLocation; }
            set { m_inletsOutletsLocation = value; }
        }

        /// <summary>
        ///     The InletsOutlets plane.
        /// </summary>
        [Category("InletsOutlets")]
        [Description("The InletsOutlets plane.")]
        [StateProperty(FieldTypes.Text)]
        public virtual InletsOutletsPlane Plane
        {
            // Plane decides which corner layout, highlight placement, frame margin and flattening
            // axis apply. RefreshFromLegacy sets it from whichever extent is near zero, and the
            // constructor starts it at XY. Custom skips the corner and rotation math in GetBounds
            // and UpdateRotation.
            get { return m_inletsOutletsPlane; }
            set { m_inletsOutletsPlane = value; }
        }

        /// <summary>
        ///     The InletsOutlets Roatation Edge.
        /// </summary>
        [Category("InletsOutlets")]
        [Description("The InletsOutlets Roatation Edge.")]
        [StateProperty(FieldTypes.Text)]
        public InletsOutletsEdge RotationEdge
        {
            // Parses the stored string on each read. The match is exact and case-sensitive, so
            // "X-Start" gives X_Start_Edge, while "x-start", an empty string or any other text
            // falls to the default and gives Unknown_Edge.
            get
            {
                var rotateEdge = default(InletsOutletsEdge);
                switch (((StringComm) this["Rotation Edge"]).Value)
                {
                    case "X-Start":
                        rotateEdge = InletsOutletsEdge.X_Start_Edge;
                        break;
                    case "Y-Start":
                        rotateEdge = InletsOutletsEdge.Y_Start_Edge;
                        break;
                    case "Z-Start":
                        rotateEdge = InletsOutletsEdge.Z_Start_Edge;
                        break;
                    case "X-End":
                        rotateEdge = InletsOutletsEdge.X_End_Edge;
                        break;
                    case "Y-End":
                        rotateEdge = InletsOutletsEdge.Y_End_Edge;
                        break;
                    case "Z-End":
                        rotateEdge = InletsOutletsEdge.Z_End_Edge;
                        break;
                    case "Unknown":
                        rotateEdge = InletsOutletsEdge.Unknown_Edge;
                        break;
                    default:
                        rotateEdge = InletsOutletsEdge.Unknown_Edge;
                        break;
                }
                return rotateEdge;
            }
            // Writes the string form that the getter parses back, so a set followed by a get
            // returns the same edge. Unknown_Edge and any enum value not listed both store
            // "Unknown". computeCornerPointsWRTPlane and ComputeSelectedEdge assign through here,
            // so those calls change the stored child value as a side effect.
            set
            {
                switch (value)
                {
                    case InletsOutletsEdge.X_Start_Edge:
                        ((StringComm) this["Rotation Edge"]).Value = "X-Start";
                        break;
                    case InletsOutletsEdge.X_End_Edge:
                        ((StringComm) this["Rotation Edge"]).Value = "X-End";
                        break;
                    case InletsOutletsEdge.Y_Start_Edge:
                        ((StringComm) this["Rotation Edge"]).Value = "Y-Start";
                        break;
                    case InletsOutletsEdge.Y_End_Edge:
                        ((StringComm) this["Rotation Edge"]).Value = "Y-End";
                        break;
                    case InletsOutletsEdge.Z_Start_Edge:
                        ((StringComm) this["Rotation Edge"]).Value = "Z-Start";
                        break;
                    case InletsOutletsEdge.Z_End_Edge:
                        ((StringComm) this["Rotation Edge"]).Value = "Z-End";
                        break;
                    case InletsOutletsEdge.Unknown_Edge:
                        ((StringComm) this["Rotation Edge"]).Value = "Unknown";
                        break;
                    default:
                        ((StringComm) this["Rotation Edge"]).Value = "Unknown";
                        break;
                }
            }
        }

        /// <summary>
        /// Plain flag. SetBaffleStartPoint and SetBaffleDimensions reset it to false, and
        /// updateEngine decides whether to draw the highlight from RotationEdge rather than from
        /// this flag.
        /// </summary>
        public bool HighlightRotationEdge
        {
            get { return m_highlightRotationEdge; }
            set { m_highlightRotationEdge = value; }
        }

        #endregion

        /// <summary>
        /// Registers the named children that AllowFlow, RotationEdge and PercentOpenArea look up by
        /// string, so those names must match exactly. The edge starts as "Unknown", so no highlight
        /// is drawn until an edge is chosen, and the sign starts at -1.
        /// </summary>
        public InletsOutlets()
        {
            SmallIconResource = "";
            Add("Allow Flow", new BoolComm());
            Add("Rotation Edge", new StringComm("Unknown"));
            Add(new DoubleComm
            {
                Name = "Percent Open Area",
                RangeMin = 0.0,
                RangeMax = 100.0
            });
            m_useEndPoints = false;
            this.m_rotateSign = -1;
            Plane = InletsOutletsPlane.XY;
            Add("Highlight InletsOutlets Rotation Edge", new BoolComm());
        }

        /// <summary>
        /// Returns the axis-aligned box the panel occupies. Unrotated or Custom-plane panels use
        /// the centre and size directly. Tilted panels on the other planes go through the corner,
        /// rotation and bounding-box steps, which also refresh m_cornerPoints and the pivot and may
        /// assign a default RotationEdge.
        /// </summary>
        public override CBTuple<DoubleTriple> GetBounds(ICommContext context)
        {
            var cbTuple = new CBTuple<DoubleTriple>();
            var min = new DoubleTriple();
            var max = new DoubleTriple();

            // Unrotated and custom-plane panels use the plain axis-aligned box around the centre;
            // a panel 2 wide centred at X = 5 spans 4 to 6.
            if (Transform.Angle.Value == 0 || Plane == InletsOutletsPlane.Custom)
            {
                min.X = Transform.Translation.X.Value - Size.X.Value * 0.5;
                min.Y = Transform.Translation.Y.Value - Size.Y.Value * 0.5;
                min.Z = Transform.Translation.Z.Value - Size.Z.Value * 0.5;
                max.X = min.X + Size.X.Value;
                max.Y = min.Y + Size.Y.Value;
                max.Z = min.Z + Size.Z.Value;
                cbTuple.First = min;
                cbTuple.Second = max;
                return cbTuple;
            }
            // Corner computation must come first, because rotatePoints works from m_cornerPoints
            // and m_rotationEdgeMinPoint, which this call refreshes for the current angle, plane
            // and edge.
            computeCornerPointsWRTPlane();
            var list = rotatePoints(m_cornerPoints);
            return computeBoundingBox(list);
        }

        /// <summary>
        ///     Refresh CoolSimDoc state from the CoolSim V2 document.
        /// </summary>
        /// <remarks>
        ///     The primary purpose is to allow us to read CoolSimV2 state directly when we
        ///     are talking to a geometry object. In this case compensation for legacy bound
        ///     centered coordinates is also performed.
        /// </remarks>
        [LaunchableMethod("Geometry")]
        public override void RefreshFromLegacy(ICommContext context)
        {
            // Archival items keep their name and stay attached. All other items first take their
            // existence, visibility and name from the legacy document.
            if (!IsArchivalItem)
            {
                // The flags and the name are read by fixed key from Legacy, and each cast expects
                // the key to hold the matching Comm type.
                IsGeometryActive = ((BoolComm) Legacy["InletsOutlets Existence Flag"]).Value;
                IsGeometryVisible = ((BoolComm) Legacy["InletsOutlets Visibility Flag"]).Value;
                var legacyName = ((StringComm) Legacy["InletsOutlets Name"]).Value;

                // A panel that is inactive or has no legacy name is detached from its parent and
                // from its geometry parent, and is recycled when the application runs in debug
                // mode. The method then returns before any size or position is read.
                if (!IsGeometryActive || string.IsNullOrEmpty(legacyName))
                {
                    RemoveFromParent();
                    // GeometryParent holds the parent's GUID. It is cleared after the parent drops
                    // this child, so the link is removed on both sides.
                    if (!string.IsNullOrEmpty(GeometryParent))
                    {
                        GetGeometryParent(context).RemoveChildGeometry(GUID);
                        GeometryParent = "";
                    }
                    if (context.CurrentMainApplication.IsRunningInDebugMode(context))
                    {
                        context.CurrentMainApplication.GetRecycleLibrary().RecycleObject(this, context);
                    }
                    return;
                }

                // Keeps the legacy name unless the parent already holds an item with that name; in
                // that case the parent supplies the next free name built from it.
                Name = string.IsNullOrEmpty(legacyName)
                    ? Parent.GetNextAvailableName(getCommonName())
                    : Parent.Contains(legacyName)
                        ? Parent.GetNextAvailableName(legacyName)
                        : legacyName;
            }

            // From here on the code runs for archival items as well as for live ones.
            AllowFlow.Value = ((BoolComm) Legacy["InletsOutlets Allow Flow Flag"]).Value;
            PercentOpenArea.Value = ((DoubleComm) Legacy["InletsOutlets Percent Open Area"]).Value;
            // The start and end corners are read from six separate legacy values, one per axis.
            var start = new Vec3<double>
            {
                X = ((DoubleComm) Legacy["InletsOutlets Start X"]).Value,
                Y = ((DoubleComm) Legacy["InletsOutlets Start Y"]).Value,
                Z = ((DoubleComm) Legacy["InletsOutlets Start Z"]).Value
            };
            var end = new Vec3<double>
            {
                X = ((DoubleComm) Legacy["InletsOutlets End X"]).Value,
                Y = ((DoubleComm) Legacy["InletsOutlets End Y"]).Value,
                Z = ((DoubleComm) Legacy["InletsOutlets End Z"]).Value
            };
            // Legacy data stores two opposite corners; the size is their difference and the centre
            // their midpoint. For start (1, 2, 3) and end (3, 2, 7) this gives size (2, 0, 4) and
            // centre (2, 2, 5). The difference is not made absolute, so an end below its start
            // gives a negative extent.
            Size.X.Value = end.X - start.X;
            Size.Y.Value = end.Y - start.Y;
            Size.Z.Value = end.Z - start.Z;
            Transform.Translation.X.Value = 0.5 * (start.X + end.X);
            Transform.Translation.Y.Value = 0.5 * (start.Y + end.Y);
            Transform.Translation.Z.Value = 0.5 * (start.Z + end.Z);
            // The first near-zero extent picks the plane, with X tested before Y; in the example
            // above Size.Y is 0, so Plane becomes XZ. A panel flat in Z, or one with no zero
            // extent at all, falls through to XY.
            if (GeometryComm.compareIsClose(Size.X.Value, 0.0))
            {
                Plane = InletsOutletsPlane.YZ;
            }
            else if (GeometryComm.compareIsClose(Size.Y.Value, 0.0))
            {
                Plane = InletsOutletsPlane.XZ;
            }
            else
            {
                Plane = InletsOutletsPlane.XY;
            }

            // Colour is copied one channel at a time, alpha included.
            Color.R.Value = ((ColorComm) Legacy["InletsOutlets Color"]).R.Value;
            Color.G.Value = ((ColorComm) Legacy["InletsOutlets Color"]).G.Value;
            Color.B.Value = ((ColorComm) Legacy["InletsOutlets Color"]).B.Value;
            Color.A.Value = ((ColorComm) Legacy["InletsOutlets Color"]).A.Value;

            // The base call comes last, after size, position, plane and colour are set.
            base.RefreshFromLegacy(context);
        }

        #region Updating

        /// <summary>
        /// Draws the panel only when it is active and not being edited. It builds a box carrying
        /// name, colour, size, centre and an axis-angle rotation, adds a frame child and, for a
        /// known rotation edge, a cylinder child on that edge, then hands the box to CreateObject.
        /// </summary>
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            if (IsGeometryActive && !IsEditing)
            {
                var displayOffset = getDisplayOffset(context);
                var box = new BoxObject
                {
                    TextFaces = AlignFaces.Bottom | AlignFaces.Right | AlignFaces.Front
                };
                // Math.Max with minSize 0 turns a negative extent into 0. A component that ends up
                // at or below minSize then passes the matching check below, and half of its box
                // size is added to the display offset.
                var minSize = 0.0;
                box.Name = Name;
                box.Color = new Color(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
                box.Size.Set(Math.Max(Size.X.Value, minSize), Math.Max(Size.Y.Value, minSize), Math.Max(Size.Z.Value, minSize));
                if (box.Size.X <= minSize)
                {
                    displayOffset.First += box.Size.X * 0.5;
                }
                if (box.Size.Y <= minSize)
                {
                    displayOffset.Second += box.Size.Y * 0.5;
                }
                if (box.Size.Z <= minSize)
                {
                    displayOffset.Third += box.Size.Z * 0.5;
                }
                // The box is placed at the centre plus the offset from getDisplayOffset, so the
                // drawn position can differ from Transform.Translation.
                box.Translation.Set(Transform.Translation.X.Value + displayOffset.First,
                    Transform.Translation.Y.Value + displayOffset.Second,
                    Transform.Translation.Z.Value + displayOffset.Third);
                // Transform.Angle holds degrees; multiplying by pi/180 gives radians, so 90
                // becomes about 1.5708.
                var angleRads = Transform.Angle.Value * 0.017453292519943295;
                // The box rotation is axis-angle, using Transform.Axis as ComputeSelectedEdge sets
                // it for the chosen edge.
                box.Rotation.Set(Transform.Axis.X.Value, Transform.Axis.Y.Value, Transform.Axis.Z.Value, angleRads);

                var applicationComm = context.CurrentApplication.IsRunningInDebugMode(context);
                var frame = new FrameObject();
                frame.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
                frame.Translation.Set(0.0, 0.0, 0.0);
                // The frame margin scales with the panel's extent along the axis the plane selects
                // in BaffleFrameSize. The frame colour reuses R, G and B with alpha forced to 1.
                frame.Margin = BaffleFrameSize();
                double alpha = 1;
                frame.Color.Set(Color.R.Value, Color.G.Value, Color.B.Value, alpha);
                box.AddChild(frame);

                // RotationEdge parses the stored string again here, so a panel whose edge was
                // never chosen keeps "Unknown" and gets no highlight cylinder.
                if (RotationEdge != InletsOutletsEdge.Unknown_Edge)
                {
                    box.AddChild(HighlightEdge(RotationEdge));
                }

                // CreateObject receives the finished box with all its children already attached.
                CreateObject(box);
            }
        }

        #endregion

        #region GraphObject Highlight Edge

        /// <summary>
        /// Returns the unit normal of the panel's plane: (0, 0, 1) for XY, (0, 1, 0) for XZ and (1,
        /// 0, 0) for YZ. A Custom plane gives the zero vector.
        /// </summary>
        public virtual CBTriple<double> GetRotationVector(ICommContext context)
        {
            var vector = new CBTriple<double>(0.0, 0.0, 0.0);
            if (Plane == InletsOutletsPlane.XY)
            {
                vector.Third = 1.0;
                return vector;
            }
            if (Plane == InletsOutletsPlane.XZ)
            {
                vector.Second = 1.0;
                return vector;
            }
            if (Plane == InletsOutletsPlane.YZ)
            {
                vector.First = 1.0;
                return vector;
            }
            return vector;
        }

        /// <summary>
        /// Fills m_cornerPoints and the pivot for the current Plane. An Unknown edge is first
        /// replaced by a default, X_Start_Edge on XY and Z_Start_Edge on YZ and XZ, and that choice
        /// is written into the stored string. A Custom plane changes nothing, leaving whatever
        /// corners and pivot an earlier call left.
        /// </summary>
        private void computeCornerPointsWRTPlane()
        {
            switch (Plane)
            {
                case InletsOutletsPlane.XY:
                    if (RotationEdge == InletsOutletsEdge.Unknown_Edge)
                    {
                        RotationEdge = InletsOutletsEdge.X_Start_Edge;
                    }
                    computeCornerPointsForPlaneXY();
                    break;
                case InletsOutletsPlane.YZ:
                    if (RotationEdge == InletsOutletsEdge.Unknown_Edge)
                    {
                        RotationEdge = InletsOutletsEdge.Z_Start_Edge;
                    }
                    computeCornerPointsForPlaneYZ();
                    break;
                case InletsOutletsPlane.XZ:
                    if (RotationEdge == InletsOutletsEdge.Unknown_Edge)
                    {
                        RotationEdge = InletsOutletsEdge.Z_Start_Edge;
                    }
                    computeCornerPointsForPlaneXZ();
                    break;
                case InletsOutletsPlane.Custom:
                    break;
            }
        }

        /// <summary>
        /// Builds the four corners of an XY panel. Only the corners on the chosen edge start from
        /// the centre; the cos and sin of Transform.Angle shift them along the axis across the edge
        /// and along Z. The other corners are reached by adding or subtracting full sizes. An edge
        /// outside the four X and Y cases leaves all four points as new TripletComm values.
        /// </summary>
        private void computeCornerPointsForPlaneXY()
        {
            m_cornerPoints.Clear();
            var translationX = Transform.Translation.X.Value;
            var translationY = Transform.Translation.Y.Value;
            var translationZ = Transform.Translation.Z.Value;

            var p1 = new TripletComm();
            var p2 = new TripletComm();
            var p3 = new TripletComm();
            var p4 = new TripletComm();
            // The angle conversion, cos and sin are computed once and shared by whichever edge
            // branch runs.
            var angleRads = Transform.Angle.Value * 0.017453292519943295;
            var cos = Math.Cos(angleRads);
            var sin = Math.Sin(angleRads);
            var halfSizeX = Size.X.Value * 0.5;
            var halfSizeY = Size.Y.Value * 0.5;
            var halfSizeZ = Size.Z.Value * 0.5;
            // X_Start_Edge with centre (0, 0, 0), size (2, 1, 0) and angle 0: cos is 1 and sin is
            // 0, so p1 is (-1, -0.5, 0), p2 (1, -0.5, 0), p3 (1, 0.5, 0) and p4 (-1, 0.5, 0), and
            // p1 becomes the pivot.
            if (RotationEdge == InletsOutletsEdge.X_Start_Edge)
            {
                p1.X.Value = translationX - cos * halfSizeX;
                p1.Y.Value = translationY - halfSizeY;
                p1.Z.Value = translationZ + sin * halfSizeX;
                p2.X.Value = p1.X.Value + Size.X.Value;
                p2.Y.Value = translationY - halfSizeY;
                p2.Z.Value = p1.Z.Value;
                p3.X.Value = p2.X.Value;
                p3.Y.Value = translationY + halfSizeY;
                p3.Z.Value = p2.Z.Value;
                p4.X.Value = p1.X.Value;
                p4.Y.Value = translationY + halfSizeY;
                p4.Z.Value = p1.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p1.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p1.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p1.Z.Value;
            }
            else if (RotationEdge == InletsOutletsEdge.X_End_Edge)
            {
                p2.X.Value = translationX + cos * halfSizeX;
                p2.Y.Value = translationY - halfSizeY;
                p2.Z.Value = translationZ - sin * halfSizeX;
                p3.X.Value = p2.X.Value;
                p3.Y.Value = translationY + halfSizeY;
                p3.Z.Value = p2.Z.Value;
                p4.X.Value = p2.X.Value - Size.X.Value;
                p4.Y.Value = p3.Y.Value;
                p4.Z.Value = p3.Z.Value;
                p1.X.Value = p2.X.Value - Size.X.Value;
                p1.Y.Value = p2.Y.Value;
                p1.Z.Value = p2.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p2.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p2.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p2.Z.Value;
            }
            else if (RotationEdge == InletsOutletsEdge.Y_Start_Edge)
            {
                p1.X.Value = translationX - halfSizeX;
                p1.Y.Value = translationY - cos * halfSizeY;
                p1.Z.Value = translationZ - sin * halfSizeY;
                p2.X.Value = p1.X.Value + Size.X.Value;
                p2.Y.Value = p1.Y.Value;
                p2.Z.Value = p1.Z.Value;
                p3.X.Value = p2.X.Value;
                p3.Y.Value = p2.Y.Value + Size.Y.Value;
                p3.Z.Value = p2.Z.Value;
                p4.X.Value = p1.X.Value;
                p4.Y.Value = p1.Y.Value + Size.Y.Value;
                p4.Z.Value = p1.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p1.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p1.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p1.Z.Value;
            }
            else if (RotationEdge == InletsOutletsEdge.Y_End_Edge)
            {
                p3.X.Value = translationX + halfSizeX;
                p3.Y.Value = translationY + cos * halfSizeY;
                p3.Z.Value = translationZ + sin * halfSizeY;
                p4.X.Value = translationX - halfSizeX;
                p4.Y.Value = p3.Y.Value;
                p4.Z.Value = p3.Z.Value;
                p1.X.Value = translationX - halfSizeX;
                p1.Y.Value = p4.Y.Value - Size.Y.Value;
                p1.Z.Value = p4.Z.Value;
                p2.X.Value = p3.X.Value;
                p2.Y.Value = p3.Y.Value - Size.Y.Value;
                p2.Z.Value = p3.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p4.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p4.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p4.Z.Value;
            }
            // Points are always added in the order p1, p2, p3, p4. rotatePoints,
            // SetCornerPointsBasedTranslation, GetRotatedBaffleMinMaxPoints and
            // GetBaffleStartPoint all index by this order.
            m_cornerPoints.Add(p1);
            m_cornerPoints.Add(p2);
            m_cornerPoints.Add(p3);
            m_cornerPoints.Add(p4);
        }

        /// <summary>
        /// Builds the corners of a YZ panel in the same way, with the tilt offsets applied to X and
        /// to the axis across the chosen edge. The pivot is p2 for Y_Start_Edge and Z_Start_Edge,
        /// p3 for Y_End_Edge and p1 for Z_End_Edge.
        /// </summary>
        private void computeCornerPointsForPlaneYZ()
        {
            m_cornerPoints.Clear();
            var translationX = Transform.Translation.X.Value;
            var translationY = Transform.Translation.Y.Value;
            var translationZ = Transform.Translation.Z.Value;

            var p1 = new TripletComm();
            var p2 = new TripletComm();
            var p3 = new TripletComm();
            var p4 = new TripletComm();
            var angleRads = Transform.Angle.Value * 0.017453292519943295;
            var cos = Math.Cos(angleRads);
            var sin = Math.Sin(angleRads);
            var halfSizeX = Size.X.Value * 0.5;
            var halfSizeY = Size.Y.Value * 0.5;
            var halfSizeZ = Size.Z.Value * 0.5;

            // Y_Start_Edge: p2 takes the tilt offsets on X and Y, p1 sits one Size.Z above it, and
            // p3 and p4 follow one Size.Y further along Y.
            if (RotationEdge == InletsOutletsEdge.Y_Start_Edge)
            {
                p2.X.Value = translationX + sin * halfSizeY;
                p2.Y.Value = translationY - cos * halfSizeY;
                p2.Z.Value = translationZ - halfSizeZ;
                p1.X.Value = p2.X.Value;
                p1.Y.Value = p2.Y.Value;
                p1.Z.Value = p2.Z.Value + Size.Z.Value;
                p3.X.Value = p2.X.Value;
                p3.Y.Value = p2.Y.Value + Size.Y.Value;
                p3.Z.Value = p2.Z.Value;
                p4.X.Value = p1.X.Value;
                p4.Y.Value = p1.Y.Value + Size.Y.Value;
                p4.Z.Value = p1.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p2.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p2.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p2.Z.Value;
            }
            else if (RotationEdge == InletsOutletsEdge.Y_End_Edge)
            {
                p3.X.Value = translationX - sin * halfSizeY;
                p3.Y.Value = translationY + cos * halfSizeY;
                p3.Z.Value = translationZ - halfSizeZ;
                p2.X.Value = p3.X.Value;
                p2.Y.Value = p3.Y.Value - Size.Y.Value;
                p2.Z.Value = p3.Z.Value;
                p4.X.Value = p3.X.Value - halfSizeX;
                p4.Y.Value = p3.Y.Value;
                p4.Z.Value = p3.Z.Value + Size.Z.Value;
                p1.X.Value = p4.X.Value;
                p1.Y.Value = p4.Y.Value - Size.Y.Value;
                p1.Z.Value = p4.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p3.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p3.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p3.Z.Value;
            }
            else if (RotationEdge == InletsOutletsEdge.Z_Start_Edge)
            {
                p2.X.Value = translationX - sin * halfSizeZ;
                p2.Y.Value = translationY - halfSizeY;
                p2.Z.Value = translationZ - cos * halfSizeZ;
                p3.X.Value = p2.X.Value;
                p3.Y.Value = p2.Y.Value + Size.Y.Value;
                p3.Z.Value = p2.Z.Value;
                p4.X.Value = p3.X.Value;
                p4.Y.Value = p3.Y.Value;
                p4.Z.Value = p3.Z.Value + Size.Z.Value;
                p1.X.Value = p2.X.Value;
                p1.Y.Value = p2.Y.Value;
                p1.Z.Value = p2.Z.Value + Size.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p2.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p2.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p2.Z.Value;
            }
            else if (RotationEdge == InletsOutletsEdge.Z_End_Edge)
            {
                p1.X.Value = translationX + sin * halfSizeZ;
                p1.Y.Value = translationY - halfSizeY;
                p1.Z.Value = translationZ + cos * halfSizeZ;
                p2.X.Value = p1.X.Value;
                p2.Y.Value = p1.Y.Value;
                p2.Z.Value = p1.Z.Value - Size.Z.Value;
                p3.X.Value = p2.X.Value;
                p3.Y.Value = p2.Y.Value + Size.Y.Value;
                p3.Z.Value = p2.Z.Value;
                p4.X.Value = p1.X.Value;
                p4.Y.Value = p1.Y.Value + Size.Y.Value;
                p4.Z.Value = p1.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p1.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p1.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p1.Z.Value;
            }
            m_cornerPoints.Add(p1);
            m_cornerPoints.Add(p2);
            m_cornerPoints.Add(p3);
            m_cornerPoints.Add(p4);
        }

        /// <summary>
        /// Builds the corners of an XZ panel, with the tilt offsets applied to Y and to the axis
        /// across the chosen edge. The pivot is p4 for X_Start_Edge and Z_Start_Edge, p3 for
        /// X_End_Edge and p1 for Z_End_Edge.
        /// </summary>
        private void computeCornerPointsForPlaneXZ()
        {
            m_cornerPoints.Clear();
            var translationX = Transform.Translation.X.Value;
            var translationY = Transform.Translation.Y.Value;
            var translationZ = Transform.Translation.Z.Value;

            var p1 = new TripletComm();
            var p2 = new TripletComm();
            var p3 = new TripletComm();
            var p4 = new TripletComm();
            var angleRads = Transform.Angle.Value * 0.017453292519943295;
            var cos = Math.Cos(angleRads);
            var sin = Math.Sin(angleRads);
            var halfSizeX = Size.X.Value * 0.5;
            var halfSizeY = Size.Y.Value * 0.5;
            var halfSizeZ = Size.Z.Value * 0.5;
            // X_Start_Edge with centre (0, 0, 0), size (2, 0, 1) and angle 0: p1 is (-1, 0, 0.5),
            // p4 (-1, 0, -0.5), p2 (1, 0, 0.5) and p3 (1, 0, -0.5), with p4 as the pivot.
            if (RotationEdge == InletsOutletsEdge.X_Start_Edge)
            {
                p1.X.Value = translationX - cos * halfSizeX;
                p1.Y.Value = translationY - sin * halfSizeX;
                p1.Z.Value = translationZ + halfSizeZ;
                p4.X.Value = p1.X.Value;
                p4.Y.Value = p1.Y.Value;
                p4.Z.Value = p1.Z.Value - Size.Z.Value;
                p2.X.Value = p1.X.Value + Size.X.Value;
                p2.Y.Value = p1.Y.Value;
                p2.Z.Value = p1.Z.Value;
                p3.X.Value = p4.X.Value + Size.X.Value;
                p3.Y.Value = p4.Y.Value;
                p3.Z.Value = p4.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p4.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p4.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p4.Z.Value;
            }
            else if (RotationEdge == InletsOutletsEdge.X_End_Edge)
            {
                p3.X.Value = translationX + cos * halfSizeX;
                p3.Y.Value = translationY + sin * halfSizeX;
                p3.Z.Value = translationZ - halfSizeZ;
                p2.X.Value = p3.X.Value;
                p2.Y.Value = p3.Y.Value;
                p2.Z.Value = p3.Z.Value + Size.Z.Value;
                p4.X.Value = p3.X.Value - Size.X.Value;
                p4.Y.Value = p3.Y.Value;
                p4.Z.Value = p3.Z.Value;
                p1.X.Value = p2.X.Value - Size.X.Value;
                p1.Y.Value = p2.Y.Value;
                p1.Z.Value = p2.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p3.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p3.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p3.Z.Value;
            }
            else if (RotationEdge == InletsOutletsEdge.Z_Start_Edge)
            {
                p3.X.Value = translationX + halfSizeX;
                p3.Y.Value = translationY + sin * halfSizeZ;
                p3.Z.Value = translationZ - cos * halfSizeZ;
                p4.X.Value = p3.X.Value - Size.X.Value;
                p4.Y.Value = p3.Y.Value;
                p4.Z.Value = p3.Z.Value;
                p1.X.Value = p4.X.Value;
                p1.Y.Value = p4.Y.Value;
                p1.Z.Value = p4.Z.Value + Size.Z.Value;
                p2.X.Value = p3.X.Value;
                p2.Y.Value = p3.Y.Value;
                p2.Z.Value = p3.Z.Value + Size.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p4.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p4.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p4.Z.Value;
            }
            else if (RotationEdge == InletsOutletsEdge.Z_End_Edge)
            {
                p1.X.Value = translationX - halfSizeX;
                p1.Y.Value = translationY - sin * halfSizeZ;
                p1.Z.Value = translationZ + cos * halfSizeZ;
                p2.X.Value = p1.X.Value + Size.X.Value;
                p2.Y.Value = p1.Y.Value;
                p2.Z.Value = p1.Z.Value;
                p3.X.Value = p2.X.Value;
                p3.Y.Value = p2.Y.Value;
                p3.Z.Value = p2.Z.Value - Size.Z.Value;
                p4.X.Value = p1.X.Value;
                p4.Y.Value = p1.Y.Value;
                p4.Z.Value = p1.Z.Value - Size.Z.Value;
                m_rotationEdgeMinPoint.X.Value = p1.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p1.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p1.Z.Value;
            }
            m_cornerPoints.Add(p1);
            m_cornerPoints.Add(p2);
            m_cornerPoints.Add(p3);
            m_cornerPoints.Add(p4);
        }

        /// <summary>
        /// Reports whether bBox reaches more than 0.00001 past the room region chosen by Location
        /// on any side. The room is found through a CoolSimDoc ancestor or, failing that, by
        /// looking up GeometryParent; with neither, the answer is false. For an InRoom panel on XY
        /// or YZ, the call also sets Size.Y to the room's height.
        /// </summary>
        private bool isBoundOutsideRoom(CBTuple<DoubleTriple> bBox, ICommContext context)
        {
            var result = false;
            var doc = GetNextCommParentByType("CoolSimDoc");

            Room roomComm = null;
            if (doc is CoolSimDoc)
            {
                roomComm = ((CoolSimDoc) doc).GetRoom();
            }
            else if (!string.IsNullOrEmpty(GeometryParent))
            {
                var geometryComm = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (geometryComm != null && geometryComm is Room)
                {
                    roomComm = (Room) geometryComm;
                }
            }
            if (roomComm != null)
            {
                CBTuple<DoubleTriple> roomBounds;
                // Location picks which region bounds the panel; any location other than Custom,
                // InRoom or InCeiling uses the plenum supply bounds.
                if (Location == InletsOutletsLocation.Custom)
                {
                    roomBounds = roomComm.GetAllBounds(context);
                }
                else if (Location == InletsOutletsLocation.InRoom)
                {
                    roomBounds = roomComm.GetRoomBounds(context);
                    if (Plane != InletsOutletsPlane.Custom && (Plane == InletsOutletsPlane.XY || Plane == InletsOutletsPlane.YZ))
                    {
                        Size.Y.Value = roomBounds.Second.Y - roomBounds.First.Y;
                    }
                }
                else if (Location == InletsOutletsLocation.InCeiling)
                {
                    roomBounds = roomComm.GetCeilingReturnBounds(context);
                }
                else
                {
                    roomBounds = roomComm.GetPlenumSupplyBounds(context);
                }

                // Each face is tested with a tolerance. With a room minimum X of 0, a box minimum
                // X of -0.00002 differs by 0.00002 and returns true, while -0.000005 counts as
                // inside.
                if (roomBounds.First.X > bBox.First.X && roomBounds.First.X - bBox.First.X > 0.00001)
                {
                    return true;
                }
                if (roomBounds.Second.X < bBox.Second.X && bBox.Second.X - roomBounds.Second.X > 0.00001)
                {
                    return true;
                }
                if (roomBounds.First.Y > bBox.First.Y && roomBounds.First.Y - bBox.First.Y > 0.00001)
                {
                    return true;
                }
                if (roomBounds.Second.Y < bBox.Second.Y && bBox.Second.Y - roomBounds.Second.Y > 0.00001)
                {
                    return true;
                }
                if (roomBounds.First.Z > bBox.First.Z && roomBounds.First.Z - bBox.First.Z > 0.00001)
                {
                    return true;
                }
                if (roomBounds.Second.Z < bBox.Second.Z && bBox.Second.Z - roomBounds.Second.Z > 0.00001)
                {
                    return true;
                }
            }

            return result;
        }

        /// <summary>
        /// Turns m_cornerPoints about the pivot in three steps: shift so the pivot is at the
        /// origin, multiply each point by the 4×4 rotation matrix, and shift back. The pivot maps
        /// to zero, stays zero under rotation and returns to its place, so it never moves. Example
        /// with pivot (1, 1, 0), corner (3, 1, 0), the Z axis and 90 degrees: shifted (2, 0, 0),
        /// rotated (0, 2, 0), shifted back (1, 3, 0).
        /// </summary>
        private List<TripletComm> rotatePoints(List<TripletComm> points)
        {
            var shifted = new List<TripletComm>();
            // The loops read indices 0 to 3, so at least four corners are needed. An empty list is
            // refilled first, and each per-plane method leaves exactly four.
            if (m_cornerPoints.Count == 0)
            {
                computeCornerPointsWRTPlane();
            }
            for (var i = 0; i < 4; i++)
            {
                // Shift step: each corner minus the pivot.
                var p = new TripletComm();
                p.X.Value = m_cornerPoints[i].X.Value - m_rotationEdgeMinPoint.X.Value;
                p.Y.Value = m_cornerPoints[i].Y.Value - m_rotationEdgeMinPoint.Y.Value;
                p.Z.Value = m_cornerPoints[i].Z.Value - m_rotationEdgeMinPoint.Z.Value;
                shifted.Add(p);
            }

            // Create the rotation matrix
            var rotationMatrix = new double[0, 0];

            // The matrix from GetRotationMatrix replaces the empty placeholder above; its axis
            // comes from Transform.Axis and its angle from Transform.Angle.
            rotationMatrix = GetRotationMatrix();
            // Rotate the baffle plate about the Axis to get the new corner points
            var rotated = new List<TripletComm>();
            for (var i = 0; i < 4; i++)
            {
                // Each point becomes a homogeneous column (x, y, z, 1) so the 4×4 matrix applies
                // to it; only the first three rows of the product are kept.
                double[,] arrMatIn = { { shifted[i].X.Value }, { shifted[i].Y.Value }, { shifted[i].Z.Value }, { 1 } };
                var matrixResult = MatrixMultiplication(rotationMatrix, arrMatIn);

                var newPoint = new TripletComm();
                newPoint.X.Value = matrixResult[0, 0];
                newPoint.Y.Value = matrixResult[1, 0];
                newPoint.Z.Value = matrixResult[2, 0];
                rotated.Add(newPoint);
            }

            // Translate the rotated corner points back relative to the baffle frame
            var result = new List<TripletComm>();
            // Shift-back step: adding the pivot returns the rotated corners to room coordinates.
            for (var i = 0; i < 4; i++)
            {
                var p = new TripletComm();
                p.X.Value = rotated[i].X.Value + m_rotationEdgeMinPoint.X.Value;
                p.Y.Value = rotated[i].Y.Value + m_rotationEdgeMinPoint.Y.Value;
                p.Z.Value = rotated[i].Z.Value + m_rotationEdgeMinPoint.Z.Value;
                result.Add(p);
            }
            return result;
        }

        /// <summary>
        /// Reduces points to their per-axis minimum and maximum. Starting min at double.MaxValue
        /// and max at double.MinValue, the most negative double, lets the first point set both. For
        /// an empty list those starting values are returned unchanged, with min above max.
        /// </summary>
        private CBTuple<DoubleTriple> computeBoundingBox(List<TripletComm> points)
        {
            var cbTuple = new CBTuple<DoubleTriple>();
            var min = new DoubleTriple();
            min.First = double.MaxValue;
            min.Second = double.MaxValue;
            min.Third = double.MaxValue;
            var max = new DoubleTriple();
            max.First = double.MinValue;
            max.Second = double.MinValue;
            max.Third = double.MinValue;
            foreach (var p in points)
            {
                if (min.First > p.X.Value)
                {
                    min.First = p.X.Value;
                }
                if (min.Second > p.Y.Value)
                {
                    min.Second = p.Y.Value;
                }
                if (min.Third > p.Z.Value)
                {
                    min.Third = p.Z.Value;
                }
                if (max.First < p.X.Value)
                {
                    max.First = p.X.Value;
                }
                if (max.Second < p.Y.Value)
                {
                    max.Second = p.Y.Value;
                }
                if (max.Third < p.Z.Value)
                {
                    max.Third = p.Z.Value;
                }
            }
            cbTuple.First = min;
            cbTuple.Second = max;
            return cbTuple;
        }

        /// <summary>
        /// Picks the rotation edge nearest the last click on the panel and sets Transform.Axis to
        /// run along that edge. The Down distances measure from the click to the high side of each
        /// axis and the Up distances to the low side, so each pair sums to the size. Every test
        /// uses strict less-than, so when two distances tie for the smallest no branch runs and the
        /// edge and axis keep their old values.
        /// </summary>
        public void ComputeSelectedEdge()
        {
            var distXDown = Transform.Translation.X.Value + Size.X.Value * 0.5 - CurrentClickedPosition.First;
            var distXUp = Size.X.Value - distXDown;
            var distYDown = Transform.Translation.Y.Value + Size.Y.Value * 0.5 - CurrentClickedPosition.Second;
            var distYUp = Size.Y.Value - distYDown;
            var distZDown = Transform.Translation.Z.Value + Size.Z.Value * 0.5 - CurrentClickedPosition.Third;
            var distZUp = Size.Z.Value - distZDown;

            if (Plane == InletsOutletsPlane.XY)
            {
                // Example on XY with centre (0, 0, 0), size X 2 and Y 1, and a click at X 0.9, Y
                // 0: distXDown is 0.1, distXUp is 1.9 and both Y distances are 0.5. X_End_Edge
                // wins, and the axis becomes (0, 1, 0), the direction that edge runs.
                if (distXDown < distXUp && distXDown < distYDown && distXDown < distYUp)
                {
                    RotationEdge = InletsOutletsEdge.X_End_Edge;

                    Transform.Axis.X.Value = 0;
                    Transform.Axis.Y.Value = 1;
                    Transform.Axis.Z.Value = 0;
                }
                else if (distXUp < distXDown && distXUp < distYDown && distXUp < distYUp)
                {
                    RotationEdge = InletsOutletsEdge.X_Start_Edge;
                    Transform.Axis.X.Value = 0;
                    Transform.Axis.Y.Value = 1;
                    Transform.Axis.Z.Value = 0;
                }
                else if (distYDown < distXDown && distYDown < distXUp && distYDown < distYUp)
                {
                    RotationEdge = InletsOutletsEdge.Y_End_Edge;

                    Transform.Axis.X.Value = 1;
                    Transform.Axis.Y.Value = 0;
                    Transform.Axis.Z.Value = 0;
                }
                else if (distYUp < distXDown && distYUp < distXUp && distYUp < distYDown)
                {
                    RotationEdge = InletsOutletsEdge.Y_Start_Edge;
                    Transform.Axis.X.Value = 1;
                    Transform.Axis.Y.Value = 0;
                    Transform.Axis.Z.Value = 0;
                }
            }
            else if (Plane == InletsOutletsPlane.YZ)
            {
                if (distZDown < distZUp && distZDown < distYDown && distZDown < distYUp)
                {
                    RotationEdge = InletsOutletsEdge.Z_End_Edge;
                    Transform.Axis.X.Value = 0;
                    Transform.Axis.Y.Value = 1;
                    Transform.Axis.Z.Value = 0;
                }
                else if (distZUp < distZDown && distZUp < distYDown && distZUp < distYUp)
                {
                    RotationEdge = InletsOutletsEdge.Z_Start_Edge;
                    Transform.Axis.X.Value = 0;
                    Transform.Axis.Y.Value = 1;
                    Transform.Axis.Z.Value = 0;
                }
                else if (distYDown < distZDown && distYDown < distZUp && distYDown < distYUp)
                {
                    RotationEdge = InletsOutletsEdge.Y_End_Edge;
                    Transform.Axis.X.Value = 0;
                    Transform.Axis.Y.Value = 0;
                    Transform.Axis.Z.Value = 1;
                }
                else if (distYUp < distZDown && distYUp < distZUp && distYUp < distYDown)
                {
                    RotationEdge = InletsOutletsEdge.Y_Start_Edge;
                    Transform.Axis.X.Value = 0;
                    Transform.Axis.Y.Value = 0;
                    Transform.Axis.Z.Value = 1;
                }
            }
            else if (Plane == InletsOutletsPlane.XZ)
            {
                if (distXDown < distXUp && distXDown < distZUp && distXDown < distZDown)
                {
                    RotationEdge = InletsOutletsEdge.X_End_Edge;

                    Transform.Axis.X.Value = 0;
                    Transform.Axis.Y.Value = 0;
                    Transform.Axis.Z.Value = 1;
                }
                else if (distXUp < distZDown && distXUp < distZUp && distXUp < distXDown)
                {
                    RotationEdge = InletsOutletsEdge.X_Start_Edge;
                    Transform.Axis.X.Value = 0;
                    Transform.Axis.Y.Value = 0;
                    Transform.Axis.Z.Value = 1;
                }
                else if (distZUp < distZDown && distZUp < distXUp && distZUp < distXDown)
                {
                    RotationEdge = InletsOutletsEdge.Z_Start_Edge;
                    Transform.Axis.X.Value = 1;
                    Transform.Axis.Y.Value = 0;
                    Transform.Axis.Z.Value = 0;
                }
                else if (distZDown < distXDown && distZDown < distXUp && distZDown < distZUp)
                {
                    RotationEdge = InletsOutletsEdge.Z_End_Edge;
                    Transform.Axis.X.Value = 1;
                    Transform.Axis.Y.Value = 0;
                    Transform.Axis.Z.Value = 0;
                }
            }
            else
            {
                RotationEdge = InletsOutletsEdge.Unknown_Edge;
            }
        }

        /// <summary>
        /// Maps Transform.Axis to X, Y or Z when the other two components are exactly 0. The tests
        /// run in order and a later match overrides an earlier one, so (0, 0, 0) gives Z. A
        /// direction such as (1, 1, 0) matches none and returns default(Axis).
        /// </summary>
        public Axis GetRotationAxis()
        {
            var rotationAxis = default(Axis);
            if (Transform.Axis.Y.Value == 0.0 && Transform.Axis.Z.Value == 0.0)
            {
                rotationAxis = Axis.X;
            }
            if (Transform.Axis.X.Value == 0.0 && Transform.Axis.Z.Value == 0.0)
            {
                rotationAxis = Axis.Y;
            }
            if (Transform.Axis.X.Value == 0.0 && Transform.Axis.Y.Value == 0.0)
            {
                rotationAxis = Axis.Z;
            }
            return rotationAxis;
        }

        /// <summary>
        /// Returns a highlight cylinder size that ramps with the panel extent. Above 0.5 the radius
        /// is 0.024; strictly between 0.1 and 0.5 it rises linearly from 0.01 to 0.024; otherwise,
        /// exactly 0.5 included, it is 0.01. The result is then doubled. For size 0.3 the fraction
        /// is 0.5, the radius 0.017 and the return 0.034.
        /// </summary>
        public double GetCyliderRadius(double size)
        {
            var lowerSizeLimit = 0.5;
            var lowerRadiusLimit = 0.1;
            var lowestLowerRadiusLimit = 0.01;
            var lowerVirtualWidth = 0.024;
            double radius;
            if (size < lowerSizeLimit && size > lowerRadiusLimit)
            {
                var fraction = (size - lowerRadiusLimit) / (lowerSizeLimit - lowerRadiusLimit);
                radius = fraction * (lowerVirtualWidth - lowestLowerRadiusLimit) + lowestLowerRadiusLimit;
            }
            else if (size > lowerSizeLimit)
            {
                radius = lowerVirtualWidth;
            }
            else
            {
                radius = lowestLowerRadiusLimit;
            }
            return radius * 2.0;
        }

        /// <summary>
        /// Builds the edge highlight cylinder for the box drawn in updateEngine. Its length is the
        /// panel extent along the edge, its translation is half the extent across the edge in that
        /// direction, and its radius scales with that crossing extent. For XY and X_End_Edge with
        /// size X 2 and Y 1, this gives length 1, translation X 1 and radius GetCyliderRadius(2),
        /// which is 0.048. An edge that does not belong to the plane, or a Custom plane, returns a
        /// cylinder with only colour and axis set.
        /// </summary>
        public CylinderObject HighlightEdge(InletsOutletsEdge edge)
        {
            var edgeHighlighter = new CylinderObject();
            edgeHighlighter.Color.Set(1.0, 0.85, 0.72, 1.0);
            // GetRotationAxis reads Transform.Axis, so the cylinder lies along the axis
            // ComputeSelectedEdge chose for the edge.
            edgeHighlighter.Axis = GetRotationAxis();
            if (m_inletsOutletsPlane == InletsOutletsPlane.XY)
            {
                switch (edge)
                {
                    case InletsOutletsEdge.X_Start_Edge:
                        edgeHighlighter.Length = Size.Y.Value;
                        edgeHighlighter.Translation.X = (0.0 - Size.X.Value) * 0.5;
                        edgeHighlighter.Radius = GetCyliderRadius(Size.X.Value);
                        break;
                    case InletsOutletsEdge.X_End_Edge:
                        edgeHighlighter.Length = Size.Y.Value;
                        edgeHighlighter.Translation.X = Size.X.Value * 0.5;
                        edgeHighlighter.Radius = GetCyliderRadius(Size.X.Value);
                        break;
                    case InletsOutletsEdge.Y_Start_Edge:
                        edgeHighlighter.Length = Size.X.Value;
                        edgeHighlighter.Translation.Y = (0.0 - Size.Y.Value) * 0.5;
                        edgeHighlighter.Radius = GetCyliderRadius(Size.Y.Value);
                        break;
                    case InletsOutletsEdge.Y_End_Edge:
                        edgeHighlighter.Length = Size.X.Value;
                        edgeHighlighter.Translation.Y = Size.Y.Value * 0.5;
                        edgeHighlighter.Radius = GetCyliderRadius(Size.Y.Value);
                        break;
                }
            }
            else if (m_inletsOutletsPlane == InletsOutletsPlane.YZ)
            {
                if (edge == InletsOutletsEdge.Y_Start_Edge)
                {
                    edgeHighlighter.Length = Size.Z.Value;
                    edgeHighlighter.Translation.Y = (0.0 - Size.Y.Value) * 0.5;
                    edgeHighlighter.Radius = GetCyliderRadius(Size.Y.Value);
                }
                else if (edge == InletsOutletsEdge.Y_End_Edge)
                {
                    edgeHighlighter.Length = Size.Z.Value;
                    edgeHighlighter.Translation.Y = Size.Y.Value * 0.5;
                    edgeHighlighter.Radius = GetCyliderRadius(Size.Y.Value);
                }
                else if (edge == InletsOutletsEdge.Z_Start_Edge)
                {
                    edgeHighlighter.Length = Size.Y.Value;
                    edgeHighlighter.Translation.Z = (0.0 - Size.Z.Value) * 0.5;
                    edgeHighlighter.Radius = GetCyliderRadius(Size.Z.Value);
                }
                else if (edge == InletsOutletsEdge.Z_End_Edge)
                {
                    edgeHighlighter.Length = Size.Y.Value;
                    edgeHighlighter.Translation.Z = Size.Z.Value * 0.5;
                    edgeHighlighter.Radius = GetCyliderRadius(Size.Z.Value);
                }
            }
            else if (m_inletsOutletsPlane == InletsOutletsPlane.XZ)
            {
                if (edge == InletsOutletsEdge.X_Start_Edge)
                {
                    edgeHighlighter.Length = Size.Z.Value;
                    edgeHighlighter.Translation.X = (0.0 - Size.X.Value) * 0.5;
                    edgeHighlighter.Radius = GetCyliderRadius(Size.X.Value);
                }
                else if (edge == InletsOutletsEdge.X_End_Edge)
                {
                    edgeHighlighter.Length = Size.Z.Value;
                    edgeHighlighter.Translation.X = Size.X.Value * 0.5;
                    edgeHighlighter.Radius = GetCyliderRadius(Size.X.Value);
                }
                else if (edge == InletsOutletsEdge.Z_Start_Edge)
                {
                    edgeHighlighter.Length = Size.X.Value;
                    edgeHighlighter.Translation.Z = (0.0 - Size.Z.Value) * 0.5;
                    edgeHighlighter.Radius = GetCyliderRadius(Size.Z.Value);
                }
                else if (edge == InletsOutletsEdge.Z_End_Edge)
                {
                    edgeHighlighter.Length = Size.X.Value;
                    edgeHighlighter.Translation.Z = Size.Z.Value * 0.5;
                    edgeHighlighter.Radius = GetCyliderRadius(Size.Z.Value);
                }
            }
            return edgeHighlighter;
        }

        /// <summary>
        /// Returns the frame margin using the same ramp as GetCyliderRadius, except that an extent
        /// of exactly 0.5 already takes the upper value, giving 0.048. The extent comes from X on
        /// XY, Z on XZ and Y on YZ. A Custom plane uses 0, which yields 0.01, doubled to 0.02.
        /// </summary>
        public double BaffleFrameSize()
        {
            var lowerSizeLimit = 0.5;
            var lowerRadiusLimit = 0.1;
            var lowestLowerRadiusLimit = 0.01;
            var lowerVirtualWidth = 0.024;
            double result;
            double SizeForMargin;

            if (m_inletsOutletsPlane == InletsOutletsPlane.XY)
            {
                SizeForMargin = Size.X.Value;
            }
            else if (m_inletsOutletsPlane == InletsOutletsPlane.XZ)
            {
                SizeForMargin = Size.Z.Value;
            }
            else if (m_inletsOutletsPlane == InletsOutletsPlane.YZ)
            {
                SizeForMargin = Size.Y.Value;
            }
            else
            {
                SizeForMargin = 0;
            }
            if (SizeForMargin < lowerSizeLimit && SizeForMargin > lowerRadiusLimit)
            {
                var fraction = (SizeForMargin - lowerRadiusLimit) / (lowerSizeLimit - lowerRadiusLimit);
                result = fraction * (lowerVirtualWidth - lowestLowerRadiusLimit) + lowestLowerRadiusLimit;
            }
            else if (SizeForMargin >= lowerSizeLimit)
            {
                result = lowerVirtualWidth;
            }
            else
            {
                result = lowestLowerRadiusLimit;
            }
            return result * 2.0;
        }

        /// <summary>
        /// Builds the homogeneous 4×4 rotation matrix about X, Y or Z for Transform.Angle in
        /// degrees; about Z at 90 degrees it maps (1, 0, 0) to (0, 1, 0). When GetRotationAxis
        /// returns none of X, Y or Z, no branch runs and the 0×0 array is returned.
        /// MatrixMultiplication then throws IndexOutOfRangeException on its first read.
        /// </summary>
        public double[,] GetRotationMatrix()
        {
            var m_axis = GetRotationAxis();

            var angleRads = Transform.Angle.Value * 0.017453292519943295;
            var rotationMatrix = new double[0, 0];
            if (m_axis == Axis.X)
            {
                rotationMatrix = new[,]
                {
                    { 1, 0, 0, 0 },
                    { 0, Math.Cos(angleRads), 0 - Math.Sin(angleRads), 0 },
                    { 0, Math.Sin(angleRads), Math.Cos(angleRads), 0 },
                    { 0, 0, 0, 1 }
                };
            }
            if (m_axis == Axis.Y)
            {
                rotationMatrix = new[,]
                {
                    { Math.Cos(angleRads), 0, Math.Sin(angleRads), 0 },
                    { 0, 1, 0, 0 },
                    { 0 - Math.Sin(angleRads), 0, Math.Cos(angleRads), 0 },
                    { 0, 0, 0, 1 }
                };
            }
            if (m_axis == Axis.Z)
            {
                rotationMatrix = new[,]
                {
                    { Math.Cos(angleRads), 0 - Math.Sin(angleRads), 0, 0 },
                    { Math.Sin(angleRads), Math.Cos(angleRads), 0, 0 },
                    { 0, 0, 1, 0 },
                    { 0, 0, 0, 1 }
                };
            }
            return rotationMatrix;
        }

        /// <summary>
        /// Multiplies a 4×4 matrix by a 4×1 column using fixed bounds and no size check, so both
        /// arrays must be at least that large.
        /// </summary>
        public double[,] MatrixMultiplication(double[,] rotMat, double[,] mat)
        {
            var result = new double[4, 1];
            for (var i = 0; i < 4; i++)
            {
                for (var j = 0; j < 1; j++)
                {
                    result[i, j] = 0.0;
                    for (var k = 0; k < 4; k++)
                    {
                        result[i, j] += rotMat[i, k] * mat[k, j];
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Sets the centre to the midpoint of corners 0 and 2, which lie diagonally opposite, so
        /// m_cornerPoints needs at least three corners. For corners (-1, -0.5, 0) and (1, 0.5, 0)
        /// the centre becomes (0, 0, 0).
        /// </summary>
        public void SetCornerPointsBasedTranslation()
        {
            Transform.Translation.X.Value = (m_cornerPoints[0].X.Value + m_cornerPoints[2].X.Value) / 2;
            Transform.Translation.Y.Value = (m_cornerPoints[0].Y.Value + m_cornerPoints[2].Y.Value) / 2;
            Transform.Translation.Z.Value = (m_cornerPoints[0].Z.Value + m_cornerPoints[2].Z.Value) / 2;
        }

        /// <summary>
        /// Applies a new tilt angle and reports whether the result stays inside the room region.
        /// The corners are computed before the angle is stored, so they use the previous angle. The
        /// centre is then taken from those corners, the corners are rotated with the new angle, and
        /// the centre moves to the middle of the rotated box. The angle is an int, so fractional
        /// degrees cannot be set here, and the centre and angle changes stay in place even when
        /// false is returned.
        /// </summary>
        public bool UpdateRotation(int degAngle, ICommContext context)
        {
            computeCornerPointsWRTPlane();
            Transform.Angle.Value = degAngle;
            if (Plane == InletsOutletsPlane.Custom)
            {
                // A Custom plane skips the corner math and only checks GetBounds, which for Custom
                // is the plain centred box.
                return !isBoundOutsideRoom(GetBounds(context), context);
            }
            SetCornerPointsBasedTranslation();
            var rotCorners = rotatePoints(m_cornerPoints);
            bBox = computeBoundingBox(rotCorners);
            // The new centre is the middle of the rotated box; for min X 1 and max X 3 it is 2.
            var centX = (bBox.First.X + bBox.Second.X) * 0.5;
            var centY = (bBox.First.Y + bBox.Second.Y) * 0.5;
            var centZ = (bBox.First.Z + bBox.Second.Z) * 0.5;
            Transform.Translation.X.Value = centX;
            Transform.Translation.Y.Value = centY;
            Transform.Translation.Z.Value = centZ;
            if (isBoundOutsideRoom(bBox, context))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns rotated corners 0 and 2 as min and max. These are diagonal corners, not per-axis
        /// extremes, so min can exceed max on an axis, as on an XZ panel where corner 0 is on the
        /// high-Z side.
        /// </summary>
        public List<DoubleTriple> GetRotatedBaffleMinMaxPoints()
        {
            var rotatedPoints = rotatePoints(m_cornerPoints);
            var min = new DoubleTriple();
            var max = new DoubleTriple();
            min.First = rotatedPoints[0].X.Value;
            min.Second = rotatedPoints[0].Y.Value;
            min.Third = rotatedPoints[0].Z.Value;
            max.First = rotatedPoints[2].X.Value;
            max.Second = rotatedPoints[2].Y.Value;
            max.Third = rotatedPoints[2].Z.Value;
            return new List<DoubleTriple>
            {
                min,
                max
            };
        }

        /// <summary>
        ///     This method allows to get the starting point of the baffle based on the orientation
        /// </summary>
        /// <returns>TripletComm</returns>
        public TripletComm GetBaffleStartPoint()
        {
            // Returns a corner of the tilted panel on its rotation edge. Only the XY case replaces
            // an Unknown edge with X_Start_Edge; the XZ and YZ cases read the stored edge as it
            // is. For every edge except Y_End_Edge on YZ, the index returned is the corner the
            // per-plane method used as the pivot, which rotatePoints leaves in place. An unmatched
            // edge or a Custom plane returns a new TripletComm.
            var bafflePoint = new TripletComm();
            var rotateEdge = RotationEdge;
            var plane = Plane;
            switch (plane)
            {
                case InletsOutletsPlane.XY:
                    if (RotationEdge == InletsOutletsEdge.Unknown_Edge)
                    {
                        RotationEdge = InletsOutletsEdge.X_Start_Edge;
                    }
                    computeCornerPointsForPlaneXY();
                    var newCordLocXY = rotatePoints(m_cornerPoints);
                    if (RotationEdge == InletsOutletsEdge.X_Start_Edge)
                    {
                        return newCordLocXY[0];
                    }
                    if (RotationEdge == InletsOutletsEdge.X_End_Edge)
                    {
                        return newCordLocXY[1];
                    }
                    if (RotationEdge == InletsOutletsEdge.Y_Start_Edge)
                    {
                        return newCordLocXY[0];
                    }
                    if (RotationEdge == InletsOutletsEdge.Y_End_Edge)
                    {
                        return newCordLocXY[3];
                    }
                    break;
                case InletsOutletsPlane.XZ:
                    computeCornerPointsForPlaneXZ();
                    var newCordLocXZ = rotatePoints(m_cornerPoints);
                    if (RotationEdge == InletsOutletsEdge.X_Start_Edge)
                    {
                        return newCordLocXZ[3];
                    }
                    if (RotationEdge == InletsOutletsEdge.X_End_Edge)
                    {
                        return newCordLocXZ[2];
                    }
                    if (RotationEdge == InletsOutletsEdge.Z_Start_Edge)
                    {
                        return newCordLocXZ[3];
                    }
                    if (RotationEdge == InletsOutletsEdge.Z_End_Edge)
                    {
                        return newCordLocXZ[0];
                    }
                    break;
                case InletsOutletsPlane.YZ:
                    computeCornerPointsForPlaneYZ();
                    var newCordLocYZ = rotatePoints(m_cornerPoints);
                    if (RotationEdge == InletsOutletsEdge.Y_Start_Edge)
                    {
                        return newCordLocYZ[1];
                    }
                    if (RotationEdge == InletsOutletsEdge.Y_End_Edge)
                    {
                        return newCordLocYZ[3];
                    }
                    if (RotationEdge == InletsOutletsEdge.Z_Start_Edge)
                    {
                        return newCordLocYZ[1];
                    }
                    if (RotationEdge == InletsOutletsEdge.Z_End_Edge)
                    {
                        return newCordLocYZ[0];
                    }
                    break;
            }
            return bafflePoint;
        }

        /// <summary>
        /// Moves the panel so its start corner lands on the given point. UpdateRotation(0) removes
        /// the tilt first so the centre can be derived from an axis-aligned box, and the saved
        /// angle is reapplied afterwards. For start edges the centre is the point plus half the
        /// size on each axis; an end edge subtracts the half size on its own axis. On XY with
        /// X_End_Edge, size (2, 1, 0) and point (5, 0, 0), the centre becomes (4, 0.5, 0).
        /// </summary>
        public void SetBaffleStartPoint(DoubleComm startPointX, DoubleComm startPointY, DoubleComm startPointZ, ICommContext context)
        {
            var tempAngle = Transform.Angle.Value;
            // Removing the tilt makes the centre-plus-half-size arithmetic below exact for the
            // untilted box.
            UpdateRotation(0, context);
            HighlightRotationEdge = false;
            if (Plane == InletsOutletsPlane.XY)
            {
                if (RotationEdge == InletsOutletsEdge.X_Start_Edge || RotationEdge == InletsOutletsEdge.Y_Start_Edge)
                {
                    Transform.Translation.X.Value = Size.X.Value * 0.5 + startPointX.Value;
                    Transform.Translation.Y.Value = Size.Y.Value * 0.5 + startPointY.Value;
                    Transform.Translation.Z.Value = Size.Z.Value * 0.5 + startPointZ.Value;
                }
                if (RotationEdge == InletsOutletsEdge.X_End_Edge)
                {
                    Transform.Translation.X.Value = 0.0 - Size.X.Value * 0.5 + startPointX.Value;
                    Transform.Translation.Y.Value = Size.Y.Value * 0.5 + startPointY.Value;
                    Transform.Translation.Z.Value = Size.Z.Value * 0.5 + startPointZ.Value;
                }
                if (RotationEdge == InletsOutletsEdge.Y_End_Edge)
                {
                    Transform.Translation.X.Value = Size.X.Value * 0.5 + startPointX.Value;
                    Transform.Translation.Y.Value = 0.0 - Size.Y.Value * 0.5 + startPointY.Value;
                    Transform.Translation.Z.Value = Size.Z.Value * 0.5 + startPointZ.Value;
                }
            }
            else if (Plane == InletsOutletsPlane.XZ)
            {
                if (RotationEdge == InletsOutletsEdge.X_Start_Edge || RotationEdge == InletsOutletsEdge.Z_Start_Edge)
                {
                    Transform.Translation.X.Value = Size.X.Value * 0.5 + startPointX.Value;
                    Transform.Translation.Y.Value = Size.Y.Value * 0.5 + startPointY.Value;
                    Transform.Translation.Z.Value = Size.Z.Value * 0.5 + startPointZ.Value;
                }
                else if (RotationEdge == InletsOutletsEdge.X_End_Edge)
                {
                    Transform.Translation.X.Value = 0.0 - Size.X.Value * 0.5 + startPointX.Value;
                    Transform.Translation.Y.Value = Size.Y.Value * 0.5 + startPointY.Value;
                    Transform.Translation.Z.Value = Size.Z.Value * 0.5 + startPointZ.Value;
                }
                else if (RotationEdge == InletsOutletsEdge.Z_End_Edge)
                {
                    Transform.Translation.X.Value = Size.X.Value * 0.5 + startPointX.Value;
                    Transform.Translation.Y.Value = Size.Y.Value * 0.5 + startPointY.Value;
                    Transform.Translation.Z.Value = 0.0 - Size.Z.Value * 0.5 + startPointZ.Value;
                }
            }
            else if (Plane == InletsOutletsPlane.YZ)
            {
                if (RotationEdge == InletsOutletsEdge.Y_Start_Edge || RotationEdge == InletsOutletsEdge.Z_Start_Edge)
                {
                    Transform.Translation.X.Value = Size.X.Value * 0.5 + startPointX.Value;
                    Transform.Translation.Y.Value = Size.Y.Value * 0.5 + startPointY.Value;
                    Transform.Translation.Z.Value = Size.Z.Value * 0.5 + startPointZ.Value;
                }
                else if (RotationEdge == InletsOutletsEdge.Z_End_Edge)
                {
                    Transform.Translation.X.Value = Size.X.Value * 0.5 + startPointX.Value;
                    Transform.Translation.Y.Value = Size.Y.Value * 0.5 + startPointY.Value;
                    Transform.Translation.Z.Value = 0.0 - Size.Z.Value * 0.5 + startPointZ.Value;
                }
                else if (RotationEdge == InletsOutletsEdge.Y_End_Edge)
                {
                    Transform.Translation.X.Value = Size.X.Value * 0.5 + startPointX.Value;
                    Transform.Translation.Y.Value = 0.0 - Size.Y.Value * 0.5 + startPointY.Value;
                    Transform.Translation.Z.Value = 0.0 - Size.Z.Value * 0.5 + startPointZ.Value;
                }
            }
            // The saved angle is cast to int, so 12.7 degrees comes back as 12.
            UpdateRotation((int) tempAngle, context);
        }

        /// <summary>
        /// Returns two lengths: the panel extent along the rotation edge first, then the extent
        /// across it. On XY an X edge runs along Y, so size (2, 1, 0) gives [1, 2]. An edge that
        /// does not belong to the plane, or a Custom plane, gives [0, 0].
        /// </summary>
        public List<double> GetBaffleDimensions()
        {
            var x = 0.0;
            var y = 0.0;
            if (Plane == InletsOutletsPlane.XY)
            {
                var rotateEdge = RotationEdge;
                if (rotateEdge == InletsOutletsEdge.X_Start_Edge || rotateEdge == InletsOutletsEdge.X_End_Edge)
                {
                    x = Size.Y.Value;
                    y = Size.X.Value;
                }
                else if (rotateEdge == InletsOutletsEdge.Y_Start_Edge || rotateEdge == InletsOutletsEdge.Y_End_Edge)
                {
                    x = Size.X.Value;
                    y = Size.Y.Value;
                }
            }
            else if (Plane == InletsOutletsPlane.XZ)
            {
                var rotateEdge = RotationEdge;
                if (rotateEdge == InletsOutletsEdge.X_Start_Edge || rotateEdge == InletsOutletsEdge.X_End_Edge)
                {
                    x = Size.Z.Value;
                    y = Size.X.Value;
                }
                else if (rotateEdge == InletsOutletsEdge.Z_Start_Edge || rotateEdge == InletsOutletsEdge.Z_End_Edge)
                {
                    x = Size.X.Value;
                    y = Size.Z.Value;
                }
            }
            else if (Plane == InletsOutletsPlane.YZ)
            {
                var rotateEdge = RotationEdge;
                if (rotateEdge == InletsOutletsEdge.Y_Start_Edge || rotateEdge == InletsOutletsEdge.Y_End_Edge)
                {
                    x = Size.Z.Value;
                    y = Size.Y.Value;
                }
                else if (rotateEdge == InletsOutletsEdge.Z_Start_Edge || rotateEdge == InletsOutletsEdge.Z_End_Edge)
                {
                    x = Size.Y.Value;
                    y = Size.Z.Value;
                }
            }
            return new List<double>
            {
                x,
                y
            };
        }

        /// <summary>
        /// Resizes the panel with the tilt removed, so the new lengths are laid out on the flat
        /// panel, then reapplies the saved angle truncated to an int. When the reapplied tilt would
        /// leave the room region, a warning dialog is shown, and the new size and position are
        /// kept.
        /// </summary>
        public void SetBaffleDimensions(DoubleComm rotatedAxixLength, DoubleComm inclinedAxisLength, ICommContext context)
        {
            var tempAngle = Transform.Angle.Value;
            UpdateRotation(0, context);
            HighlightRotationEdge = false;
            SetBaffleSize(rotatedAxixLength, inclinedAxisLength);
            // The result is false when the reapplied tilt leaves the room region by more than the
            // 0.00001 tolerance in isBoundOutsideRoom.
            var success = UpdateRotation((int) tempAngle, context);
            if (!success)
            {
                DaylightMessageBox.Show("The rotated object would extend outside the room.\nIt will be snapped back inside.", "Rotate", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Inverse of GetBaffleDimensions: the first length goes to the extent along the rotation
        /// edge and the second to the extent across it. An edge that does not belong to the plane,
        /// or a Custom plane, leaves the size unchanged.
        /// </summary>
        public void SetBaffleSize(DoubleComm rotatedAxixLength, DoubleComm inclinedAxisLength)
        {
            if (m_inletsOutletsPlane == InletsOutletsPlane.XY)
            {
                var rotateEdge = RotationEdge;
                if (rotateEdge == InletsOutletsEdge.X_Start_Edge || rotateEdge == InletsOutletsEdge.X_End_Edge)
                {
                    Size.Y.Value = rotatedAxixLength.Value;
                    Size.X.Value = inclinedAxisLength.Value;
                }
                else
                {
                    if (rotateEdge != InletsOutletsEdge.Y_Start_Edge && rotateEdge != InletsOutletsEdge.Y_End_Edge)
                    {
                        return;
                    }
                    Size.X.Value = rotatedAxixLength.Value;
                    Size.Y.Value = inclinedAxisLength.Value;
                }
            }
            else if (m_inletsOutletsPlane == InletsOutletsPlane.YZ)
            {
                var rotateEdge = RotationEdge;
                if (rotateEdge == InletsOutletsEdge.Y_Start_Edge || rotateEdge == InletsOutletsEdge.Y_End_Edge)
                {
                    Size.Z.Value = rotatedAxixLength.Value;
                    Size.Y.Value = inclinedAxisLength.Value;
                }
                else
                {
                    if (rotateEdge != InletsOutletsEdge.Z_Start_Edge && rotateEdge != InletsOutletsEdge.Z_End_Edge)
                    {
                        return;
                    }
                    Size.Y.Value = rotatedAxixLength.Value;
                    Size.Z.Value = inclinedAxisLength.Value;
                }
            }
            else if (m_inletsOutletsPlane == InletsOutletsPlane.XZ)
            {
                var rotateEdge = RotationEdge;
                if (rotateEdge == InletsOutletsEdge.X_Start_Edge || rotateEdge == InletsOutletsEdge.X_End_Edge)
                {
                    Size.Z.Value = rotatedAxixLength.Value;
                    Size.X.Value = inclinedAxisLength.Value;
                }
                else
                {
                    if (rotateEdge != InletsOutletsEdge.Z_Start_Edge && rotateEdge != InletsOutletsEdge.Z_End_Edge)
                    {
                        return;
                    }
                    Size.X.Value = rotatedAxixLength.Value;
                    Size.Z.Value = inclinedAxisLength.Value;
                }
            }
        }

        /// <summary>
        ///     This method will calculate the 4 points of the baffle after roatation.
        /// </summary>
        /// <returns>List of Points of CBTriple<double></double></returns>
        public List<CBTriple<double>> CalculateBafflePoints()
        {
            // Returns the four corners of the untilted panel from its centre and size. The size
            // along the plane's normal is ignored, so every corner lies in the centre's plane. On
            // XY with centre (0, 0, 1) and size (2, 1, 0) the corners are (-1, -0.5, 1), (1, -0.5,
            // 1), (1, 0.5, 1) and (-1, 0.5, 1). A Custom plane returns the four points as
            // constructed.
            var sizeX = Size.X.Value;
            var sizeY = Size.Y.Value;
            var sizeZ = Size.Z.Value;
            var cordX = Transform.Translation.X.Value;
            var cordY = Transform.Translation.Y.Value;
            var cordZ = Transform.Translation.Z.Value;

            var point1 = new CBTriple<double>();
            var point2 = new CBTriple<double>();
            var point3 = new CBTriple<double>();
            var point4 = new CBTriple<double>();

            if (Plane == InletsOutletsPlane.XY)
            {
                point1.First = cordX - sizeX * 0.5;
                point1.Second = cordY - sizeY * 0.5;
                point1.Third = cordZ;
                point2.First = cordX + sizeX * 0.5;
                point2.Second = cordY - sizeY * 0.5;
                point2.Third = cordZ;
                point3.First = cordX + sizeX * 0.5;
                point3.Second = cordY + sizeY * 0.5;
                point3.Third = cordZ;
                point4.First = cordX - sizeX * 0.5;
                point4.Second = cordY + sizeY * 0.5;
                point4.Third = cordZ;
            }
            else if (Plane == InletsOutletsPlane.YZ)
            {
                point1.First = cordX;
                point1.Second = cordY - sizeY * 0.5;
                point1.Third = cordZ + sizeZ * 0.5;
                point2.First = cordX;
                point2.Second = cordY - sizeY * 0.5;
                point2.Third = cordZ - sizeZ * 0.5;
                point3.First = cordX;
                point3.Second = cordY + sizeY * 0.5;
                point3.Third = cordZ - sizeZ * 0.5;
                point4.First = cordX;
                point4.Second = cordY + sizeY * 0.5;
                point4.Third = cordZ + sizeZ * 0.5;
            }
            else if (Plane == InletsOutletsPlane.XZ)
            {
                point1.First = cordX - sizeX * 0.5;
                point1.Second = cordY;
                point1.Third = cordZ + sizeZ * 0.5;
                point2.First = cordX + sizeX * 0.5;
                point2.Second = cordY;
                point2.Third = cordZ + sizeZ * 0.5;
                point3.First = cordX + sizeX * 0.5;
                point3.Second = cordY;
                point3.Third = cordZ - sizeZ * 0.5;
                point4.First = cordX - sizeX * 0.5;
                point4.Second = cordY;
                point4.Third = cordZ - sizeZ * 0.5;
            }
            return new List<CBTriple<double>>
            {
                point1,
                point2,
                point3,
                point4
            };
        }

        /// <summary>
        ///     This method wiil calculate the baffle edges based on the
        ///     2 points passed by subtracting vertex1 and vertex2
        /// </summary>
        /// <param name="vertex1"></param>
        /// <param name="vertex2"></param>
        /// <returns>CBTriple<double></returns>
        public CBTriple<double> CalculateBaffleEdges(CBTriple<double> vertex1, CBTriple<double> vertex2)
        {
            // Edge vector from vertex1 to vertex2; going from (0, 0, 0) to (2, 0, 0) gives (2, 0,
            // 0).
            return new CBTriple<double>
            {
                First = vertex2.First - vertex1.First,
                Second = vertex2.Second - vertex1.Second,
                Third = vertex2.Third - vertex1.Third
            };
        }

        /// <summary>
        /// At angle 0 this returns a new empty list; otherwise it returns the m_cornerPoints list
        /// itself. clipObject assigns the result back to m_cornerPoints, so an untilted panel ends
        /// up with no stored corners until rotatePoints or a corner method rebuilds them.
        /// </summary>
        public List<TripletComm> GetCornerPointsForRotatedBaffle()
        {
            var p = new List<TripletComm>();
            if (Transform.Angle.Value == 0.0)
            {
                return p;
            }
            return m_cornerPoints;
        }

        #endregion

        #region Overrides

        protected override string getBaseName()
        {
            return "InletsOutlets";
        }

        /// <summary>
        /// Keeps an active panel attached to its room and inside the region chosen by Location. It
        /// registers the panel as a child geometry of the room if missing, snaps and clips it, and
        /// for a tilted panel restores the saved size and stops. An untilted panel is then
        /// flattened onto its plane and given a nonzero in-plane extent before being clipped again.
        /// Without a room it returns without touching size or position.
        /// </summary>
        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            if (!IsGeometryActive)
            {
                return;
            }
            var offset = getDisplayOffset(context);

            var parent = GetNextCommParentByType("CoolSimDoc");

            Room comm = null;
            if (parent is CoolSimDoc)
            {
                comm = ((CoolSimDoc) parent).GetRoom();
            }
            else if (!string.IsNullOrEmpty(GeometryParent))
            {
                var geometryComm = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (geometryComm != null && geometryComm is Room)
                {
                    comm = (Room) geometryComm;
                }
            }
            if (comm == null)
            {
                return;
            }
            // The room gains this panel's GUID only when the panel is missing from its children,
            // so repeated repairs add no duplicate.
            if (!comm.GetAllGeometryChildren(context).Contains(this))
            {
                comm.AddChildGeometry(GUID);
            }
            // The size is saved before snapping and clipping, because clipObject can stretch
            // Size.Y and a tilted panel must get its size back.
            OldSize.X.Value = Size.X.Value;
            OldSize.Y.Value = Size.Y.Value;
            OldSize.Z.Value = Size.Z.Value;
            var geometryBounds = GetBounds(context);
            var maxBounds = default(CBTuple<DoubleTriple>);
            if (Location == InletsOutletsLocation.Custom)
            {
                maxBounds = comm.GetAllBounds(context);
            }
            else if (Location == InletsOutletsLocation.InRoom)
            {
                maxBounds = comm.GetRoomBounds(context);
                // For InRoom panels on XY or YZ, the height is stretched to the room height before
                // snapping.
                if (Plane != InletsOutletsPlane.Custom && (Plane == InletsOutletsPlane.XY || Plane == InletsOutletsPlane.YZ))
                {
                    Size.Y.Value = maxBounds.Second.Y - maxBounds.First.Y;
                }
            }
            else if (Location == InletsOutletsLocation.InCeiling)
            {
                maxBounds = comm.GetCeilingReturnBounds(context);
            }
            else
            {
                maxBounds = comm.GetPlenumSupplyBounds(context);
            }
            // The snap runs before the clip, so the clip works on the snapped position.
            PerformSnap(context);
            clipObject(maxBounds, ClipType.KeepSize, context);
            // A tilted panel gets its pre-clip size back and leaves here, so the flattening below
            // applies only at angle 0.
            if (Transform.Angle.Value != 0.0)
            {
                Size.X.Value = OldSize.X.Value;
                Size.Y.Value = OldSize.Y.Value;
                Size.Z.Value = OldSize.Z.Value;
            }
            if (Transform.Angle.Value != 0.0)
            {
                return;
            }
            geometryBounds = GetBounds(context);
            var boundsChanged = false;
            double tol = 1;
            // Custom panels keep their box as clipped and skip flattening.
            if (Plane == InletsOutletsPlane.Custom)
            {
                return;
            }
            // Flattening sets the high bound on the plane's normal equal to the low one, and a
            // collapsed in-plane extent is widened by tol, which is 1. On XY with Z from 2 to 2.5
            // and X from 1 to 1, Z becomes 2 to 2 and X becomes 1 to 2.
            if (Plane == InletsOutletsPlane.XY)
            {
                if (!GeometryComm.compareIsClose(geometryBounds.First.Z, geometryBounds.Second.Z))
                {
                    geometryBounds.Second.Z = geometryBounds.First.Z;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(geometryBounds.Second.X, geometryBounds.First.X))
                {
                    geometryBounds.Second.X += tol;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(geometryBounds.Second.Y, geometryBounds.First.Y))
                {
                    geometryBounds.Second.Y += tol;
                    boundsChanged = true;
                }
            }
            else if (Plane == InletsOutletsPlane.XZ)
            {
                if (!GeometryComm.compareIsClose(geometryBounds.First.Y, geometryBounds.Second.Y))
                {
                    geometryBounds.Second.Y = geometryBounds.First.Y;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(geometryBounds.Second.Z, geometryBounds.First.Z))
                {
                    geometryBounds.Second.Z += tol;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(geometryBounds.Second.X, geometryBounds.First.X))
                {
                    geometryBounds.Second.X += tol;
                    boundsChanged = true;
                }
            }
            else
            {
                // Every plane other than XY and XZ reaching this point is flattened on X, with Y
                // and Z widened if collapsed.
                if (!GeometryComm.compareIsClose(geometryBounds.First.X, geometryBounds.Second.X))
                {
                    geometryBounds.Second.X = geometryBounds.First.X;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(geometryBounds.Second.Y, geometryBounds.First.Y))
                {
                    geometryBounds.Second.Y += tol;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(geometryBounds.Second.Z, geometryBounds.First.Z))
                {
                    geometryBounds.Second.Z += tol;
                    boundsChanged = true;
                }
            }
            // Size and centre are rebuilt from the adjusted bounds, then clipped again, because
            // widening by tol can push the panel past the region.
            if (boundsChanged)
            {
                Size.X.Value = geometryBounds.Second.X - geometryBounds.First.X;
                Size.Y.Value = geometryBounds.Second.Y - geometryBounds.First.Y;
                Size.Z.Value = geometryBounds.Second.Z - geometryBounds.First.Z;
                Transform.Translation.X.Value = geometryBounds.First.X + 0.5 * Size.X.Value;
                Transform.Translation.Y.Value = geometryBounds.First.Y + 0.5 * Size.Y.Value;
                Transform.Translation.Z.Value = geometryBounds.First.Z + 0.5 * Size.Z.Value;
                clipObject(maxBounds, ClipType.KeepSize, context);
            }
            if (Transform.Angle.Value != 0.0)
            {
                Size.X.Value = OldSize.X.Value;
                Size.Y.Value = OldSize.Y.Value;
                Size.Z.Value = OldSize.Z.Value;
            }
        }

        protected override List<string> getClassDefaultPropertyNames()
        {
            // Adds this class's settings to the base list. Location, Plane and UseEndPoints are
            // property names, while Allow Flow and Percent Open Area match the child names from
            // the constructor.
            var classDefaultPropertyNames = base.getClassDefaultPropertyNames();
            classDefaultPropertyNames.Add("Location");
            classDefaultPropertyNames.Add("Plane");
            classDefaultPropertyNames.Add("Allow Flow");
            classDefaultPropertyNames.Add("Percent Open Area");
            classDefaultPropertyNames.Add("UseEndPoints");
            return classDefaultPropertyNames;
        }

        /// <summary>
        /// Shifts the panel back inside maxBounds. For each axis it computes the move that brings
        /// the out-of-range side back to the limit; if both sides stick out, the high-side test
        /// runs second and wins. For a box spanning X 9 to 11 and limits 0 to 10, the shift is -1,
        /// so the box then spans 8 to 10.
        /// </summary>
        protected override void clipObject(CBTuple<DoubleTriple> maxBounds, ClipType clip, ICommContext context)
        {
            var oldTranslationX = Transform.Translation.X.Value;
            var oldTranslationY = Transform.Translation.Y.Value;
            var oldTranslationZ = Transform.Translation.Z.Value;
            var oldSizeX = Size.X.Value;
            var oldSizeY = Size.Y.Value;
            var oldSizeZ = Size.Z.Value;

            // GetBounds accounts for tilt, so a tilted panel is kept inside by its rotated box.
            var bBox = GetBounds(context);

            var diffVect = new TripletComm();
            if (bBox.First.X < maxBounds.First.X)
            {
                diffVect.X.Value = maxBounds.First.X - bBox.First.X;
            }
            if (bBox.Second.X > maxBounds.Second.X)
            {
                diffVect.X.Value = maxBounds.Second.X - bBox.Second.X;
            }
            if (bBox.First.Y < maxBounds.First.Y)
            {
                diffVect.Y.Value = maxBounds.First.Y - bBox.First.Y;
            }
            if (bBox.Second.Y > maxBounds.Second.Y)
            {
                diffVect.Y.Value = maxBounds.Second.Y - bBox.Second.Y;
            }
            if (bBox.First.Z < maxBounds.First.Z)
            {
                diffVect.Z.Value = maxBounds.First.Z - bBox.First.Z;
            }
            if (bBox.Second.Z > maxBounds.Second.Z)
            {
                diffVect.Z.Value = maxBounds.Second.Z - bBox.Second.Z;
            }

            // Custom and XZ panels move by the full shift on all three axes.
            if (m_inletsOutletsPlane == InletsOutletsPlane.Custom)
            {
                Transform.Translation.X.Value = Transform.Translation.X.Value + diffVect.X.Value;
                Transform.Translation.Y.Value = Transform.Translation.Y.Value + diffVect.Y.Value;
                Transform.Translation.Z.Value = Transform.Translation.Z.Value + diffVect.Z.Value;
            }
            else if (m_inletsOutletsPlane != InletsOutletsPlane.XZ)
            {
                // XY and YZ panels move by the shift on X and Z, while Y is centred in maxBounds
                // and stretched to its full height; limits of Y 0 to 3 give centre 1.5 and Size.Y
                // 3.
                Transform.Translation.X.Value = Transform.Translation.X.Value + diffVect.X.Value;
                Transform.Translation.Y.Value = (maxBounds.Second.Y + maxBounds.First.Y) / 2d;
                Transform.Translation.Z.Value = Transform.Translation.Z.Value + diffVect.Z.Value;
                Size.Y.Value = maxBounds.Second.Y - maxBounds.First.Y;
            }
            else
            {
                Transform.Translation.X.Value = Transform.Translation.X.Value + diffVect.X.Value;
                Transform.Translation.Y.Value = Transform.Translation.Y.Value + diffVect.Y.Value;
                Transform.Translation.Z.Value = Transform.Translation.Z.Value + diffVect.Z.Value;
            }
            // Corners are replaced after the move; at angle 0 this empties them.
            m_cornerPoints = GetCornerPointsForRotatedBaffle();
            // Only a change in the X or Z centre triggers positionOrSizeHasChanged. A move on Y
            // alone, or the Size.Y stretch, does not.
            if (Transform.Translation.X.Value != oldTranslationX || Transform.Translation.Z.Value != oldTranslationZ)
            {
                positionOrSizeHasChanged(new CBTriple<double>(oldTranslationX, oldTranslationY, oldTranslationZ), new CBTriple<double>(oldSizeX, oldSizeY, oldSizeZ), context);
            }
        }

        #endregion
    }
}
