/*
 * Adapts a node of the Ai.Control multi-column tree to the program's IMultiColumnTreeNode
 * interface, so code written against the ITreeNode abstraction can drive it. Most members forward
 * straight to the base TreeNode: NodeCollection exposes base.Nodes, ForeColor maps to base.Color,
 * ToolTipText maps to ToolTip, and the explicit ITreeNode members route to the base's same-named
 * properties. Expand, Collapse and GetNodeCount call the base's lower-case routines. ImageKey is
 * stored only in this class and is not handed to the base node.
 */
namespace Welvoro.Comm.Gui.UtilityControls {
  using Ai.Control;
  using System.Collections;
  using System.Collections.Generic;
  using System.Drawing;
  using System.Drawing.Drawing2D;

  public class ExtendedMultiColumnTreeNode : TreeNode, Interfaces.IMultiColumnTreeNode {

    #region Private data members
    /// <summary>
    /// Held only here; the base node is never told about this key.
    /// </summary>
    private string m_imageKey;
    #endregion

    #region Public Properties

    /// <summary>
    /// Direct cast, so it throws InvalidCastException if the owning tree does not implement
    /// ITreeViewControl, as ExtendedMultiColumnTreeView does.
    /// </summary>
    public Welvoro.Comm.Gui.Interfaces.ITreeViewControl TreeViewControl => ((Welvoro.Comm.Gui.Interfaces.ITreeViewControl)this.MultiColumnTree);

    public IList NodeCollection {
      get {
        return base.Nodes;
      }
    }

    public System.Drawing.Color ForeColor {
      get {
        return base.Color;
      }
      set {
        base.Color = value;
      }
    }


    /// <summary>
    /// Direct cast, so a parent that is a plain TreeNode without ITreeNode makes this throw.
    /// </summary>
    public Interfaces.ITreeNode Parent => ((Interfaces.ITreeNode)base.Parent);

    /// <summary>
    /// Reports true whatever the expanded state of the node's ancestors.
    /// </summary>
    public bool IsVisible => true;
    /// <summary>
    /// Compares references: true only when this exact node object is the tree's current selection.
    /// </summary>
    public bool IsSelected => (this.MultiColumnTree.SelectedNode == this);

    public string ImageKey {
      get {
        return m_imageKey;
      }
      set {
        m_imageKey = value;
      }
    }

    public string ToolTipText {
      get {
        return this.ToolTip;
      }
      set {
        this.ToolTip = value;
      }
    }
    #endregion

    #region constructor
    public ExtendedMultiColumnTreeNode(ExtendedMultiColumnTreeView parent) : base(parent) { }

    public ExtendedMultiColumnTreeNode() : base() { }

    public ExtendedMultiColumnTreeNode(string text) : base(text) { }

    public ExtendedMultiColumnTreeNode(string text, TreeNodeCollection nodes) : base(text, nodes) { }

    public ExtendedMultiColumnTreeNode(string text, Image img, Image expImg) : base(text, img, expImg) { }

    public ExtendedMultiColumnTreeNode(string text, Image img, Image expImg, TreeNodeCollection nodes)
      : base(text, img, expImg, nodes) { }

    #endregion

    #region Public Methods
    public void EnsureVisible() {
    }

    public int GetNodeCount(bool includeSubTrees) {
      return this.getNodeCount(includeSubTrees);
    }

    /// <summary>
    /// Declared new to hide the base Expand, so calls through this type reach the base's expand
    /// routine.
    /// </summary>
    public new void Expand() {
      this.expand();
    }

    public new void Collapse() {
      this.collapse();
    }

    /// <summary>
    /// Passes ignoreChildren straight to the base's collapse routine.
    /// </summary>
    public void Collapse(bool ignoreChildren) {
      this.collapse(ignoreChildren);
    }
    #endregion

    #region Explicit ITreeNode interface implementation
    Color Interfaces.ITreeNode.BackColor {
      get {
        return base.BackColor;
      }
      set {
        base.BackColor = value;
      }
    }

    string Interfaces.ITreeNode.Text {
      get {
        return this.Text;
      }
      set {
        this.Text = value;
      }
    }

    string Interfaces.ITreeNode.Name {
      get {
        return base.Name;
      }
      set {
        base.Name = value;
      }
    }

    Font Interfaces.ITreeNode.NodeFont {
      get {
        return base.NodeFont;
      }
      set {
        base.NodeFont = value;
      }
    }

    bool Interfaces.ITreeNode.Checked {
      get {
        return base.Checked;
      }
      set {
        base.Checked = value;
      }
    }

    string Interfaces.ITreeNode.FullPath {
      get {
        return base.FullPath;
      }
    }

    bool Interfaces.ITreeNode.IsExpanded {
      get {
        return base.IsExpanded;
      }
    }

    object Interfaces.ITreeNode.Tag {
      get {
        return base.Tag;
      }
      set {
        base.Tag = value;
      }
    }

    #endregion

  }
}
