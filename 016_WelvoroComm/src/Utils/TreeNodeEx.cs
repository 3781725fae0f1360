using System.Collections.Generic;
using System.Drawing;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// A drawable tree that lays out nodes left to right with children stacked below each other,
    /// then draws links and nodes at each stored center.
    /// </summary>
    internal class TreeNodeEx<T> where T : IDrawable
    {
        // The object that is stored in this node.
        public T Data;

        // The object's children.
        public List<TreeNodeEx<T>> Children = new List<TreeNodeEx<T>>();

        // The spacing between siblings and between the tree
        // and the node's children.
        private const float Hoffset = 5;
        private const float Voffset = 10;

        // The location where the node's children
        // connect to their parent.
        private PointF Center;

        // Drawing style.
        public Pen MyPen = Pens.Black;
        public Font MyFont;
        public Brush FontBrush = Brushes.Black;
        public Brush BgBrush = Brushes.White;

        // Constructors.
        public TreeNodeEx(T new_data) : this(new_data, new Font("Times New Roman", 12)) 
        {
            Data = new_data;
        }
        public TreeNodeEx(T new_data, Font fg_font)
        {
            Data = new_data;
            MyFont = fg_font;
        }

        // Add a child to this node's subtree.
        public void AddChild(TreeNodeEx<T> child)
        {
            Children.Add(child);
        }

        // Arrange the subtree.
        public void Arrange(Graphics gr, ref float xmin, ref float ymin)
        {
            // Start with this node's dimensions and ofefset for the children.
            SizeF node_size = Data.GetSize(gr, MyFont);
            float child_ymin = ymin;
            float subtree_right = xmin + node_size.Width;
            float child_xmin = xmin + node_size.Width + Hoffset;

            // Arrange the children.
            foreach (TreeNodeEx<T> child in Children)
            {
                float child_xmax = child_xmin;
                child.Arrange(gr, ref child_xmax, ref child_ymin);
                if (subtree_right < child_xmax)
                    subtree_right = child_xmax;

                child_ymin += Voffset;
            }
            // Removes the spacing added after the last child.
            if (Children.Count > 0)
                child_ymin -= Voffset;

            // See how high the children were.
            float child_height = child_ymin - ymin;

            // Center the children on the node if the node is taller
            // than the children.
            if (node_size.Height > child_height)
            {
                child_ymin = ymin + (node_size.Height - child_height) / 2;
                foreach (TreeNodeEx<T> child in Children)
                {
                    // Lays the children out again at the centered height; their earlier layout is
                    // overwritten.
                    float child_xmax = child_xmin;
                    child.Arrange(gr, ref child_xmax, ref child_ymin);
                    child_ymin += Voffset;
                }

                child_height = node_size.Height;
            }

            // Record center points.
            Center = new PointF(xmin + node_size.Width / 2,
                ymin + node_size.Height / 2);

            // Increase ymin and xmax to inlude this subtree.
            ymin = ymin + child_height;
            xmin = subtree_right;
        }

        /// <summary>
        /// Top-down variant: children sit side by side below the node, but each child is laid out
        /// with Arrange, not Arrange2.
        /// </summary>
        public void Arrange2(Graphics gr, ref float xmin, ref float ymin)
        {
            // Start with this node's dimensions and ofefset for the children.
            SizeF node_size = Data.GetSize(gr, MyFont); 
            float child_xmin = xmin;
            float subtree_bottom = ymin + node_size.Height;
            float child_ymin = ymin + node_size.Height + Voffset;

            // Arrange the children.
            foreach (TreeNodeEx<T> child in Children)
            {
                float child_ymax = child_ymin;
                child.Arrange(gr, ref child_xmin, ref child_ymax);
                if (subtree_bottom < child_ymax)
                    subtree_bottom = child_ymax;

                child_xmin += Hoffset;
            }
            if (Children.Count > 0)
                child_xmin -= Hoffset;

            // See how wide the children were.
            float child_width = child_xmin - xmin;

            // Center the children on the node if the node is wider
            // than the children.
            if (node_size.Width > child_width)
            {
                child_xmin = xmin + (node_size.Width - child_width) / 2;
                foreach (TreeNodeEx<T> child in Children)
                {
                    float child_ymax = child_ymin;
                    child.Arrange(gr, ref child_xmin, ref child_ymax);
                    child_xmin += Hoffset;
                }

                child_width = node_size.Width;
            }

            // Record center points.
            Center = new PointF(xmin + child_width / 2,
                ymin + node_size.Height / 2);

            // Increase xmin and ymax to inlude this subtree.
            xmin = xmin + child_width;
            ymin = subtree_bottom;
        }

        /// <summary>
        /// x is passed by reference and is left at the tree's right edge.
        /// </summary>
        public void DrawTree(Graphics gr, ref float x, float y)
        {
            // Arrange the subtree.
            Arrange(gr, ref x, ref y);

            // Draw the subtree.
            DrawTree(gr);
        }

        // Recursively draw the subtree.
        public void DrawTree(Graphics gr)
        {
            // Draw links.
            DrawSubtreeLinks(gr);

            // Draw nodes.
            DrawSubtreeNodes(gr);
        }
        private void DrawSubtreeLinks(Graphics gr)
        {
            // Draw links to children.
            foreach (TreeNodeEx<T> child in Children)
            {
                gr.DrawLine(MyPen, Center, child.Center);
                child.DrawSubtreeLinks(gr);
            }
        }
        private void DrawSubtreeNodes(Graphics gr)
        {
            Data.Draw(Center.X, Center.Y, gr, MyPen, BgBrush, FontBrush, MyFont);

            // Draw sutbrees rooted at children.
            foreach (TreeNodeEx<T> child in Children)
                child.DrawSubtreeNodes(gr);
        }

        /// <summary>
        /// Checks this node first, then children depth-first; the first match wins and null means
        /// no hit.
        /// </summary>
        public TreeNodeEx<T> NodeAtPoint(Graphics gr, PointF target_pt)
        {
            // See if we are here.
            if (Data.IsAtPoint(gr, MyFont, Center, target_pt))
                return this;

            // See if we are in a child drawing area.
            foreach (TreeNodeEx<T> child in Children)
            {
                TreeNodeEx<T> kid = child.NodeAtPoint(gr, target_pt);
                if (kid != null)
                    return kid;
            }

            // We are not here.
            return null;
        }

        /// <summary>
        /// Removes the first match found depth-first and returns at once, so the list is never
        /// enumerated after it changes.
        /// </summary>
        public bool DeleteNode(TreeNodeEx<T> target)
        {
            foreach (TreeNodeEx<T> child in Children)
            {
                if (child == target)
                {
                    Children.Remove(child);
                    return true;
                }
                else
                {
                    if (child.DeleteNode(target))
                    {
                        return true;
                    }
                }
            }
            return false;
        }
    }
}
