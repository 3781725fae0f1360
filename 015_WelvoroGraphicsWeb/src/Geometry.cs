/*
 * Turns graphics objects into Shapes: lists of parts, each a cached mesh with an optional matrix,
 * plus a facing side and a label box. Build dispatches on the object's type to a per-kind builder.
 * Box, cylinder, cone and sphere share unit meshes scaled by a matrix, while frames, capsules,
 * grids and polygons get meshes built at their real size and keyed by every dimension. The
 * caller-owned cache dictionary is filled lazily through Cached, so a key must encode every
 * parameter that changes the mesh. Axis-bound kinds start from Axial, whose Pre rotation maps
 * local +Z onto the object's axis; LabelPoses later applies that same Pre to the label bounds.
 */
using System;
using System.Collections.Generic;
using Welvoro.Graphics.Base;

namespace Welvoro.Graphics.Web
{
    /** Builds the web renderer's meshes, one per object kind. */
    static class Geometry
    {
        /// <summary>
        /// Segments around the cylinder and around the arrow's cone head.
        /// </summary>
        const int CylinderSegments = 24;
        /// <summary>
        /// Segments around standalone cones and around revolved spheres and capsules.
        /// </summary>
        const int RoundSegments = 40;
        /// <summary>
        /// Latitude steps from pole to pole in Revolved; each hemisphere gets half of them.
        /// </summary>
        const int RoundRings = 20;
        const double LabelSize = 0.040;
        /// <summary>
        /// Distance by which LabelPoses places each label off its face.
        /// </summary>
        const double LabelOffset = 0.0075;

        public static double LabelHeight => LabelSize;

        /// <summary>
        /// Round-trip format in the invariant culture, so cache keys do not depend on the locale's
        /// decimal separator and distinct doubles give distinct text.
        /// </summary>
        private static string F(double v) => v.ToString("R", System.Globalization.CultureInfo.InvariantCulture);

        private static MeshData Cached(Dictionary<string, MeshData> cache, string key, Func<MeshData> make)
        {
            // make runs only on a miss, so later calls with the same key get the same MeshData
            // instance even if their make would build something different.
            if (!cache.TryGetValue(key, out MeshData m)) { m = make(); cache[key] = m; }
            return m;
        }

        /** Local +Z remapped onto the geometry's own axis. */
        public static V3 AxisDir(Axis axis)
        {
            // Axis.Z and any unlisted value fall through to +Z.
            switch (axis)
            {
                case Axis.X: return V3.UnitX;
                case Axis.Y: return V3.UnitY;
                case Axis.NEG_X: return -V3.UnitX;
                case Axis.NEG_Y: return -V3.UnitY;
                case Axis.NEG_Z: return -V3.UnitZ;
                default: return V3.UnitZ;
            }
        }

        public static float[] Rgba(Color c)
        {
            // A null colour becomes opaque white.
            return c != null ? new float[] { c.R, c.G, c.B, c.A } : new float[] { 1f, 1f, 1f, 1f };
        }

        /** The shape for an object, or null if its kind has no geometry. */
        public static Shape Build(GraphicsObject go, Dictionary<string, MeshData> cache)
        {
            // A type tag whose runtime class does not match yields null instead of throwing. Plane
            // reuses the grid path with zero spacings and offsets, so GridLines gives a single
            // cell per axis.
            switch (go.Type)
            {
                case GraphicsObjectType.Box:
                {
                    var box = go as BoxObject;
                    return box != null ? Box(box, cache) : null;
                }
                case GraphicsObjectType.Frame:
                {
                    var frame = go as FrameObject;
                    return frame != null ? Frame(frame, cache) : null;
                }
                case GraphicsObjectType.Cylinder:
                {
                    var cyl = go as CylinderObject;
                    return cyl != null ? Cylinder(cyl, cache) : null;
                }
                case GraphicsObjectType.Cone:
                {
                    var cone = go as ConeObject;
                    return cone != null ? Cone(cone, cache) : null;
                }
                case GraphicsObjectType.Capsule:
                {
                    var cap = go as CapsuleObject;
                    return cap != null ? Capsule(cap, cache) : null;
                }
                case GraphicsObjectType.Arrow:
                {
                    var ar = go as ArrowObject;
                    return ar != null ? Arrow(ar, cache) : null;
                }
                case GraphicsObjectType.Sphere:
                {
                    var sp = go as SphereObject;
                    return sp != null ? Sphere(sp, cache) : null;
                }
                case GraphicsObjectType.Grid:
                {
                    var grid = go as GridObject;
                    return grid != null ? Grid(grid, grid.SpacingX, grid.SpacingY, grid.SpacingZ, grid.OffsetX, grid.OffsetY, grid.OffsetZ, cache) : null;
                }
                case GraphicsObjectType.Plane:
                {
                    var plane = go as PlaneObject;
                    return plane != null ? Grid(plane, 0f, 0f, 0f, 0f, 0f, 0f, cache) : null;
                }
                case GraphicsObjectType.Polygon:
                {
                    var poly = go as PolygonObject;
                    return poly != null ? Polygon(poly, cache) : null;
                }
                default:
                    return null;
            }
        }

