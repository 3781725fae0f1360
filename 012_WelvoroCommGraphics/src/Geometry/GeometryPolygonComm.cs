using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

using Welvoro;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Utility;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.Comm.Graphics.Geometry
{
    /// <summary>
    /// GeometryPolygonComm handles the following properties
    /// Vertices:           a collection of 2-tuples specifying the vertices of the polygon relative to
    ///                     Transform.Translation in the polygon extrusion plane as specified by ExtrusionAxis
    /// AbsoluteVertices:   a read-only collection of 2-tuples specifying the vertices of the polygon in
    ///                     the absolute local coordinate system specified by ExtrusionAxis
    /// NormalizedVertices: a collection of 2-tuples copied from Vertices, used for drawing and sizing
    /// ExtrusionLength:    floating point number specifying the extrusion distance (the thickness of the geometry)
    ///                     along the axis specified by ExtrusionAxis
    /// ExtrusionAxis:      axis along which the polygon is extruded
    /// Size:               read-only 3-tuple, the bounding box dimensions generated from X,Y of
    ///                     NormalizedVertices and ExtrusionLength
    /// 
    /// See the implementation for information on handling the following properties (GeometryComm descendants Size and Transform
    /// are automatically handled)
    ///
    /// If Vertices change, AbsoluteVertices, NormalizedVertices and Size will change
    /// If ExtrusionLength changes, Size will change
    /// If Size changes ExtrusionLength will change
    /// If Transform changes AbsoluteVertices will change
    /// </summary>
    [Serializable]
    public class GeometryPolygonComm : GeometryComm, IGeometryPolygonComm
    {
        /// <summary>
        /// Kept as a plain field rather than a named entry like the other properties.
        /// getClassDefaultPropertyNames adds "ExtrusionAxis" so it is still listed among the class
        /// defaults.
        /// </summary>
        private AxisDirection m_extrusionAxis;

        /// <summary>
        /// Looked up by the key "Extrusion Length". The cast relies on the constructor having added
        /// a DoubleComm under exactly that name.
        /// </summary>
        public virtual DoubleComm ExtrusionLength
        {
            get { return (DoubleComm)this["Extrusion Length"]; }
        }

        [Category("Block"), Description("Direction of extrusion."), StatePropertyAttribute(FieldTypes.Text)]
        public virtual AxisDirection ExtrusionAxis
        {
            get { return m_extrusionAxis; }
            set { m_extrusionAxis = value; }
        }

        public BoolComm DrawOutline
        {
            get { return (BoolComm)this["Draw Outline"]; }
        }

        public ColorComm OutlineColor
        {
            get { return (ColorComm)this["Outline Color"]; }
        }

        /// <summary>
        /// Vertices are relative to Transform.Translation in the extrusion plane. Edits here reach
        /// AbsoluteVertices and NormalizedVertices only through UpdateVertices.
        /// </summary>
        public PairCommListComm Vertices
        {
            get { return (PairCommListComm)this["Vertices"]; }
        }
        /// <summary>
        /// Rebuilt from Vertices plus the in-plane translation. GetLineSegments refreshes it before
        /// every use.
        /// </summary>
        public PairCommListComm AbsoluteVertices
        {
            get { return (PairCommListComm)this["Absolute Vertices"]; }
        }
        /// <summary>
        /// A plain copy of Vertices. This is the list the engine draws and updateSize measures.
        /// </summary>
        public PairCommListComm NormalizedVertices
        {
            get { return (PairCommListComm)this["Normalized Vertices"]; }
        }

        #region Constructors and Destructors
        /// <summary>
        /// New polygons extrude along Y with unit thickness and start with three empty vertex
        /// lists.
        /// </summary>
        public GeometryPolygonComm()
        {
            m_graphicsType = GraphicsObjectType.Polygon;

            m_extrusionAxis = AxisDirection.Y;

            // Quantity "Length" marks the value as a length measure, which carries unit handling;
            // the default of 1 gives unit thickness.
            Add(new DoubleComm(){Name="Extrusion Length", Value=1, Quantity="Length"});
            Add("Draw Outline", new BoolComm());
            Add("Outline Color", new ColorComm());

            Add("Vertices", new PairCommListComm());
            Add("Absolute Vertices", new PairCommListComm());
            Add("Normalized Vertices", new PairCommListComm());
        }
        #endregion

        #region database handling functions

        public override void Repair(Dictionary<string, object> data, ICommContext context)
        {
            base.Repair(data, context);
        }

        #endregion

        #region graphics engine handling functions

        /// <summary>
        /// Builds an engine object only while the geometry is active and not being edited. The base
        /// update runs in every case.
        /// </summary>
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            if (this.IsGeometryActive && !this.IsEditing)
            {
                // The display offset is added to the translation below, so the shape is drawn
                // shifted without changing Transform.
                CBTriple<double> offset = this.getDisplayOffset(context);
                PolygonObject polygon = new PolygonObject();
                polygon.Name = this.Name;
                polygon.Color.Set(this.Color.R.Value, this.Color.G.Value,
                    this.Color.B.Value, this.Color.A.Value);
                polygon.ScribeColor.Set(this.OutlineColor.R.Value, this.OutlineColor.G.Value,
                    this.OutlineColor.B.Value, this.OutlineColor.A.Value);

                if (this.DrawOutline.Value)
                {
                    polygon.Scribe = true;
                }

                // The engine receives each vertex remapped by axis. For Y the vertex is passed as
                // (x, y); for Z as (y, -x); for X as (y, x). For example, vertex (2, 3) becomes
                // (3, -2) under Z.
                if (this.ExtrusionAxis == AxisDirection.Y)
                {
                    foreach (PairComm vertex in this.NormalizedVertices)
                    {
                        polygon.AddVertex(new Vec2<float>(Convert.ToSingle(vertex.X.Value), Convert.ToSingle(vertex.Y.Value)));
                    }
                }

                if (this.ExtrusionAxis == AxisDirection.Z)
                {
                    foreach (PairComm vertex in this.NormalizedVertices)
                    {
                        polygon.AddVertex(new Vec2<float>(Convert.ToSingle(vertex.Y.Value), Convert.ToSingle(-vertex.X.Value)));
                    }
                }

                if (this.ExtrusionAxis == AxisDirection.X)
                {
                    foreach (PairComm vertex in this.NormalizedVertices)
                    {
                        polygon.AddVertex(new Vec2<float>(Convert.ToSingle(vertex.Y.Value), Convert.ToSingle(vertex.X.Value)));
                    }
                }

                // The translation sent is Transform.Translation plus the display offset, e.g. (1,
                // 0, 2) + (10, 0, 0) gives (11, 0, 2).
                polygon.Translation.Set(this.Transform.Translation.X.Value + offset.First,
                    this.Transform.Translation.Y.Value + offset.Second,
                    this.Transform.Translation.Z.Value + offset.Third);
                // Rotation is passed as an axis with an angle, taken from Transform.Axis and
                // Transform.Angle.
                polygon.Rotation.Set(this.Transform.Axis.X.Value,
                    this.Transform.Axis.Y.Value,
                    this.Transform.Axis.Z.Value,
                    this.Transform.Angle.Value);
                polygon.Scale.Set(this.Transform.Scale.X.Value,
                    this.Transform.Scale.Y.Value,
                    this.Transform.Scale.Z.Value);

                // The engine takes single precision, so the extrusion length is narrowed from
                // double.
                polygon.Length = Convert.ToSingle(this.ExtrusionLength.Value);
                polygon.Axis = GetGraphicsAxisDirection(this.ExtrusionAxis);

                // always enable all faces
                polygon.TextFaces = AlignFaces.Right | AlignFaces.Top | AlignFaces.Front | AlignFaces.Left | AlignFaces.Bottom | AlignFaces.Back;
                CreateObject(polygon);
            }

            base.updateEngine(this.GraphicsEngine, context);
        }
        #endregion

        #region Logic
        /// <summary>
        /// An empty hook for subclasses. UpdateVertices runs it before the normalized and absolute
        /// lists are rebuilt, so anything it writes to Vertices is picked up.
        /// </summary>
        protected virtual void updateVertices(ICommContext context)
        {
        }

        public virtual void UpdateAbsoluteVertices(ICommContext context)
        {
            updateAbsoluteVertices(context);
        }
        /// <summary>
        /// The offsets are the two translation components lying in the extrusion plane. For
        /// example, with axis Y, translation (5, 0, 2) and vertex (1, 1), the absolute vertex is
        /// (6, 3).
        /// </summary>
        protected virtual void updateAbsoluteVertices(ICommContext context)
        {
            double offsetX = 0.0;
            double offsetY = 0.0;

            switch (this.ExtrusionAxis)
            {
                case AxisDirection.X:
                case AxisDirection.NegativeX:
                    offsetX = this.Transform.Translation.Y.Value;
                    offsetY = this.Transform.Translation.Z.Value;
                    break;
                case AxisDirection.Y:
                case AxisDirection.NegativeY:
                    offsetX = this.Transform.Translation.X.Value;
                    offsetY = this.Transform.Translation.Z.Value;
                    break;
                case AxisDirection.Z:
                case AxisDirection.NegativeZ:
                    offsetX = this.Transform.Translation.X.Value;
                    offsetY = this.Transform.Translation.Y.Value;
                    break;
            }

            // The list is cleared and rebuilt in full, so entries are renamed "Vertex 1", "Vertex
            // 2", … in order. Preferred units are carried over per component.
            this.AbsoluteVertices.ClearAll();

            int i = 1;
            foreach (PairComm v in this.Vertices)
            {
                PairComm absV = new PairComm(v.X.Value + offsetX, v.Y.Value + offsetY) { Name = "Vertex " + i++ };
                absV.X.PreferredUnits = v.X.PreferredUnits;
                absV.Y.PreferredUnits = v.Y.PreferredUnits;
                this.AbsoluteVertices.Add(absV);
            }
        }

        public virtual void UpdateNormalizedVertices(ICommContext context)
        {
            updateNormalizedVertices(context);
        }

        /// <summary>
        /// A one-to-one copy of Vertices with renumbered names. No offset is applied.
        /// </summary>
        protected virtual void updateNormalizedVertices(ICommContext context)
        {
            this.NormalizedVertices.ClearAll();

            int i = 1;
            foreach (PairComm v in this.Vertices)
            {
                PairComm normalV = new PairComm(v.X.Value, v.Y.Value);
                normalV.Name = "Vertex " + i++;
                normalV.X.PreferredUnits = v.X.PreferredUnits;
                normalV.Y.PreferredUnits = v.Y.PreferredUnits;
                this.NormalizedVertices.Add(normalV);
            }
        }

        /// <summary>
        /// If Vertices change, AbsoluteVertices, NormalizedVertices and Size will change
        /// </summary>
        public virtual void UpdateVertices(ICommContext context)
        {
            // Order matters here. The hook runs first, then the normalized list, then the absolute
            // list, so both derived lists reflect the final Vertices. Size is not recomputed here.
            this.updateVertices(context);
            this.UpdateNormalizedVertices(context);
            this.UpdateAbsoluteVertices(context);
        }

        /// <summary>
        /// The inverse direction: Vertices is derived from AbsoluteVertices, then
        /// NormalizedVertices is refreshed. AbsoluteVertices itself is left as given.
        /// </summary>
        public virtual void UpdateVerticesFromAbsolute(ICommContext context)
        {
            this.updateVerticesFromAbsolute(context);
            this.UpdateNormalizedVertices(context);
        }
        protected virtual void updateVerticesFromAbsolute(ICommContext context)
        {
            double offsetX = 0.0;
            double offsetY = 0.0;

            switch (this.ExtrusionAxis)
            {
                case AxisDirection.X:
                case AxisDirection.NegativeX:
                    offsetX = this.Transform.Translation.Y.Value;
                    offsetY = this.Transform.Translation.Z.Value;
                    break;
                case AxisDirection.Y:
                case AxisDirection.NegativeY:
                    offsetX = this.Transform.Translation.X.Value;
                    offsetY = this.Transform.Translation.Z.Value;
                    break;
                case AxisDirection.Z:
                case AxisDirection.NegativeZ:
                    offsetX = this.Transform.Translation.X.Value;
                    offsetY = this.Transform.Translation.Y.Value;
                    break;
            }

            this.Vertices.ClearAll();

            int i = 1;
            foreach (PairComm v in this.AbsoluteVertices)
            {
                // The same in-plane offsets as updateAbsoluteVertices are subtracted, so a round
                // trip restores the relative values. For example, (6, 3) minus (5, 2) gives (1,
                // 1).
                PairComm absV = new PairComm(v.X.Value - offsetX, v.Y.Value - offsetY) { Name = "Vertex " + i++ };
                absV.X.PreferredUnits = v.X.PreferredUnits;
                absV.Y.PreferredUnits = v.Y.PreferredUnits;
                this.Vertices.Add(absV);
            }
        }

        public virtual void UpdateVerticesFromNormalized(ICommContext context)
        {
            this.updateVerticesFromNormalized(context);
        }
        /// <summary>
        /// Copies NormalizedVertices back into Vertices unchanged. The absolute list is not
        /// refreshed by this call.
        /// </summary>
        protected virtual void updateVerticesFromNormalized(ICommContext context)
        {
            this.Vertices.ClearAll();

            int i = 1;
            foreach (PairComm v in this.NormalizedVertices)
            {
                PairComm absV = new PairComm(v.X.Value, v.Y.Value) { Name = "Vertex " + i++ };
                absV.X.PreferredUnits = v.X.PreferredUnits;
                absV.Y.PreferredUnits = v.Y.PreferredUnits;
                this.Vertices.Add(absV);
            }
        }

        /// <summary>
        /// If Vertices or ExtrusionLength change, Size will change
        /// </summary>
        protected virtual void updateSize(ICommContext context)
        {
            // These sentinels are overwritten by the first vertex. The empty-list return below
            // keeps them from ever reaching Size.
            double minX = double.MaxValue;
            double maxX = double.MinValue;
            double minY = double.MaxValue;
            double maxY = double.MinValue;

            // With no normalized vertices, Size keeps its previous value.
            if (this.NormalizedVertices.Count <= 0)
                return;

            foreach (PairComm v in this.NormalizedVertices)
            {
                if (v.X.Value > maxX)
                    maxX = v.X.Value;
                if (v.X.Value < minX)
                    minX = v.X.Value;
                if (v.Y.Value > maxY)
                    maxY = v.Y.Value;
                if (v.Y.Value < minY)
                    minY = v.Y.Value;
            }

            // In-plane extents times the scale, with the extrusion length on the extrusion axis.
            // For example, vertices (0,0), (4,1) and (2,3), axis Z, scale 1 and length 2 give Size
            // (4, 3, 2).
            double dx = maxX - minX;
            double dy = maxY - minY;

            switch (this.ExtrusionAxis)
            {
                case AxisDirection.X:
                case AxisDirection.NegativeX:
                    this.Size.X.Value = this.ExtrusionLength.Value * this.Transform.Scale.X.Value;
                    this.Size.Y.Value = dx * this.Transform.Scale.Y.Value;
                    this.Size.Z.Value = dy * this.Transform.Scale.Z.Value;
                    break;
                case AxisDirection.Y:
                case AxisDirection.NegativeY:
                    this.Size.X.Value = dx * this.Transform.Scale.X.Value;
                    this.Size.Y.Value = this.ExtrusionLength.Value * this.Transform.Scale.Y.Value;
                    this.Size.Z.Value = dy * this.Transform.Scale.Z.Value;
                    break;
                case AxisDirection.Z:
                case AxisDirection.NegativeZ:
                    this.Size.X.Value = dx * this.Transform.Scale.X.Value;
                    this.Size.Y.Value = dy * this.Transform.Scale.Y.Value;
                    this.Size.Z.Value = this.ExtrusionLength.Value * this.Transform.Scale.Z.Value;
                    break;
            }
        }

        /// <summary>
        /// If Size changes ExtrusionLength will change
        /// </summary>
        protected virtual void updateExtrusionFromSize(ICommContext context)
        {
            // Only the Size component on the extrusion axis is used, divided by the scale on
            // that axis. For example, with axis Y, scale 2 and Size.Y 6, the length becomes 3.
            switch (this.ExtrusionAxis)
            {
                case AxisDirection.X:
                case AxisDirection.NegativeX:
                    this.ExtrusionLength.Value = this.Size.X.Value / this.Transform.Scale.X.Value;
                    break;
                case AxisDirection.Y:
                case AxisDirection.NegativeY:
                    this.ExtrusionLength.Value = this.Size.Y.Value / this.Transform.Scale.Y.Value;
                    break;
                case AxisDirection.Z:
                case AxisDirection.NegativeZ:
                    this.ExtrusionLength.Value = this.Size.Z.Value / this.Transform.Scale.Z.Value;
                    break;
            }
        }

        protected override List<string> getClassDefaultPropertyNames()
        {
            List<string> names = base.getClassDefaultPropertyNames();
            names.Add("ExtrusionAxis");
            return names;
        }
        #endregion
        #region Intersection routines
        /// <summary>
        /// Obtains the set of line segments for this geometry.  This includes all contiguous
        /// line segments that are created by the vertices of this geometry
        /// </summary>
        /// <param name="context">CommContext of the call</param>
        /// <returns>See description</returns>
        public override List<LineSeg> GetLineSegments(ICommContext context)
        {
            // Segments use absolute coordinates, refreshed first so they follow the current
            // translation.
            List<LineSeg> lines = new List<LineSeg>();

            // the vertex before the current one
            PairComm previousVertex = new PairComm();
            bool hasPrevious = false;

            // tally all sequential lines of geometry
            this.UpdateAbsoluteVertices(context);

            // With no vertices there are no segments. This also guards the AbsoluteVertices[0]
            // access below.
            if (this.AbsoluteVertices.Count == 0)
                return lines;

            // Each vertex after the first adds a segment from the previous vertex. The closing
            // segment below makes n vertices give n segments, and a single vertex gives one
            // zero-length segment.
            foreach (PairComm vertex in this.AbsoluteVertices)
            {
                // if this isn't the first vertex...
                if (hasPrevious)
                {
                    // add a line segment from the last to the current vtx
                    lines.Add(new LineSeg(previousVertex.X.Value, previousVertex.Y.Value, vertex.X.Value, vertex.Y.Value));
                }

                // remember this vertex as the last one
                previousVertex = new PairComm(vertex.X.Value, vertex.Y.Value);

                // every later vertex now has a previous one
                hasPrevious = true;
            }

            // close the loop of the shape by adding a vertex
            // from the last vertex in order to the first.
            lines.Add(new LineSeg(
                previousVertex.X.Value, previousVertex.Y.Value,
                ((PairComm)this.AbsoluteVertices[0]).X.Value, 
                ((PairComm)this.AbsoluteVertices[0]).Y.Value));

            return lines;
        }

        /// <summary>
        /// Determines if geometry has intersections with provided list of geometries.
        /// </summary>
        /// <param name="context">Current comm context</param>
        /// <param name="geoms">List of geometries to test</param>
        /// <param name="info">Additional info needed to determine intersection tests</param>
        public override bool IntersectsWith(List<IGeometryComm> geoms, Dictionary<string, object> info, ICommContext context)
        {
            // A polygon without segments never reports an intersection.
            List<LineSeg> lines = this.GetLineSegments(context);
            if (lines.Count == 0)
            {
                return false;
            }

            bool intersect = false;
            foreach (IGeometryComm geometryComm in geoms)
            {
            	List<LineSeg> otherLines = geometryComm.GetLineSegments(context);

            	// if the geometry has no lines, it is not intersecting by def.
            	if (otherLines.Count == 0)
            	    continue;

                // The other geometry's segments are appended to the same list, so each test covers
                // this shape and all geometries checked so far. The value returned is the result
                // of the last test.
                lines.AddRange(otherLines);

                // check for intersections with the calling geometry
                try
                {
                    intersect = Intersection.HasIntersections(lines);
                }
                catch (Exception e)
                {
                    this.CurrentContext.CurrentApplication.GetMessageLibrary().AddException(e, this.CurrentContext);
                    return false;
                }
            }

            // return the result of intersection tests
            return intersect;
        }
        #endregion
    }
}
