/*
 * Models a flat baffle panel that lies in the XY, XZ or YZ plane and can be turned about one of
 * its edges. Its size, centre (Transform.Translation), angle in degrees and axis come from the
 * geometry base class. The flow, open-area and rotation-edge settings are child properties. For a
 * turned baffle, the per-plane corner routines fill m_cornerPoints and the pivot
 * m_rotationEdgeMinPoint. rotatePoints then turns the corners about the pivot, and
 * computeBoundingBox encloses them; GetBounds, UpdateRotation, clipObject and repair all rely on
 * that chain. Corners must be computed before rotatePoints reads them, and rotatePoints rebuilds
 * them itself only when the list is empty. RefreshFromLegacy imports a legacy record, and
 * updateEngine builds the drawn box.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Containers;
using System.Linq;

namespace Welvoro.CoolSim.Comms
{
	/// <summary>
	/// A class used to represent Baffles
	/// </summary>
	public class Baffle : GeometryBrickComm
    {
        /// <summary>
        /// Chooses which room bounds confine the baffle in isBoundOutsideRoom, repair and
        /// clipObject: all bounds for Custom, room bounds for InRoom, ceiling-return bounds for
        /// InCeiling and plenum-supply bounds for InPlenum.
        /// </summary>
        private BaffleLocation m_baffleLocation;
        /// <summary>
        /// The plane the panel lies in. It selects the corner routine, the default rotation edge,
        /// the edges that ComputeSelectedEdge considers, and the extent used by HighlightEdge and
        /// BaffleFrameSize. The constructor sets XY.
        /// </summary>
        private BafflePlane m_bafflePlane;
        /// <summary>
        /// Backing field for UseEndPoints, which the constructor sets to false.
        /// </summary>
        private bool m_useEndPoints;
        /// <summary>
        /// Backing field for RotateSign. The constructor sets it to -1, and the getter may
        /// overwrite it.
        /// </summary>
        private int m_rotateSign;
        private const double m_virtualWidth = 0.0254;  // 1 inch

        #region properties

        /// <summary>
        /// Typed view of the "Allow Flow" child added by the constructor; RefreshFromLegacy copies
        /// the legacy allow-flow flag into it.
        /// </summary>
        public BoolComm AllowFlow
        {
            get { return (BoolComm)this["Allow Flow"]; }
        }

        /// <summary>
        /// When m_axis holds X, Y or Z, the getter stores 1 in m_rotateSign and returns it. For any
        /// other value it returns whatever was last set, which is -1 straight after construction.
        /// </summary>
        public int RotateSign
        {
            get
            {
                if (m_axis == Axis.X || m_axis == Axis.Y || m_axis == Axis.Z)
                {
                    return m_rotateSign = 1;
                }
                else if (m_axis == Axis.Y)
                {
                    return m_rotateSign = -1;
                }
                else
                {
                   return m_rotateSign;
                }
                
            }
            set { m_rotateSign = value; }
        }

        /// <summary>
        /// The condition percent open area 
        /// </summary>
        public DoubleComm PercentOpenArea
        {
            // Reads the "Percent Open Area" child, which the constructor creates with a range of 0
            // to 100. RefreshFromLegacy overwrites it with the legacy percentage.
            get { return (DoubleComm)this["Percent Open Area"]; }
        }

		/// <summary>
		/// The baffle location.
		/// </summary>
		[Category("Baffle"),
		Description("The baffle location."),
		StateProperty(FieldTypes.Boolean)]
		public virtual bool UseEndPoints
		{
			// Plain field access; getClassDefaultPropertyNames lists the name "UseEndPoints" among
			// the default properties.
			get { return m_useEndPoints; }
			set { m_useEndPoints = value; }
		}

		/// <summary>
		/// The baffle location.
		/// </summary>
		[Category("Baffle"),
		Description("The baffle location."),
		StateProperty(FieldTypes.Text)]
		public virtual BaffleLocation Location
		{
			// Held in a field rather than a child property. Changing it affects only later calls
			// that read it; no bounds are recomputed here.
			get { return m_baffleLocation; }
			set { m_baffleLocation = value; }
		}


		/// <summary>
		/// The baffle plane.
		/// </summary>
		[Category("Baffle"),
		Description("The baffle plane."),
		StateProperty(FieldTypes.Text)]
		public virtual BafflePlane Plane
		{
			// Setting the plane does not rebuild the corners. The next computeCornerPointsWRTPlane
			// call, made through GetBounds or UpdateRotation, picks the new value up.
			get { return m_bafflePlane; }
			set { m_bafflePlane = value; }
		}


		/// <summary>
		/// The baffle Roatation Edge.
		/// </summary>
		[Category("Baffle"),
		Description("The baffle Roatation Edge."),
		StateProperty(FieldTypes.Text)]
		public BaffleEdge RotationEdge
		{
			// The edge is stored as text in the "Rotation Edge" child, so it is saved with the
			// other child properties. The six known names map to their edges, and "Unknown" or any
			// other text maps to Unknown_Edge.
			get
			{
				switch (((StringComm)this["Rotation Edge"]).Value)
				{
					case "X-Start":
						return BaffleEdge.X_Start_Edge;

					case "Y-Start":
						return BaffleEdge.Y_Start_Edge;

					case "Z-Start":
						return BaffleEdge.Z_Start_Edge;

					case "X-End":
						return BaffleEdge.X_End_Edge;

					case "Y-End":
						return BaffleEdge.Y_End_Edge;

					case "Z-End":
						return BaffleEdge.Z_End_Edge;

					case "Unknown":
						return BaffleEdge.Unknown_Edge;

					default:
						return BaffleEdge.Unknown_Edge;
				}

			}

			// Writes the text form back, so a set followed by a get returns the same edge.
			// Unknown_Edge and any enum value outside the six edges both store "Unknown".
			set
			{
				switch (value)
				{
					case BaffleEdge.X_Start_Edge:
						((StringComm)this["Rotation Edge"]).Value = "X-Start";
						break;

					case BaffleEdge.X_End_Edge:
						((StringComm)this["Rotation Edge"]).Value = "X-End";
						break;

					case BaffleEdge.Y_Start_Edge:
						((StringComm)this["Rotation Edge"]).Value = "Y-Start";
						break;

					case BaffleEdge.Y_End_Edge:
						((StringComm)this["Rotation Edge"]).Value = "Y-End";
						break;

					case BaffleEdge.Z_Start_Edge:
						((StringComm)this["Rotation Edge"]).Value = "Z-Start";
						break;

					case BaffleEdge.Z_End_Edge:
						((StringComm)this["Rotation Edge"]).Value = "Z-End";
						break;

					case BaffleEdge.Unknown_Edge:
						((StringComm)this["Rotation Edge"]).Value = "Unknown";
						break;

					default:
						((StringComm)this["Rotation Edge"]).Value = "Unknown";
						break;
				}
			}
		}

        /// <summary>
        /// Backs only the m_highlightRotationEdge field; it does not read the "Highlight Baffle
        /// Rotation Edge" child the constructor adds. SetBaffleStartPoint and SetBaffleDimensions
        /// clear it.
        /// </summary>
        public bool HighlightRotationEdge
        {
            get { return m_highlightRotationEdge; }
            set { m_highlightRotationEdge = value; }
        }
        #endregion

        #region fields
        /// <summary>
        /// Pivot corner chosen by the corner routines on the rotation edge; rotatePoints shifts
        /// every corner by it before and after applying the rotation matrix.
        /// </summary>
        private TripletComm m_rotationEdgeMinPoint = new TripletComm();
        /// <summary>
        /// The four corners p1 to p4 from the latest corner computation, stored in that order;
        /// rotatePoints reads the first four. clipObject may replace this list with the empty list
        /// that GetCornerPointsForRotatedBaffle returns at zero angle.
        /// </summary>
        private List<TripletComm> m_cornerPoints = new List<TripletComm>();
        /// <summary>
        /// Read only by the RotateSign getter.
        /// </summary>
        private Axis m_axis;


        private bool m_highlightRotationEdge;

        #endregion fields

        #region constructors
        /// <summary>
        /// Registers the child properties that the typed accessors cast and read. "Rotation Edge"
        /// starts as "Unknown", so the first corner computation substitutes a default edge for the
        /// plane.
        /// </summary>
        public Baffle()
		{
			SmallIconResource = "bafflebtn.png";

            Add("Allow Flow", new BoolComm());
            Add("Rotation Edge", new StringComm("Unknown"));
            // Added with an object initializer that sets the name and a 0 to 100 range, rather
            // than through the name-and-value overload used for the other children.
            Add(new DoubleComm { Name = "Percent Open Area", RangeMin = 0, RangeMax = 100 });
            m_useEndPoints = false;
            m_rotateSign = -1;
            Plane = BafflePlane.XY;
            Add("Highlight Baffle Rotation Edge", new BoolComm());
        }
        #endregion constructors

        #region methods



        /// <summary>
        /// Holds the box last computed by UpdateRotation; GetBounds declares a local with the same
        /// name and does not touch this field.
        /// </summary>
        CBTuple<DoubleTriple> bBox;


        /// <summary>
        /// Returns the axis-aligned minimum and maximum corners. At zero angle the result is the
        /// box centred on Translation with extents Size; for example, centre (2,1,3) and size
        /// (4,0,2) give (0,1,2) to (4,1,4). Otherwise the corners are rebuilt about the rotation
        /// edge, turned and enclosed.
        /// </summary>
        public override CBTuple<DoubleTriple> GetBounds(ICommContext context)
        {
            CBTuple<DoubleTriple> bBox = new CBTuple<DoubleTriple>();

            DoubleTriple minPoint = new DoubleTriple();
            DoubleTriple maxPoint = new DoubleTriple();

            // The angle is compared exactly with zero, so any nonzero angle, however small, takes
            // the rotated path.
            if(Transform.Angle.Value == 0)
            {
                minPoint.X = Transform.Translation.X.Value - Size.X.Value * 0.5;
                minPoint.Y = Transform.Translation.Y.Value - Size.Y.Value * 0.5;
                minPoint.Z = Transform.Translation.Z.Value - Size.Z.Value * 0.5;
                maxPoint.X = minPoint.X + Size.X.Value;
                maxPoint.Y = minPoint.Y + Size.Y.Value;
                maxPoint.Z = minPoint.Z + Size.Z.Value;

                bBox.First = minPoint;
                    bBox.Second = maxPoint;

                return bBox;
            }

            // When RotationEdge is Unknown, this call writes a default edge into the stored
            // property, so asking for bounds can change saved state. For a Custom plane the corner
            // list is left as it was.
            computeCornerPointsWRTPlane();
            List<TripletComm> rotatedPoints = rotatePoints(m_cornerPoints);

            // Takes the component-wise minimum and maximum of the four turned corners.
            bBox = computeBoundingBox(rotatedPoints);
            return bBox;
        }

        /// <summary>
		/// Refreshes this object from a legacy CoolSim baffle.
		/// </summary>
		[LaunchableMethod("Geometry")]
		public override void RefreshFromLegacy(ICommContext context)
		{
			BoolComm allowflow;
			StringComm name;
			DoubleComm start, end, percentOpenArea;
			ColorComm color;
			ColorComm geometryColor;

			// Archival items skip the existence, visibility and naming steps but still import
			// flow, open area, geometry and colour below.
			if (!IsArchivalItem)
			{
				// Get the existance and visibility flags.
				IsGeometryActive = ((BoolComm)Legacy["Baffle Existence Flag"]).Value;
				IsGeometryVisible = ((BoolComm)Legacy["Baffle Visibility Flag"]).Value;

				name = (StringComm)Legacy["Baffle Name"];

				// An inactive or unnamed legacy baffle is detached from its container and from its
				// geometry parent, and the method returns without importing any values.
				if (!IsGeometryActive || String.IsNullOrEmpty(name.Value))
				{
					RemoveFromParent();
					// Only when a geometry parent is recorded: the parent first drops this
					// object's GUID, and then the link is cleared to the empty string.
					if (!String.IsNullOrEmpty(GeometryParent))
					{
						IGeometryComm parent = GetGeometryParent(context);
						parent.RemoveChildGeometry(GUID);
						GeometryParent = "";
					}
					// The baffle is handed to the recycle library only when the main application
					// reports debug mode.
					if (context.CurrentMainApplication.IsRunningInDebugMode(context))
					{
						context.CurrentMainApplication.GetRecycleLibrary().RecycleObject(this, context);
					}
					return;
				}

                if (String.IsNullOrEmpty(name.Value))
                {
                    Name = Parent.GetNextAvailableName(getCommonName());
                }
                else
                {
                    // A legacy name already used in the parent container is made unique through
                    // GetNextAvailableName; otherwise it is taken as is.
                    if (Parent.Contains(name.Value))
                    {
                        Name = Parent.GetNextAvailableName(name.Value);
                    }
                    else
                    {
                        Name = name.Value;
                    }
                }
            }

            // Allow Flow
            allowflow = (BoolComm)Legacy["Baffle Allow Flow Flag"];
            AllowFlow.Value = allowflow.Value;

            // Percent Open Area
            percentOpenArea = (DoubleComm)Legacy["Baffle Percent Open Area"];
            PercentOpenArea.Value = percentOpenArea.Value;
            // Start and End points
            start = (DoubleComm)Legacy["Baffle Start X"];
			// Start and end points arrive as six separate doubles and are packed into two vectors.
			DoubleComm startY = (DoubleComm)Legacy["Baffle Start Y"];
			DoubleComm startZ = (DoubleComm)Legacy["Baffle Start Z"];
			Vec3<double> startPoint = new Vec3<double>(start.Value, startY.Value, startZ.Value);
			end = (DoubleComm)Legacy["Baffle End X"];
			DoubleComm endY = (DoubleComm)Legacy["Baffle End Y"];
			DoubleComm endZ = (DoubleComm)Legacy["Baffle End Z"];
			Vec3<double> endPoint = new Vec3<double>(end.Value, endY.Value, endZ.Value);

			// Size is end minus start per axis, so an end below the start gives a negative extent.
			// For example, start (1,0,2) and end (4,0,2) give size (3,0,0) and, below, centre
			// (2.5,0,2).
			this.Size.X.Value = endPoint.X - startPoint.X;
			this.Size.Y.Value = endPoint.Y - startPoint.Y;
			this.Size.Z.Value = endPoint.Z - startPoint.Z;
            // The translation is the midpoint of the two legacy points, which matches the
            // centred-box convention used by GetBounds.
            this.Transform.Translation.X.Value = (0.5) * (startPoint.X + endPoint.X);
			this.Transform.Translation.Y.Value = (0.5) * (startPoint.Y + endPoint.Y);
			this.Transform.Translation.Z.Value = (0.5) * (startPoint.Z + endPoint.Z);
            // The first extent that is close to zero picks the plane: zero X gives YZ, otherwise
            // zero Y gives XZ, and every other case gives XY, whatever Z holds. In the example
            // above, X is 3 and Y is 0, so the plane is XZ.
            if (GeometryComm.compareIsClose(Size.X.Value, 0))
            {
                Plane = BafflePlane.YZ;
            }
            else if(GeometryComm.compareIsClose(Size.Y.Value, 0))
            {
                Plane = BafflePlane.XZ;
            }
            else
            {
                Plane = BafflePlane.XY;
            }

            // Color
            color = (ColorComm)Legacy["Baffle Color"];
			// Each RGBA channel of the baffle's Color is set from the legacy colour one at a time.
			geometryColor = Color;
			geometryColor.R.Value = color.R.Value;
			geometryColor.G.Value = color.G.Value;
			geometryColor.B.Value = color.B.Value;
			geometryColor.A.Value = color.A.Value;
            // The base refresh runs last, after this class has written its own values.
            base.RefreshFromLegacy(context);
        }

		/// <summary>
		/// Sets the graphics objects for this. This is a geometry type and will create a geometry.
		/// </summary>

		protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
		{
			// Nothing is built while the geometry is inactive or while it is being edited.
			if (IsGeometryActive && !IsEditing)
			{
				CBTriple<double> offsetSetbyUser = getDisplayOffset(context);     //We need to store this value in an arbitary attribute of the object
                // The threshold is 0, so Math.Max clamps negative extents to 0. Where an extent is
                // 0, the branches below add half of that 0 to the offset.
                double depthToIgnore = 0;
                BoxObject boxObj = new BoxObject();
				boxObj.TextFaces = AlignFaces.Top | AlignFaces.Bottom;
				boxObj.Name = Name;
                boxObj.Color = new Color(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
				boxObj.Size.Set(Math.Max(Size.X.Value, depthToIgnore), Math.Max(Size.Y.Value, depthToIgnore), Math.Max(Size.Z.Value, depthToIgnore));
                if (boxObj.Size.X <= depthToIgnore)      // This will address the condition when the width is flat
                {
                    offsetSetbyUser.First = offsetSetbyUser.First + boxObj.Size.X * 0.5;
                }
                if (boxObj.Size.Y <= depthToIgnore)      // This will address the condition when the depth is flat
                {
                    offsetSetbyUser.Second = offsetSetbyUser.Second + boxObj.Size.Y * 0.5;
                }
                if (boxObj.Size.Z <= depthToIgnore)      // This will address the condition when the height is flat
                {
                    offsetSetbyUser.Third = offsetSetbyUser.Third + boxObj.Size.Z * 0.5;
                }

				// The drawn box centre is the stored translation plus the user display offset.
				boxObj.Translation.Set(Transform.Translation.X.Value + offsetSetbyUser.First,
				Transform.Translation.Y.Value + offsetSetbyUser.Second, Transform.Translation.Z.Value + offsetSetbyUser.Third);
                // The angle is stored in degrees and converted to radians for the graphics
                // rotation about Transform.Axis.
                double angle = Transform.Angle.Value * (Math.PI / 180);
                boxObj.Rotation.Set(Transform.Axis.X.Value, Transform.Axis.Y.Value, Transform.Axis.Z.Value, angle);

                bool isRunningInDebug = context.CurrentApplication.IsRunningInDebugMode(context);

                // The frame takes the baffle's size, a zero translation and a margin from
                // BaffleFrameSize. Its alpha is forced to 1, while the box keeps the colour's own
                // alpha.
                FrameObject frame = new FrameObject();
				frame.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
				frame.Translation.Set(0, 0, 0);
				frame.Margin = BaffleFrameSize() ;
				double alpha = 1;
				frame.Color.Set(Color.R.Value, Color.G.Value, Color.B.Value, alpha);
				boxObj.AddChild(frame);
				// The edge highlight cylinder is added only once an edge has been chosen; a Custom
				// plane resets the edge to Unknown in ComputeSelectedEdge.
				if (RotationEdge != BaffleEdge.Unknown_Edge)
				{
					boxObj.AddChild(HighlightEdge(RotationEdge));
				}
				CreateObject(boxObj);
			}
		}

		/// <summary>
		/// Returns the unit normal of the plane: XY gives (0,0,1), XZ gives (0,1,0) and YZ gives
		/// (1,0,0). A Custom plane leaves (0,0,0).
		/// </summary>
		public virtual CBTriple<double> GetRotationVector(ICommContext context)
        {
            CBTriple<double> axis = new CBTriple<double>(0,0,0);
            if(Plane == BafflePlane.XY)
            {
                axis.Third = 1;
            }
            else if (Plane == BafflePlane.XZ)
            {
                axis.Second = 1;
            }
            else if (Plane == BafflePlane.YZ)
            {
                axis.First = 1;
            }
            return axis;
        }

        /// <summary>
        /// Gives an Unknown edge a default before dispatching: X start for XY, and Z start for XZ
        /// and YZ. The default goes through the RotationEdge setter, so it is stored. A Custom
        /// plane leaves the corners and the pivot untouched.
        /// </summary>
        private void computeCornerPointsWRTPlane()
        {
            switch (Plane)
            {
                //Find teh corner points for the untrotated baffle based on the rotated edge
                case BafflePlane.XY:
                    if (RotationEdge == BaffleEdge.Unknown_Edge)
                    {
                        RotationEdge = BaffleEdge.X_Start_Edge;
                    }
                    computeCornerPointsForPlaneXY();
                    break;
                case BafflePlane.XZ:
                    if (RotationEdge == BaffleEdge.Unknown_Edge)
                    {
                        RotationEdge = BaffleEdge.Z_Start_Edge;
                    }
                    computeCornerPointsForPlaneXZ();
                    break;
                case BafflePlane.YZ:
                    if (RotationEdge == BaffleEdge.Unknown_Edge)
                    {
                        RotationEdge = BaffleEdge.Z_Start_Edge;
                    }
                    computeCornerPointsForPlaneYZ();
                    break;
                case BafflePlane.Custom:
                    break;
            }
        }

        /// <summary>
        /// Builds the corners of an unrotated rectangle whose rotation edge is already placed at
        /// its turned position. Once rotatePoints turns the rectangle about that edge's pivot, the
        /// panel centre lands back on Translation. An edge outside the four X and Y cases still
        /// adds four new points.
        /// </summary>
        private void computeCornerPointsForPlaneXY()
        {
            //Find teh corner points for the untrotated baffle based on the rotated edge
           m_cornerPoints.Clear();
            double cx = this.Transform.Translation.X.Value;
            double cy = this.Transform.Translation.Y.Value;
            double cz = this.Transform.Translation.Z.Value;
            TripletComm p1 = new TripletComm();
            TripletComm p2 = new TripletComm();
            TripletComm p3 = new TripletComm();
            TripletComm p4 = new TripletComm();
            double angle = Transform.Angle.Value * (Math.PI / 180);

            double cosAngle = Math.Cos(angle);
            double sinAngle = Math.Sin(angle);
            double X = this.Size.X.Value * 0.5;
            double Y = this.Size.Y.Value * 0.5;
            double Z = this.Size.Z.Value;
            switch (RotationEdge)
            {
                // X start edge: p1 sits half a width back from the centre along the tilted
                // direction, with cos in X and +sin in Z, and the other corners extend the full
                // unrotated size from it. With centre X 0, a half-width of 1 and 90 degrees, p1 is
                // (0, y, cz+1) and p2 is (2, y, cz+1). Turning about Y moves p2 to (0, y, cz−1),
                // which centres the panel on (0, cz).
                case BaffleEdge.X_Start_Edge:
                    p1.X.Value = cx - cosAngle* X;
                    p1.Y.Value = cy - Y;
                    p1.Z.Value = cz + sinAngle* X;
                    p2.X.Value = p1.X.Value + this.Size.X.Value;
                    p2.Y.Value = cy - Y;
                    p2.Z.Value = p1.Z.Value;
                    p3.X.Value = p2.X.Value;
                    p3.Y.Value = cy + Y;
                    p3.Z.Value = p2.Z.Value;
                    p4.X.Value = p1.X.Value;
                    p4.Y.Value = cy + Y;
                    p4.Z.Value = p1.Z.Value;

                    m_rotationEdgeMinPoint.X.Value = p1.X.Value;
                    m_rotationEdgeMinPoint.Y.Value = p1.Y.Value;
                    m_rotationEdgeMinPoint.Z.Value = p1.Z.Value;
                    break;
                // X end edge mirrors the start case: it is anchored at p2 on the high-X side, with
                // p1 and p4 a full width behind it, and p2 becomes the pivot.
                case BaffleEdge.X_End_Edge:
                     p2.X.Value = cx + cosAngle* X;
                     p2.Y.Value = cy - Y; 
                     p2.Z.Value = cz - sinAngle* X; 
                     p3.X.Value = p2.X.Value;
                     p3.Y.Value = cy + Y;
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

                    break;
                // Y start edge: the tilt lies in Y and Z, for a turn about X. The pivot is p1, and
                // p4 and p3 lie a full depth further along Y.
                case BaffleEdge.Y_Start_Edge:
                    p1.X.Value = cx - X;
                    p1.Y.Value = cy - cosAngle * Y;
                    p1.Z.Value = cz - sinAngle * Y;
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
                    break;
                // Y end edge: the pivot is p4 on the high-Y side, with p1 and p2 a full depth
                // below it.
                case BaffleEdge.Y_End_Edge:
                     p3.X.Value = cx + X;
                     p3.Y.Value = cy + cosAngle* Y;
                     p3.Z.Value = cz + sinAngle* Y;
                     p4.X.Value = cx - X; 
                     p4.Y.Value = p3.Y.Value;
                     p4.Z.Value = p3.Z.Value;
                     p1.X.Value = cx - X;
                     p1.Y.Value = p4.Y.Value - Size.Y.Value;
                     p1.Z.Value = p4.Z.Value;
                     p2.X.Value = p3.X.Value;
                     p2.Y.Value = p3.Y.Value - Size.Y.Value;
                     p2.Z.Value = p3.Z.Value;

                    m_rotationEdgeMinPoint.X.Value = p4.X.Value;
                    m_rotationEdgeMinPoint.Y.Value = p4.Y.Value;
                    m_rotationEdgeMinPoint.Z.Value = p4.Z.Value;
                    break;
            }
            // Before rotation, the order is the same for every edge: p1 low X and low Y, p2 high X
            // and low Y, p3 high X and high Y, p4 low X and high Y.
            // SetCornerPointsBasedTranslation and GetBaffleStartPoint depend on this order.
            m_cornerPoints.Add(p1);
            m_cornerPoints.Add(p2);
            m_cornerPoints.Add(p3);
            m_cornerPoints.Add(p4);
        }

        /// <summary>
        /// Same scheme for a panel spanning Y and Z, using half extents in all three axes. Corners
        /// go p1 low Y and high Z, p2 low Y and low Z, p3 high Y and low Z, p4 high Y and high Z. Y
        /// edges tilt in X and Y for a turn about Z, and Z edges tilt in X and Z for a turn about
        /// Y.
        /// </summary>
        private void computeCornerPointsForPlaneYZ()
        {
            //Find teh corner points for the untrotated baffle based on the rotated edge
            m_cornerPoints.Clear();
            double cx = this.Transform.Translation.X.Value;
            double cy = this.Transform.Translation.Y.Value;
            double cz = this.Transform.Translation.Z.Value;
            TripletComm p1 = new TripletComm();
            TripletComm p2 = new TripletComm();
            TripletComm p3 = new TripletComm();
            TripletComm p4 = new TripletComm();
            double angle = Transform.Angle.Value * (Math.PI / 180);

            double cosAngle = Math.Cos(angle);
            double sinAngle = Math.Sin(angle);
            double X = this.Size.X.Value * 0.5;
            double Y = this.Size.Y.Value * 0.5;
            double Z = this.Size.Z.Value * 0.5;
            if (RotationEdge == BaffleEdge.Y_Start_Edge)
            {
                    // Y start edge: the pivot is p2, at low Y and low Z. With a half-depth of 1
                    // and 90 degrees, p2 is (cx+1, cy, ·) and p3 is (cx+1, cy+2, ·). Turning about
                    // Z moves p3 to (cx−1, cy, ·), which centres the panel on (cx, cy).
                    p2.X.Value = cx + sinAngle * Y;
                    p2.Y.Value = cy - cosAngle * Y;
                    p2.Z.Value = cz - Z;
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
            else if (RotationEdge == BaffleEdge.Y_End_Edge)
            {
                
                    // Y end edge: the pivot is p3, at high Y and low Z, and the rest of the
                    // rectangle is laid out from it.
                    p3.X.Value = cx - sinAngle* Y;
                    p3.Y.Value = cy + cosAngle* Y;
                    p3.Z.Value = cz - Z;
                    p2.X.Value = p3.X.Value;
                    p2.Y.Value = p3.Y.Value - Size.Y.Value;
                    p2.Z.Value = p3.Z.Value;
                    p4.X.Value = p3.X.Value - X;
                    p4.Y.Value = p3.Y.Value;
                    p4.Z.Value = p3.Z.Value + Size.Z.Value;
                    p1.X.Value = p4.X.Value;
                    p1.Y.Value = p4.Y.Value - Size.Y.Value;
                    p1.Z.Value = p4.Z.Value;
                
                m_rotationEdgeMinPoint.X.Value = p3.X.Value;
                m_rotationEdgeMinPoint.Y.Value = p3.Y.Value;
                m_rotationEdgeMinPoint.Z.Value = p3.Z.Value;
            }
            else if (RotationEdge == BaffleEdge.Z_Start_Edge)
            {
                
                    // Z start edge: the pivot is p2, at low Y and low Z, with the tilt in X and Z.
                    p2.X.Value = cx - sinAngle* Z;
                    p2.Y.Value = cy - Y;
                    p2.Z.Value = cz - cosAngle* Z;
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
            else if (RotationEdge == BaffleEdge.Z_End_Edge)
            {
                // Z end edge: the pivot is p1, at low Y and high Z; p2 lies a full height below
                // it.
                p1.X.Value = cx + sinAngle* Z;
                p1.Y.Value = cy - Y; 
                p1.Z.Value = cz + cosAngle* Z; 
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

            // All three routines append exactly four points, which the fixed loops in rotatePoints
            // depend on.
            m_cornerPoints.Add(p1);
            m_cornerPoints.Add(p2);
            m_cornerPoints.Add(p3);
            m_cornerPoints.Add(p4);
        }

        /// <summary>
        /// Same scheme for a panel spanning X and Z. Corners go p1 low X and high Z, p2 high X and
        /// high Z, p3 high X and low Z, p4 low X and low Z. X edges tilt in X and Y for a turn
        /// about Z, and Z edges tilt in Y and Z for a turn about X.
        /// </summary>
        private void computeCornerPointsForPlaneXZ()
        {
            //Find teh corner points for the untrotated baffle based on the rotated edge
            m_cornerPoints.Clear();
            double cx = this.Transform.Translation.X.Value;
            double cy = this.Transform.Translation.Y.Value;
            double cz = this.Transform.Translation.Z.Value;
            TripletComm p1 = new TripletComm();
            TripletComm p2 = new TripletComm();
            TripletComm p3 = new TripletComm();
            TripletComm p4 = new TripletComm();
            double angle = Transform.Angle.Value * (Math.PI / 180);

            double cosAngle = Math.Cos(angle);
            double sinAngle = Math.Sin(angle);
            double X = this.Size.X.Value * 0.5;
            double Z = this.Size.Z.Value * 0.5;

            if (RotationEdge == BaffleEdge.X_Start_Edge)
            {
                // X start edge: p1 is placed first with the tilted X and Y offsets, p4 copies it a
                // full height lower, and p4 becomes the pivot.
                p1.X.Value = cx - cosAngle * X;
                    p1.Y.Value = cy - sinAngle * X;
                    p1.Z.Value = cz + Z;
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
            else if (RotationEdge == BaffleEdge.X_End_Edge)
            {
                    // X end edge: the pivot is p3, the high-X, low-Z corner, with p2 a full height
                    // above it.
                    p3.X.Value = cx + cosAngle* X;
                    p3.Y.Value = cy + sinAngle* X;
                    p3.Z.Value = cz - Z;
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
            else if (RotationEdge == BaffleEdge.Z_Start_Edge)
            {
                // Z start edge: the pivot is p4, at low X and low Z, with the tilt lying in Y and
                // Z.
                p3.X.Value = cx + X;
                    p3.Y.Value = cy + sinAngle* Z;
                    p3.Z.Value = cz - cosAngle* Z;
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
            else if (RotationEdge == BaffleEdge.Z_End_Edge)
            {
                // Z end edge: the pivot is p1, at low X and high Z; p3 and p4 lie a full height
                // below.
                p1.X.Value = cx - X;
                    p1.Y.Value = cy - sinAngle* Z;
                    p1.Z.Value = cz + cosAngle* Z;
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
        /// Finds the room through the nearest CoolSimDoc ancestor, or else through the
        /// geometry-parent id. It reports whether bBox sticks out of the bounds chosen by Location
        /// on any side. Without a room it returns false.
        /// </summary>
        private bool isBoundOutsideRoom(CBTuple<DoubleTriple> bBox, ICommContext context)
        {
            bool outsideRoom = false;
            IContainerComm parent = GetNextCommParentByType("CoolSimDoc");
            Room room = null;
            if (parent is CoolSimDoc)
            {
                room = ((CoolSimDoc)parent).GetRoom();
            }
            else if(!String.IsNullOrEmpty(GeometryParent))
            {
                var roomObj = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (roomObj != null)
                {
                    if (roomObj is Room)
                        room = (Room)roomObj;
                }
            }
			CBTuple<DoubleTriple> maxBounds = new CBTuple<DoubleTriple>();
			if (room != null)
            {
                double Epsilon = 0.00001;

                switch (Location)
                {
                    case BaffleLocation.Custom:
                        maxBounds = room.GetAllBounds(context);
                        break;

                    // As in repair, an InRoom baffle in the XY or YZ plane has Size.Y set to the
                    // room's Y span, so this check also resizes the baffle.
                    case BaffleLocation.InRoom:
                        maxBounds = room.GetRoomBounds(context);
                            if(Plane != BafflePlane.Custom)
                        {
                            if(Plane == BafflePlane.XY || Plane == BafflePlane.YZ)
                            {
                                Size.Y.Value = maxBounds.Second.Y - maxBounds.First.Y;
                            }
                        }

                        break;

                    case BaffleLocation.InCeiling:
                        maxBounds = room.GetCeilingReturnBounds(context);
                        break;

                    case BaffleLocation.InPlenum:
                        maxBounds = room.GetPlenumSupplyBounds(context);
                        break;
                }

                
                // Each side is tested on its own, and an overhang of 1e-5 or less counts as
                // inside. For example, a room minimum X of 0 and a box minimum X of -0.000005
                // passes.
                if (maxBounds.First.X > bBox.First.X)
                {
					if (maxBounds.First.X - bBox.First.X > Epsilon)
						return true;
                }
                if (maxBounds.Second.X < bBox.Second.X)
                {
					if (bBox.Second.X - maxBounds.Second.X > Epsilon)
						return true;
                }

                if (maxBounds.First.Y > bBox.First.Y)
                {
					if (maxBounds.First.Y - bBox.First.Y > Epsilon)
						return true;
                }
                if (maxBounds.Second.Y < bBox.Second.Y)
                {
					if (bBox.Second.Y - maxBounds.Second.Y > Epsilon)
						return true;
                }

                if (maxBounds.First.Z > bBox.First.Z)
                {
					if (maxBounds.First.Z - bBox.First.Z > Epsilon)
						return true;
                }
                if (maxBounds.Second.Z < bBox.Second.Z)
                {
					if (bBox.Second.Z - maxBounds.Second.Z > Epsilon)
						return true;
                }
            }
            return outsideRoom;
        }

        /// <summary>
        /// Shifts the first four corners so that the pivot is at the origin, multiplies each by the
        /// 4x4 matrix in homogeneous form, and shifts back by the pivot. The pivot therefore maps
        /// to itself.
        /// </summary>
        private List<TripletComm> rotatePoints(List<TripletComm> points)
        {
            //Compute new position of points
            List<TripletComm> preRotatedPoints = new List<TripletComm>();

            // An empty list, such as the one clipObject can store at zero angle, is rebuilt before
            // indexing.
            if (m_cornerPoints.Count == 0)
            {
                computeCornerPointsWRTPlane();
            }

            // The loop reads exactly four corners; every corner routine adds four.
            for (int i = 0; i < 4; i++)
            {
                TripletComm myPoint = new TripletComm();
                myPoint.X.Value = m_cornerPoints[i].X.Value - m_rotationEdgeMinPoint.X.Value;
                myPoint.Y.Value = m_cornerPoints[i].Y.Value - m_rotationEdgeMinPoint.Y.Value;
                myPoint.Z.Value = m_cornerPoints[i].Z.Value - m_rotationEdgeMinPoint.Z.Value;
                preRotatedPoints.Add(myPoint);
            }

            double[,] rotMatrix = new double[0, 0];

            rotMatrix = GetRotationMatrix();

            List<TripletComm> rotatedPoints = new List<TripletComm>();

            for (int i = 0; i < 4; i++)
            {
               // Column vector (x, y, z, 1); only the first three rows of the product are kept.
               double[,] pointMat ={{preRotatedPoints[i].X.Value},
                                     { preRotatedPoints[i].Y.Value },
                                      { preRotatedPoints[i].Z.Value },
                                        {1 } };

                double[,] newPoint = MatrixMultiplication(rotMatrix, pointMat);

                TripletComm myPoint = new TripletComm();
                myPoint.X.Value = newPoint[0, 0];
                myPoint.Y.Value = newPoint[1, 0];
                myPoint.Z.Value = newPoint[2, 0];
                rotatedPoints.Add(myPoint);
            }

            List<TripletComm> newPoints = new List<TripletComm>();

            for (int i = 0; i < 4; i++)
            {
                TripletComm myPoint = new TripletComm();
                myPoint.X.Value = rotatedPoints[i].X.Value + m_rotationEdgeMinPoint.X.Value;
                myPoint.Y.Value = rotatedPoints[i].Y.Value + m_rotationEdgeMinPoint.Y.Value;
                myPoint.Z.Value = rotatedPoints[i].Z.Value + m_rotationEdgeMinPoint.Z.Value;
                newPoints.Add(myPoint);
            }
            return newPoints;
        }

        /// <summary>
        /// Gives the component-wise minimum and maximum over the points.
        /// </summary>
        private CBTuple<DoubleTriple> computeBoundingBox(List<TripletComm> points)
        {
            //Compute new position of points
            CBTuple<DoubleTriple> boundingBox = new CBTuple<DoubleTriple>();

            // The minimum starts at MaxValue and the maximum at MinValue, so the first point
            // replaces both. An empty list returns a minimum above the maximum.
            DoubleTriple minPoint = new DoubleTriple();
            minPoint.First = double.MaxValue;
            minPoint.Second = double.MaxValue;
            minPoint.Third = double.MaxValue;

            DoubleTriple maxPoint = new DoubleTriple();
            maxPoint.First = double.MinValue;
            maxPoint.Second = double.MinValue;
            maxPoint.Third = double.MinValue;

            foreach (TripletComm point in points)
            {
                if (minPoint.First > point.X.Value)
                {
                    minPoint.First = point.X.Value;
                }
                if (minPoint.Second > point.Y.Value)
                {
                    minPoint.Second = point.Y.Value;
                }
                if (minPoint.Third > point.Z.Value)
                {
                    minPoint.Third = point.Z.Value;
                }

	            if (maxPoint.First < point.X.Value)
                {
                    maxPoint.First = point.X.Value;
                }
	            if (maxPoint.Second < point.Y.Value)
                {
                    maxPoint.Second = point.Y.Value;
                }
	            if (maxPoint.Third < point.Z.Value)
                {
                    maxPoint.Third = point.Z.Value;
                }
            }

            boundingBox.First = minPoint;
            boundingBox.Second = maxPoint;

            return boundingBox;
        }

        /// <summary>
        /// Picks the edge nearest to the last click and sets the rotation axis along it. distToMaxX
        /// and distToMinX are the distances from the click to the max and min X faces;
        /// distToMaxY/distToMinY and distToMaxZ/distToMinZ do the same for Y and Z. Strict comparisons mean that an exact tie changes nothing.
        /// </summary>
        public void ComputeSelectedEdge()
        {
            // The distances run from the clicked world position to each face. For example, centre
            // X 0, size X 4 and click X 1.5 give distToMaxX 0.5 and distToMinX 3.5, so the X end
            // is nearer on that axis.
            double distToMaxX = this.Transform.Translation.X.Value + (this.Size.X.Value * 0.5) - CurrentClickedPosition.First;
            double distToMinX = this.Size.X.Value - distToMaxX;

            double distToMaxY = this.Transform.Translation.Y.Value + (this.Size.Y.Value * 0.5) - CurrentClickedPosition.Second;
            double distToMinY = this.Size.Y.Value - distToMaxY;

            double distToMaxZ = this.Transform.Translation.Z.Value + (this.Size.Z.Value * 0.5) - CurrentClickedPosition.Third;
            double distToMinZ = this.Size.Z.Value - distToMaxZ;

            // Each plane compares only its two in-plane axes, and the axis set for turning is the
            // other in-plane axis. In XY, X edges turn about Y; in YZ, Z edges turn about Y and Y
            // edges about Z; in XZ, X edges turn about Z and Z edges about X.
            switch (Plane)
            {
                case BafflePlane.XY:
                    // The far X face (smallest distToMaxX) maps to the X end edge, with rotation about Y.
                    if (distToMaxX < distToMinX && distToMaxX < distToMaxY && distToMaxX < distToMinY)
                    {
                        RotationEdge = BaffleEdge.X_End_Edge;
                        this.Transform.Axis.X.Value = 0;
                        this.Transform.Axis.Y.Value = 1;
                        this.Transform.Axis.Z.Value = 0;
                    }
                    else if (distToMinX < distToMaxX && distToMinX < distToMaxY && distToMinX < distToMinY)
                    {
                        RotationEdge = BaffleEdge.X_Start_Edge;
                        this.Transform.Axis.X.Value = 0;
                        this.Transform.Axis.Y.Value = 1;
                        this.Transform.Axis.Z.Value = 0;
                    }
                    else if (distToMaxY < distToMaxX && distToMaxY < distToMinX && distToMaxY < distToMinY)
                    {
                        RotationEdge = BaffleEdge.Y_End_Edge;
                        this.Transform.Axis.X.Value = 1;
                        this.Transform.Axis.Y.Value = 0;
                        this.Transform.Axis.Z.Value = 0;
                    }
                    else if (distToMinY < distToMaxX && distToMinY < distToMinX && distToMinY < distToMaxY)
                    {
                        RotationEdge = BaffleEdge.Y_Start_Edge;
                        this.Transform.Axis.X.Value = 1;
                        this.Transform.Axis.Y.Value = 0;
                        this.Transform.Axis.Z.Value = 0;
                    }
                    break;
                case BafflePlane.YZ:
                    if (distToMaxZ < distToMinZ && distToMaxZ < distToMaxY && distToMaxZ < distToMinY)
                    {
                        RotationEdge = BaffleEdge.Z_End_Edge;
                        this.Transform.Axis.X.Value = 0;
                        this.Transform.Axis.Y.Value = 1;
                        this.Transform.Axis.Z.Value = 0;
                    }
                    else if(distToMinZ < distToMaxZ && distToMinZ < distToMaxY && distToMinZ < distToMinY)
                    {
                        RotationEdge = BaffleEdge.Z_Start_Edge;
                        this.Transform.Axis.X.Value = 0;
                        this.Transform.Axis.Y.Value = 1;
                        this.Transform.Axis.Z.Value = 0;
                    }
                    else if(distToMaxY < distToMaxZ && distToMaxY < distToMinZ && distToMaxY < distToMinY)
                    {
                        RotationEdge = BaffleEdge.Y_End_Edge;
                        this.Transform.Axis.X.Value = 0;
                        this.Transform.Axis.Y.Value = 0;
                        this.Transform.Axis.Z.Value = 1;
                    }
                    else if (distToMinY < distToMaxZ && distToMinY < distToMinZ && distToMinY < distToMaxY)
                    {
                        RotationEdge = BaffleEdge.Y_Start_Edge;
                        this.Transform.Axis.X.Value = 0;
                        this.Transform.Axis.Y.Value = 0;
                        this.Transform.Axis.Z.Value = 1;
                    }
                    break;
                case BafflePlane.XZ:
                    if (distToMaxX < distToMinX && distToMaxX < distToMinZ && distToMaxX < distToMaxZ)
                    {
                        RotationEdge = BaffleEdge.X_End_Edge;
                        this.Transform.Axis.X.Value = 0;
                        this.Transform.Axis.Y.Value = 0;
                        this.Transform.Axis.Z.Value = 1;
                    }
                    else if (distToMinX < distToMaxZ && distToMinX < distToMinZ && distToMinX < distToMaxX)
                    {
                        RotationEdge = BaffleEdge.X_Start_Edge;
                        this.Transform.Axis.X.Value = 0;
                        this.Transform.Axis.Y.Value = 0;
                        this.Transform.Axis.Z.Value = 1;
                    }
                    else if (distToMinZ < distToMaxZ && distToMinZ < distToMinX && distToMinZ < distToMaxX)
                    {
                        RotationEdge = BaffleEdge.Z_Start_Edge;
                        this.Transform.Axis.X.Value = 1;
                        this.Transform.Axis.Y.Value = 0;
                        this.Transform.Axis.Z.Value = 0;
                    }
                    else if (distToMaxZ < distToMaxX && distToMaxZ < distToMinX && distToMaxZ < distToMinZ)
                    {
                        RotationEdge = BaffleEdge.Z_End_Edge;
                        this.Transform.Axis.X.Value = 1;
                        this.Transform.Axis.Y.Value = 0;
                        this.Transform.Axis.Z.Value = 0;
                    }
                    break;
                // A Custom plane clears the edge to Unknown, which also stops updateEngine from
                // drawing the highlight.
                default:
                    RotationEdge = BaffleEdge.Unknown_Edge;
                    break;
            }
        }

        /// <summary>
        /// Maps the transform axis to Axis.X, Y or Z for the X, Y or Z unit direction. When no
        /// single component is non-zero, it falls back to Axis.X. Later tests win, so a zero vector
        /// yields Z.
        /// </summary>
        public Axis GetRotationAxis()
        {
            Axis axis = Axis.X;

            if (this.Transform.Axis.Y.Value == 0 && this.Transform.Axis.Z.Value == 0)
            {
                axis = Axis.X;
            }
            if (this.Transform.Axis.X.Value == 0 && this.Transform.Axis.Z.Value == 0)
            {
                axis = Axis.Y;
            }
            if (this.Transform.Axis.X.Value == 0 && this.Transform.Axis.Y.Value == 0)
            {
                axis = Axis.Z;
            }
            return axis;
        }


        /// <summary>
        /// Returns -1 for angles in [0, 90] or (-180, -90), and 1 otherwise. For example, 45 gives
        /// -1, 120 gives 1, -135 gives -1 and -90 gives 1.
        /// </summary>
        public int Sign_XY_Y()
        {
            int sign;

            if (((this.Transform.Angle.Value >= 0) && (this.Transform.Angle.Value <= 90)) || ((this.Transform.Angle.Value < -90) && (this.Transform.Angle.Value > -180)))
                sign = -1;
            else
                sign = 1;

            return sign;
        }


        /// <summary>
        /// Returns 1 only for angles in [0, 90]; every other angle, including all negative ones,
        /// gives -1.
        /// </summary>
        public int Sign_XY_X()
        {
            int sign;

            if ((this.Transform.Angle.Value >= 0) && (this.Transform.Angle.Value <= 90))
                sign = 1;
            else
                sign = -1;

            return sign;
        }

        /// <summary>
        /// Returns 1 for angles in [0, 90] or (-180, -90], and -1 otherwise; -90 gives 1 here.
        /// </summary>
        public int Sign_YZ_Y()
        {
            int sign;
            if (((this.Transform.Angle.Value >= 0) && (this.Transform.Angle.Value <= 90)) || ((this.Transform.Angle.Value <= -90) && (this.Transform.Angle.Value > -180)))
                sign = 1;
            else
                sign = -1;

            return sign;

        }

        /// <summary>
        /// Returns 1 for angles in (90, 180] or (-90, 0], and -1 otherwise. So 0 gives 1 and 90
        /// gives -1.
        /// </summary>
        public int Sign_YZ_Z()
        {
            int sign;
            if (((this.Transform.Angle.Value > 90) && (this.Transform.Angle.Value <= 180)) || ((this.Transform.Angle.Value <= 0) && (this.Transform.Angle.Value > -90)))
                sign = 1;
            else
                sign = -1;

            return sign;

        }

        /// <summary>
        /// Returns -1 for angles in [0, 90] or (-180, -90], and 1 otherwise, which is the sign of
        /// Sign_YZ_Y reversed.
        /// </summary>
        public int Sign_XZ_X()
        {
            int sign;
            if (((this.Transform.Angle.Value >= 0) && (this.Transform.Angle.Value <= 90)) || ((this.Transform.Angle.Value <= -90) && (this.Transform.Angle.Value > -180)))
                sign = -1;
            else
                sign = 1;

            return sign;
        }

        /// <summary>
        /// Uses the same ranges and results as Sign_YZ_Y: 1 for [0, 90] or (-180, -90], and -1
        /// otherwise.
        /// </summary>
        public int Sign_XZ_Z()
        {
            int sign;
            if (((this.Transform.Angle.Value >= 0) && (this.Transform.Angle.Value <= 90)) || ((this.Transform.Angle.Value <= -90) && (this.Transform.Angle.Value > -180)))
                sign = 1;
            else
                sign = -1;

            return sign;

        }



        /// <summary>
        /// The radius rises linearly from 0.01 at size 0.1 to 0.024 at size 0.5 and is then
        /// doubled. For example, size 0.3 gives (0.2/0.4)·0.014 + 0.01 = 0.017, returned as 0.034.
        /// Sizes above 0.5 give 0.048.
        /// </summary>
        public double GetCyliderRadius(double size)
        {

            double maxSize = 0.5;
            double minSize = 0.1; // cylinder remain conatant at 0.01 if size is below 0.1
            double minR = 0.01;
            double maxR = 0.024;

            double radius;

            if (size < maxSize && size > minSize) 
	        {
		        radius = (((size- minSize)/(maxSize - minSize)) * (maxR-minR)) + minR;
	        }
	        else if (size > maxSize)
	        {
		        radius = maxR;
	        }
            else
            {
                radius = minR;
            }
             
            radius = radius * 2;

            return radius;
        }


       

        /// <summary>
        /// Builds a cylinder along the rotation edge. Its length is the baffle's extent along that
        /// edge. It is shifted by half the perpendicular in-plane extent, negative for start edges
        /// and positive for end edges. Its radius follows that perpendicular extent. For example,
        /// XY with the X end edge and size (2,1,0) gives length 1, X shift +1 and radius 0.048.
        /// </summary>
        public CylinderObject HighlightEdge(BaffleEdge edge)
        {
            CylinderObject cylObj = new CylinderObject();
            cylObj.Color.Set(1, 0.85, 0.72, 1);
            cylObj.Axis = GetRotationAxis();

            // The field is read directly rather than through the virtual Plane property. An edge
            // outside the plane's two axes leaves length and translation unset.
            if (m_bafflePlane == BafflePlane.XY)
            {
                switch (edge)
                {
                    case BaffleEdge.X_Start_Edge:
                        cylObj.Length = this.Size.Y.Value;

                        cylObj.Translation.X = -this.Size.X.Value * 0.5;

                        cylObj.Radius = GetCyliderRadius(Size.X.Value);
                        break;
                    case BaffleEdge.X_End_Edge:
                        cylObj.Length = this.Size.Y.Value;
                        cylObj.Translation.X = this.Size.X.Value * 0.5;
                        cylObj.Radius = GetCyliderRadius(this.Size.X.Value);

                        break;
                    case BaffleEdge.Y_Start_Edge:
                        cylObj.Length = this.Size.X.Value;
                        cylObj.Translation.Y = -this.Size.Y.Value * 0.5;
                        cylObj.Radius = GetCyliderRadius(this.Size.Y.Value);
                        break;
                    case BaffleEdge.Y_End_Edge:
                        cylObj.Length = this.Size.X.Value;
                        cylObj.Translation.Y = this.Size.Y.Value * 0.5;
                        cylObj.Radius = GetCyliderRadius(this.Size.Y.Value);
                        break;
                }
            }
            else if(m_bafflePlane == BafflePlane.YZ)
            {
                switch (edge)
                {
                    case BaffleEdge.Y_Start_Edge:
                        cylObj.Length = this.Size.Z.Value;
                        cylObj.Translation.Y = -this.Size.Y.Value * 0.5;

                        cylObj.Radius = GetCyliderRadius(Size.Y.Value);
                        break;
                    case BaffleEdge.Y_End_Edge:
                        cylObj.Length = this.Size.Z.Value;
                        cylObj.Translation.Y = this.Size.Y.Value * 0.5;
                        cylObj.Radius = GetCyliderRadius(this.Size.Y.Value);

                        break;
                    case BaffleEdge.Z_Start_Edge:
                        cylObj.Length = this.Size.Y.Value;
                        cylObj.Translation.Z = -this.Size.Z.Value * 0.5;
                        cylObj.Radius = GetCyliderRadius(this.Size.Z.Value);
                        break;
                    case BaffleEdge.Z_End_Edge:
                        cylObj.Length = this.Size.Y.Value;
                        cylObj.Translation.Z = this.Size.Z.Value * 0.5;
                        cylObj.Radius = GetCyliderRadius(this.Size.Z.Value);
                        break;
                }
            }
            else if (m_bafflePlane == BafflePlane.XZ)
            {
                switch (edge)
                {
                    case BaffleEdge.X_Start_Edge:
                        cylObj.Length = this.Size.Z.Value;

                        cylObj.Translation.X = -this.Size.X.Value * 0.5;

                        cylObj.Radius = GetCyliderRadius(Size.X.Value);
                        break;
                    case BaffleEdge.X_End_Edge:
                        cylObj.Length = this.Size.Z.Value;
                        cylObj.Translation.X = this.Size.X.Value * 0.5;
                        cylObj.Radius = GetCyliderRadius(this.Size.X.Value);

                        break;
                    case BaffleEdge.Z_Start_Edge:
                        cylObj.Length = this.Size.X.Value;
                        cylObj.Translation.Z = -this.Size.Z.Value * 0.5;
                        cylObj.Radius = GetCyliderRadius(this.Size.Z.Value);
                        break;
                    case BaffleEdge.Z_End_Edge:
                        cylObj.Length = this.Size.X.Value;
                        cylObj.Translation.Z = this.Size.Z.Value * 0.5;
                        cylObj.Radius = GetCyliderRadius(this.Size.Z.Value);
                        break;
                }
            }

            return cylObj;
        }

        /// <summary>
        /// Uses the same ramp as GetCyliderRadius, on Size.X for XY, Size.Z for XZ and Size.Y for
        /// YZ. Extents of 0.5 or more give 0.048, and a Custom plane measures 0 and gets 0.02.
        /// </summary>
        public double BaffleFrameSize()
        {
            double maxSize = 0.5;
            double minSize = 0.1; // cylinder remain conatant at 0.01 if size is below 0.1
            double minR = 0.01;
            double maxR = 0.024;
            double halfBaffleSize = 0;
            if(m_bafflePlane == BafflePlane.XY)
            {
                halfBaffleSize = this.Size.X.Value;
            }else if(m_bafflePlane == BafflePlane.XZ)
            {
                halfBaffleSize = this.Size.Z.Value;
            }
            else if(m_bafflePlane == BafflePlane.YZ)
            {
                halfBaffleSize = this.Size.Y.Value;
            }



            double radius;

            if (halfBaffleSize < maxSize && halfBaffleSize > minSize)
            {
                radius = (((halfBaffleSize - minSize) / (maxSize - minSize)) * (maxR - minR)) + minR;
            }
            else if (halfBaffleSize >= maxSize)
            {
                radius = maxR;
            }
            else
            {
                radius = minR;
            }

            radius = radius * 2;
            return radius;
        }
        
        /// <summary>
        /// Builds a right-handed 4x4 rotation about X, Y or Z (as Axis.X, Y, Z) from the angle in
        /// degrees. For example, 90 degrees about Z sends the point (1,0,0) to (0,1,0).
        /// </summary>
        public double[,] GetRotationMatrix()
        {
            Axis axis = GetRotationAxis();
            double angle = Transform.Angle.Value * (Math.PI / 180);
            // GetRotationAxis only returns X, Y or Z, so one of the blocks below always replaces
            // this empty placeholder with a 4x4 matrix.
            double[,] rotMatrix = new double[0,0];

            if (axis == Axis.X)
            {
                double[,] rotateAroundX = new double[4, 4];
                rotateAroundX[0, 0] = 1;

                rotateAroundX[1, 1] = Math.Cos(angle);
                rotateAroundX[1, 2] = -Math.Sin(angle);
                rotateAroundX[2, 1] = Math.Sin(angle);
                rotateAroundX[2, 2] = Math.Cos(angle);

                rotateAroundX[3, 3] = 1;

                rotMatrix = rotateAroundX;
            }
            if (axis == Axis.Y)
            {
                double[,] rotateAroundY = new double[4, 4];
                rotateAroundY[0, 0] = Math.Cos(angle);
                rotateAroundY[0, 2] = Math.Sin(angle);
                rotateAroundY[1, 1] = 1;
                rotateAroundY[2, 0] = -Math.Sin(angle);
                rotateAroundY[2, 2] = Math.Cos(angle);
                rotateAroundY[3, 3] = 1;

                rotMatrix = rotateAroundY;
            }
            if (axis == Axis.Z)
            {
                double[,] rotateAroundZ = new double[4, 4];
                rotateAroundZ[0, 0] = Math.Cos(angle);
                rotateAroundZ[0, 1] = -Math.Sin(angle);
                rotateAroundZ[1, 0] = Math.Sin(angle);
                rotateAroundZ[1, 1] = Math.Cos(angle);
                rotateAroundZ[2, 2] = 1;
                rotateAroundZ[3, 3] = 1;

                rotMatrix = rotateAroundZ;
            }

            return rotMatrix;
        }

        /// <summary>
        /// Multiplies a 4x4 matrix by a 4x1 column. Only the first four rows and columns are read,
        /// and smaller arrays throw IndexOutOfRangeException.
        /// </summary>
        public double[,] MatrixMultiplication(double[,] rotMat, double[,] mat)
        {
            double[,] newMat = new double[4,1];

            for (int i = 0; i < 4; i++)
            {
                for (int j = 0; j < 1; j++)
                {
                    newMat[i , j] = 0;
                    for (int k = 0; k < 4; k++)
                    {
                        newMat[i, j] += rotMat[i, k] * mat[k, j];
                    }
                }
            }
            return newMat;
        }

        /// <summary>
        /// Sets the centre to the midpoint of p1 and p3, which are opposite corners in all three
        /// corner orders. It needs at least three corners in the list, or the indexer throws.
        /// </summary>
        public void SetCornerPointsBasedTranslation()
        {
            Transform.Translation.X.Value = (m_cornerPoints[0].X.Value + m_cornerPoints[2].X.Value) / 2;
            Transform.Translation.Y.Value = (m_cornerPoints[0].Y.Value + m_cornerPoints[2].Y.Value) / 2;
            Transform.Translation.Z.Value = (m_cornerPoints[0].Z.Value + m_cornerPoints[2].Z.Value) / 2;
        }

        /// <summary>
        /// Sets a new angle and moves the centre to the middle of the turned panel. For example, XY
        /// with the X start edge, centre (0,0,0), size (2,1,0), starting at 0 degrees and turned to
        /// 90: the pivot is (-1,-0.5,0). The corners turn to x -1, y -0.5..0.5 and z -2..0, so the
        /// new centre is (-1,0,-1).
        /// </summary>
        public bool UpdateRotation(int degAngle, ICommContext context)
        {
            computeCornerPointsWRTPlane();
            this.Transform.Angle.Value = degAngle;
            // The corners were built for the previous angle, and for a previous angle of 0 their
            // midpoint is the current centre.
            SetCornerPointsBasedTranslation();

            // GetRotationMatrix reads the angle just stored, so the turn applied here is the new
            // angle.
            List<TripletComm> rotatedPoints = rotatePoints(m_cornerPoints);

           bBox = computeBoundingBox(rotatedPoints);
            
            // The new centre is the middle of the turned corners' bounding box, which is also kept
            // in the bBox field.
            double newCX = (bBox.First.X + bBox.Second.X) * 0.5;
            double newCY = (bBox.First.Y + bBox.Second.Y) * 0.5;
            double newCZ = (bBox.First.Z + bBox.Second.Z) * 0.5;

            Transform.Translation.X.Value = newCX;
            Transform.Translation.Y.Value = newCY;
            Transform.Translation.Z.Value = newCZ;

            // The new angle and centre are kept even when false is returned; SetBaffleDimensions
            // uses that result to show a warning.
            if (isBoundOutsideRoom(bBox, context))
            {
                return false;
            }

            return true;
        }
        /// <summary>
        /// Returns the turned p1 and p3, the diagonal pair, built from m_cornerPoints as they
        /// stand; the list is rebuilt first only if it is empty.
        /// </summary>
        public List<DoubleTriple> GetRotatedBaffleMinMaxPoints()
        {
            List<TripletComm> rotatedPoints = rotatePoints(m_cornerPoints);
            DoubleTriple minPoint = new DoubleTriple();
            DoubleTriple maxPoint = new DoubleTriple();

            minPoint.First = rotatedPoints[0].X.Value;
            minPoint.Second = rotatedPoints[0].Y.Value;
            minPoint.Third = rotatedPoints[0].Z.Value;

            maxPoint.First = rotatedPoints[2].X.Value;
            maxPoint.Second = rotatedPoints[2].Y.Value;
            maxPoint.Third = rotatedPoints[2].Z.Value;


            return new List<DoubleTriple> { minPoint, maxPoint };
        }

        /// <summary>
        /// Rebuilds the corners for the plane, turns them, and returns one of them according to the
        /// edge. XZ and YZ give no default for an Unknown edge, and a Custom plane returns a new
        /// TripletComm.
        /// </summary>
        public TripletComm GetBaffleStartPoint()
        {
            TripletComm startPoint = new TripletComm();
            BaffleEdge edge = RotationEdge;
            switch (Plane)
            {
                case BafflePlane.XY:
                    if (RotationEdge == BaffleEdge.Unknown_Edge)
                    {
                        RotationEdge = BaffleEdge.X_Start_Edge;
                    }
                    computeCornerPointsForPlaneXY();
                    List<TripletComm> rotCornerPointsXY = rotatePoints(m_cornerPoints);
                    // In XY the returned corner is the edge's pivot, which the turn leaves in
                    // place: p1 for the X start and Y start edges, p2 for X end, and p4 for Y end.
                    if (RotationEdge == BaffleEdge.X_Start_Edge)
                    {
                        return rotCornerPointsXY[0];
                    }
                    else if (RotationEdge == BaffleEdge.X_End_Edge)
                    {
                        return rotCornerPointsXY[1];
                    }
                    else if (RotationEdge == BaffleEdge.Y_Start_Edge)
                    {
                        return rotCornerPointsXY[0];
                    }
                    else if (RotationEdge == BaffleEdge.Y_End_Edge)
                    {
                        return rotCornerPointsXY[3];
                    }
                    break;
                case BafflePlane.XZ:
                    // In XZ, the X start and Z start edges return p4, X end returns p3, and Z end
                    // returns p1; each is the pivot for its edge.
                    computeCornerPointsForPlaneXZ();
                    List<TripletComm> rotCornerPointsXZ = rotatePoints(m_cornerPoints);
                    if (RotationEdge == BaffleEdge.X_Start_Edge)
                    {
                        return rotCornerPointsXZ[3];
                    }
                    else if (RotationEdge == BaffleEdge.X_End_Edge)
                    {
                        return rotCornerPointsXZ[2];
                    }
                    else if (RotationEdge == BaffleEdge.Z_Start_Edge)
                    {
                        return rotCornerPointsXZ[3];
                    }
                    else if (RotationEdge == BaffleEdge.Z_End_Edge)
                    {
                        return rotCornerPointsXZ[0];
                    }
                    break;
                case BafflePlane.YZ:
                    computeCornerPointsForPlaneYZ();
                    // In YZ, the Y start and Z start edges return p2, Y end returns p4, and Z end
                    // returns p1.
                    List<TripletComm> rotCornerPointsYZ = rotatePoints(m_cornerPoints);
                    if (RotationEdge == BaffleEdge.Y_Start_Edge)
                    {
                        return rotCornerPointsYZ[1];
                    }
                    else if (RotationEdge == BaffleEdge.Y_End_Edge)
                    {
                        return rotCornerPointsYZ[3];
                    }
                    else if (RotationEdge == BaffleEdge.Z_Start_Edge)
                    {
                        return rotCornerPointsYZ[1];
                    }
                    else if (RotationEdge == BaffleEdge.Z_End_Edge)
                    {
                        return rotCornerPointsYZ[0];
                    }
                    break;
            }
            return startPoint;
        }

        /// <summary>
        /// Unwinds the panel to 0 degrees so its box is axis-aligned, then places the centre half a
        /// size away from the given start point on each axis. Start edges put the point at the low
        /// corner, and end edges flip the sign on their own axis. For example, XY with the X start
        /// edge, size (2,1,0) and start (3,4,5) gives centre (4,4.5,5).
        /// </summary>
        public void SetBaffleStartPoint(DoubleComm startPointX, DoubleComm startPointY, DoubleComm startPointZ, ICommContext context)
        {
            //First find the angle and then reset it back
            double angle = Transform.Angle.Value;
            // The current angle is saved before this call. The call resets the centre for a zero
            // angle so the offsets below apply to an unrotated box.
            UpdateRotation(0, context);
            HighlightRotationEdge = false;

            switch (Plane)
            {
                case BafflePlane.XY:
                    if (RotationEdge == BaffleEdge.X_Start_Edge || RotationEdge == BaffleEdge.Y_Start_Edge)
                    {
                        this.Transform.Translation.X.Value = ((Size.X.Value * 0.5)) + startPointX.Value;
                        this.Transform.Translation.Y.Value = (Size.Y.Value * 0.5) + startPointY.Value;
                        this.Transform.Translation.Z.Value = (Size.Z.Value * 0.5) + startPointZ.Value;
                    }
                    else if (RotationEdge == BaffleEdge.X_End_Edge)
                    {
                        this.Transform.Translation.X.Value = ((0 - Size.X.Value) * 0.5) + startPointX.Value;
                        this.Transform.Translation.Y.Value = (Size.Y.Value * 0.5) + startPointY.Value;
                        this.Transform.Translation.Z.Value = (Size.Z.Value * 0.5) + startPointZ.Value;
                    }
                    else if (RotationEdge == BaffleEdge.Y_End_Edge)
                    {
                        this.Transform.Translation.X.Value = ((Size.X.Value * 0.5)) + startPointX.Value;
                        this.Transform.Translation.Y.Value = ((0 - Size.Y.Value) * 0.5) + startPointY.Value;
                        this.Transform.Translation.Z.Value = (Size.Z.Value * 0.5) + startPointZ.Value;
                    }
                    break;
                case BafflePlane.XZ:
                    if (RotationEdge == BaffleEdge.X_Start_Edge || RotationEdge == BaffleEdge.Z_Start_Edge)
                    {
                        this.Transform.Translation.X.Value = ((Size.X.Value * 0.5)) + startPointX.Value;
                        this.Transform.Translation.Y.Value = (Size.Y.Value * 0.5) + startPointY.Value;
                        this.Transform.Translation.Z.Value = (Size.Z.Value * 0.5) + startPointZ.Value;
                    }
                    else if (RotationEdge == BaffleEdge.X_End_Edge)
                    {
                        this.Transform.Translation.X.Value = ((0 - Size.X.Value) * 0.5) + startPointX.Value;
                        this.Transform.Translation.Y.Value = (Size.Y.Value * 0.5) + startPointY.Value;
                        this.Transform.Translation.Z.Value = (Size.Z.Value * 0.5) + startPointZ.Value;
                    }
                    else if (RotationEdge == BaffleEdge.Z_End_Edge)
                    {
                        this.Transform.Translation.X.Value = ((Size.X.Value * 0.5)) + startPointX.Value;
                        this.Transform.Translation.Y.Value = (Size.Y.Value * 0.5) + startPointY.Value;
                        this.Transform.Translation.Z.Value = ((0 - Size.Z.Value) * 0.5) + startPointZ.Value;
                    }
                    break;
                case BafflePlane.YZ:
                    if (RotationEdge == BaffleEdge.Y_Start_Edge || RotationEdge == BaffleEdge.Z_Start_Edge)
                    {
                        this.Transform.Translation.X.Value = ((Size.X.Value * 0.5)) + startPointX.Value;
                        this.Transform.Translation.Y.Value = (Size.Y.Value * 0.5) + startPointY.Value;
                        this.Transform.Translation.Z.Value = (Size.Z.Value * 0.5) + startPointZ.Value;
                    }
                    else if (RotationEdge == BaffleEdge.Z_End_Edge)
                    {
                        this.Transform.Translation.X.Value = ((Size.X.Value * 0.5)) + startPointX.Value;
                        this.Transform.Translation.Y.Value = (Size.Y.Value * 0.5) + startPointY.Value;
                        this.Transform.Translation.Z.Value = ((0 - Size.Z.Value) * 0.5) + startPointZ.Value;
                    }
                    else if (RotationEdge == BaffleEdge.Y_End_Edge)
                    {
                        this.Transform.Translation.X.Value = ((Size.X.Value * 0.5)) + startPointX.Value;
                        this.Transform.Translation.Y.Value = ((0 - Size.Y.Value) * 0.5) + startPointY.Value;
                        this.Transform.Translation.Z.Value = ((0 - Size.Z.Value) * 0.5) + startPointZ.Value;
                    }
                    break;
            }

            // Turns back to the saved angle, cast to int, which truncates toward zero: 30.7
            // becomes 30 and -30.7 becomes -30.
            UpdateRotation((int)angle, context);

        }

        /// <summary>
        /// Returns [length along the rotation edge, length across it]. For example, XY with an X
        /// edge gives [Size.Y, Size.X]. An edge outside the plane's axes, or a Custom plane, gives
        /// [0, 0].
        /// </summary>
        public List<double> GetBaffleDimensions()
        {
            double rotatedAxixLength = 0;
            double inclinedAxisLength = 0;
            switch (Plane)
            {
                case BafflePlane.XY:
                    if (RotationEdge == BaffleEdge.X_Start_Edge || RotationEdge == BaffleEdge.X_End_Edge)
                    {
                        rotatedAxixLength = Size.Y.Value;
                        inclinedAxisLength = Size.X.Value;
                    }
                    else if (RotationEdge == BaffleEdge.Y_Start_Edge || RotationEdge == BaffleEdge.Y_End_Edge)
                    {
                        rotatedAxixLength = Size.X.Value;
                        inclinedAxisLength = Size.Y.Value;
                    }
                    break;
                case BafflePlane.XZ:
                    if (RotationEdge == BaffleEdge.X_Start_Edge || RotationEdge == BaffleEdge.X_End_Edge)
                    {
                        rotatedAxixLength = Size.Z.Value;
                        inclinedAxisLength = Size.X.Value;
                    }
                    else if (RotationEdge == BaffleEdge.Z_Start_Edge || RotationEdge == BaffleEdge.Z_End_Edge)
                    {
                        rotatedAxixLength = Size.X.Value;
                        inclinedAxisLength = Size.Z.Value;
                    }
                    break;
                case BafflePlane.YZ:
                    if (RotationEdge == BaffleEdge.Y_Start_Edge || RotationEdge == BaffleEdge.Y_End_Edge)
                    {
                        rotatedAxixLength = Size.Z.Value;
                        inclinedAxisLength = Size.Y.Value;
                    }
                    else if (RotationEdge == BaffleEdge.Z_Start_Edge || RotationEdge == BaffleEdge.Z_End_Edge)
                    {
                        rotatedAxixLength = Size.Y.Value;
                        inclinedAxisLength = Size.Z.Value;
                    }
                    break;
            }
            return new List<double> { rotatedAxixLength, inclinedAxisLength };
        }

        /// <summary>
        /// Uses the same pattern as SetBaffleStartPoint: turn back to 0, resize, then turn to the
        /// saved angle again.
        /// </summary>
        public void SetBaffleDimensions(DoubleComm rotatedAxixLength, DoubleComm inclinedAxisLength, ICommContext context)
        {
            //First find the angle and then reset it back
            double angle = Transform.Angle.Value;
            UpdateRotation(0, context);
            HighlightRotationEdge = false;

            // Resizing at zero angle keeps the corner layout axis-aligned when UpdateRotation
            // rebuilds it for the saved angle.
            SetBaffleSize(rotatedAxixLength, inclinedAxisLength);

            // If the turned panel extends past the room bounds, a warning dialog is shown; the new
            // size and angle are kept either way.
            if (!UpdateRotation((int)angle, context))
            {
                DaylightMessageBox.Show("The rotated baffle would extend outside the room.\nIt will be snapped back inside.", "Rotate Baffle", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Writes the two lengths into the same Size components that GetBaffleDimensions reads for
        /// that plane and edge, so a get after a set returns the same pair. An edge outside the
        /// plane's axes, or a Custom plane, changes nothing.
        /// </summary>
        public void SetBaffleSize(DoubleComm rotatedAxixLength, DoubleComm inclinedAxisLength)
        {
            if (m_bafflePlane == BafflePlane.XY)
            {
                var rotationEdge = RotationEdge;
                if(rotationEdge == BaffleEdge.X_Start_Edge || rotationEdge == BaffleEdge.X_End_Edge)
                {
                    Size.Y.Value = rotatedAxixLength.Value;

                    Size.X.Value = inclinedAxisLength.Value;
                }
                else if(rotationEdge == BaffleEdge.Y_Start_Edge || rotationEdge == BaffleEdge.Y_End_Edge)
                {
                    Size.X.Value = rotatedAxixLength.Value;

                    Size.Y.Value = inclinedAxisLength.Value;
                }
            }
            else if(m_bafflePlane == BafflePlane.YZ)
            {
                var rotationEdge = RotationEdge;
                if (rotationEdge == BaffleEdge.Y_Start_Edge || rotationEdge == BaffleEdge.Y_End_Edge)
                {
                    Size.Z.Value = rotatedAxixLength.Value;

                    Size.Y.Value = inclinedAxisLength.Value;
                }
                else if (rotationEdge == BaffleEdge.Z_Start_Edge || rotationEdge == BaffleEdge.Z_End_Edge)
                {
                    Size.Y.Value = rotatedAxixLength.Value;

                    Size.Z.Value = inclinedAxisLength.Value;
                }
            }
            else if(m_bafflePlane == BafflePlane.XZ)
            {
                var rotationEdge = RotationEdge;
                if (rotationEdge == BaffleEdge.X_Start_Edge || rotationEdge == BaffleEdge.X_End_Edge)
                {
                    Size.Z.Value = rotatedAxixLength.Value;

                    Size.X.Value = inclinedAxisLength.Value;
                }
                else if (rotationEdge == BaffleEdge.Z_Start_Edge || rotationEdge == BaffleEdge.Z_End_Edge)
                {
                    Size.X.Value = rotatedAxixLength.Value;

                    Size.Z.Value = inclinedAxisLength.Value;
                }
            }
        }

        /// <summary>
        /// Returns the four corners of the flat, unturned rectangle centred on Translation, with
        /// the normal coordinate left at the centre; the angle and edge are ignored. For example,
        /// XY with centre (0,0,1) and size (2,4,·) gives (-1,-2,1), (1,-2,1), (1,2,1) and (-1,2,1).
        /// A Custom plane returns the four triples as constructed.
        /// </summary>
        public List<CBTriple<double>> CalculateBafflePoints()
        {            
            double x = Size.X.Value;
            double y = Size.Y.Value;
            double z = Size.Z.Value;

            double cx = Transform.Translation.X.Value;
            double cy = Transform.Translation.Y.Value;
            double cz = Transform.Translation.Z.Value;

            CBTriple<double> p1 = new CBTriple<double>();
            CBTriple<double> p2 = new CBTriple<double>();
            CBTriple<double> p3 = new CBTriple<double>();
            CBTriple<double> p4 = new CBTriple<double>();

            switch (Plane)
            {
                case BafflePlane.XY:
                    p1.First = cx - (x / 2);
                    p1.Second = cy - (y / 2);
                    p1.Third = cz;

                    p2.First = cx + (x / 2);
                    p2.Second = cy - (y / 2);
                    p2.Third = cz;

                    p3.First = cx + (x / 2);
                    p3.Second = cy + (y / 2);
                    p3.Third = cz;

                    p4.First = cx - (x / 2);
                    p4.Second = cy + (y / 2);
                    p4.Third = cz;
                    break;
                case BafflePlane.YZ:
                    p1.First = cx;
                    p1.Second = cy - (y / 2);
                    p1.Third = cz + (z / 2);

                    p2.First = cx;
                    p2.Second = cy - (y / 2);
                    p2.Third = cz - (z / 2);

                    p3.First = cx;
                    p3.Second = cy + (y / 2);
                    p3.Third = cz - (z / 2);

                    p4.First = cx;
                    p4.Second = cy + (y / 2);
                    p4.Third = cz + (z / 2);
                    break;
                case BafflePlane.XZ:
                    p1.First = cx - (x / 2);
                    p1.Second = cy;
                    p1.Third = cz + (z / 2);

                    p2.First = cx + (x / 2);
                    p2.Second = cy;
                    p2.Third = cz + (z / 2);

                    p3.First = cx + (x / 2);
                    p3.Second = cy;
                    p3.Third = cz - (z / 2);

                    p4.First = cx - (x / 2);
                    p4.Second = cy;
                    p4.Third = cz - (z / 2);
                    break;
            }

            return new List<CBTriple<double>>() {p1, p2, p3, p4};
        }

        /// <summary>
        /// Returns the vector from vertex1 to vertex2. For example, (1,-2,1) to (1,2,1) gives
        /// (0,4,0).
        /// </summary>
        public CBTriple<double> CalculateBaffleEdges(CBTriple<double> vertex1, CBTriple<double> vertex2)
        {
            return new CBTriple<double>() { First = vertex2.First - vertex1.First, Second = vertex2.Second - vertex1.Second, Third = vertex2.Third - vertex1.Third };
        }

        /// <summary>
        /// At exactly zero angle this returns a new empty list. Otherwise it returns the
        /// m_cornerPoints list itself, so changes made to the result change this baffle's corners.
        /// </summary>
        public List<TripletComm> GetCornerPointsForRotatedBaffle()
        {
            List<TripletComm> rotPoints = new List<TripletComm>();

            if (Transform.Angle.Value == 0)
                return rotPoints;
            return m_cornerPoints;

        }

        #endregion methods
        /// <summary>
        /// Brings the baffle back inside its room: it finds the room, applies bounds chosen by
        /// Location, snaps, and clips. For unturned baffles in XY, XZ or YZ it then forces zero
        /// thickness across the plane and a nonzero in-plane span. It returns early when the
        /// geometry is inactive or no room is found.
        /// </summary>
        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            if (!IsGeometryActive)
                return;
            CBTriple<double> offsetSetbyUser = getDisplayOffset(context);     //We need to store this value in an arbitary attribute of the object
            // The room is looked up the same way as in isBoundOutsideRoom: through the CoolSimDoc
            // ancestor first, and through the geometry-parent id otherwise.
            IContainerComm parent = GetNextCommParentByType("CoolSimDoc");
            Room room = null;
            if (parent is CoolSimDoc)
            {
                room = ((CoolSimDoc)parent).GetRoom();
            }
            else if(!String.IsNullOrEmpty(GeometryParent))
            {
                var roomObj = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (roomObj != null)
                {
                    if (roomObj is Room)
                        room = (Room)roomObj;
                }
            }
            if (room == null)
                return;
            // A baffle of the document is re-registered as a geometry child of the room when that
            // link has been lost; an editor's copy, which finds the room through its parent id, is
            // not made a part of the room.
            if (parent is CoolSimDoc && ! room.GetAllGeometryChildren(context).Contains(this))
            {
                room.AddChildGeometry(GUID);               
            }
            // Size is saved before clipping because clipObject can overwrite Size.Y for non-XZ
            // baffles outside Custom; for a rotated baffle the saved size is put back
            // afterwards.
            OldSize.X.Value = Size.X.Value;
            OldSize.Y.Value = Size.Y.Value;
            OldSize.Z.Value = Size.Z.Value;
            CBTuple<DoubleTriple> bounds = GetBounds(context);
			CBTuple<DoubleTriple> maxBounds = new CBTuple<DoubleTriple>();
            switch (Location)
            {

                case BaffleLocation.Custom:
                    maxBounds = room.GetAllBounds(context);
                    break;

                case BaffleLocation.InRoom:
                    maxBounds = room.GetRoomBounds(context);
                    if (Plane != BafflePlane.Custom)
                    {
                        if (Plane == BafflePlane.XY || Plane == BafflePlane.YZ)
                        {
                            Size.Y.Value = maxBounds.Second.Y - maxBounds.First.Y;
                        }
                    }
                    break;

                case BaffleLocation.InCeiling:
                    maxBounds = room.GetCeilingReturnBounds(context);
                    break;

                case BaffleLocation.InPlenum:
                    maxBounds = room.GetPlenumSupplyBounds(context);
                    break;
            }
            // Snapping runs before clipping, so the clip acts on the snapped position.
            PerformSnap(context);
            clipObject(maxBounds, ClipType.KeepSize, context);
            if (Transform.Angle.Value != 0)
            {
                Size.X.Value = OldSize.X.Value;
                Size.Y.Value = OldSize.Y.Value;
                Size.Z.Value = OldSize.Z.Value;
            }
            // Turned baffles stop here and skip the flatten-and-widen step below, which works from
            // axis-aligned bounds.
            if (Transform.Angle.Value != 0)
            {
                return;
            }
            bounds = GetBounds(context);
            bool boundsChanged = false;
            // This amount is added, not used as a tolerance: an in-plane extent close to zero is
            // widened by 1.0 from its low side. For example, XY bounds of X 2..2 become 2..3,
            // which moves the centre X to 2.5.
            double epsilonTooSmall = 1.0;
            if (Plane == BafflePlane.Custom)
            {
                return;
            }
            if (Plane == BafflePlane.XY)
            {

                // The axis normal to the plane is collapsed onto its minimum. For example, an XY
                // baffle spanning Z 1..1.5 ends with Z size 0 at Z 1.
                if (!GeometryComm.compareIsClose(bounds.First.Z, bounds.Second.Z))
                {
                    bounds.Second.Z = bounds.First.Z;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(bounds.Second.X, bounds.First.X))
                {
                    bounds.Second.X += epsilonTooSmall;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(bounds.Second.Y, bounds.First.Y))
                {
                    bounds.Second.Y += epsilonTooSmall;
                    boundsChanged = true;
                }
            }
            else if (Plane == BafflePlane.XZ)
            {
                if (!GeometryComm.compareIsClose(bounds.First.Y, bounds.Second.Y))
                {
                    bounds.Second.Y = bounds.First.Y;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(bounds.Second.Z, bounds.First.Z))
                {
                    bounds.Second.Z += epsilonTooSmall;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(bounds.Second.X, bounds.First.X))
                {
                    bounds.Second.X += epsilonTooSmall;
                    boundsChanged = true;
                }
            }
            else
            {
                // This branch handles YZ, because a Custom plane has already returned; here X is
                // the collapsed normal axis.
                if (!GeometryComm.compareIsClose(bounds.First.X, bounds.Second.X))
                {
                    bounds.Second.X = bounds.First.X;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(bounds.Second.Y, bounds.First.Y))
                {
                    bounds.Second.Y += epsilonTooSmall;
                    boundsChanged = true;
                }
                if (GeometryComm.compareIsClose(bounds.Second.Z, bounds.First.Z))
                {
                    bounds.Second.Z += epsilonTooSmall;
                    boundsChanged = true;
                }
            }
            // Size and centre are rebuilt from the edited bounds, and the baffle is clipped again
            // against the same maxBounds.
            if (boundsChanged)
            {
                this.Size.X.Value = bounds.Second.X - bounds.First.X;
                this.Size.Y.Value = bounds.Second.Y - bounds.First.Y;
                this.Size.Z.Value = bounds.Second.Z - bounds.First.Z;
                this.Transform.Translation.X.Value = bounds.First.X + 0.5 * Size.X.Value;
                this.Transform.Translation.Y.Value = bounds.First.Y + 0.5 * Size.Y.Value;
                this.Transform.Translation.Z.Value = bounds.First.Z + 0.5 * Size.Z.Value;
                clipObject(maxBounds, ClipType.KeepSize, context);
            }
            if (Transform.Angle.Value != 0)
            {
                Size.X.Value = OldSize.X.Value;
                Size.Y.Value = OldSize.Y.Value;
                Size.Z.Value = OldSize.Z.Value;
            }
        }

		/// <summary>
		/// Extends the base list with names that mix child-property keys ("Allow Flow", "Percent
		/// Open Area") and property names ("Location", "Plane", "UseEndPoints").
		/// </summary>
		protected override List<string> getClassDefaultPropertyNames()
		{
			List<string> propertyNames = base.getClassDefaultPropertyNames();

			propertyNames.Add("Location");
			propertyNames.Add("Plane");
			propertyNames.Add("Allow Flow");
			propertyNames.Add("Percent Open Area");
			propertyNames.Add("UseEndPoints");

			return propertyNames;
		}

		/// <summary>
		/// Works out one shift per axis that pulls the current bounds inside maxBounds. Where both
		/// sides overflow, the high-side test runs second and wins. For example, bounds X -0.5..1
		/// inside 0..3 give +0.5, and X -1..4 inside 0..3 give -1.
		/// </summary>
		protected override void clipObject(
											CBTuple<DoubleTriple> maxBounds,
											ClipType clip,
											ICommContext context)
        {
            double inXPos = Transform.Translation.X.Value;
            double inYPos = Transform.Translation.Y.Value;
            double inZPos = Transform.Translation.Z.Value;
            double inWidth = Size.X.Value;
            double inDepth = Size.Y.Value;
            double inHeight = Size.Z.Value;
            CBTuple<DoubleTriple> bounds = GetBounds(context);           
            TripletComm offset = new TripletComm();
            if (bounds.First.X < maxBounds.First.X)
            {
                offset.X.Value = maxBounds.First.X - bounds.First.X;
            }
            if (bounds.Second.X > maxBounds.Second.X)
            {
                offset.X.Value = maxBounds.Second.X - bounds.Second.X;
            }
            if (bounds.First.Y < maxBounds.First.Y)
            {
                offset.Y.Value = maxBounds.First.Y - bounds.First.Y;
            }
            if (bounds.Second.Y > maxBounds.Second.Y)
            {
                offset.Y.Value = maxBounds.Second.Y - bounds.Second.Y;
            }
            if (bounds.First.Z < maxBounds.First.Z)
            {
                offset.Z.Value = maxBounds.First.Z - bounds.First.Z;
            }
            if (bounds.Second.Z > maxBounds.Second.Z)
            {
                offset.Z.Value = maxBounds.Second.Z - bounds.Second.Z;
            }
            // Custom is tested before the plane, so a Custom baffle is shifted freely on all
            // three axes.
            if (m_baffleLocation == BaffleLocation.Custom)
            {
                this.Transform.Translation.X.Value = this.Transform.Translation.X.Value + offset.X.Value;
                this.Transform.Translation.Y.Value = this.Transform.Translation.Y.Value + offset.Y.Value;
                this.Transform.Translation.Z.Value = this.Transform.Translation.Z.Value + offset.Z.Value;
            }
            else if (m_bafflePlane != BafflePlane.XZ) { // m_baffleLocation == BaffleLocation.InRoom or InCeiling or Plenum
                // Non-Custom baffles in XY or YZ ignore the Y shift: they are centred on maxBounds
                // in Y and sized to its full Y span.
                this.Transform.Translation.X.Value = this.Transform.Translation.X.Value + offset.X.Value;
                this.Transform.Translation.Y.Value = (maxBounds.Second.Y + maxBounds.First.Y) / 2;
                this.Transform.Translation.Z.Value = this.Transform.Translation.Z.Value + offset.Z.Value;
                this.Size.Y.Value = maxBounds.Second.Y - maxBounds.First.Y;
            }
            else
            {
                // XZ baffles outside Custom are shifted on all three axes, in the same way as
                // Custom.
                this.Transform.Translation.X.Value = this.Transform.Translation.X.Value + offset.X.Value;
                this.Transform.Translation.Y.Value = this.Transform.Translation.Y.Value + offset.Y.Value;
                this.Transform.Translation.Z.Value = this.Transform.Translation.Z.Value + offset.Z.Value;
            }
            // At zero angle this stores an empty list, which rotatePoints rebuilds on next use.
            // The change notification below fires only when X or Z moved, so a Y re-centring or a
            // size change alone does not raise it.
            m_cornerPoints = GetCornerPointsForRotatedBaffle();
            // Tell whoever cares that we've changed
            if (this.Transform.Translation.X.Value != inXPos || this.Transform.Translation.Z.Value  != inZPos)
                positionOrSizeHasChanged(
                    new CBTriple<double>(inXPos, inYPos, inZPos),
                    new CBTriple<double>(inWidth, inDepth, inHeight),
                    context
                );
        }

    }
}