        private static Shape Box(BoxObject o, Dictionary<string, MeshData> cache)
        {
            // Low six bits only: bits 0 to 2 hide the +X, +Y, +Z faces and bits 3 to 5 the -X, -Y,
            // -Z faces (see UnitBox). Any hidden face makes the box two-sided unless normals are
            // reversed.
            int mask = (int)o.HiddenFaces & 0x3F;
            Shape s = new Shape { Side = o.ReverseNormals ? Side.Back : (mask != 0 ? Side.Twosided : Side.Front) };
            //the unit cube (corners at +-0.5) scaled by the size; the label spans the scaled size
            V3 size = new V3(o.Size.X, o.Size.Y, o.Size.Z);
            // The cache key holds only the mask; the size travels in the scale matrix, so every
            // box with the same hidden faces shares one mesh.
            s.Parts.Add(new PartSpec { Geo = Cached(cache, "box:" + mask, () => UnitBox(mask)), M = Mat.Scale(size) });
            s.LabelMin = size * -0.5;
            s.LabelMax = size * 0.5;
            return s;
        }

        /** Unit cube with corners at +-0.5, one quad for each face that is not hidden. */
        private static MeshData UnitBox(int hidden)
        {
            // Walks the six faces, +1 before -1 for each axis.
            var b = new MeshBuilder();
            for (int axis = 0; axis < 3; ++axis)
            {
                for (int sign = 1; sign >= -1; sign -= 2)
                {
                    // Positive faces use bits 1, 2, 4 and negative faces 8, 16, 32; for example
                    // axis 1 with sign -1 gives 8 << 1 = 16.
                    int bit = (sign > 0 ? 1 : 8) << axis;
                    if ((hidden & bit) != 0) { continue; }
                    // u and v are the cyclic successors of axis, e.g. axis 2 gives u = 0, v = 1;
                    // Corner pins the face coordinate at +-0.5 and fills in the other two.
                    int u = (axis + 1) % 3, v = (axis + 2) % 3;
                    V3 Corner(double cu, double cv)
                    {
                        V3 p = new V3();
                        p[axis] = 0.5 * sign;
                        p[u] = cu;
                        p[v] = cv;
                        return p;
                    }
                    V3 normal = new V3();
                    normal[axis] = sign;
                    b.Face(normal, Corner(-0.5, -0.5), Corner(0.5, -0.5), Corner(0.5, 0.5), Corner(-0.5, 0.5));
                }
            }
            // Same key string as Box uses, so the mesh's own key matches its cache slot.
            return b.Build("box:" + hidden, false);
        }

        private static Shape Frame(FrameObject o, Dictionary<string, MeshData> cache)
        {
            // This mesh is not scaled afterwards, so the half sizes and the margin all go into the
            // key.
            V3 half = new V3(o.Size.X, o.Size.Y, o.Size.Z) * 0.5;
            double m = o.Margin;
            string key = "frame:" + F(half.X) + "," + F(half.Y) + "," + F(half.Z) + "," + F(m);
            return new Shape
            {
                Side = Side.Front,
                Forward = true,
                Parts = { new PartSpec { Geo = Cached(cache, key, () => UnitFrame(key, half, m)) } },
                LabelMin = -half,
                LabelMax = half
            };
        }

