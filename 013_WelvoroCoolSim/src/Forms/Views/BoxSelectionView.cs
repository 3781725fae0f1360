/*
 * Shows a modal checkbox tree built from nested dictionaries (box name, then child name, then a
 * set of leaf names) and reports the user's choices as named command events through
 * FireViewPropertyChanged. HandleCommandEvent reacts to "UpdateAndShowDialog" by building the
 * tree, filling the floating button group and then calling ShowDialog. Check changes cascade down
 * from a box or group node to its direct children and up from a child to its parent; AfterCheck is
 * detached during these programmatic changes so they do not re-enter the cascade. Hovering over a
 * known child label highlights it and shows the button group, whose hide, nearly-hide and show
 * actions swap the node in place and fire a matching event. MixedCheckBoxesTreeView strips the
 * checkbox image from HiddenCheckBoxTreeNode items and cancels any check on them. The Group
 * Selected button is enabled only while more than one node in m_checkableNodes is checked.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using System.Runtime.InteropServices;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.UserControls;

namespace Welvoro.CoolSim.Forms.Views {
    /// <summary>
    /// The view that allows the user to make certain box selections.
    /// </summary>
    public class BoxSelectionView : ViewBase {
        #region variables

        /// <summary>
        /// Nodes counted by validateGroupButtonEnability: plain leaves and group nodes under a box,
        /// plus nodes restored by the show and nearly-hide buttons. Box-level nodes are never
        /// added, and hiding a node removes it.
        /// </summary>
        List<TreeNode> m_checkableNodes = new List<TreeNode>();
        /// <summary>
        /// Distinct texts of every node below box level, including group nodes and the leaves
        /// inside groups. It is the membership test for hover buttons, the editor and the
        /// visibility buttons, and it is the full list sent by Cancel and Select All. Because it
        /// matches by text, two nodes with the same label share one entry.
        /// </summary>
        List<string> m_childNodeNames;
        /// <summary>
        /// The object that contains the box selection tree.
        /// </summary>
        private MixedCheckBoxesTreeView treeView = new MixedCheckBoxesTreeView();

        /// <summary>
        /// Node last painted with the highlight colour, kept so that the next hover or Leave can
        /// reset its BackColor.
        /// </summary>
        private TreeNode m_lastHighlightedNode;
        /// <summary>
        /// Node under the pointer at the last MouseMove, which may be null. The button handlers and
        /// fireOpenEditor act on this node, not on the tree's selected node. After a node is
        /// swapped, it points to the replacement.
        /// </summary>
        private TreeNode m_activeNode;
        /// <summary>
        /// Floating buttons shown under a hovered child label; createCommandGroupsControl fills it
        /// and parents it to the tree.
        /// </summary>
        private CommandGroupControl m_commandGroup = new CommandGroupControl();

        /// <summary>
        /// Container released in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;

        #endregion


        #region construction
        /// <summary>
        /// Constructs a new box selection view.
        /// </summary>
        /// <param name="context">The Comm context.</param>
        public BoxSelectionView(ICommContext context) : base(context) {
            this.m_childNodeNames = new List<string>();
            // Must run first, because tableLayoutPanel1 only exists after InitializeComponent.
            this.InitializeComponent();

            // The tree goes into row 1, column 0, spanning four of the panel's five columns,
            // between the Select All row and the button row.
            this.tableLayoutPanel1.Controls.Add(this.treeView, 0, 1);
            this.tableLayoutPanel1.SetColumnSpan(this.treeView, 4);
            // CheckBoxes must be on for MixedCheckBoxesTreeView.WndProc to strip checkboxes from
            // hidden nodes.
            this.treeView.CheckBoxes = true;
            this.treeView.Location = new System.Drawing.Point(3, 32);
            this.treeView.Dock = DockStyle.Fill;
            this.treeView.ItemHeight = 19;
            this.treeView.Indent = 20;
        }

        #endregion

        #region event handlers

        /// <summary>
        /// A a result of some defined input and criteria will take action such as
        /// making some state changes to its model and perhaps making some other commands,
        /// which in turn could become a command chain. It therefore provides all
        /// needed info in args via CommandEventArgs to allow this hanling view extensive
        /// flexibility in its behaviors.
        /// </summary>
        /// <param name="sender">The sender of the command.</param>
        /// <param name="args">The command event that defines the state change</param>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args) {
            // Every other command name is ignored.
            if (args.CommandName == "UpdateAndShowDialog") {
                updateAndShowDialog(args.Data);
            }
        }

        #endregion

        #region data updating


        //-----------------------------------------------------------------------------


        /// <summary>
        /// Updates the box selection tree with new data, shows the dialog.
        /// </summary>
        /// <param name="data">A dictionary that contains the keys "SelectionData" with values
        /// that should be stored in a name,name list dictionary of dictionaries.</param>
        private void updateAndShowDialog(Dictionary<string, object> data) {
            // If the key is missing or its value has any other shape, nothing is built and the
            // dialog is not shown.
            if (data.ContainsKey("SelectionData") &&
                (data["SelectionData"] is Dictionary<string, Dictionary<string, HashSet<string>>>)) {

                Dictionary<string, Dictionary<string, HashSet<string>>> selectionData = data["SelectionData"] as Dictionary<string, Dictionary<string, HashSet<string>>>;
                // The tree and the button group are prepared before ShowDialog, which blocks until
                // the form closes.
                buildSelectionTree(selectionData);
                createCommandGroupsControl();
                this.ShowDialog();
            }
        }

        /// <summary>
        /// Adds the box selection data to the box selection data tree. 
        /// </summary>
        /// <param name="treeData"></param>
        private void buildSelectionTree(Dictionary<string, Dictionary<string, HashSet<string>>> treeData) {
            // Layout stays suspended while nodes are added and is resumed at the end without
            // forcing a layout pass.
            this.SuspendLayout();
            foreach (string name in treeData.Keys) {
                // Box node keyed and labelled by its name and checked from the start. It goes into
                // neither m_checkableNodes nor m_childNodeNames, so it never counts toward Group
                // Selected and never gets hover buttons.
                TreeNode boxTNode = this.treeView.Nodes.Add(name, name);
                boxTNode.Tag = name;
                boxTNode.Checked = true;
                Dictionary<string, HashSet<string>> boxTreeData = treeData[name];
                foreach (string childName in boxTreeData.Keys) {
                    HashSet<string> childTreeData = boxTreeData[childName];
                    // An empty set gives a plain checkable leaf; a non-empty set gives a group
                    // node. For example {"BoxA": {"Fan": {}, "Rack": {"R1","R2"}}} builds BoxA >
                    // Fan, and BoxA > Rack (tagged "GroupNode") > R1, R2, with R1 and R2 shown
                    // without checkboxes.
                    if (childTreeData.Count <= 0) {
                        TreeNode childNode = new TreeNode(childName);
                        childNode.Checked = true;
                        this.m_checkableNodes.Add(childNode);
                        boxTNode.Nodes.Add(childNode);
                        if (!this.m_childNodeNames.Contains(childName)) {
                            this.m_childNodeNames.Add(childName);
                        }
                    } else {
                        TreeNode childNode = boxTNode.Nodes.Add(childName, childName);
                        childNode.Checked = true;
                        this.m_checkableNodes.Add(childNode);
                        childNode.Tag = "GroupNode";
                        foreach (string node in childTreeData) {
                            // Leaves inside a group are HiddenCheckBoxTreeNode, so they cannot be
                            // checked and are not counted. Their names are still recorded, so they
                            // get hover buttons.
                            HiddenCheckBoxTreeNode n = new HiddenCheckBoxTreeNode(node);
                            childNode.Nodes.Add(n);
                            if (!this.m_childNodeNames.Contains(node)) {
                                this.m_childNodeNames.Add(node);
                            }
                        }
                        if (!this.m_childNodeNames.Contains(childName)) {
                            this.m_childNodeNames.Add(childName);
                        }
                    }
                }
            }
            // The handlers are attached after every node is set to Checked = true, so these
            // initial checks raise no AfterCheck events.
            this.treeView.ExpandAll();
            treeView.AfterCheck += new TreeViewEventHandler(treeView_AfterCheck);

            this.treeView.Leave += new EventHandler(treeView_Leave);

            this.treeView.MouseMove += new MouseEventHandler(treeView_MouseMove);

            this.treeView.NodeMouseDoubleClick += new TreeNodeMouseClickEventHandler(treeView_NodeMouseDoubleClick);

            // Sets the initial Group Selected state: with all nodes checked, it is enabled when
            // two or more checkable nodes exist.
            validateGroupButtonEnability();

            this.ResumeLayout(false);
        }

        #endregion

        private void createCommandGroupsControl() {
            // Parenting the group to the tree puts its Location in tree client coordinates, the
            // same space as the node Bounds used in treeView_MouseMove.
            this.m_commandGroup.Parent = this.treeView;
            this.m_commandGroup.Visible = false;

            System.Drawing.Image image = Context.CurrentApplication.GetResourceAsImage("Open_Editor_Window_48x48.png");
            // treeView_MouseMove hides or shows controls 1 to 4 by index, so the order of these
            // additions decides which controls those indices refer to.
            this.m_commandGroup.AddButton("Open Editor", image, new EventHandler(openEditorButton_Click));
            this.m_commandGroup.AddSeprator();
            image = Context.CurrentApplication.GetResourceAsImage("Hide_Object_48x48.png");
            this.m_commandGroup.AddButton("Hide Selected", image, new EventHandler(hideButton_Click));
            image = Context.CurrentApplication.GetResourceAsImage("Nearly_Hide_Object_48x48.png");
            this.m_commandGroup.AddButton("Nearly Hide Selected", image, new EventHandler(nearlyHideButton_Click));
            image = Context.CurrentApplication.GetResourceAsImage("Show_Object_48x48.png");
            this.m_commandGroup.AddButton("Show Selected", image, new EventHandler(showButton_Click));
        }

        #region command event handling

        /// <summary>
        /// Provides the management logic for selecting and deselecting child and parents nodes
        /// in the box tree.
        /// </summary>
        /// <param name="sender">Command source.</param>
        /// <param name="e">Command event data.</param>
        void treeView_AfterCheck(object sender, TreeViewEventArgs e) {
            // This handler runs only for check changes made while AfterCheck is attached; the
            // cascading code detaches it around its own changes.
            manageSelection(e.Node);
        }

        /// <summary>
        /// Fires when focus leaves the tree. It hides the buttons and clears any highlight so that
        /// nothing stays painted.
        /// </summary>
        void treeView_Leave(object sender, EventArgs e) {
            this.m_commandGroup.Visible = false;
            if (this.m_lastHighlightedNode != null) {
                this.m_lastHighlightedNode.BackColor = this.treeView.BackColor;
            }
        }

        /// <summary>
        /// Highlights a node and shows the button group only when the pointer is over the label of
        /// a known child node. Every other case resets the previous highlight and hides the group.
        /// </summary>
        void treeView_MouseMove(object sender, MouseEventArgs e) {
            this.m_activeNode = this.treeView.GetNodeAt(e.X, e.Y);
            if (this.m_activeNode != null) {
                if (this.m_childNodeNames.Contains(this.m_activeNode.Text)) {
                    // TreeNode.Bounds covers only the label, so the pointer over the indent or
                    // checkbox area of the same row falls to the else branch.
                    if ((this.m_activeNode.Bounds.Right >= e.X) && (this.m_activeNode.Bounds.Left <= e.X)) {
                        if (this.m_lastHighlightedNode != null) {
                            this.m_lastHighlightedNode.BackColor = this.treeView.BackColor;
                        }
                        this.m_lastHighlightedNode = this.m_activeNode;
                        this.m_activeNode.BackColor = System.Drawing.Color.FromArgb(255, 142, 180, 227);
                        // The group appears directly below the hovered label, aligned to its left
                        // edge.
                        this.m_commandGroup.Location = new System.Drawing.Point(this.m_activeNode.Bounds.Left, this.m_activeNode.Bounds.Bottom);
                        this.m_commandGroup.Visible = true;
                        // The same button group is reused for every hover. Group nodes get
                        // controls 1 to 4 hidden, and any other child node shows them again.
                        if (this.m_activeNode.Tag != null && this.m_activeNode.Tag.ToString() == "GroupNode") {
                            this.m_commandGroup.HideControl(1);
                            this.m_commandGroup.HideControl(2);
                            this.m_commandGroup.HideControl(3);
                            this.m_commandGroup.HideControl(4);
                        } else {
                            this.m_commandGroup.ShowControl(1);
                            this.m_commandGroup.ShowControl(2);
                            this.m_commandGroup.ShowControl(3);
                            this.m_commandGroup.ShowControl(4);
                        }
                    } else {
                        if (this.m_lastHighlightedNode != null) {
                            this.m_lastHighlightedNode.BackColor = this.treeView.BackColor;
                        }
                        // The pointer is in the row but off the label, so both the previous and
                        // the current node lose their colour.
                        this.m_activeNode.BackColor = this.treeView.BackColor;
                        this.m_commandGroup.Visible = false;
                    }
                } else {
                    if (this.m_lastHighlightedNode != null) {
                        this.m_lastHighlightedNode.BackColor = this.treeView.BackColor;
                    }
                    this.m_commandGroup.Visible = false;
                }
            } else {
                if (this.m_lastHighlightedNode != null) {
                    this.m_lastHighlightedNode.BackColor = this.treeView.BackColor;
                }
                this.m_commandGroup.Visible = false;
            }
        }

        void openEditorButton_Click(object sender, EventArgs e) {
            // Acts on the last hovered node, which is where the button group was placed.
            this.fireOpenEditor();
        }

        void hideButton_Click(object sender, EventArgs e) {
            // Nothing is done without a hovered node.
            if (this.m_activeNode == null) {
                return;
            }

            // Swaps the node for a grey HiddenCheckBoxTreeNode with the same text, so its checkbox
            // disappears and it can no longer be checked. Dropping it from m_checkableNodes stops
            // it counting toward Group Selected.
            if (this.m_childNodeNames.Contains(this.m_activeNode.Text)) {
                HiddenCheckBoxTreeNode node = new HiddenCheckBoxTreeNode();
                node.Text = this.m_activeNode.Text;
                node.ForeColor = System.Drawing.Color.LightGray;
                if (this.m_checkableNodes.Contains(this.m_activeNode)) {
                    this.m_checkableNodes.Remove(this.m_activeNode);
                }
                TreeNode parentNode = this.m_activeNode.Parent;
                // The index is read before Remove so that Insert puts the replacement back in the
                // same position among its siblings.
                int index = parentNode.Nodes.IndexOf(this.m_activeNode);
                parentNode.Nodes.Remove(this.m_activeNode);
                parentNode.Nodes.Insert(index, node);
                // Later button clicks must refer to the node that is now in the tree, not the
                // removed one.
                this.m_activeNode = node;

                if (this.m_commandGroup != null && this.m_commandGroup.Visible) {
                    this.m_commandGroup.Visible = false;
                }

                CommandEventArgs args = CreateCommandEventArgs("HideObject", new Dictionary<string, Object>() {{"SelectedObjectName", this.m_activeNode.Text}});
                FireViewPropertyChanged(this, args);
            }

            // Runs even when the node was not a known child, and recounts after a hidden node
            // leaves the checkable set.
            validateGroupButtonEnability();
        }

        void nearlyHideButton_Click(object sender, EventArgs e) {
            // Only known child names are handled. A node that is not hidden keeps its place, and
            // the event is still fired for it.
            if (this.m_activeNode == null || !this.m_childNodeNames.Contains(this.m_activeNode.Text)) {
                return;
            }

            // Restores a hidden node in black. Inside a group it stays a HiddenCheckBoxTreeNode,
            // because group leaves never carry checkboxes. Elsewhere it becomes a checked plain
            // TreeNode that counts toward Group Selected again.
            if (this.m_activeNode is HiddenCheckBoxTreeNode) {
                TreeNode parentNode = this.m_activeNode.Parent;
                TreeNode node = null;
                int index = parentNode.Nodes.IndexOf(this.m_activeNode);
                if (parentNode.Tag != null && parentNode.Tag.ToString() == "GroupNode") {
                    node = new HiddenCheckBoxTreeNode();
                    node.Text = this.m_activeNode.Text;
                    node.ForeColor = System.Drawing.Color.Black;
                } else {
                    node = new TreeNode();
                    node.Text = m_activeNode.Text;
                    node.ForeColor = System.Drawing.Color.Black;
                    if (!this.m_checkableNodes.Contains(node)) {
                        this.m_checkableNodes.Add(node);
                    }
                    node.Checked = true;
                }
                parentNode.Nodes.Remove(this.m_activeNode);
                parentNode.Nodes.Insert(index, node);
                this.m_activeNode = node;
            }

            if (this.m_commandGroup != null && this.m_commandGroup.Visible) {
                this.m_commandGroup.Visible = false;
            }

            // The event carries only the node text; the tree itself does not mark a nearly hidden
            // node differently from a shown one.
            CommandEventArgs args = CreateCommandEventArgs("NearlyHideObject", new Dictionary<string, Object>() {{"SelectedObjectName", this.m_activeNode.Text}});
            FireViewPropertyChanged(this, args);

            validateGroupButtonEnability();
        }

        void showButton_Click(object sender, EventArgs e) {
            // Same guard and node restoration as nearlyHideButton_Click; only the event name
            // differs.
            if (this.m_activeNode == null || !this.m_childNodeNames.Contains(this.m_activeNode.Text)) {
                return;
            }

            if (this.m_activeNode is HiddenCheckBoxTreeNode) {
                TreeNode parentNode = this.m_activeNode.Parent;
                TreeNode node = null;
                int index = parentNode.Nodes.IndexOf(this.m_activeNode);
                if (parentNode.Tag != null && parentNode.Tag.ToString() == "GroupNode") {
                    node = new HiddenCheckBoxTreeNode();
                    node.Text = this.m_activeNode.Text;
                    node.ForeColor = System.Drawing.Color.Black;
                } else {
                    node = new TreeNode();
                    node.Text = m_activeNode.Text;
                    node.ForeColor = System.Drawing.Color.Black;
                    if (!this.m_checkableNodes.Contains(node)) {
                        this.m_checkableNodes.Add(node);
                    }
                    node.Checked = true;
                }
                parentNode.Nodes.Remove(this.m_activeNode);
                parentNode.Nodes.Insert(index, node);
                this.m_activeNode = node;
            }

            if (this.m_commandGroup != null && this.m_commandGroup.Visible) {
                this.m_commandGroup.Visible = false;
            }

            // As with the other visibility buttons, the model receives only the label of the
            // affected node.
            CommandEventArgs args = CreateCommandEventArgs("ShowObject", new Dictionary<string, Object>() {{"SelectedObjectName", this.m_activeNode.Text}});
            FireViewPropertyChanged(this, args);

            validateGroupButtonEnability();
        }

        void treeView_NodeMouseDoubleClick(object sender, TreeNodeMouseClickEventArgs e) {
            // Uses m_activeNode, the node under the pointer at the last mouse move, not e.Node.
            fireOpenEditor();
        }

        private void fireOpenEditor() {
            // Only nodes recorded as child names open the editor. The form is hidden before the
            // event is fired and closed afterwards.
            if (this.m_activeNode != null && this.m_childNodeNames.Contains(this.m_activeNode.Text)) {
                this.Visible = false;
                CommandEventArgs args = CreateCommandEventArgs("OpenEditor", new Dictionary<string, Object>() {{"SelectedObjectName", this.m_activeNode.Text}});
                FireViewPropertyChanged(this, args);
                this.Close();
            }
        }

        /// <summary>
        /// A node with no children and a parent counts as a part and any other as a parent. A group
        /// node under a box therefore goes the parent route, and so does an empty box, which has no
        /// Parent.
        /// </summary>
        private void manageSelection(TreeNode treeNode) {
            if (treeNode.Nodes.Count == 0 && treeNode.Parent != null) {
                manageChildLevelSelection(treeNode);
            } else {
                manageParentLevelSelection(treeNode);
            }
            // Both branches can change checked counts, so Group Selected is re-evaluated after
            // either one.
            validateGroupButtonEnability();
        }

        /// <summary>
        /// Provides the management logic for selecting a node at the module (box name) level.
        /// </summary>
        /// <param name="treeNode">An object representing the module checkbox tree node.</param>
        private void manageChildLevelSelection(TreeNode treeNode) {
            // Sends UpdateSelection for this single node and its new state, then sets the parent
            // to checked only if every sibling is checked.
            List<string> selectionlist = new List<string>();
            selectionlist.Add(treeNode.Text);
            CommandEventArgs args = CreateCommandEventArgs("UpdateSelection", 
                                                         new Dictionary<string,Object>() {
                                                            {"SelectionList", selectionlist},
                                                            {"SelectionState", treeNode.Checked}
                                                         });
            FireViewPropertyChanged(this, args);
            TreeNodeCollection siblingNodes = treeNode.Parent.Nodes;
            bool siblingsSelected = true;
            foreach (Object n in siblingNodes) {
                if (!((TreeNode)n).Checked) {
                    siblingsSelected = false;
                    break;
                }
            }
            // Detached so that the parent's change does not re-enter manageSelection through the
            // parent route, which would push its state down to all siblings. For example, with Fan
            // and Pump both checked, unchecking Fan unchecks the box while Pump stays checked.
            this.treeView.AfterCheck -= new TreeViewEventHandler(treeView_AfterCheck);
            treeNode.Parent.Checked = siblingsSelected;
            this.treeView.AfterCheck += new TreeViewEventHandler(treeView_AfterCheck);
        }

        /// <summary>
        /// Provides the management logic for selecting a node at the box (module type) level.
        /// </summary>
        /// <param name="treeNode">An object representing the box checkbox tree node.</param>
        private void manageParentLevelSelection(TreeNode treeNode) {

            /*before searching children, remove the event handler, otherwise it fires and crashes search*/
            this.treeView.AfterCheck -= new TreeViewEventHandler(treeView_AfterCheck);
            /*select/deselect children as selected/deselected, update linked list to mark all property modules
             * for invalidation/deinvalidation */
            List<String> selectionlist = new List<String>();
            // Only direct children take the new state and are listed; leaves inside a group node
            // under a box are left as they are. An empty box yields an empty list.
            foreach (TreeNode node in treeNode.Nodes) {
                node.Checked = treeNode.Checked;
                selectionlist.Add(node.Text);
            }

            /*Update box data state based on true/false on each of its children*/
            TreeNode parent = treeNode.Parent;
            // Set when treeNode is a group node: its box is recomputed, so with Rack checked and
            // Fan unchecked the box stays unchecked.
            if (parent != null) {
                parent.Checked = true; //box will always=true, unless set to false in foreach
                foreach (Object n in parent.Nodes) {
                    if (!((TreeNode)n).Checked) {
                        parent.Checked = false;
                        break;
                    }
                }
            }

            /*return in its place thereby restoring flow when this handler was fired an event by check select*/
            treeView.AfterCheck += new TreeViewEventHandler(treeView_AfterCheck);

            // The event is fired after AfterCheck is reattached and lists the names of the direct
            // children only.
            CommandEventArgs args = CreateCommandEventArgs("UpdateSelection", 
                                                         new Dictionary<string,Object>() {
                                                            {"SelectionList", selectionlist},
                                                            {"SelectionState", treeNode.Checked}
                                                         });
            FireViewPropertyChanged(this, args);
        }

        #endregion
        #region button click event handlers

        /// <summary>
        /// Reports every recorded child name as deselected and then closes; the tree's own check
        /// marks are left unchanged.
        /// </summary>
        private void buttonCancel_Click(object sender, EventArgs e) {
            // Deselect all stuff...
            CommandEventArgs args = CreateCommandEventArgs("UpdateSelection", 
                                                         new Dictionary<string,Object>() {
                                                            {"SelectionList", this.m_childNodeNames},
                                                            {"SelectionState", false}
                                                         });
            FireViewPropertyChanged(this, args);
            Close();
        }

        private void buttonAccept_Click(object sender, EventArgs e) {
            // Closes without an event, since each check change was already reported as it
            // happened.
            Close();
        }

        private void buttonGroupSelected_Click(object sender, EventArgs e) {
            // The event carries no data; the model acts on the selection already reported through
            // UpdateSelection.
            CommandEventArgs args = CreateCommandEventArgs("GroupSelected", 
                                                     new Dictionary<string, Object>());
            FireViewPropertyChanged(this, args);
            Close();
        }

        /// <summary>
        /// Sets every box and its direct children with AfterCheck detached, then sends one
        /// UpdateSelection event with every recorded child name. Leaves inside groups are not
        /// visited.
        /// </summary>
        private void checkBoxSelectAll_CheckedChanged(object sender, EventArgs e) {
            TreeNodeCollection boxNodes = this.treeView.Nodes;
            this.treeView.AfterCheck -= new TreeViewEventHandler(treeView_AfterCheck);
            foreach (TreeNode n in boxNodes) {
                n.Checked = this.checkBoxSelectAll.Checked;
                foreach (Object m in n.Nodes) {
                    ((TreeNode)m).Checked = this.checkBoxSelectAll.Checked;
                }
            }
            this.treeView.AfterCheck += new TreeViewEventHandler(treeView_AfterCheck);

            CommandEventArgs args = CreateCommandEventArgs("UpdateSelection", 
                                                        new Dictionary<string,Object>() {
                                                            {"SelectionList", this.m_childNodeNames},
                                                            {"SelectionState", this.checkBoxSelectAll.Checked}
                                                        });
            FireViewPropertyChanged(this, args);
        }

        #endregion

        private void validateGroupButtonEnability() {
            int selectedBoxCount = 0;
            // Counts checked plain leaves and group nodes, not boxes. Two checked nodes, such as
            // Fan and Rack, enable the button; one or none disables it.
            foreach (TreeNode node in this.m_checkableNodes) {
                if (node.Checked) {
                    selectedBoxCount++;
                }
            }

            this.buttonGroupSelected.Enabled = selectedBoxCount > 1;
        }

        #region selection tree helper classes

        /// <summary>
        /// Marker type with forwarding constructors only. MixedCheckBoxesTreeView checks for this
        /// type to hide the checkbox and block checking.
        /// </summary>
        public class HiddenCheckBoxTreeNode : TreeNode {
            public HiddenCheckBoxTreeNode() { }
            public HiddenCheckBoxTreeNode(string text) : base(text) { }
            public HiddenCheckBoxTreeNode(string text, TreeNode[] children) : base(text, children) { }
            public HiddenCheckBoxTreeNode(string text, int imageIndex, int selectedImageIndex) : base(text, imageIndex, selectedImageIndex) { }
            public HiddenCheckBoxTreeNode(string text, int imageIndex, int selectedImageIndex, TreeNode[] children) :
                base(text, imageIndex, selectedImageIndex, children)
            { }

            protected HiddenCheckBoxTreeNode(System.Runtime.Serialization.SerializationInfo serializationInfo, System.Runtime.Serialization.StreamingContext context) :
                base(serializationInfo, context)
            { }
        }

        /// <summary>
        /// Tree view in which HiddenCheckBoxTreeNode items show no checkbox, while every other node
        /// keeps its checkbox.
        /// </summary>
        public class MixedCheckBoxesTreeView : TreeView {
            /// <summary>
            /// Field order follows the native tree-view TVITEM structure, so it can be marshaled by
            /// reference through SendMessage and read back from a message's LParam.
            /// </summary>
            [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
            public struct TV_ITEM {
                public int Mask;
                public IntPtr ItemHandle;
                public int State;
                public int StateMask;
                public IntPtr TextPtr;
                public int TextMax;
                public int Image;
                public int SelectedImage;
                public int Children;
                public IntPtr LParam;
            }

            /// <summary>
            /// Sends a tree-view message to this control's own window handle, passing the item
            /// structure by reference so that a get can fill it in.
            /// </summary>
            [DllImport("user32.dll", CharSet = CharSet.Auto)]
            public static extern IntPtr SendMessage(HandleRef hWnd, int msg, int wParam, ref TV_ITEM lParam);

            /// <summary>
            /// Win32 tree-view values: TVIF_STATE marks State and StateMask as valid, and
            /// TVIS_STATEIMAGEMASK selects the state-image bits that hold the checkbox image.
            /// Message codes are the 0x1100 tree-view base plus an offset.
            /// </summary>
            public const int TVIF_STATE = 0x8;
            public const int TVIS_STATEIMAGEMASK = 0xF000;
            public const int TVM_SETITEMA = ((0x1100 + 13));
            public const int TVM_SETITEM = TVM_SETITEMA;
            public const int TVM_SETITEMW = ((0x1100 + 63));
            public const int TVM_GETITEM = ((0x1100 + 12));

            protected override void WndProc(ref Message m) {
                // The base call runs first, so the native item update has already been applied
                // before the checkbox is stripped again.
                base.WndProc(ref m);
                if (m.Msg == TVM_SETITEM || m.Msg == TVM_SETITEMA || m.Msg == TVM_SETITEMW) {
                    if(this.CheckBoxes) {
                        // Reads the structure that the set-item message points to, to learn which
                        // item was just updated.
                        TV_ITEM tVItem = (TV_ITEM)m.GetLParam(typeof(TV_ITEM));
                        HideCheckBox(tVItem);
                    }
                }
            }

            /// <summary>
            /// Maps the native item to its managed node and, for hidden nodes only, reads the
            /// current state-image bits and clears them when they are non-zero. A state image index
            /// of 0 shows no checkbox.
            /// </summary>
            protected void HideCheckBox(TV_ITEM tvItem) {
                if (tvItem.ItemHandle != IntPtr.Zero) {
                    TreeNode node = TreeNode.FromHandle(this, tvItem.ItemHandle);
                    if (node is HiddenCheckBoxTreeNode) {
                        HandleRef handler = new HandleRef(this, this.Handle);
                        TV_ITEM item = new TV_ITEM();
                        item.ItemHandle = tvItem.ItemHandle;
                        item.Mask = TVIF_STATE;
                        item.StateMask = TVIS_STATEIMAGEMASK;
                        item.State = 0;
                        // A non-zero return means the get succeeded.
                        if (BoxSelectionView.MixedCheckBoxesTreeView.SendMessage(handler, TVM_GETITEM, 0, ref item).ToInt32() > 0) {
                            // The set message below re-enters WndProc. On that second pass the
                            // bits are already 0, so no further set is sent and the recursion
                            // stops.
                            if (item.State != 0) {
                                item = new TV_ITEM();
                                item.ItemHandle = tvItem.ItemHandle;
                                item.Mask = TVIF_STATE;
                                item.StateMask = TVIS_STATEIMAGEMASK;
                                item.State = 0;
                                BoxSelectionView.MixedCheckBoxesTreeView.SendMessage(handler, TVM_SETITEM, 0, ref item);
                            }
                        }
                    }
                }
            }

            protected override void OnBeforeCheck(TreeViewCancelEventArgs e) {
                // Cancel is set after the base call, so it overrides whatever BeforeCheck
                // subscribers chose for hidden nodes.
                base.OnBeforeCheck(e);
                if (e.Node is HiddenCheckBoxTreeNode) {
                    e.Cancel = true;
                }
            }
        }
        #endregion

        #region initialization
        protected override void Dispose(bool disposing) {
            // Releases the designer container, when one exists, before the base form disposes its
            // controls.
            if (disposing && (this.components != null)) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Builds a five-column, three-row layout with 8-pixel outer columns, Select All in row 0,
        /// the tree added by the constructor in row 1, and the three buttons in row 2. Select All's
        /// CheckedChanged handler is attached after Checked is set to true, so that initial value
        /// raises no event. With the control box off, the dialog is normally left through Cancel,
        /// Accept, Group Selected or Open Editor.
        /// </summary>
        private void InitializeComponent() {
            this.checkBoxSelectAll = new System.Windows.Forms.CheckBox();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonAccept = new System.Windows.Forms.Button();
            this.buttonGroupSelected = new System.Windows.Forms.Button();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // checkBoxSelectAll
            // 
            this.checkBoxSelectAll.AutoSize = true;
            this.checkBoxSelectAll.Checked = true;
            this.checkBoxSelectAll.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxSelectAll.Dock = System.Windows.Forms.DockStyle.Left;
            this.checkBoxSelectAll.Location = new System.Drawing.Point(11, 3);
            this.checkBoxSelectAll.Name = "checkBoxSelectAll";
            this.checkBoxSelectAll.Size = new System.Drawing.Size(70, 23);
            this.checkBoxSelectAll.TabIndex = 1;
            this.checkBoxSelectAll.Text = "Select All";
            this.checkBoxSelectAll.UseVisualStyleBackColor = true;
            this.checkBoxSelectAll.CheckedChanged += new System.EventHandler(this.checkBoxSelectAll_CheckedChanged);
            // 
            // buttonCancel
            // 
            this.buttonCancel.Dock = System.Windows.Forms.DockStyle.Top;
            this.buttonCancel.Location = new System.Drawing.Point(212, 261);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(66, 23);
            this.buttonCancel.TabIndex = 4;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // buttonAccept
            // 
            this.buttonAccept.Dock = System.Windows.Forms.DockStyle.Top;
            this.buttonAccept.Location = new System.Drawing.Point(110, 261);
            this.buttonAccept.Name = "buttonAccept";
            this.buttonAccept.Size = new System.Drawing.Size(96, 23);
            this.buttonAccept.TabIndex = 3;
            this.buttonAccept.Text = "Accept Selection";
            this.buttonAccept.UseVisualStyleBackColor = true;
            this.buttonAccept.Click += new System.EventHandler(this.buttonAccept_Click);
            // 
            // buttonGroupSelected
            // 
            this.buttonGroupSelected.Dock = System.Windows.Forms.DockStyle.Top;
            this.buttonGroupSelected.Location = new System.Drawing.Point(8, 261);
            this.buttonGroupSelected.Margin = new System.Windows.Forms.Padding(0, 3, 3, 3);
            this.buttonGroupSelected.Name = "buttonGroupSelected";
            this.buttonGroupSelected.Size = new System.Drawing.Size(96, 23);
            this.buttonGroupSelected.TabIndex = 2;
            this.buttonGroupSelected.Text = "Group Selected";
            this.buttonGroupSelected.UseVisualStyleBackColor = true;
            this.buttonGroupSelected.Click += new System.EventHandler(this.buttonGroupSelected_Click);
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 5;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 8F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 8F));
            this.tableLayoutPanel1.Controls.Add(this.checkBoxSelectAll, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.buttonCancel, 3, 2);
            this.tableLayoutPanel1.Controls.Add(this.buttonAccept, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.buttonGroupSelected, 1, 2);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.41732F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 88.58268F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(284, 293);
            this.tableLayoutPanel1.TabIndex = 6;
            // 
            // BoxSelectionView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.AutoScrollMargin = new System.Drawing.Size(5, 5);
            this.AutoScrollMinSize = new System.Drawing.Size(5, 5);
            this.BackColor = System.Drawing.SystemColors.Window;
            this.ClientSize = new System.Drawing.Size(284, 293);
            this.ControlBox = false;
            this.Controls.Add(this.tableLayoutPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(300, 800);
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(300, 300);
            this.Name = "BoxSelectionView";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Selection";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// Its state drives checkBoxSelectAll_CheckedChanged, which copies it to every box and its
        /// direct children.
        /// </summary>
        private CheckBox checkBoxSelectAll;
        private Button buttonCancel;
        private Button buttonAccept;
        /// <summary>
        /// Enabled state is managed by validateGroupButtonEnability.
        /// </summary>
        private Button buttonGroupSelected;
        /// <summary>
        /// Hosts the designer controls; the constructor adds the tree into row 1.
        /// </summary>
        private TableLayoutPanel tableLayoutPanel1;

        #endregion
    }
}
