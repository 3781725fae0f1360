/*
 * Models an extruded flat polygon: a list of 2D vertices swept along one axis by an extrusion
 * length, stored as named child atoms and drawn as a polygon object in the graphics engine. The
 * vertices are kept in three lists: Vertices, NormalizedVertices (a plain copy in this class) and
 * AbsoluteVertices (Vertices shifted by the two translation components lying in the polygon's
 * plane). The Update methods rebuild one list from another, and each clears its target first.
 * updateEngine draws from the normalized list plus the Transform, while GetLineSegments and
 * IntersectsWith work on absolute vertices in the plane. updateSize and updateExtrusionFromSize
 * convert between vertex extents, extrusion length and Size through the Transform scale.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Utility;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.Comm.Graphics.Geometry
{
    /// <summary>
    /// This is the base class for any geometrically constructed surface.
    /// </summary>
    public class GeometricSurfaceComm : GeometryComm, IGeometryPolygonComm
    {
        /// <summary>
        /// Starting extrusion length for every new surface; with a scale of 1 it is also the Size
        /// along the extrusion axis.
        /// </summary>
        private const double defaultGeometricSurfaceCommInitialLength = 1.0;

        /// <summary>
        /// These labels are both the names the constructor stores children under and the keys the
        /// typed properties below index with, so each label must stay identical in both places.
        /// </summary>
        private const string geometricSurfaceCommExtrusionLabel = "Extrusion Length";
        /// <summary>
        /// Quantity tag set on the extrusion atom, marking its value as a length.
        /// </summary>
        private const string geometricSurfaceCommExtrusionQuantity = "Length";

        private const string geometricSurfaceCommDrawOutlineLabel = "Draw Outline";

        private const string geometricSurfaceCommOutlineColorLabel = "Outline Color";

        /// <summary>
        /// All three vertex lists share the same PairCommListComm type, so these labels are the
        /// only thing that tells them apart.
        /// </summary>
        private const string geometricSurfaceCommVerticesLabel = "Vertices";
        private const string geometricSurfaceCommAbsoluteVerticesLabel = "Absolute Vertices";
        private const string geometricSurfaceCommNormalizedVerticesLabel = "Normalized Vertices";

        /// <summary>
        /// Constructor. 
        /// </summary>
        public GeometricSurfaceComm()
        {
            // The object is marked as a polygon, and the extrusion axis defaults to Y, so the
            // vertex plane starts as X-Z.
            m_graphicsType = GraphicsObjectType.Polygon;
            {
                m_extrusionAxis = AxisDirection.Y;

                // Unlike the children added below, this atom carries its label in Name rather than
                // as an Add argument.
                var atomExtrusionLength = new DoubleComm() { Name = geometricSurfaceCommExtrusionLabel };
                atomExtrusionLength.Value = defaultGeometricSurfaceCommInitialLength;
                atomExtrusionLength.Quantity = geometricSurfaceCommExtrusionQuantity;
                Add(atomExtrusionLength);

                // The outline starts with a default BoolComm and ColorComm, and all three vertex
                // lists start empty.
                Add(geometricSurfaceCommDrawOutlineLabel, new BoolComm());
                Add(geometricSurfaceCommOutlineColorLabel, new ColorComm());
                Add(geometricSurfaceCommVerticesLabel, new PairCommListComm());
                Add(geometricSurfaceCommAbsoluteVerticesLabel, new PairCommListComm());
                Add(geometricSurfaceCommNormalizedVerticesLabel, new PairCommListComm());
            }
        }

        /// <summary>
        /// Each accessor indexes the child by its label and casts it; a child of another type under
        /// that label makes the cast throw InvalidCastException.
        /// </summary>
        public virtual DoubleComm ExtrusionLength => (DoubleComm)this[geometricSurfaceCommExtrusionLabel];

        /// <summary>
        /// This is a plain field rather than a child atom. In every switch below it selects which
        /// Transform components map onto the vertex plane.
        /// </summary>
        AxisDirection m_extrusionAxis;
        [Category("Block")]
        [Description("Direction of extrusion.")]
        [StateProperty(FieldTypes.Text)]
        public virtual AxisDirection ExtrusionAxis { get { return m_extrusionAxis; } set { m_extrusionAxis = value; } }

        public BoolComm DrawOutline => (BoolComm)this[geometricSurfaceCommDrawOutlineLabel];

        public ColorComm OutlineColor => (ColorComm)this[geometricSurfaceCommOutlineColorLabel];

        public PairCommListComm Vertices => (PairCommListComm)this[geometricSurfaceCommVerticesLabel];
        public PairCommListComm AbsoluteVertices => (PairCommListComm)this[geometricSurfaceCommAbsoluteVerticesLabel];
        public PairCommListComm NormalizedVertices => (PairCommListComm)this[geometricSurfaceCommNormalizedVerticesLabel];

        public override void CreateObject(GraphicsObject go)
        {
            {
                // Any engine object already registered under this GUID is deleted first, so a
                // redraw replaces the old polygon instead of leaving a duplicate.
                GraphicsEngine.Delete(GUID); 
                GraphicsEngine.CreateObject(GUID, go);

                // Visibility is applied after creation by hiding the new object, not by skipping
                // its creation.
                if (IsGeometryVisible == false)
                {
                    GraphicsEngine.HideObject(GUID);
                } 
            }
        }

        public override void Repair(Dictionary<string, object> data, ICommContext context)
        {
            base.Repair(data, context);
        }
        /// <summary>
        /// Called to draw the object. 
        /// Must be overridden in inheriting classes.
        /// </summary>
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            // Nothing is drawn while the geometry is inactive or being edited, but the base update
            // at the end still runs in every case.
            if (IsGeometryActive && !IsEditing)
            {
                #region Create polygon
                PolygonObject polygon = new PolygonObject();
                polygon.Name = Name;

                #region Set polygon color
                polygon.Color.Set(Color.R.Value,
                             Color.G.Value,
                             Color.B.Value,
                             Color.A.Value);
                polygon.ScribeColor.Set(OutlineColor.R.Value,
                                   OutlineColor.G.Value,
                                   OutlineColor.B.Value,
                                   OutlineColor.A.Value);
                #endregion
                // The outline color is always copied, but Scribe is switched on only when
                // DrawOutline is true; otherwise it keeps the PolygonObject default.
                if (DrawOutline.Value)
                    polygon.Scribe = true;

                #region Add vertices
                // Normalized vertices are used, not absolute ones. Absolute vertices already
                // include the in-plane translation, and the Transform translation is also passed
                // to the polygon below, so the shape would be shifted twice. Values are narrowed
                // to float.
                foreach (PairComm pc in NormalizedVertices)
                {
                    polygon.AddVertex(new Vec2<float>(Convert.ToSingle(pc.X.Value),
                                                 Convert.ToSingle(pc.Y.Value)));
                } 
                #endregion 

                #region Transform
                polygon.Translation.Set(Transform.Translation.X.Value,
                                   Transform.Translation.Y.Value,
                                   Transform.Translation.Z.Value);
                polygon.Rotation.Set(Transform.Axis.X.Value,
                                Transform.Axis.Y.Value,
                                Transform.Axis.Z.Value,
                                Transform.Angle.Value);
                polygon.Scale.Set(Transform.Scale.X.Value,
                                      Transform.Scale.Y.Value,
                                      Transform.Scale.Z.Value);
                // The extrusion length is passed unscaled, and Scale is set on the polygon
                // separately.
                polygon.Length = Convert.ToSingle(ExtrusionLength.Value);
                polygon.Axis = GeometryComm.GetGraphicsAxisDirection(ExtrusionAxis);

                polygon.TextFaces = AlignFaces.Top | AlignFaces.Left;
                #endregion

                #region Display
                CreateObject(polygon); 
                #endregion
                #endregion
            }

            // Always call the base class
            base.updateEngine(engine, context);
        }

        /// <summary>
        /// Hook run first by UpdateVertices. It is empty here, so in this class Vertices changes
        /// only through direct edits or through UpdateVerticesFromAbsolute and
        /// UpdateVerticesFromNormalized.
        /// </summary>
        protected virtual void updateVertices(ICommContext context)
        {
        }

        public virtual void UpdateAbsoluteVertices(ICommContext context)
        {
            updateAbsoluteVertices(context);
        }
        /// <summary>
        /// Rebuilds AbsoluteVertices from Vertices by adding the two translation components that
        /// lie in the plane normal to the extrusion axis. Each negative axis uses the same mapping
        /// as its positive one. Example: with axis Y and translation (2, 5, 3), vertex (1, 1)
        /// becomes (3, 4). An axis value outside the six listed leaves both offsets at 0.
        /// </summary>
        protected virtual void updateAbsoluteVertices(ICommContext context)
        {
            #region Determine translations
            double xTranslation = 0.0;
            double yTranslation = 0.0;
            switch (ExtrusionAxis)
            {
                case AxisDirection.NegativeX:
                case AxisDirection.X:
                    {
                        xTranslation = Transform.Translation.Y.Value;
                        yTranslation = Transform.Translation.Z.Value;
                        break;
                    }
                case AxisDirection.NegativeY:
                case AxisDirection.Y:
                    {
                        xTranslation = Transform.Translation.X.Value;
                        yTranslation = Transform.Translation.Z.Value;
                        break;
                    }
                case AxisDirection.NegativeZ:
                case AxisDirection.Z:
                    {
                        xTranslation = Transform.Translation.X.Value;
                        yTranslation = Transform.Translation.Y.Value;
                        break;
                    }
            }
            #endregion

            // The list is cleared before it is refilled, so repeated calls don't accumulate
            // vertices.
            AbsoluteVertices.ClearAll();

            #region Add final vertices
            // Names are renumbered from Vertex 1 on every rebuild, and each copy keeps its
            // source's preferred units.
            int i = 1;
            foreach (PairComm v in Vertices)
            {
                PairComm absoluteVertex = new PairComm(v.X.Value + xTranslation, v.Y.Value + yTranslation);
                absoluteVertex.Name = "Vertex " + (i++).ToString();
                absoluteVertex.X.PreferredUnits = v.X.PreferredUnits;
                absoluteVertex.Y.PreferredUnits = v.Y.PreferredUnits;

                AbsoluteVertices.Add(absoluteVertex);
            } 
            #endregion
        }

        public virtual void UpdateNormalizedVertices(ICommContext context)
        {
            updateNormalizedVertices(context);
        }
        /// <summary>
        /// In this class the normalized vertices are an untranslated copy of Vertices, rebuilt from
        /// scratch with the same numbering and units.
        /// </summary>
        protected virtual void updateNormalizedVertices(ICommContext context)
        {
            NormalizedVertices.ClearAll();
            int i = 1;
            foreach (PairComm v in Vertices)
            {
                PairComm normalizedVertex = new PairComm(v.X.Value, v.Y.Value);
                normalizedVertex.Name = "Vertex " + (i++).ToString();
                normalizedVertex.X.PreferredUnits = v.X.PreferredUnits;
                normalizedVertex.Y.PreferredUnits = v.Y.PreferredUnits;
                NormalizedVertices.Add(normalizedVertex);
            }
        }

        /// <summary>
        /// Order matters here. The hook first refreshes Vertices, and both derived lists are then
        /// built from that result.
        /// </summary>
        public virtual void UpdateVertices(ICommContext context)
        {
            updateVertices(context);
            UpdateNormalizedVertices(context);
            UpdateAbsoluteVertices(context);
        }

        /// <summary>
        /// Vertices become AbsoluteVertices minus the in-plane translation, and NormalizedVertices
        /// is then rebuilt from them. AbsoluteVertices itself is left unchanged.
        /// </summary>
        public virtual void UpdateVerticesFromAbsolute(ICommContext context)
        {
            updateVerticesFromAbsolute(context);
            UpdateNormalizedVertices(context);
        }
        /// <summary>
        /// Example: with axis Z and translation (2, 5, 3), absolute vertex (3, 6) turns back into
        /// (1, 1). This undoes updateAbsoluteVertices as long as the Transform and axis are
        /// unchanged.
        /// </summary>
        protected virtual void updateVerticesFromAbsolute(ICommContext context)
        {
            #region Determine translations
            double xTranslation = 0.0;
            double yTranslation = 0.0;
            switch (ExtrusionAxis)
            {
                case AxisDirection.NegativeX:
                case AxisDirection.X:
                    {
                        xTranslation = Transform.Translation.Y.Value;
                        yTranslation = Transform.Translation.Z.Value;
                        break;
                    }
                case AxisDirection.NegativeY:
                case AxisDirection.Y:
                    {
                        xTranslation = Transform.Translation.X.Value;
                        yTranslation = Transform.Translation.Z.Value;
                        break;
                    }
                case AxisDirection.NegativeZ:
                case AxisDirection.Z:
                    {
                        xTranslation = Transform.Translation.X.Value;
                        yTranslation = Transform.Translation.Y.Value;
                        break;
                    }
            }
            #endregion

            #region Reset vertices
            Vertices.ClearAll();
            #endregion

            #region Add final vertices
            int i = 1;
            foreach (PairComm v in AbsoluteVertices)
            {
                PairComm vertex = new PairComm(v.X.Value - xTranslation, v.Y.Value - yTranslation);
                vertex.Name = "Vertex " + (i++).ToString();
                vertex.X.PreferredUnits = v.X.PreferredUnits;
                vertex.Y.PreferredUnits = v.Y.PreferredUnits;
                Vertices.Add(vertex);
            }
            #endregion
        }

        /// <summary>
        /// Copies NormalizedVertices into Vertices only. AbsoluteVertices is not refreshed, so
        /// UpdateAbsoluteVertices has to follow when it is needed.
        /// </summary>
        public virtual void UpdateVerticesFromNormalized(ICommContext context)
        {
            updateVerticesFromNormalized(context);
        }
        protected virtual void updateVerticesFromNormalized(ICommContext context)
        {
            Vertices.ClearAll();
            int i = 1;
            foreach (PairComm v in NormalizedVertices)
            {
                PairComm vertex = new PairComm(v.X.Value, v.Y.Value);
                vertex.Name = "Vertex " + (i++).ToString();
                vertex.X.PreferredUnits = v.X.PreferredUnits;
                vertex.Y.PreferredUnits = v.Y.PreferredUnits;
                Vertices.Add(vertex);
            }
        }

        /// <summary>
        /// Sets Size from the bounding box of the normalized vertices. The two in-plane extents go
        /// on the two non-extrusion axes and the extrusion length goes on the extrusion axis, each
        /// multiplied by that axis's scale. Example: vertices (0,0), (4,0), (4,2) with axis Y,
        /// extrusion length 1 and scale (1, 2, 3) give Size (4, 2, 6).
        /// </summary>
        protected virtual void updateSize(ICommContext context)
        {
            #region Determine translations
            // Each minimum starts at MaxValue and each maximum at MinValue (the most negative
            // double), so the first vertex sets all four bounds.
            double minX = Double.MaxValue;
            double maxX = Double.MinValue;
            double minY = Double.MaxValue;
            double maxY = Double.MinValue;
            // With no vertices, Size is left as it was.
            if (NormalizedVertices.Count <= 0)
                return;
            foreach (PairComm v in NormalizedVertices)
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
            var lX = maxX - minX;
            var lY = maxY - minY;
            #endregion

            switch (ExtrusionAxis)
            {
                case AxisDirection.NegativeX:
                case AxisDirection.X:
                    {
                        Size.X.Value = ExtrusionLength.Value * Transform.Scale.X.Value;
                        Size.Y.Value = lX * Transform.Scale.Y.Value;
                        Size.Z.Value = lY * Transform.Scale.Z.Value;
                        break;
                    }
                case AxisDirection.NegativeY:
                case AxisDirection.Y:
                    {
                        Size.X.Value = lX * Transform.Scale.X.Value;
                        Size.Y.Value = ExtrusionLength.Value * Transform.Scale.Y.Value;
                        Size.Z.Value = lY * Transform.Scale.Z.Value;
                        break;
                    }
                case AxisDirection.NegativeZ:
                case AxisDirection.Z:
                    {
                        Size.X.Value = lX * Transform.Scale.X.Value;
                        Size.Y.Value = lY * Transform.Scale.Y.Value;
                        Size.Z.Value = ExtrusionLength.Value * Transform.Scale.Z.Value;
                        break;
                    }
            }
        }

        /// <summary>
        /// Only ExtrusionLength is recomputed, from the Size component along the extrusion axis;
        /// the in-plane Size values are ignored. A zero scale on that axis gives an infinite or NaN
        /// length.
        /// </summary>
        protected virtual void updateExtrusionFromSize(ICommContext context)
        {
            switch (ExtrusionAxis)
            {
                case AxisDirection.NegativeX:
                case AxisDirection.X:
                    {
                        // The scale divides Size here, since updateSize multiplies
                        // ExtrusionLength by the scale. A round trip gives back the original
                        // length.
                        ExtrusionLength.Value = Size.X.Value / Transform.Scale.X.Value;
                        break;
                    }
                case AxisDirection.NegativeY:
                case AxisDirection.Y:
                    {
                        ExtrusionLength.Value = Size.Y.Value / Transform.Scale.Y.Value;
                        break;
                    }
                case AxisDirection.NegativeZ:
                case AxisDirection.Z:
                    {
                        ExtrusionLength.Value = Size.Z.Value / Transform.Scale.Z.Value;
                        break;
                    }
            }
        }

        /// <summary>
        /// Adds ExtrusionAxis to the base class's default property names; the string must match the
        /// property name exactly.
        /// </summary>
        protected override List<string> getClassDefaultPropertyNames()
        {
            var r = base.getClassDefaultPropertyNames();
            r.Add("ExtrusionAxis");
            return r;
        }

        /// <summary>
        /// Builds the closed outline in absolute coordinates. Absolute vertices are refreshed
        /// first, each consecutive pair gives a segment, and a final segment joins the last vertex
        /// back to the first. Example: vertices A, B, C give AB, BC and CA; a single vertex gives
        /// one zero-length segment from itself to itself.
        /// </summary>
        public override List<LineSeg> GetLineSegments(ICommContext context)
        {
            List<LineSeg> segs = new List<LineSeg>();

            PairComm last_pc = new PairComm();
            // False until the first vertex has been seen, so no segment is made before a
            // predecessor exists.
            bool first = false;
            UpdateAbsoluteVertices(context);
            // Returning here also keeps the closing segment below from indexing an empty list.
            if (AbsoluteVertices.Count == 0)
                return segs;
            foreach (PairComm pc in AbsoluteVertices)
            {
                if (first)
                    segs.Add(new LineSeg(last_pc.X.Value, last_pc.Y.Value, pc.X.Value, pc.Y.Value));
                last_pc = new PairComm(pc.X.Value, pc.Y.Value);
                first = true;

            }
            segs.Add(new LineSeg(last_pc.X.Value, last_pc.Y.Value, ((PairComm)AbsoluteVertices[0]).X.Value, ((PairComm)AbsoluteVertices[0]).Y.Value));

            return segs;
        }

        /// <summary>
        /// Own segments are pooled with each other geometry's segments in turn, and the pooled list
        /// is tested after every addition. Because the list only grows, the last test covers
        /// everything gathered. Returns false when this surface or every other geometry has no
        /// segments, or when the test throws, after logging the exception.
        /// </summary>
        public override bool IntersectsWith(List<IGeometryComm> geoms, Dictionary<string, object> info, ICommContext context)
        {
            List<LineSeg> segs = GetLineSegments(context);
            if (segs.Count == 0) return false;
            bool intersects = false;
            foreach (IGeometryComm geo in geoms)
            {
                var newsegs = geo.GetLineSegments(context);
                // A geometry with no segments is skipped.
                if (newsegs.Count == 0) continue;
                segs.AddRange(newsegs);

                try
                {
                    intersects = Intersection.HasIntersections(segs);
                }
                catch (Exception ex)
                {
                    CurrentContext.CurrentApplication.GetMessageLibrary().AddException(ex, CurrentContext);
                    return false;
                }
            }
            return intersects;
        }
    }
}