        /** Each face as a ring of four quads between its outer edge and an inner edge inset by the
         *  margin, with per-face normals and outward winding. */
        private static MeshData UnitFrame(string key, V3 half, double m)
        {
            var b = new MeshBuilder();
            for (int axis = 0; axis < 3; ++axis)
            {
                for (int sign = 1; sign >= -1; sign -= 2)
                {
                    int u = (axis + 1) % 3, v = (axis + 2) % 3;
                    V3 Corner(double cu, double cv)
                    {
                        V3 p = new V3();
                        p[axis] = half[axis] * sign;
                        p[u] = cu;
                        p[v] = cv;
                        return p;
                    }
                    V3 normal = new V3();
                    normal[axis] = sign;
                    // ku and kv are the inner half-extents, e.g. half 0.5 with margin 0.1 gives an
                    // inner edge at +-0.4.
                    double hu = half[u], hv = half[v], ku = half[u] - m, kv = half[v] - m;
                    V3[] outer = { Corner(-hu, -hv), Corner(hu, -hv), Corner(hu, hv), Corner(-hu, hv) };
                    V3[] inner = { Corner(-ku, -kv), Corner(ku, -kv), Corner(ku, kv), Corner(-ku, kv) };
                    // Quad i joins outer edge i to n with the inner edge n back to i; the four
                    // quads ring the face and leave its middle open.
                    for (int i = 0; i < 4; ++i)
                    {
                        int n = (i + 1) % 4;
                        b.Face(normal, outer[i], outer[n], inner[n], inner[i]);
                    }
                }
            }
            return b.Build(key, false);
        }

        private static Shape Cylinder(CylinderObject o, Dictionary<string, MeshData> cache)
        {
            double r = o.Radius, len = o.Length;
            Shape s = Axial(o.Axis);
            // Shares the capped unit cylinder (height 1 centred on the origin), so the label box
            // spans z +-0.5 of the length.
            s.Parts.Add(new PartSpec { Geo = Cached(cache, "cyl:1", () => UnitCylinder(true)), M = Mat.Scale(new V3(r, r, len)) });
            s.LabelMin = new V3(-r, -r, -0.5 * len);
            s.LabelMax = new V3(r, r, 0.5 * len);
            return s;
        }

        private static Shape Cone(ConeObject o, Dictionary<string, MeshData> cache)
        {
            double r = o.Radius, len = o.Length;
            Shape s = Axial(o.Axis);
            // Keyed by segment count, so this 40-segment cone and the arrow's 24-segment head are
            // separate cache entries.
            s.Parts.Add(new PartSpec { Geo = Cached(cache, "cone:" + RoundSegments, () => UnitCone(RoundSegments)), M = Mat.Scale(new V3(r, r, len)) });
            //base at -0.25 total height (tip at +0.75)
            s.LabelMin = new V3(-r, -r, -0.25 * len);
            // Scaled by len, the unit cone's base at -0.25 and tip at 0.75 land at -0.25 len and
            // 0.75 len.
            s.LabelMax = new V3(r, r, 0.75 * len);
            return s;
        }

        /** Cylinder shaft over 1 - tipToTailRatio of the total length, a cone head of the tip radius
         *  over the rest. */
        private static Shape Arrow(ArrowObject o, Dictionary<string, MeshData> cache)
        {
            // Example: length 1, ratio 0.25 gives a shaft of 0.75 and a head of 0.25.
            double r = o.Radius, len = o.Length, tipR = o.TipRadius, ratio = o.TipToTailRatio;
            double shaft = (1d - ratio) * len, head = ratio * len;
            Shape s = Axial(o.Axis);
            // Open-top cylinder (cyl:0), centred at half the shaft so it spans z 0 to shaft; the
            // cone base covers its upper end.
            s.Parts.Add(new PartSpec
            {
                Geo = Cached(cache, "cyl:0", () => UnitCylinder(false)),
                M = Mat.Compose(new V3(0, 0, 0.5 * shaft), Quat.Identity, new V3(r, r, shaft))
            });
            // Moved up by shaft + 0.25 head so the head's base (unit z -0.25) meets the shaft top;
            // with the example above the centre is 0.8125, the base 0.75 and the tip 1.0.
            s.Parts.Add(new PartSpec
            {
                Geo = Cached(cache, "cone:" + CylinderSegments, () => UnitCone(CylinderSegments)),
                M = Mat.Compose(new V3(0, 0, shaft + 0.25 * head), Quat.Identity, new V3(tipR, tipR, head))
            });
            // The label box covers the shaft only, from z 0 to the shaft's length.
            s.LabelMin = new V3(-r, -r, 0);
            s.LabelMax = new V3(r, r, shaft);
            return s;
        }

