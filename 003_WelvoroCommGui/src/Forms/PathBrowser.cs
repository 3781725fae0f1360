/*
 * A modal picker over a tree of item infos: setting Roots builds the tree together with a
 * path-to-node index, OK is enabled only while a selectable node is selected, and after the dialog
 * closes GetSelectedPath or GetSelectedComm reads the choice. A remembered path, set directly or
 * from an object, survives each rebuild of the tree and is returned unchanged when the dialog is
 * cancelled. SetSelectedPath may be called before or after Roots, because each rebuild applies the
 * remembered path again.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.Forms
{
    /// <summary>
    /// Dialog that shows a tree of object item infos and lets the user choose a selectable one;
    /// the choice is given as the item's path or as the object at that path.
    /// </summary>
    public class PathBrowser : Form
    {
        private readonly TreeView m_tree;
        private readonly Button m_ok;
        private List<ObjectItemInfo> m_roots = new List<ObjectItemInfo>();
        /// <summary>
        /// Maps each non-empty item path to the first node built for it, so a path can be selected
        /// or resolved; it is rebuilt along with the tree.
        /// </summary>
        private readonly Dictionary<string, TreeNode> m_nodes = new Dictionary<string, TreeNode>();
        /// <summary>
        /// The last path set or accepted; it is kept even when no node has that path.
        /// </summary>
        private string m_selectedPath = string.Empty;

        public PathBrowser()
        {
            Text = "Browse";
            ShowInTaskbar = false;
            MinimizeBox = false;
            MaximizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(400, 460);

            m_tree = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
            // The handler reads m_ok when a node is selected, so choosing a node that is not
            // selectable disables OK again.
            m_tree.AfterSelect += (s, e) => m_ok.Enabled = isSelectable(e.Node);
            // Double-clicking a selectable node accepts it the same way OK does.
            m_tree.NodeMouseDoubleClick += (s, e) => { if (isSelectable(e.Node)) { DialogResult = DialogResult.OK; Close(); } };

            DialogFooter footer = new DialogFooter();
            // OK starts disabled until a selectable node is selected; its DialogResult closes the
            // dialog with OK.
            m_ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Enabled = false };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            footer.Add(m_ok);
            footer.Add(cancel);
            // The Fill tree is added first, so Windows Forms docks it last, into whatever space
            // the footer leaves.
            Controls.Add(m_tree);
            Controls.Add(footer);
            DaylightTheme.Apply(this);
            footer.Arrange(new List<Button> { m_ok, cancel }, this);
        }

        /// <summary>The items shown at the top of the tree; setting rebuilds the tree.</summary>
        public List<ObjectItemInfo> Roots
        {
            get { return m_roots; }
            set
            {
                // Null becomes an empty list, so the getter never returns null.
                m_roots = value ?? new List<ObjectItemInfo>();
                // Clearing the index first keeps paths from pointing at nodes of the old tree.
                m_nodes.Clear();
                m_tree.BeginUpdate();
                m_tree.Nodes.Clear();
                foreach (ObjectItemInfo root in m_roots)
                    addNode(m_tree.Nodes, root);
                m_tree.ExpandAll();
                m_tree.EndUpdate();
                // Applies the remembered path to the new nodes; if no node has it, nothing is
                // selected but the path is kept.
                SetSelectedPath(m_selectedPath);
            }
        }

        public void SetImageList(ImageList list)
        {
            m_tree.ImageList = list;
        }

        private void addNode(TreeNodeCollection nodes, IObjectItemInfo info)
        {
            TreeNode node = nodes.Add(info.ItemLabel ?? string.Empty);
            node.Tag = info;
            node.ToolTipText = info.ItemDescription;
            // The same image index is used whether or not the node is selected; it indexes the
            // list given to SetImageList.
            node.ImageIndex = node.SelectedImageIndex = info.ItemImage;
            // The walk is pre-order, so with duplicate paths the first node met (an earlier root,
            // or a parent before its children) stays in the index; null or empty paths are never
            // indexed.
            if (!string.IsNullOrEmpty(info.ItemPath) && !m_nodes.ContainsKey(info.ItemPath))
                m_nodes[info.ItemPath] = node;
            if (info.Children != null)
            {
                foreach (IObjectItemInfo child in info.Children)
                    addNode(node.Nodes, child);
            }
        }

        private static bool isSelectable(TreeNode node)
        {
            // False for no node, or for a node whose tag is not an item info.
            return node != null && node.Tag is IObjectItemInfo && ((IObjectItemInfo)node.Tag).IsSelectable;
        }

        /// <summary>The path of the chosen item, or the last path set.</summary>
        public string GetSelectedPath()
        {
            // The tree's selection counts only after the dialog closed with OK; before that, or
            // after Cancel, the last set path is returned. Example: SetSelectedPath("a/b"), then
            // the user picks "a/c" and cancels, and the result is still "a/b".
            if (DialogResult == DialogResult.OK && isSelectable(m_tree.SelectedNode))
                m_selectedPath = ((IObjectItemInfo)m_tree.SelectedNode.Tag).ItemPath;
            return m_selectedPath;
        }

        public void SetSelectedPath(string path)
        {
            m_selectedPath = path ?? string.Empty;
            TreeNode node;
            // An unknown path, or any path given before Roots is set, leaves the tree's selection
            // as it was, though m_selectedPath already holds the new value.
            if (m_nodes.TryGetValue(m_selectedPath, out node))
                m_tree.SelectedNode = node;
        }

        /// <summary>The item with the given path, or an item holding only that path.</summary>
        public ObjectItemInfo GetItemInfo(string path)
        {
            TreeNode node;
            // Only tags of the concrete ObjectItemInfo type are returned; otherwise, and for a
            // null or unknown path, a new item carries the path as both path and label.
            if (path != null && m_nodes.TryGetValue(path, out node) && node.Tag is ObjectItemInfo)
                return (ObjectItemInfo)node.Tag;
            return new ObjectItemInfo { ItemPath = path, ItemLabel = path };
        }

        /// <summary>The object at the chosen path in the current application.</summary>
        public ICommBase GetSelectedComm()
        {
            string path = GetSelectedPath();
            // An empty path gives null without any lookup.
            if (string.IsNullOrEmpty(path))
                return null;
            // The path is resolved against the current application's session context at the time
            // of the call.
            return PathComm.FindObject(path, ApplicationManager.Instance.CurrentApplication.Session.CurrentContext);
        }

        public void SetSelectedComm(ICommBase comm)
        {
            // The object is turned into a path and remembered; null clears the remembered path.
            SetSelectedPath(comm == null ? string.Empty : new GuidPath(comm).GetPathFromLastGuid());
        }
    }
}
