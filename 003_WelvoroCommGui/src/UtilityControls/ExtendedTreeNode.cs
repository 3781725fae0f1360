/*
 * Wraps a WinForms tree node so the rest of the GUI can work with it through the ITreeNode
 * interface. Almost every interface member is implemented explicitly and forwards to the TreeNode
 * member of the same name. Parent and TreeViewControl instead cast the base values to interface
 * types, so they expect every parent node to implement ITreeNode and the owning tree view to
 * implement ITreeViewControl.
 */
using System.Collections;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.UtilityControls
{
    #region ExtendedTreeNode Class
    public class ExtendedTreeNode : TreeNode, ITreeNode
    {
        /// <summary>
        /// Casts the inherited TreeView. This is null while the node is outside a tree, and it
        /// throws InvalidCastException when the owning view does not implement ITreeViewControl.
        /// </summary>
        public ITreeViewControl TreeViewControl
        {
            get { return (ITreeViewControl)TreeView; }
        }

        #region ITreeNode Members

        /// <summary>
        /// Hides TreeNode.Parent only for callers holding an ExtendedTreeNode or ITreeNode
        /// reference; a plain TreeNode reference still gets the base property. A null parent casts
        /// to null, but a parent that is a plain TreeNode makes the cast throw.
        /// </summary>
        public new ITreeNode Parent
        {
            get { return (ITreeNode)base.Parent; }
        }
        /// <summary>
        /// Returns the node's live Nodes collection typed as IList, so adding or removing through
        /// it changes this node's real children.
        /// </summary>
        public IList NodeCollection
        {
            get { return this.Nodes; }
        }
        /// <summary>
        /// Inside these explicit implementations, this.BackColor and similar names resolve to the
        /// inherited TreeNode members, not back to the interface member, so the forwarding does not
        /// recurse.
        /// </summary>
        Color ITreeNode.BackColor
        {
            get { return this.BackColor; }
            set { this.BackColor = value; }
        }
        Color ITreeNode.ForeColor
        {
            get { return this.ForeColor; }
            set { this.ForeColor = value; }
        }
        string ITreeNode.Text
        {
            get { return this.Text; }
            set { this.Text = value; }
        }
        string ITreeNode.Name
        {
            get { return this.Name; }
            set { this.Name = value; }
        }
        string ITreeNode.ImageKey
        {
            get { return this.ImageKey; }
            set { this.ImageKey = value; }
        }
        string ITreeNode.ToolTipText
        {
            get { return this.ToolTipText; }
            set { this.ToolTipText = value; }
        }
        Font ITreeNode.NodeFont
        {
            get { return this.NodeFont; }
            set { this.NodeFont = value; }
        }
        bool ITreeNode.Checked
        {
            get { return this.Checked; }
            set { this.Checked = value; }
        }
        bool ITreeNode.IsSelected
        {
            get { return this.IsSelected; }
        }
        string ITreeNode.FullPath
        {
            get { return this.FullPath; }
        }
        bool ITreeNode.IsExpanded
        {
            get { return this.IsExpanded; }
        }
        void ITreeNode.EnsureVisible()
        {
            this.EnsureVisible();
        }
        object ITreeNode.Tag
        {
            get { return this.Tag; }
            set { this.Tag = value; }
        }
        bool ITreeNode.IsVisible
        {
            get { return this.IsVisible; }
        }
        void ITreeNode.Expand()
        {
            this.Expand();
        }
        void ITreeNode.Collapse()
        {
            this.Collapse();
        }
        void ITreeNode.Collapse(bool ignoreChildren)
        {
            this.Collapse(ignoreChildren);
        }
        int ITreeNode.GetNodeCount(bool includeSubTrees)
        {
            return this.GetNodeCount(includeSubTrees);
        }
        #endregion

        #region ExtendedTreeNode Constructor Overrides
        /// <summary>
        /// Default Constructor
        /// </summary>
        public ExtendedTreeNode() { }
        /// <summary>
        /// Each constructor passes its arguments straight to the matching TreeNode constructor, so
        /// text, image indices and initial children behave as on a plain node.
        /// </summary>
        public ExtendedTreeNode(string text) : base(text) { }
        public ExtendedTreeNode(string text, TreeNode[] children) : base(text, children) { }
        public ExtendedTreeNode(string text, int imageIndex, int selectedImageIndex) : base(text, imageIndex, selectedImageIndex) { }
        public ExtendedTreeNode(string text, int imageIndex, int selectedImageIndex, TreeNode[] children) : base(text, imageIndex, selectedImageIndex, children) { }
        /// <summary>
        /// Deserialization constructor, handed to the base so a serialized node can be rebuilt as
        /// this type.
        /// </summary>
        protected ExtendedTreeNode(SerializationInfo serializationInfo, StreamingContext context) : base(serializationInfo, context) { }
        #endregion
    }
    #endregion
}