        /** Revolved profile, keyed by its length and radius. */
        private static Shape Capsule(CapsuleObject o, Dictionary<string, MeshData> cache)
        {
            // Revolved builds at the real radius, so both length and radius go into the key and no
            // scale matrix is set.
            double r = o.Radius, len = o.Length;
            string key = "capsule:" + F(len) + "," + F(r);
            Shape s = Axial(o.Axis);
            s.Parts.Add(new PartSpec { Geo = Cached(cache, key, () => Revolved(key, r, 0.5 * len)) });
            // Hemisphere centres sit at +-len/2, so the caps reach r beyond them on each side.
            s.LabelMin = new V3(-r, -r, -0.5 * len - r);
            s.LabelMax = new V3(r, r, 0.5 * len + r);
            return s;
        }

        private static Shape Sphere(SphereObject o, Dictionary<string, MeshData> cache)
        {
            // No Axial rotation here: one shared unit sphere (Revolved with half length 0), scaled
            // uniformly by the radius.
            double r = o.Radius;
            return new Shape
            {
                Parts = { new PartSpec { Geo = Cached(cache, "sphere", () => Revolved("sphere", 1d, 0)), M = Mat.Scale(new V3(r, r, r)) } },
                LabelMin = new V3(-r, -r, -r),
                LabelMax = new V3(r, r, r)
            };
        }

        /** Fixed rotation taking local +Z onto the geometry's axis. */
        private static Shape Axial(Axis axis)
        {
            // Only Pre is set; callers then add parts and label bounds, which stay in the
            // unrotated local frame.
            return new Shape { Pre = Mat.FromQuat(Quat.FromTo(V3.UnitZ, AxisDir(axis))) };
        }

        /** Unit cylinder about the local Z axis (radius 1, z -0.5..0.5): a smooth lateral band and flat
         *  disc caps, the top one optional. */
        private static MeshData UnitCylinder(bool topCap)
        {
            var b = new MeshBuilder();
            int n = CylinderSegments;
            // n + 1 entries per ring: index n repeats angle 0 at the seam, so i + 1 needs no wrap.
            var bottom = new int[n + 1];
            var top = new int[n + 1];
            for (int i = 0; i <= n; ++i)
            {
                double a = 2 * Math.PI * i / n;
                V3 p = new V3(Math.Cos(a), Math.Sin(a), 0);
                // Side vertices take the radial direction p as their normal, which shades the band
                // smoothly.
                bottom[i] = b.Vertex(new V3(p.X, p.Y, -0.5), p);
                top[i] = b.Vertex(new V3(p.X, p.Y, 0.5), p);
            }
            for (int i = 0; i < n; ++i)
            {
                // Two triangles per segment quad, from the bottom ring to the top ring.
                b.Tri(bottom[i], bottom[i + 1], top[i + 1]);
                b.Tri(bottom[i], top[i + 1], top[i]);
            }
            // The bottom cap is always added, facing -Z; only the top cap depends on topCap.
            Disc(b, n, -0.5, -1);
            if (topCap) { Disc(b, n, 0.5, +1); }
            // Key matches the cache keys used by Cylinder and Arrow for each variant.
            return b.Build(topCap ? "cyl:1" : "cyl:0", false);
        }

        /** Fan from a centre vertex, flat-shaded, front-facing normal outward (facing -1 inverts the
         *  winding and the normal for the bottom caps). */
        private static void Disc(MeshBuilder b, int n, double z, int facing)
        {
            // The cap gets its own vertices with a flat normal instead of sharing the side's
            // radial ones.
            V3 normal = new V3(0, 0, facing);
            int c = b.Vertex(new V3(0, 0, z), normal);
            // n rim vertices plus the centre; the last step reuses first to close the fan.
            int first = b.Vertex(new V3(1, 0, z), normal), prev = first;
            for (int i = 1; i <= n; ++i)
            {
                double a = 2 * Math.PI * i / n;
                int cur = i == n ? first : b.Vertex(new V3(Math.Cos(a), Math.Sin(a), z), normal);
                // Angle increases counterclockwise seen from +Z, so (c, prev, cur) faces +Z and
                // the swapped order faces -Z.
                if (facing > 0) { b.Tri(c, prev, cur); }
                else { b.Tri(c, cur, prev); }
                prev = cur;
            }
        }

