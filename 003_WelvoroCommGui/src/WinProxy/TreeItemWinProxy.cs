/*
 * Represents one tree item by a node object rather than a Control: a TreeItemGroupingViewSpec gets
 * a multi-column node, and any other spec a plain one. Expanded and Selected read and write
 * through that node. Add nests each child's node under this node's NodeCollection. The spec is
 * stored in the node's Tag, which is where the tree view proxy's handlers look it up.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class TreeItemWinProxy : WinFormsProxy, ITreeItemProxy
    {
        // Reference to the tvtreenode that the base class RawControl stores.
        private ITreeNode m_treeNode;

        public override bool Expanded
        {
            get
            {
                bool ret = base.Expanded;
                // When RawControl is not an ITreeNode, the base value is returned unchanged.
                if (HasExpanded && RawControl is ITreeNode)
                    ret = ((ITreeNode)RawControl).IsExpanded;
                return ret;
            }
            set
            {
                // Records whether changes were already pending. If none were, m_hasAnyChanges is
                // reset after expanding; if some were, it stays true. For example, a pending false
                // stays false after Expand, and a pending true stays true.
                bool savedState = m_hasAnyChanges;
                if(HasExpanded && RawControl is ITreeNode)
                {
                    ITreeNode node = (ITreeNode)RawControl;
                    if (value)
                        node.Expand();
                    else
                        node.Collapse();

                    // when attempting to expand a single node... that should never alter the container hierarch.
                    m_hasSetExpanded = true;
                    if (savedState == false)
                        m_hasAnyChanges = false; // <- Will only not alter the parents in Refresh if we are only changing expansion states.
                }
            }
        }

        public override bool Selected
        {
            get
            {
                bool ret = base.Selected;
                if (HasSelected && RawControl is ITreeNode)
                    ret = ((ITreeNode)RawControl).IsSelected;
                return ret;
            }
            set
            {
                // Only selecting is acted on; assigning false leaves the node as it is. Selection
                // goes through the owning tree's SelectedNode.
                if(HasSelected && RawControl is ITreeNode && value)
                {
                    ITreeNode node = (ITreeNode)RawControl;
                    node.TreeViewControl.SelectedNode = node;
                }
            }
        }

        public virtual ITreeNode Node
        {
            get { return m_treeNode; }
            // The setter replaces both fields, so the base class's RawControl follows the new
            // node.
            set { m_control = m_treeNode = value; }
        }

        public override bool CanHaveLabel
        {
            get { return true; }
        }
        public override bool HasVisible
        {
            get { return true; }
        }
        public override bool HasEnabled
        {
            get { return true; }
        }
        public override bool HasExpanded
        {
            get { return true; }
        }
        public override bool HasChecked
        {
            get { return true; }
        }
        public override bool HasSelected
        {
            get { return true; }
        }
        public override bool HasTextFont
        {
            get { return true; }
        }
        public override bool HasTextColor
        {
            get { return true; }
        }



        protected override void constructControls()
        {
            // The node kind is fixed at construction by the spec type; only grouping specs get
            // multi-column nodes.
            if (ViewSpec is TreeItemGroupingViewSpec)
                m_treeNode = new ExtendedMultiColumnTreeNode();
            else
                m_treeNode = new ExtendedTreeNode();
            m_control = m_treeNode;

            base.constructControls();
        }

        protected override void initializeControls()
        {
            m_treeNode.Text = ViewSpec.Label;
            // The tree's selection handlers find the item's spec in the node's Tag.
            m_treeNode.Tag = ViewSpec;
        }


        public override void Add(IControlProxy child)
        {
            base.Add(child);
            // A child item's node goes under this node once.
            if (child.RawControl is ITreeNode && !m_treeNode.NodeCollection.Contains(child.RawControl))
                m_treeNode.NodeCollection.Add(child.RawControl);
        }


        public override bool ActivateElement()
        {
            // Returns true without calling the base.
            return true;
        }

        public override void Reset()
        {
            base.Reset();
        }

        public override void Refresh()
        {
            base.Refresh();
        }
    }
}
