using System;
using System.Collections.Generic;
using Welvoro.Graphics.Base;

namespace Welvoro.Graphics.Web
{
    /// <summary>Which faces of a mesh the page draws; the numbers go to the page as they are.</summary>
    internal enum Side
    {
        Front = 0,
        Back = 1,
        Twosided = 2
    }

    /// <summary>
    /// One object of the engine's scene graph: its shape, its transform relative to its parent,
    /// and the world matrix derived from both.
    /// </summary>
    internal sealed class Node
    {
        public string Id;
        public int Handle;
        public Node Parent;
        public readonly List<Node> Children = new List<Node>();
        public Shape Shape;
        public string Name;
        public AlignFaces TextFaces;
        public bool Selectable;
        public V3 Pos;
        public V3 Scl = V3.One;
        public Quat Att = Quat.Identity;
        public float[] Color;
        public float[] Scribe;
        /// <summary>Each part's matrix inside the node, or null for none.</summary>
        public double[][] PartM;
        public double[] World = Mat.Identity();
        /// <summary>Group number shared by grouped root nodes; 0 is ungrouped.</summary>
        public int Group;
        public bool Visible = true;
        public bool Alive = true;

        /// <summary>The root ancestor (the node itself at the root).</summary>
        public Node Top
        {
            get
            {
                Node n = this;
                while (n.Parent != null)
                    n = n.Parent;
                return n;
            }
        }

        /// <summary>Visible itself and through every ancestor.</summary>
        public bool Shown => Visible && (Parent == null || Parent.Shown);

        /// <summary>The selection unit the page highlights together: the root's group, 0 when ungrouped.</summary>
        public int Unit => Top.Group;

        /// <summary>Name label poses, one for each text face.</summary>
        public List<double[]> Labels => Geometry.LabelPoses(Shape, TextFaces);

        /// <summary>World = parent's world * translation * rotation * scale.</summary>
        public void UpdateWorld()
        {
            double[] local = Mat.Compose(Pos, Att, Scl);
            World = Parent == null ? local : Mat.Mul(Parent.World, local);
        }

        public double[] PartWorld(int i)
        {
            return PartM[i] == null ? World : Mat.Mul(World, PartM[i]);
        }

        /// <summary>World-space box around this node's own parts; false when it has no geometry.</summary>
        public bool OwnBox(out V3 lo, out V3 hi)
        {
            lo = new V3(double.MaxValue, double.MaxValue, double.MaxValue);
            hi = new V3(double.MinValue, double.MinValue, double.MinValue);
            bool any = false;
            for (int p = 0; p < Shape.Parts.Count; p++)
            {
                MeshData g = Shape.Parts[p].Geo;
                if (g.P == null || g.P.Length < 3)
                    continue;
                double[] m = PartWorld(p);
                for (int i = 0; i < 8; i++)
                {
                    var c = new V3((i & 1) == 0 ? g.Min.X : g.Max.X, (i & 2) == 0 ? g.Min.Y : g.Max.Y, (i & 4) == 0 ? g.Min.Z : g.Max.Z);
                    V3 w = Mat.Point(m, c);
                    lo = V3.Min(lo, w);
                    hi = V3.Max(hi, w);
                }
                any = true;
            }
            return any;
        }

        /// <summary>World-space box around this node and all its descendants.</summary>
        public bool TreeBox(out V3 lo, out V3 hi)
        {
            bool any = OwnBox(out lo, out hi);
            foreach (Node c in Children)
            {
                if (!c.TreeBox(out V3 clo, out V3 chi))
                    continue;
                lo = any ? V3.Min(lo, clo) : clo;
                hi = any ? V3.Max(hi, chi) : chi;
                any = true;
            }
            return any;
        }
    }

    /// <summary>
    /// What one viewport has not been sent yet. The engine fills it under its scene lock and
    /// <see cref="WebGraphicsEngine.Drain"/> empties it.
    /// </summary>
    internal sealed class ViewSync
    {
        /// <summary>Called when something is pending, to have the viewport drain.</summary>
        public Action Notify;
        public bool Clear;
        public bool Sel;
        public bool Names;
        public readonly HashSet<Node> Add = new HashSet<Node>();
        public readonly HashSet<Node> Mat = new HashSet<Node>();
        public readonly HashSet<Node> Col = new HashSet<Node>();
        public readonly HashSet<Node> Vis = new HashSet<Node>();
        public readonly HashSet<Node> Sc = new HashSet<Node>();
        public readonly List<int> Del = new List<int>();
        /// <summary>Geometry keys this viewport already holds.</summary>
        public readonly HashSet<string> SentGeos = new HashSet<string>(StringComparer.Ordinal);

        public bool Pending => Clear || Sel || Names || Add.Count > 0 || Mat.Count > 0 || Col.Count > 0
            || Vis.Count > 0 || Sc.Count > 0 || Del.Count > 0;
    }
}