        /** Unit cone about the local Z axis: base circle of radius 1 at z -0.25, tip at z 0.75, side
         *  normals tilted 45 degrees off the axis, and a base disc facing -Z. */
        private static MeshData UnitCone(int n)
        {
            var b = new MeshBuilder();
            // Radius 1 and height 1 give a 45 degree side, so (cos, sin, 1) / sqrt 2 is the exact
            // unit side normal.
            double slant = 1.0 / Math.Sqrt(2);
            for (int i = 0; i < n; ++i)
            {
                // Each segment gets its own three vertices; the tip's normal points at the
                // segment's mid-angle am.
                double a1 = 2 * Math.PI * i / n, a2 = 2 * Math.PI * (i + 1) / n, am = 0.5 * (a1 + a2);
                int q1 = b.Vertex(new V3(Math.Cos(a1), Math.Sin(a1), -0.25), new V3(Math.Cos(a1) * slant, Math.Sin(a1) * slant, slant));
                int q2 = b.Vertex(new V3(Math.Cos(a2), Math.Sin(a2), -0.25), new V3(Math.Cos(a2) * slant, Math.Sin(a2) * slant, slant));
                int tip = b.Vertex(new V3(0, 0, 0.75), new V3(Math.Cos(am) * slant, Math.Sin(am) * slant, slant));
                b.Tri(q1, q2, tip);
            }
            Disc(b, n, -0.25, -1);
            return b.Build("cone:" + n, false);
        }

        /** Sphere of radius r split at the equator, its halves moved +-halfLength along Z (a capsule;
         *  a plain sphere when halfLength is 0).  CCW-outward winding about +Z. */
        private static MeshData Revolved(string key, double r, double halfLength)
        {
            var b = new MeshBuilder();
            // phi is the polar angle from +Z, so rows run from the north pole (phi 0) to the south
            // pole (phi pi).
            int n = RoundSegments, stacks = RoundRings;
            var rows = new List<int[]>();
            // Each row repeats the seam vertex as index n; at a pole all n + 1 vertices coincide.
            void Row(double phi, double zc)
            {
                var row = new int[n + 1];
                for (int j = 0; j <= n; ++j)
                {
                    double phit = 2 * Math.PI * j / n;
                    V3 u = new V3(Math.Sin(phi) * Math.Cos(phit), Math.Sin(phi) * Math.Sin(phit), Math.Cos(phi));
                    row[j] = b.Vertex(new V3(u.X * r, u.Y * r, u.Z * r + zc), u);
                }
                rows.Add(row);
            }
            // Upper hemisphere: rows 0 to stacks/2 (0 to 10 with 20 rings), shifted up by
            // halfLength.
            for (int i = 0; i <= stacks / 2; ++i) { Row(Math.PI * i / stacks, halfLength); }
            // For a capsule the equator row is emitted again at -halfLength, and the band between
            // the two copies forms the straight wall with horizontal normals; a sphere skips that
            // repeat. That gives 22 rows for a capsule and 21 for a sphere.
            for (int i = halfLength > 0 ? stacks / 2 : stacks / 2 + 1; i <= stacks; ++i) { Row(Math.PI * i / stacks, -halfLength); }
            for (int rowIndex = 0; rowIndex + 1 < rows.Count; ++rowIndex)
            {
                int[] p1 = rows[rowIndex], p2 = rows[rowIndex + 1];
                for (int j = 0; j < n; ++j)
                {
                    // In the last band p2 is the south pole row, where p2[j] and p2[j + 1]
                    // coincide, so this triangle would have no area and is skipped.
                    if (rowIndex != rows.Count - 2) { b.Tri(p1[j], p2[j], p2[j + 1]); }
                    // Likewise in the first band p1 is the north pole row, so this triangle is
                    // skipped there.
                    if (rowIndex != 0) { b.Tri(p1[j], p2[j + 1], p1[j + 1]); }
                }
            }
            return b.Build(key, false);
        }

