/*
 * Wraps the Ai.Control MultiColumnTree as the program's ITreeViewControl, forwarding selection,
 * the root node list and display options to the base control. GetNewTreeNode is the interface's
 * factory for nodes already bound to this tree, and subclasses may override it to supply another
 * node type.
 */
namespace Welvoro.Comm.Gui.UtilityControls {
  using System.Collections.Generic;
  using Ai.Control;
  using System.Collections;

  public class ExtendedMultiColumnTreeView : MultiColumnTree, Interfaces.ITreeViewControl {

    /// <summary>
    /// The getter casts the base selection, so a selected node not implementing ITreeNode throws;
    /// the setter accepts only ITreeNode values that derive from TreeNode.
    /// </summary>
    public Interfaces.ITreeNode SelectedNode {
      get {
        return (Interfaces.ITreeNode)base.SelectedNode;
      }
      set {
        base.SelectedNode = (TreeNode)value;
      }
    }

    public IList NodeCollection {
      get {
        return this.Nodes;
      }
    }

    /// <summary>
    /// Passes this tree to the node constructor so the new node is tied to it.
    /// </summary>
    public virtual Interfaces.ITreeNode GetNewTreeNode() => new ExtendedMultiColumnTreeNode(this);

    #region Explicit interface implmentation
    string Interfaces.ITreeViewControl.PathSeparator {
      get {
        return this.PathSeparator;
      }
      set {
        this.PathSeparator = value;
      }
    }

    bool Interfaces.ITreeViewControl.ShowColumnOptions {
      get {
        return this.ShowColumnOptions;
      }
      set {
        this.ShowColumnOptions = value;
      }
    }

    bool Interfaces.ITreeViewControl.ShowImages {
      get {
        return this.ShowImages;
      }
      set {
        this.ShowImages = value;
      }
    }

    bool Interfaces.ITreeViewControl.AllowMultiline {
      get {
        return this.AllowMultiline;
      }
      set {
        this.AllowMultiline = value;
      }
    }

    bool Interfaces.ITreeViewControl.FullRowSelect {
      get {
        return this.FullRowSelect;
      }
      set {
        this.FullRowSelect = value;
      }
    }
    #endregion
  }
}
