using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.UtilityControls
{
  using System.Drawing;

  /// <summary>
  /// Derived from the multi-column tree's sub item, this exposes its visible
  /// properties and its parent branch through the tree interfaces.
  /// </summary>
  public class ExtendedMultiColumnSubTreeNode : Ai.Control.TreeNode.TreeNodeSubItem, IMultiColumnSubTreeNode
  {
    /// <summary>
    /// Properly retrieves the underlying tree control for this control.
    /// </summary>
    public ITreeViewControl TreeViewControl
    {
      // These casts throw if the tree or the owning node does not implement the interface.
      get { return (ITreeViewControl)MultiColumnTree; }
    }

    /// <summary>
    /// The tree node that owns this sub item.
    /// </summary>
    public ITreeNode TreeNodeParent
    {
      get { return (ITreeNode)TreeNode; }
    }

    /// <summary>
    /// Standard construct.
    /// </summary>
    /// <param name="parent"></param>
    public ExtendedMultiColumnSubTreeNode(ITreeNode parent) 
      : base((Ai.Control.TreeNode)parent)
    {
    }

    /// <summary>
    /// Creates a sub item without a parent node.
    /// </summary>
    public ExtendedMultiColumnSubTreeNode() 
      : base()
    {
    }

    #region IMultiColumnSubTreeNode Members

    /// <summary>
    /// Each explicit interface member below forwards straight to the base sub item, with no extra
    /// logic.
    /// </summary>
    System.Drawing.Color IMultiColumnSubTreeNode.BackColor
    {
      get
      {
        return base.BackColor;
      }
      set
      {
        base.BackColor = value;
      }
    }

    System.Drawing.Color IMultiColumnSubTreeNode.Color
    {
      get
      {
        return base.Color;
      }
      set
      {
        base.Color = value;
      }
    }

    System.Drawing.Font IMultiColumnSubTreeNode.Font
    {
      get
      {
        return base.Font;
      }
      set
      {
        base.Font = value;
      }
    }

    string IMultiColumnSubTreeNode.Name
    {
      get
      {
        return base.Name;
      }
      set
      {
        base.Name = value;
      }
    }

    bool IMultiColumnSubTreeNode.PrintValueOnBar
    {
      get
      {
        return base.PrintValueOnBar;
      }
      set
      {
        base.PrintValueOnBar = value;
      }
    }

    object IMultiColumnSubTreeNode.Tag
    {
      get
      {
        return base.Tag;
      }
      set
      {
        base.Tag = value;
      }
    }

    object IMultiColumnSubTreeNode.Value
    {
      get
      {
        return base.Value;
      }
      set
      {
        base.Value = value;
      }
    }

    #endregion
  }
}