        /** Per-face label poses (Right, Top, Front, Left, Bottom, Back), positions and rotations
         *  transformed by the shape's pre-transform like its parts. */
        public static List<double[]> LabelPoses(Shape s, AlignFaces faces)
        {
            // Each entry is x, y, z followed by XYZ Euler angles; only requested faces are added,
            // in the fixed order Right, Top, Front, Left, Bottom, Back.
            var poses = new List<double[]>();
            if (faces == AlignFaces.None) { return poses; }
            V3 lo = s.LabelMin, hi = s.LabelMax;
            double cx = 0.5 * (lo.X + hi.X), cz = 0.5 * (lo.Z + hi.Z);
            // half insets each label from the box's upper edge (from the front edge for Top and
            // Bottom); off sets it off the face.
            double half = 0.0204, off = LabelOffset;
            void Pose(AlignFaces f, V3 p, V3 axis, double angle)
            {
                if ((faces & f) == AlignFaces.None) { return; }
                // The label's own rotation; with a Pre, both its position and its rotation pass
                // through Pre, so labels follow an axis-bound shape.
                double[] m = Mat.FromQuat(Quat.AxisAngle(angle, axis));
                if (s.Pre != null)
                {
                    p = Mat.Point(s.Pre, p);
                    m = Mat.Mul(s.Pre, m);
                }
                V3 euler = Mat.EulerXYZ(m);
                poses.Add(new double[] { p.X, p.Y, p.Z, euler.X, euler.Y, euler.Z });
            }
            // E.g. Right sits LabelOffset beyond the +X face, centred in z, turned +90 degrees
            // about Y.
            Pose(AlignFaces.Right, new V3(hi.X + off, hi.Y - half, cz), V3.UnitY, Math.PI / 2);
            Pose(AlignFaces.Top, new V3(cx, hi.Y + off, hi.Z - half), V3.UnitX, -Math.PI / 2);
            Pose(AlignFaces.Front, new V3(cx, hi.Y - half, hi.Z + off), V3.UnitZ, 0);
            Pose(AlignFaces.Left, new V3(lo.X - off, hi.Y - half, cz), V3.UnitY, -Math.PI / 2);
            Pose(AlignFaces.Bottom, new V3(cx, lo.Y - off, hi.Z - half), V3.UnitX, +Math.PI / 2);
            Pose(AlignFaces.Back, new V3(cx, hi.Y - half, lo.Z - off), V3.UnitY, +Math.PI);
            return poses;
        }

        /** Grid lines in the plane of the two axes that carry more than one line, optionally over a
         *  filled face, oriented by the plane's normal. */
        private static Shape Grid(PlaneObject o, float spX, float spY, float spZ, float ofX, float ofY, float ofZ, Dictionary<string, MeshData> cache)
        {
            // A zero size yields a single line on that axis, which is how the flat axis is found.
            float sx = o.SizeX, sy = o.SizeY, sz = o.SizeZ;
            var lx = GridLines(sx, spX, ofX);
            var ly = GridLines(sy, spY, ofY);
            var lz = GridLines(sz, spZ, ofZ);
            int axisA, axisC;                                  //the two in-plane coordinates the lines run along
            List<float> la, lc;
            // E.g. SizeY 0 falls to the last branch: lines along X and Z, normal axis 3 - 0 - 2 =
            // 1 (Y).
            if (lx.Count == 1) { axisA = 1; la = ly; axisC = 2; lc = lz; }
            else if (lz.Count == 1) { axisA = 0; la = lx; axisC = 1; lc = ly; }
            else { axisA = 0; la = lx; axisC = 2; lc = lz; }
            int normalAxis = 3 - axisA - axisC;

            // Both the filled quad and the line meshes go into this one shape under the same Side.
            Shape s = new Shape { Side = o.ReverseNormals ? Side.Back : (o.TwoSided ? Side.Twosided : Side.Front) };
            V3 n = new V3(o.Normal.X, o.Normal.Y, o.Normal.Z);
            // Turns local +Y onto the given normal; a near-zero normal leaves Fixed unset.
            if (n.Length > 1e-9) { s.Fixed = Quat.FromTo(V3.UnitY, n); }

            // Meshes are built in absolute units, so all nine size, spacing and offset values
            // enter every grid key.
            string dims = F(sx) + "," + F(sy) + "," + F(sz) + "," + F(spX) + "," + F(spY) + "," + F(spZ) + "," + F(ofX) + "," + F(ofY) + "," + F(ofZ);
            float[] lineCol = Rgba(o.LineColor);
            MeshData gridGeo;

            // lift is the coordinate along the normal axis; it is part of the key, so raised and
            // flat line sets are cached separately.
            MeshData Lines(double lift)
            {
                string key = "gridl:" + dims + "," + F(lift);
                return Cached(cache, key, () =>
                {
                    var b = new MeshBuilder();
                    V3 Pt(double ua, double uc) { V3 p = new V3(); p[axisA] = ua; p[axisC] = uc; p[normalAxis] = lift; return p; }
                    // GridLines returns ascending positions, so the first and last entries are the
                    // extremes of each line.
                    foreach (float uv in la) { b.Line(Pt(uv, lc[0]), Pt(uv, lc[lc.Count - 1])); }   //lines along c at each a
                    foreach (float cv in lc) { b.Line(Pt(la[0], cv), Pt(la[la.Count - 1], cv)); }    //lines along a at each c
                    // Line meshes are the only ones in this file built with true as the second
                    // argument.
                    return b.Build(key, true);
                });
            }
            MeshData Filled()
            {
                string key = "grids:" + dims;
                return Cached(cache, key, () =>
                {
                    var b = new MeshBuilder();
                    V3 Pt(double ua, double uc) { V3 p = new V3(); p[axisA] = ua; p[axisC] = uc; p[normalAxis] = 0; return p; }
                    V3 normal = new V3(); normal[normalAxis] = 1;
                    // One quad spanning the outermost lines, its normal along the positive normal
                    // axis.
                    b.Face(normal, Pt(la[0], lc[0]), Pt(la[la.Count - 1], lc[0]), Pt(la[la.Count - 1], lc[lc.Count - 1]), Pt(la[0], lc[lc.Count - 1]));
                    return b.Build(key, false);                                                       //one quad
                });
            }
            if (o.Filled)
            {
                s.Parts.Add(new PartSpec { Geo = gridGeo = Filled() });
                // Raised 0.005 along the normal axis off the filled face.
                s.Parts.Add(new PartSpec { Geo = Lines(0.005), Color = lineCol });               //lines raised slightly off the filled face
            }
            else
            {
                s.Parts.Add(new PartSpec { Geo = gridGeo = Lines(0.0), Color = lineCol });
            }
            // Label bounds come from the filled quad, or from the flat line set when unfilled.
            s.LabelMin = gridGeo.Min;
            s.LabelMax = gridGeo.Max;
            return s;
        }

