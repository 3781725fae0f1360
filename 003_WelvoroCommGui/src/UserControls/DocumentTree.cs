/*
 * Shows a hierarchy of ITreeNodeViewSpec objects in a TreeView that fills the control, and passes
 * selection, double-click and right-click on to its own events. Images are registered by name and
 * index through AddImage, with SetDefaultImage and ClearImages alongside, before InitializeTree is
 * called. InitializeTree then rebuilds the ImageList and the whole node set from scratch. Each
 * node carries its spec in Tag and takes its ImageIndex from the index registered under the spec's
 * SmallIconResource.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.UserControls {
    public class DocumentTree : UserControl {
        /// <summary>
        /// Three lookups (name to image, index to name, name to index) that AddImage keeps in step
        /// and updateImageList and buildTree read.
        /// </summary>
        protected Dictionary<string, Image> m_nameImageMap;
        protected Dictionary<int, string> m_indexImageMap;
        protected Dictionary<string, int> m_nameIndexImageMap;

        public event AfterSelectTreeViewItem OnAfterSelect;
        public event AfterDoubleClickTreeViewItem OnAfterDoubleClick;
        public event BeforeContextShow OnBeforeContextShow;

        protected string m_defaultImageName;

        private IContainer components;
        private TreeView m_treeView;

        public DocumentTree(){
            InitializeComponent();
            m_treeView.AfterSelect += m_treeView_AfterSelect;
            m_treeView.MouseUp += m_treeView_MouseUp;
            m_treeView.DoubleClick += m_treeView_DoubleClick;

            m_nameImageMap = new Dictionary<string, Image>();
            m_nameIndexImageMap = new Dictionary<string, int>();
            m_indexImageMap = new Dictionary<int, string>();

        }

        void m_treeView_DoubleClick(object sender, EventArgs e) {
            // Fires only while a node is selected, and passes that node as the sender.
            if(OnAfterDoubleClick != null && m_treeView.SelectedNode != null)
                OnAfterDoubleClick(m_treeView.SelectedNode, e);
        }

        public void InitializeTree(ITreeNodeViewSpec treeNode){
            m_treeView.BeginUpdate();
            // Detached while nodes are rebuilt so that selection changes made by the rebuild are
            // not reported through OnAfterSelect.
            m_treeView.AfterSelect -= m_treeView_AfterSelect;
                m_treeView.Nodes.Clear();
            // Built before the nodes so that each ImageIndex set in buildTree refers to the new
            // list.
            updateImageList();
            buildTree(m_treeView.Nodes, treeNode);
            m_treeView.AfterSelect += m_treeView_AfterSelect;

            m_treeView.EndUpdate();

            
        }

        public void ClearImages() {
            m_indexImageMap.Clear();
            m_nameImageMap.Clear();
            m_nameIndexImageMap.Clear();

        }

        /// <summary>
        /// A repeated name or index overwrites the earlier entry. A name moved to a new index
        /// leaves its old index still mapped to it in m_indexImageMap.
        /// </summary>
        public void AddImage(string name, int index, Image image) {
            m_indexImageMap[index] = name;
                            
            m_nameImageMap[name] = image;
            m_nameIndexImageMap[name] = index;
            
        }

        public void SetDefaultImage(string name) {
            m_defaultImageName = name;
        }
        public void SetContextMenu(ContextMenu menu) {
            m_treeView.ContextMenu = menu;
        }

        private void updateImageList() {
            ImageList newList = new ImageList();

            List<string> imgNames = new List<string>(m_indexImageMap.Count);
            List<int> keys = new List<int>(m_indexImageMap.Keys);
            // Sorting puts the images into the list in ascending index order, e.g. registered
            // indices 2, 0, 1 become list positions 0, 1, 2 for indices 0, 1, 2.
            keys.Sort();
            foreach(int i in keys)
                imgNames.Add(m_indexImageMap[i]);
            for(int i = 0, ii = imgNames.Count; i < ii; ++i) {
                newList.Images.Add(m_nameImageMap[imgNames[i]]);
            }
            m_treeView.ImageList = newList;
        }
        private void buildTree(TreeNodeCollection parentCollection, ITreeNodeViewSpec treeNode) {
            string label = treeNode.Label;
            // The label is used as both the node key and its text.
            TreeNode newNode = parentCollection.Add(label, label);
            newNode.Tag = treeNode;
                if (!String.IsNullOrEmpty(treeNode.SmallIconResource)) {
                    // The icon name must have been added through AddImage, or the dictionary
                    // lookup throws.
                    newNode.ImageIndex = m_nameIndexImageMap[treeNode.SmallIconResource];

                }
            foreach(ITreeNodeViewSpec spec in treeNode.GetCommChildren<ITreeNodeViewSpec>(false)) {
                buildTree(newNode.Nodes, spec);
            }
        }

        void m_treeView_MouseUp(object sender, MouseEventArgs e) {
            if(e.Button == MouseButtons.Right) {
                Point clickPoint = new Point(e.X, e.Y);
                TreeNode node = m_treeView.GetNodeAt(clickPoint);
                // GetNodeAt gives null off any node, which clears the selection. A change of
                // selection raises AfterSelect before OnBeforeContextShow runs.
                m_treeView.SelectedNode = node;

                if(OnBeforeContextShow != null)
                    OnBeforeContextShow(sender, e);
            }

        }

        void m_treeView_AfterSelect(object sender, TreeViewEventArgs e) {
            TreeNode node = m_treeView.SelectedNode;
            if(node!=null && node.Tag != null && OnAfterSelect != null)
            OnAfterSelect(node, e);

        }

        protected override void Dispose(bool disposing) {
            if(disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            m_treeView = new TreeView();
            SuspendLayout();
            m_treeView.Dock = DockStyle.Fill;
            m_treeView.Location = new Point(0, 0);
            m_treeView.Name = "m_treeView";
            m_treeView.Size = new Size(245, 239);
            m_treeView.TabIndex = 0;
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(m_treeView);
            Name = "DocumentTree";
            Size = new Size(245, 239);
            ResumeLayout(false);
        }

    }

    
}
