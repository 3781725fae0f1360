using System;
using System.Collections.Generic;

namespace Welvoro.Graphics.Web
{
	// The browser's 3D camera matrices. It receives the View and Projection
	// column-major matrices from the page, or none is built.
	internal sealed class ViewCamera
	{
		public readonly double[] View;
		public readonly double[] Proj;
		public readonly double[] ViewProj;
		public readonly double Width;
		public readonly double Height;
		public readonly bool Ortho;
		private readonly double[] inverse;

		public ViewCamera(double[] view, double[] proj, double width, double height, bool ortho)
		{
			View = view;
			Proj = proj;
			Width = width;
			Height = height;
			Ortho = ortho;
			// Projection times view, so ViewProj maps world to clip space and its inverse maps
			// screen coordinates back to world.
			ViewProj = Mat.Mul(proj, view);
			inverse = Mat.Invert(ViewProj);
		}

		public static ViewCamera FromMessage(Dictionary<string, object> m)
		{
			double[] v = JsonReader.Nums(m, "v");
			double[] p = JsonReader.Nums(m, "p");
			double w = JsonReader.Num(m, "w", 0), h = JsonReader.Num(m, "h", 0);
			// Negated comparisons also reject NaN sizes, and both matrices must have exactly 16
			// entries, or no camera is built.
			if (v == null || v.Length != 16 || p == null || p.Length != 16 || !(w > 0) || !(h > 0)) return null;
			return new ViewCamera(v, p, w, h, JsonReader.Bool(m, "o"));
		}

		/// <param name="x">CSS pixels, origin top-left.</param>
		/// <param name="y">CSS pixels, origin top-left.</param>
		/// <returns>World-space origin and direction.</returns>
		public bool Ray(double x, double y, out V3 origin, out V3 dir)
		{
			// NDC = 2x/width-1, 1-2y/height, NDCz in [-1, 1].
			double nx = 2.0 * x / Width - 1.0;
			// CSS y grows downward, so it is flipped: y=0 gives ny=1 and y=Height gives ny=-1.
			double ny = 1.0 - 2.0 * y / Height;
			// The ray runs from the NDC near plane (z=-1) to the far plane (z=1), and dir is left
			// unnormalized.
			origin = Mat.Project(inverse, new V3(nx, ny, -1));
			V3 far = Mat.Project(inverse, new V3(nx, ny, 1));
			dir = far - origin;
			return Finite(origin) && Finite(dir) && dir.Length > 0;
		}

		/// <summary>World point hit by that same ray on the infinite Y = 0 plane.</summary>
		public bool FloorPoint(double x, double y, out double fx, out double fz)
		{
			fx = fz = 0;
			V3 o, d;
			// A ray nearly parallel to the floor never meets it usefully, so it is rejected before
			// dividing by d.Y.
			if (!Ray(x, y, out o, out d) || Math.Abs(d.Y) < 1e-12) return false;
			double t = -o.Y / d.Y;
			// A negative t means the plane lies behind the ray origin, and the negated test also
			// rejects NaN.
			if (!(t >= 0) || double.IsInfinity(t)) return false;
			fx = o.X + d.X * t;
			fz = o.Z + d.Z * t;
			return !double.IsNaN(fx) && !double.IsNaN(fz);
		}

		/// <summary>
		/// Box/zoom direction: -1 no move, 0 zoom in, 1 zoom out. In perspective a
		/// screen-down drag zooms in, up zooms out; in orthographic down
		/// zooms out, up zooms in.
		/// </summary>
		public static int BoxMode(bool perspectiveView, int sy, int ey)
		{
			// A drag with no vertical movement is treated as no zoom, whatever the horizontal
			// extent.
			if (sy == ey) return -1;
			bool drawn = sy < ey;
			return perspectiveView ? (drawn ? 0 : 1) : (drawn ? 1 : 0);
		}

		private static bool Finite(V3 v)
		{
			return !double.IsNaN(v.X) && !double.IsNaN(v.Y) && !double.IsNaN(v.Z)
				&& !double.IsInfinity(v.X) && !double.IsInfinity(v.Y) && !double.IsInfinity(v.Z);
		}
	}
}