        /** Line positions across a size: a zero spacing means one cell, an out-of-range offset means
         *  none, and the offset line comes right after the first one. */
        private static List<float> GridLines(float size, float spacing, float offset)
        {
            // Zero or negative spacing becomes the size, giving the two lines min and min + size.
            if (spacing <= 0f) { spacing = size; }
            // An offset outside 0 to spacing is ignored.
            if (offset < 0f || offset > spacing) { offset = 0f; }
            float min = size * -0.5f;
            var lines = new List<float> { min };
            // Example: size 4, spacing 1.5, offset 0.5 gives -2, -1.5, 0, 1.5, 3; the loop stops
            // once the span passes 4. A size of 0 leaves only min.
            while (lines[lines.Count - 1] - min < size)
            {
                lines.Add(lines.Count == 1 && offset != 0f ? lines[0] + offset : lines[lines.Count - 1] + spacing);
            }
            // The last line in that example, 3, is clipped to 2.
            if (lines[lines.Count - 1] - min > size) { lines[lines.Count - 1] = min + size; }     //clip to the size
            return lines;
        }

        /** The polygon's outline extruded over its length about the geometry's axis: ear-clipped top
         *  and bottom caps and flat side walls.  Rings with fewer than three distinct points or no
         *  area give no shape. */
        private static Shape Polygon(PolygonObject o, Dictionary<string, MeshData> cache)
        {
            var pts = new List<V3>();
            for (int i = 0; i < o.VertexCount; ++i)
            {
                var v = o.GetVertex(i);
                // The vertex's Y becomes local x and its X local y, with z 0.
                V3 p = new V3(v.Y, v.X, 0);
                if (pts.Count == 0 || (p - pts[pts.Count - 1]).Length > 1e-9) { pts.Add(p); }   //skip repeated points
            }
            // A closing point equal to the first is dropped so the ring is not closed twice.
            if (pts.Count > 1 && (pts[0] - pts[pts.Count - 1]).Length <= 1e-9) { pts.RemoveAt(pts.Count - 1); }
            if (pts.Count < 3) { return null; }
            //winding decides which way is up; a zero-area ring would decide nothing
            double twice = 0;
            for (int i = 0; i < pts.Count; ++i)
            {
                V3 p = pts[i], q = pts[(i + 1) % pts.Count];
                twice += p.X * q.Y - q.X * p.Y;
            }
            if (Math.Abs(twice) < 1e-12) { return null; }
            // After this both EarClip and the side normals can assume counterclockwise order.
            if (twice < 0) { pts.Reverse(); }                  //normalised to CCW
            double half = 0.5 * o.Length;
            // The mesh is built at real size, so the key holds the half length and every
            // normalised point.
            var sb = new System.Text.StringBuilder("poly:").Append(F(half));
            foreach (V3 p in pts) { sb.Append(';').Append(F(p.X)).Append(',').Append(F(p.Y)); }
            string key = sb.ToString();
            Shape s = Axial(o.Axis);
            MeshData geo = Cached(cache, key, () =>
            {
                var b = new MeshBuilder();
                var tris = EarClip(pts);                       //triples of indices
                for (int t = 0; t < tris.Count; t += 3)
                {
                    V3 p1 = pts[tris[t]], p2 = pts[tris[t + 1]], p3 = pts[tris[t + 2]];
                    //top and bottom caps
                    b.Face(V3.UnitZ, new V3(p1.X, p1.Y, half), new V3(p2.X, p2.Y, half), new V3(p3.X, p3.Y, half), null);
                    b.Face(-V3.UnitZ, new V3(p1.X, p1.Y, -half), new V3(p3.X, p3.Y, -half), new V3(p2.X, p2.Y, -half), null);
                }
                for (int i = 0; i < pts.Count; ++i)
                {
                    V3 p = pts[i], q = pts[(i + 1) % pts.Count];
                    // (dy, -dx) points right of the edge, e.g. edge (0,0) to (1,0) gives (0,-1),
                    // outside for a counterclockwise ring.
                    V3 n = new V3(q.Y - p.Y, p.X - q.X, 0).Normalized();   //outward for a CCW ring
                    // One wall quad per edge, bottom p and q then top q and p.
                    b.Face(n, new V3(p.X, p.Y, -half), new V3(q.X, q.Y, -half), new V3(q.X, q.Y, half), new V3(p.X, p.Y, half));
                }
                return b.Build(key, false);
            });
            s.Parts.Add(new PartSpec { Geo = geo });
            s.LabelMin = geo.Min;
            s.LabelMax = geo.Max;
            return s;
        }

