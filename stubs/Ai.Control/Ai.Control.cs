// Stands for the outside Ai.Control library, which is not to be had: a tree whose nodes carry
// extra column values (sub items) drawn to the right of the node text, and the shared fonts of its
// tooltip renderer. Built on the Windows Forms tree; only the members the suite calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Ai.Control
{
    /// <summary>Event data of a node event.</summary>
    public class TreeNodeEventArgs : EventArgs
    {
        public TreeNodeEventArgs(TreeNode node, TreeViewAction action)
        {
            Node = node;
            Action = action;
        }
        public TreeNode Node { get; private set; }
        public TreeViewAction Action { get; private set; }
    }

    /// <summary>Event data of a mouse event on a node.</summary>
    public class TreeNodeMouseEventArgs : MouseEventArgs
    {
        public TreeNodeMouseEventArgs(TreeNode node, MouseEventArgs e)
            : base(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        {
            Node = node;
        }
        public TreeNode Node { get; private set; }
    }

    /// <summary>The child nodes of a node or of a tree.</summary>
    public class TreeNodeCollection : IList
    {
        private readonly System.Windows.Forms.TreeNodeCollection m_nodes;

        public TreeNodeCollection(System.Windows.Forms.TreeNodeCollection nodes)
        {
            m_nodes = nodes;
        }

        public TreeNode this[int index] => (TreeNode)m_nodes[index];
        object IList.this[int index] { get { return m_nodes[index]; } set { ((IList)m_nodes)[index] = value; } }
        public int Add(TreeNode node) => m_nodes.Add(node);
        int IList.Add(object value) => ((IList)m_nodes).Add(value);
        public void Clear() => m_nodes.Clear();
        public bool Contains(object value) => ((IList)m_nodes).Contains(value);
        public int IndexOf(object value) => ((IList)m_nodes).IndexOf(value);
        public void Insert(int index, object value) => ((IList)m_nodes).Insert(index, value);
        public void Remove(object value) => ((IList)m_nodes).Remove(value);
        public void RemoveAt(int index) => m_nodes.RemoveAt(index);
        public bool IsFixedSize => false;
        public bool IsReadOnly => false;
        public int Count => m_nodes.Count;
        public bool IsSynchronized => false;
        public object SyncRoot => this;
        public void CopyTo(Array array, int index) => ((ICollection)m_nodes).CopyTo(array, index);
        public IEnumerator GetEnumerator() => m_nodes.GetEnumerator();
    }

    /// <summary>A node of the multi-column tree; its sub items fill the columns after the text.</summary>
    public class TreeNode : System.Windows.Forms.TreeNode
    {
        private MultiColumnTree m_tree;
        private readonly List<TreeNodeSubItem> m_subItems = new List<TreeNodeSubItem>();

        public TreeNode() : base() { }

        public TreeNode(MultiColumnTree tree) : base()
        {
            m_tree = tree;
        }

        public TreeNode(string text) : base(text) { }

        public TreeNode(string text, TreeNodeCollection nodes) : base(text)
        {
            nodes?.Add(this);
        }

        public TreeNode(string text, Image img, Image expImg) : base(text)
        {
            Image = img;
            ExpandedImage = expImg;
        }

        public TreeNode(string text, Image img, Image expImg, TreeNodeCollection nodes) : this(text, img, expImg)
        {
            nodes?.Add(this);
        }

        /// <summary>The tree the node is shown in, else the tree it was made for.</summary>
        public MultiColumnTree MultiColumnTree => (TreeView as MultiColumnTree) ?? m_tree;

        public Image Image { get; set; }
        public Image ExpandedImage { get; set; }

        /// <summary>Text colour of the node.</summary>
        public Color Color
        {
            get { return ForeColor; }
            set { ForeColor = value; }
        }

        public string ToolTip
        {
            get { return ToolTipText; }
            set { ToolTipText = value; }
        }

        public IList<TreeNodeSubItem> SubItems => m_subItems;

        protected int getNodeCount(bool includeSubTrees) => base.GetNodeCount(includeSubTrees);
        protected void expand() => base.Expand();
        protected void collapse() => base.Collapse();
        protected void collapse(bool ignoreChildren) => base.Collapse(ignoreChildren);

        /// <summary>A value of a node in one of the tree's further columns.</summary>
        public class TreeNodeSubItem
        {
            private TreeNode m_node;

            public TreeNodeSubItem() { }

            public TreeNodeSubItem(TreeNode owner)
            {
                m_node = owner;
                owner?.m_subItems.Add(this);
            }

            public TreeNode TreeNode => m_node;
            public MultiColumnTree MultiColumnTree => m_node?.MultiColumnTree;
            public Color BackColor { get; set; } = Color.Empty;
            public Color Color { get; set; } = Color.Empty;
            public Font Font { get; set; }
            public string Name { get; set; }
            /// <summary>Draws a numeric value (0..1) as a bar behind its text.</summary>
            public bool PrintValueOnBar { get; set; }
            public object Tag { get; set; }
            public object Value { get; set; }
        }
    }

    /// <summary>
    /// Tree with node columns: each node's sub items are drawn in columns of ColumnWidth pixels
    /// after the widest node text.
    /// </summary>
    public class MultiColumnTree : TreeView
    {
        public delegate void AfterCheckEventHandler(object sender, TreeNodeEventArgs e);
        public delegate void AfterCollapseEventHandler(object sender, TreeNodeEventArgs e);
        public delegate void AfterExpandEventHandler(object sender, TreeNodeEventArgs e);
        public delegate void AfterSelectEventHandler(object sender, TreeNodeEventArgs e);
        public delegate void BeforeExpandEventHandler(object sender, TreeNodeEventArgs e);
        public delegate void NodeMouseDownEventHandler(object sender, TreeNodeMouseEventArgs e);
        public delegate void NodeMouseUpEventHandler(object sender, TreeNodeMouseEventArgs e);
        public delegate void NodeMouseHoverEventHandler(object sender, TreeNodeEventArgs e);
        public delegate void NodeMouseLeaveEventHandler(object sender, TreeNodeEventArgs e);
        public delegate void SelectedNodeChangedEventHandler(object sender, EventArgs e);

        public new event AfterCheckEventHandler AfterCheck;
        public new event AfterCollapseEventHandler AfterCollapse;
        public new event AfterExpandEventHandler AfterExpand;
        public new event AfterSelectEventHandler AfterSelect;
        public new event BeforeExpandEventHandler BeforeExpand;
        public event NodeMouseDownEventHandler NodeMouseDown;
        public event NodeMouseUpEventHandler NodeMouseUp;
        public new event NodeMouseHoverEventHandler NodeMouseHover;
        public event NodeMouseLeaveEventHandler NodeMouseLeave;
        public event SelectedNodeChangedEventHandler SelectedNodeChanged;

        private TreeNode m_hovered;

        public MultiColumnTree()
        {
            DrawMode = TreeViewDrawMode.OwnerDrawText;
            ShowNodeToolTips = true;
            HideSelection = false;
        }

        public int ColumnWidth { get; set; } = 100;
        public bool ShowColumnOptions { get; set; }
        public bool ShowImages { get; set; } = true;
        public bool AllowMultiline { get; set; }

        public new TreeNode SelectedNode
        {
            get { return base.SelectedNode as TreeNode; }
            set { base.SelectedNode = value; }
        }

        private static TreeNodeEventArgs args(TreeViewEventArgs e) => new TreeNodeEventArgs(e.Node as TreeNode, e.Action);

        protected override void OnAfterCheck(TreeViewEventArgs e)
        {
            base.OnAfterCheck(e);
            AfterCheck?.Invoke(e.Node, args(e));
        }

        protected override void OnAfterCollapse(TreeViewEventArgs e)
        {
            base.OnAfterCollapse(e);
            AfterCollapse?.Invoke(e.Node, args(e));
        }

        protected override void OnAfterExpand(TreeViewEventArgs e)
        {
            base.OnAfterExpand(e);
            AfterExpand?.Invoke(e.Node, args(e));
        }

        protected override void OnBeforeExpand(TreeViewCancelEventArgs e)
        {
            base.OnBeforeExpand(e);
            BeforeExpand?.Invoke(e.Node, new TreeNodeEventArgs(e.Node as TreeNode, e.Action));
        }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            base.OnAfterSelect(e);
            AfterSelect?.Invoke(e.Node, args(e));
            SelectedNodeChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            TreeNode node = GetNodeAt(e.Location) as TreeNode;
            if (node != null)
                NodeMouseDown?.Invoke(node, new TreeNodeMouseEventArgs(node, e));
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            TreeNode node = GetNodeAt(e.Location) as TreeNode;
            if (node != null)
                NodeMouseUp?.Invoke(node, new TreeNodeMouseEventArgs(node, e));
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            TreeNode node = GetNodeAt(e.Location) as TreeNode;
            if (node == m_hovered)
                return;
            if (m_hovered != null)
                NodeMouseLeave?.Invoke(m_hovered, new TreeNodeEventArgs(m_hovered, TreeViewAction.Unknown));
            m_hovered = node;
            if (node != null)
                NodeMouseHover?.Invoke(node, new TreeNodeEventArgs(node, TreeViewAction.Unknown));
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (m_hovered != null)
                NodeMouseLeave?.Invoke(m_hovered, new TreeNodeEventArgs(m_hovered, TreeViewAction.Unknown));
            m_hovered = null;
        }

        /// <summary>Draws the node text, then its sub items in the columns that follow.</summary>
        protected override void OnDrawNode(DrawTreeNodeEventArgs e)
        {
            e.DrawDefault = true;
            base.OnDrawNode(e);
            TreeNode node = e.Node as TreeNode;
            if (node == null || node.SubItems.Count == 0 || e.Bounds.IsEmpty)
                return;
            e.DrawDefault = false;
            Font font = node.NodeFont ?? Font;
            bool selected = (e.State & TreeNodeStates.Selected) != 0;
            Color fore = selected ? SystemColors.HighlightText : (node.ForeColor.IsEmpty ? ForeColor : node.ForeColor);
            if (selected)
                e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds);
            TextRenderer.DrawText(e.Graphics, node.Text, font, e.Bounds, fore, TextFormatFlags.VerticalCenter | TextFormatFlags.NoPrefix);
            int x = Math.Max(e.Bounds.Right + 8, ClientSize.Width - ColumnWidth * node.SubItems.Count);
            foreach (TreeNode.TreeNodeSubItem item in node.SubItems)
            {
                Rectangle cell = new Rectangle(x, e.Bounds.Top, ColumnWidth, e.Bounds.Height);
                if (!item.BackColor.IsEmpty)
                    using (Brush b = new SolidBrush(item.BackColor))
                        e.Graphics.FillRectangle(b, cell);
                if (item.PrintValueOnBar && item.Value is IConvertible)
                {
                    double fraction = Math.Max(0.0, Math.Min(1.0, Convert.ToDouble(item.Value)));
                    e.Graphics.FillRectangle(SystemBrushes.ControlDark, new Rectangle(cell.X, cell.Y + 2, (int)(cell.Width * fraction), cell.Height - 4));
                }
                TextRenderer.DrawText(e.Graphics, Convert.ToString(item.Value), item.Font ?? font, cell,
                    item.Color.IsEmpty ? fore : item.Color, TextFormatFlags.VerticalCenter | TextFormatFlags.NoPrefix | TextFormatFlags.EndEllipsis);
                x += ColumnWidth;
            }
        }
    }
}

namespace Ai.Renderer
{
    /// <summary>The fonts the library's tooltips draw their title and text with.</summary>
    public static class ToolTip
    {
        public static Font TitleFont { get; set; } = SystemFonts.DefaultFont;
        public static Font TextFont { get; set; } = SystemFonts.DefaultFont;
    }
}
