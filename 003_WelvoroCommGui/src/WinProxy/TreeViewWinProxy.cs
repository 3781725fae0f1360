/*
 * Drives a DocumentTree from a view spec. initializeControls registers each distinct, non-empty
 * small-icon resource of the tree-node child specs as an image, then seeds the tree from the first
 * of them. Refresh picks up icons that appear later and rebuilds the image list. Tree events are
 * forwarded to specs: selection and double-click update SelectedId and fire on the tree's spec,
 * and a context-menu request fires a right-release mouse action on the last selected item's spec.
 * The tree is created with its layout suspended, and DoLayout resumes it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class TreeViewWinProxy : WinFormsProxy, ITreeViewProxy
    {
        /// <summary>
        /// The item spec from the most recent selection, read by the context-menu handler; it is
        /// null until a node has been selected.
        /// </summary>
        protected IViewSpec m_node;
        private DocumentTree m_doctree;
        /// <summary>
        /// Icon resource names in the order they were registered; Refresh adds each image under its
        /// position in this list.
        /// </summary>
        protected List<string> m_imageNames;
        private bool m_isTreeAttached;
        protected bool hasDoneLayout;

        [Category("DEBUG")]
        [Description("Debugging information.")]
        public bool IsTreeAttached
        {
            get { return m_isTreeAttached; }
        }

        public override bool CanHaveLabel
        {
            get { return false; }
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
            get { return false; }
        }
        public override bool HasChecked
        {
            get { return false; }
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
        public override bool HasMouseEvents
        {
            get { return true; }
        }
        public override bool HasMouseMoveEvents
        {
            get { return true; }
        }
        public override bool HasKeyStrokeEvents
        {
            get { return true; }
        }

        public TreeViewWinProxy()
            : base ()
        {
            m_imageNames = new List<string>();
        }

        protected override void constructControls()
        {
            base.constructControls();

            // A DocumentTree is built only if the base supplied no control. Otherwise m_doctree
            // stays null, and the icon setup and tree event hookups that test it are skipped.
            if (m_control == null)
            {
                m_doctree = new DocumentTree();
                m_doctree.SuspendLayout();
                m_control = m_doctree;
            }
        }

        protected override void initializeControls()
        {
            // This query passes false and the icon scan below passes true; only the first entry of
            // infoSpecs seeds the tree.
            var infoSpecs = ViewSpec.GetCommChildren<ITreeNodeViewSpec>(false);
            if (infoSpecs.Count > 0 && m_doctree != null)
            {
                int imageIndex = 0;
                foreach (var item in ViewSpec.GetCommChildren<ITreeNodeViewSpec>(true))
                {
                    // Empty names and repeats are skipped, so icons "a", "b", "a" register "a" at
                    // index 0 and "b" at index 1.
                    if (!string.IsNullOrEmpty(item.SmallIconResource) && !m_imageNames.Contains(item.SmallIconResource))
                    {
                        m_imageNames.Add(item.SmallIconResource);
                        m_doctree.AddImage(item.SmallIconResource, imageIndex++, ViewSpec.CurrentContext.CurrentApplication.GetResourceAsImage(item.SmallIconResource));
                    }
                }

                m_doctree.InitializeTree(infoSpecs[0]);
            }
        }


        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);

            if (CanAttach())
                if (!m_isTreeAttached)
                {
                    m_isTreeAttached = true;
                    m_isActive = true;

                    // The attached flag is set even when m_doctree is null, in which case no tree
                    // handlers are hooked.
                    if (m_doctree != null)
                    {
                        m_doctree.OnBeforeContextShow += tree_OnBeforeContextShow;
                        m_doctree.OnAfterSelect += tree_OnAfterSelect;
                        m_doctree.OnAfterDoubleClick += tree_OnAfterDoubleClick;
                    }
                }
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);

            if (CanDetach())
                if (m_isTreeAttached)
                {
                    m_isTreeAttached = false;
                    m_isActive = false;

                    if (m_doctree != null)
                    {
                        m_doctree.OnBeforeContextShow -= tree_OnBeforeContextShow;
                        m_doctree.OnAfterSelect -= tree_OnAfterSelect;
                        m_doctree.OnAfterDoubleClick -= tree_OnAfterDoubleClick;
                    }
                }
        }

        public override void Refresh()
        {
            base.Refresh();

            // Without a control there is nothing to update, so the icon scan is skipped.
            if (m_control == null)
                return;

            bool hasNew = false;
            // Refresh scans TreeItemViewSpec children, whereas initializeControls scans
            // ITreeNodeViewSpec children.
            foreach (var item in ViewSpec.GetCommChildren<TreeItemViewSpec>(true))
            {
                if (!string.IsNullOrEmpty(item.SmallIconResource) && !m_imageNames.Contains(item.SmallIconResource))
                {
                    m_imageNames.Add(item.SmallIconResource);
                    hasNew = true;
                }
            }

            // The image list is rebuilt only when a new name appeared. Clearing and re-adding in
            // list order keeps indices equal to positions: with "a" and "b" known and "c" new, the
            // images go in at 0, 1 and 2.
            if (hasNew && m_control is DocumentTree)
            {
                DocumentTree tree = (DocumentTree)m_control;
                tree.ClearImages();
                for (int i = 0; i < m_imageNames.Count; i++)
                    tree.AddImage(m_imageNames[i], i, ViewSpec.CurrentContext.CurrentApplication.GetResourceAsImage(m_imageNames[i]));
            }
        }

        public override void DoLayout()
        {
            base.DoLayout();

            if (m_doctree != null)
            {
                // Ends the SuspendLayout from constructControls, and hasDoneLayout records that
                // this has happened.
                m_doctree.ResumeLayout(true);
                hasDoneLayout = true;
            }
        }

        protected virtual void tree_OnAfterDoubleClick(object sender, EventArgs e)
        {
            // The sender is the clicked TreeNode, whose Tag holds its item spec, as set by the
            // item proxy's initializeControls.
            var infoSpec = (IViewSpec)((TreeNode)sender).Tag;

            SelectedId = infoSpec.GUID;
            Selected = true;

            ViewSpec.FireDoubleClicked(true);
        }

        protected virtual void tree_OnAfterSelect(object sender, TreeViewEventArgs e)
        {
            // The Tag must be a TreeItemViewSpec for this cast to succeed. It is stored so a later
            // context-menu request knows which item to address.
            var infoSpec = (TreeItemViewSpec)((TreeNode)sender).Tag;
            m_node = infoSpec; // for tree_OnBeforeContextShow

            SelectedId = ((IGuidComm)infoSpec).GUID;
            Selected = true;

            ViewSpec.FireSelected(true);
        }

        protected virtual void tree_OnBeforeContextShow(object sender, MouseEventArgs e)
        {
            // Forwarded only after a selection has set both SelectedId and m_node. The mouse data
            // goes to the selected item's spec, not the tree's.
            if (!string.IsNullOrEmpty(SelectedId) && m_node != null)
            {
                Dictionary<string, object> data = parseEventData(e);
                m_node.FireMouseAction(MouseActions.RightRelease, data, true);
            }
        }



        /// <summary>
        /// Creates a new tree node of the kind this tree uses.
        /// </summary>
        public virtual ITreeNode GetNewTreeNode()
        {
            // Always a plain ExtendedTreeNode, even where an item proxy would choose a
            // multi-column node.
            return new ExtendedTreeNode();
        }
    }
}