        /** Ear clip over a CCW ring: convex corners whose triangle holds no other remaining vertex,
         *  the last triangle (or a fan of the leftovers) kept. */
        private static List<int> EarClip(List<V3> pts)
        {
            //Cross(r, s, t) = (s - r) x (t - r)
            double Cross(V3 r, V3 s, V3 t) => (s.X - r.X) * (t.Y - r.Y) - (s.Y - r.Y) * (t.X - r.X);
            // Indices into pts; a successful clip of an n-point ring yields n - 2 triangles.
            var tris = new List<int>();                        //flat index triples
            var remain = new List<int>();
            for (int i = 0; i < pts.Count; ++i) { remain.Add(i); }
            while (remain.Count > 3)
            {
                bool found = false;
                for (int i = 0; i < remain.Count; ++i)
                {
                    // The corner and its two neighbours in the remaining ring, wrapping at both
                    // ends.
                    int i0 = remain[(i + remain.Count - 1) % remain.Count], i1 = remain[i], i2 = remain[(i + 1) % remain.Count];
                    V3 vi0 = pts[i0], vi1 = pts[i1], vi2 = pts[i2];
                    // Cross must be positive, a left turn, for a convex corner of a
                    // counterclockwise ring.
                    if (Cross(vi0, vi1, vi2) <= 1e-12) { continue; }     //concave or collinear corner: no ear
                    bool ear = true;
                    foreach (int j in remain)                  //every other remaining vertex
                    {
                        if (j == i0 || j == i1 || j == i2) { continue; }
                        V3 vj = pts[j];
                        //inside the triangle or on its boundary: not an ear
                        if (Cross(vi0, vi1, vj) >= 0 && Cross(vi1, vi2, vj) >= 0 && Cross(vi2, vi0, vj) >= 0) { ear = false; break; }
                    }
                    if (!ear) { continue; }
                    tris.Add(i0); tris.Add(i1); tris.Add(i2);
                    // Clips the ear's tip; the scan then restarts from the first remaining vertex.
                    remain.RemoveAt(i);
                    found = true;
                    break;
                }
                // If no ear was found in a full pass, clipping stops and the fan below covers what
                // is left.
                if (!found) { break; }                          //numerically degenerate leftovers: stop early
            }
            // Exactly three remaining points give one triangle; more give a fan from remain[0].
            for (int i = 1; i + 1 < remain.Count; ++i) { tris.Add(remain[0]); tris.Add(remain[i]); tris.Add(remain[i + 1]); }
            return tris;
        }

    }
}
