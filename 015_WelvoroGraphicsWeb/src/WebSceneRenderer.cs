/*
 * Collects mesh data into flat arrays for scene parts. MeshBuilder.Vertex appends positions and
 * normals and widens the bounding box, Face adds triangles wound to agree with a given normal,
 * Line adds endpoint pairs, and Build copies everything into a MeshData. Line meshes keep
 * positions only.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Linq;
using System.Windows.Forms;

using Welvoro.Graphics.Interfaces;

using Microsoft.Web.WebView2.Core;

namespace Welvoro.Graphics.Web {
	sealed class MeshData {
		public string Key;
		public float[] P;
		public float[] N;
		public int[] I;
		public bool Lines;
		public V3 Min;
		public V3 Max;
	}

	sealed class PartSpec {
		public MeshData Geo;
		public double[] M;
		public float[] Color;
	}

	sealed class Shape {
		public readonly List<PartSpec> Parts = new List<PartSpec>();
		public Quat Fixed = Quat.Identity;
		public V3 LabelMin;
		public V3 LabelMax;
		public double[] Pre;
		public Side Side;
		public bool Forward;
	}

	sealed class MeshBuilder {
		readonly List<float> p = new List<float>();
		readonly List<float> n = new List<float>();
		readonly List<int> idx = new List<int>();
		V3 min, max;
		bool any;
		public int Vertex(V3 v, V3 normal) {
			p.Add((float)v.X); p.Add((float)v.Y); p.Add((float)v.Z);
			n.Add((float)normal.X); n.Add((float)normal.Y); n.Add((float)normal.Z);
			// The first vertex seeds both bounds, so the origin is not wrongly included.
			if (!any) { min = max = v; any = true; } else { min = V3.Min(min, v); max = V3.Max(max, v); }
			// Three floats per vertex: after two vertices p.Count is 6, giving index 1.
			return p.Count / 3 - 1;
		}
		public void Tri(int a, int b, int c) { idx.Add(a); idx.Add(b); idx.Add(c); }
		public void Face(V3 normal, V3 a, V3 b, V3 c, V3? d = null) {
			// A negative dot means winding opposes the normal. For quads, swapping b and d keeps
			// both fan triangles consistent.
			if (V3.Dot(V3.Cross(b - a, c - a), normal) < 0) {
				if (d.HasValue) { V3 t = b; b = d.Value; d = t; }
				else { V3 t = b; b = c; c = t; }
			}
			int ia = Vertex(a, normal), ib = Vertex(b, normal), ic = Vertex(c, normal);
			Tri(ia, ib, ic);
			// The quad fans from a: (a,b,c) then (a,c,d), reusing a and c.
			if (d.HasValue) Tri(ia, ic, Vertex(d.Value, normal));
		}
		public void Line(V3 a, V3 b) { Vertex(a, V3.Zero); Vertex(b, V3.Zero); }
		public MeshData Build(string key, bool lines = false) {
			return new MeshData {
				Key = key, P = p.ToArray(),
				N = lines ? null : n.ToArray(), I = lines ? null : idx.ToArray(),
				Lines = lines, Min = min, Max = max
			};
		}
	}
}
