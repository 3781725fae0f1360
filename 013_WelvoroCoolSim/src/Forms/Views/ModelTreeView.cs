/*
 * Shows a dialog holding a checkable tree built from an "UpdateAndShowDialog" command, and reports
 * what the user does as commands through FireViewPropertyChanged. The command's three-level
 * dictionary of root key, group descriptor key and child names becomes root, group and leaf nodes.
 * Check changes are pushed up or down one level and sent as "UpdateSelection". Hovering a node
 * whose text is in m_childNodeNames highlights it and pops up a button bar. m_activeNode, set on
 * every mouse move and replaced by the hide and show buttons, is the node that the bar buttons and
 * double-click act on.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.UserControls;

using System.Drawing;

namespace Welvoro.CoolSim.Forms.Views
{
	public class ModelTreeView : ViewBase
	{
		#region Class Member Declarations
		/// <summary>
		/// Every group descriptor key and child name added by buildSelectionTree, without
		/// duplicates; root keys are not included. Being in this list is what lets a node be
		/// highlighted, get the bar, open the editor or be hidden, and Select All sends this list
		/// as it stands.
		/// </summary>
		private List<String> m_childNodeNames;
		/// <summary>
		/// Nodes created with a checked box; hiding a node removes it from this list and showing it
		/// again outside a group adds the new plain node.
		/// </summary>
		private List<TreeNode> m_checkableNodes = new List<TreeNode>();
		/// <summary>
		/// The node painted with the hover colour, kept so the next move or Leave can restore its
		/// background.
		/// </summary>
		private TreeNode m_lastHighlightedNode;
		/// <summary>
		/// Node under the pointer at the last mouse move, or null when the pointer is over no node;
		/// the bar handlers replace it with the node they insert.
		/// </summary>
		private TreeNode m_activeNode;
		/// <summary>
		/// Created in code rather than by the designer, then sized and added to the group box in
		/// the constructor.
		/// </summary>
		private BoxSelectionView.MixedCheckBoxesTreeView treeView = new BoxSelectionView.MixedCheckBoxesTreeView();
		private CommandGroupControl m_commandGroup = new CommandGroupControl();
		#endregion

		#region Constructor(s)
		public ModelTreeView(ICommContext context)
			: base(context)
		{
			m_childNodeNames = new List<string>();

			// Must run before groupBoxModelTree is used below, because InitializeComponent is what
			// creates it.
			InitializeComponent();

			treeView.CheckBoxes = true;
			treeView.Location = new Point(3, 32);
			treeView.Size = new Size(271, 224);
			treeView.ItemHeight = 19;
			treeView.Indent = 20;
			groupBoxModelTree.Controls.Add(treeView);
		}
		#endregion

		#region Event Handler(s)
		/// <summary>
		/// Only "UpdateAndShowDialog" is handled; every other command name is ignored.
		/// </summary>
		public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
		{
			if (args.CommandName == "UpdateAndShowDialog")
			{
				// A missing or mistyped "SelectionData" entry is ignored quietly, and no dialog is
				// shown.
				updateAndShowDialog(args.Data);
			}
		}
		#endregion

		#region Methods
		#region Command Event Handling Related Methods
		/// <summary>
		/// Builds the tree, then the button bar, then calls ShowDialog; the entry must be exactly
		/// this nested dictionary type to pass the is check.
		/// </summary>
		private void updateAndShowDialog(Dictionary<String, Object> data)
		{
			if (data.ContainsKey("SelectionData") && 
				data["SelectionData"] is Dictionary<String, Dictionary<String, HashSet<String>>>)
			{
				Dictionary<String, Dictionary<String, HashSet<String>>> selectionData = 
					(data["SelectionData"]) as Dictionary<String, Dictionary<String, HashSet<String>>>;

				buildSelectionTree(selectionData);

				createCommandGroupsControl();

				ShowDialog();
			}
		}
		#endregion

		#region Other Non Event Handling Methods
		/// <summary>
		/// Nodes are appended to what the tree already holds. Example: {"Pumps": {"Loop A":
		/// {"P1","P2"}, "Spare": {}}} gives root "Pumps", a group "Loop A" tagged "GroupNode" whose
		/// children P1 and P2 are HiddenCheckBoxTreeNode, and a plain checked leaf "Spare";
		/// m_childNodeNames gains P1, P2, Loop A and Spare.
		/// </summary>
		private void buildSelectionTree(Dictionary<String, Dictionary<String, HashSet<String>>> treeData)
		{
			this.SuspendLayout();

			foreach (String parentNodeKey in treeData.Keys)
			{
				TreeNode parentNode = treeView.Nodes.Add(parentNodeKey, parentNodeKey);
				parentNode.Tag = parentNodeKey;
				parentNode.Checked = true;

				Dictionary<String, HashSet<String>> subNodeData = treeData[parentNodeKey];

				foreach (String groupDescriptorNodeKey in subNodeData.Keys)
				{
					HashSet<String> childNodeNames = subNodeData[groupDescriptorNodeKey];
					// An empty name set makes the descriptor a plain leaf with no "GroupNode" tag,
					// so it later gets all the bar buttons.
					if (childNodeNames.Count <= 0)
					{
						TreeNode groupDescriptorNode = new TreeNode(groupDescriptorNodeKey);
						groupDescriptorNode.Checked = true;
						m_checkableNodes.Add(groupDescriptorNode);
						parentNode.Nodes.Add(groupDescriptorNode);

						if (!m_childNodeNames.Contains(groupDescriptorNodeKey))
						{
							m_childNodeNames.Add(groupDescriptorNodeKey);
						}
					}
					else
					{
						TreeNode groupDescriptorNode = parentNode.Nodes.Add(groupDescriptorNodeKey, groupDescriptorNodeKey);
						groupDescriptorNode.Checked = true;
						m_checkableNodes.Add(groupDescriptorNode);
						// This tag makes treeView_MouseMove hide bar controls 1 to 4, and makes
						// the show handlers rebuild children of this node as
						// HiddenCheckBoxTreeNode.
						groupDescriptorNode.Tag = "GroupNode";

						foreach (String childNodeName in childNodeNames)
						{
							HiddenCheckBoxTreeNode childNode = new HiddenCheckBoxTreeNode(childNodeName);
							groupDescriptorNode.Nodes.Add(childNode);

							if (!m_childNodeNames.Contains(childNodeName))
							{
								m_childNodeNames.Add(childNodeName);
							}
						}

						if (!m_childNodeNames.Contains(groupDescriptorNodeKey))
						{
							m_childNodeNames.Add(groupDescriptorNodeKey);
						}
					}
				}
			}

			treeView.ExpandAll();
			// Handlers are attached only after every node has been created with Checked set, so
			// building the tree sends no UpdateSelection.
			treeView.AfterCheck += new TreeViewEventHandler(treeView_AfterCheck);
			treeView.Leave += new EventHandler(treeView_Leave);
			treeView.MouseMove += new MouseEventHandler(treeView_MouseMove);
			treeView.NodeMouseDoubleClick += new TreeNodeMouseClickEventHandler(treeView_NodeMouseDoubleClick);

			this.ResumeLayout(false);
		}

		private void createCommandGroupsControl()
		{
			// Parented to the tree, so the Location set from node Bounds is in tree coordinates;
			// it stays hidden until a node is hovered.
			m_commandGroup.Parent = treeView;
			m_commandGroup.Visible = false;

			Image apperanceIcon = Context.CurrentApplication.GetResourceAsImage("Open_Editor_Window_48x48.png");
			m_commandGroup.AddButton("Open Editor", apperanceIcon, openEditorButton_Click);
			m_commandGroup.AddSeprator();

			apperanceIcon = Context.CurrentApplication.GetResourceAsImage("Hide_Object_48x48.png");
			m_commandGroup.AddButton("Hide Selected", apperanceIcon, hideButton_Click);

			apperanceIcon = Context.CurrentApplication.GetResourceAsImage("Nearly_Hide_Object_48x48.png");
			m_commandGroup.AddButton("Nearly Hide Selected", apperanceIcon, nearlyHideButton_Click);

			apperanceIcon = Context.CurrentApplication.GetResourceAsImage("Show_Object_48x48.png");
			m_commandGroup.AddButton("Show Selected", apperanceIcon, showButton_Click);
		}
		#endregion

		#region Command Group Button Event Handlling Methods
		private void openEditorButton_Click(object sender, EventArgs e)
		{
			fireOpenEditor();
		}

		/// <summary>
		/// Replaces the hovered node with a grey HiddenCheckBoxTreeNode at the same position, hides
		/// the bar and sends "HideObject" with the node text.
		/// </summary>
		private void hideButton_Click(object sender, EventArgs e)
		{
			if ((m_activeNode != null) && m_childNodeNames.Contains(m_activeNode.Text))
			{
				HiddenCheckBoxTreeNode hiddenNewNode = new HiddenCheckBoxTreeNode();

				hiddenNewNode.Text = m_activeNode.Text;
				hiddenNewNode.ForeColor = Color.LightGray;

				if (m_checkableNodes.Contains(m_activeNode))
				{
					m_checkableNodes.Remove(m_activeNode);
				}

				TreeNode parentTreeNode = m_activeNode.Parent;
				// The index is read before removal so the replacement goes back into the same
				// slot.
				Int32 nodeIndex = parentTreeNode.Nodes.IndexOf(m_activeNode);

				parentTreeNode.Nodes.Remove(m_activeNode);
				parentTreeNode.Nodes.Insert(nodeIndex, hiddenNewNode);

				// Points at the replacement so a later button press acts on a node that is still
				// in the tree.
				m_activeNode = hiddenNewNode;

				if (m_commandGroup != null && m_commandGroup.Visible)
				{
					m_commandGroup.Visible = false;
				}

				CommandEventArgs commandArgs = 
					CreateCommandEventArgs("HideObject",
					new Dictionary<String, Object>() { { "SelectedObjectName", m_activeNode.Text } });

				FireViewPropertyChanged(this, commandArgs);
			}
		}

		/// <summary>
		/// Only a HiddenCheckBoxTreeNode is swapped back to black text: under a "GroupNode" parent
		/// it stays a HiddenCheckBoxTreeNode, elsewhere it becomes a plain checked TreeNode.
		/// "NearlyHideObject" is sent whether or not a swap happened.
		/// </summary>
		private void nearlyHideButton_Click(object sender, EventArgs e)
		{
			if ((m_activeNode == null) || !m_childNodeNames.Contains(m_activeNode.Text))
			{
				return;
			}

			if (m_activeNode is HiddenCheckBoxTreeNode)
			{
				TreeNode parentTreeNode = m_activeNode.Parent;
				TreeNode newNode = null;
				Int32 nodeIndex = parentTreeNode.Nodes.IndexOf(m_activeNode);

				if (parentTreeNode.Tag != null && parentTreeNode.Tag.ToString() == "GroupNode")
				{
					newNode = new HiddenCheckBoxTreeNode();
					newNode.Text = m_activeNode.Text;
					newNode.ForeColor = Color.Black;
				}
				else
				{
					newNode = new TreeNode();
					newNode.Text = m_activeNode.Text;
					newNode.ForeColor = Color.Black;

					if (!m_checkableNodes.Contains(newNode))
					{
						m_checkableNodes.Add(newNode);
					}

					newNode.Checked = true;
				}
				parentTreeNode.Nodes.Remove(m_activeNode);
				parentTreeNode.Nodes.Insert(nodeIndex, newNode);

				m_activeNode = newNode;

			}

			if (m_commandGroup != null && m_commandGroup.Visible)
			{
				m_commandGroup.Visible = false;
			}

			CommandEventArgs commandArgs =
				CreateCommandEventArgs("NearlyHideObject",
				new Dictionary<String, Object>() { { "SelectedObjectName", m_activeNode.Text } });

			FireViewPropertyChanged(this, commandArgs);
		}

		/// <summary>
		/// Performs the same node swap as nearlyHideButton_Click and differs only in sending
		/// "ShowObject".
		/// </summary>
		private void showButton_Click(object sender, EventArgs e)
		{
			if ((m_activeNode == null) || !m_childNodeNames.Contains(m_activeNode.Text))
			{
				return;
			}

			if (m_activeNode is HiddenCheckBoxTreeNode)
			{
				TreeNode parentTreeNode = m_activeNode.Parent;
				TreeNode newNode = null;
				Int32 nodeIndex = parentTreeNode.Nodes.IndexOf(m_activeNode);

				if (parentTreeNode.Tag != null && parentTreeNode.Tag.ToString() == "GroupNode")
				{
					newNode = new HiddenCheckBoxTreeNode();
					newNode.Text = m_activeNode.Text;
					newNode.ForeColor = Color.Black;
				}
				else
				{
					newNode = new TreeNode();
					newNode.Text = m_activeNode.Text;
					newNode.ForeColor = Color.Black;

					if (!m_checkableNodes.Contains(newNode))
					{
						m_checkableNodes.Add(newNode);
					}

					newNode.Checked = true;
				}
				parentTreeNode.Nodes.Remove(m_activeNode);
				parentTreeNode.Nodes.Insert(nodeIndex, newNode);

				m_activeNode = newNode;

			}

			if (m_commandGroup != null && m_commandGroup.Visible)
			{
				m_commandGroup.Visible = false;
			}

			CommandEventArgs commandArgs =
				CreateCommandEventArgs("ShowObject",
				new Dictionary<String, Object>() { { "SelectedObjectName", m_activeNode.Text } });

			FireViewPropertyChanged(this, commandArgs);
		}
		#endregion

		#region Event Handlers
		/// <summary>
		/// Every check change made while this handler is attached, whether by the user or by code,
		/// goes through manageSelection.
		/// </summary>
		private void treeView_AfterCheck(object sender, TreeViewEventArgs e)
		{
			manageSelection(e.Node);
		}

		private void treeView_Leave(object sender, EventArgs e)
		{
			m_commandGroup.Visible = false;

			if (m_lastHighlightedNode != null)
			{
				m_lastHighlightedNode.BackColor = treeView.BackColor;
			}
		}

		/// <summary>
		/// GetNodeAt matches the whole row, so the Bounds test narrows the hover to the label's
		/// width. Example: a label spanning x 40 to 90 with the pointer at x 200 finds the node but
		/// fails the test, so the highlight is cleared and the bar hidden, while m_activeNode still
		/// holds that node.
		/// </summary>
		private void treeView_MouseMove(object sender, MouseEventArgs e)
		{
			m_activeNode = treeView.GetNodeAt(e.X, e.Y);

			if (m_activeNode != null)
			{
				if (m_childNodeNames.Contains(m_activeNode.Text))
				{
					if ((m_activeNode.Bounds.Right >= e.X) && (m_activeNode.Bounds.Left <= e.X))
					{
						if (m_lastHighlightedNode != null)
						{
							m_lastHighlightedNode.BackColor = treeView.BackColor;
						}

						m_lastHighlightedNode = m_activeNode;

						m_activeNode.BackColor = Color.FromArgb(255, 142, 180, 227);

						m_commandGroup.Location = new Point(m_activeNode.Bounds.Left, m_activeNode.Bounds.Bottom);
						m_commandGroup.Visible = true;

						// Group nodes show only the bar controls outside indexes 1 to 4; every
						// other listed node shows them all.
						if (m_activeNode.Tag != null && m_activeNode.Tag.ToString() == "GroupNode")
						{
							m_commandGroup.HideControl(1);
							m_commandGroup.HideControl(2);
							m_commandGroup.HideControl(3);
							m_commandGroup.HideControl(4);
						}
						else
						{
							m_commandGroup.ShowControl(1);
							m_commandGroup.ShowControl(2);
							m_commandGroup.ShowControl(3);
							m_commandGroup.ShowControl(4);
						}
					}
					else
					{
						if (m_lastHighlightedNode != null)
						{
							m_lastHighlightedNode.BackColor = treeView.BackColor;
						}
						m_activeNode.BackColor = treeView.BackColor;
						m_commandGroup.Visible = false;
					}
				}
				else
				{
					if (m_lastHighlightedNode != null)
					{
						m_lastHighlightedNode.BackColor = treeView.BackColor;
					}
					m_commandGroup.Visible = false;
				}
			}
			else
			{
				if (m_lastHighlightedNode != null)
				{
					m_lastHighlightedNode.BackColor = treeView.BackColor;
				}
				m_commandGroup.Visible = false;
			}
		}

		/// <summary>
		/// Acts on m_activeNode from the last mouse move, not on e.Node.
		/// </summary>
		private void treeView_NodeMouseDoubleClick(Object sender, TreeNodeMouseClickEventArgs e)
		{
			fireOpenEditor();
		}

		/// <summary>
		/// Hides the form before sending "OpenEditor" and then closes it; nodes not in
		/// m_childNodeNames do nothing.
		/// </summary>
		private void fireOpenEditor()
		{
			if ((m_activeNode != null) && m_childNodeNames.Contains(m_activeNode.Text))
			{
				this.Visible = false;

				CommandEventArgs commandArgs =
					CreateCommandEventArgs("OpenEditor",
					new Dictionary<String, Object>() { { "SelectedObjectName", m_activeNode.Text } });

				FireViewPropertyChanged(this, commandArgs);

				Close();
			}
		}

		/// <summary>
		/// A leaf that has a parent is handled at child level. Roots, and nodes with children, are
		/// handled at parent level, including a root with no children, which sends an empty list.
		/// </summary>
		private void manageSelection(TreeNode treeNode)
		{
			if (treeNode.Nodes.Count == 0 && treeNode.Parent != null)
			{
				manageChildLevelSelection(treeNode);
			}
			else
			{
				manageParentLevelSelection(treeNode);
			}
		}

		/// <summary>
		/// Sends only this node's name, then checks the parent only if every sibling is checked.
		/// </summary>
		private void manageChildLevelSelection(TreeNode treeNode)
		{
			List<String> selectionList = new List<String>();
			selectionList.Add(treeNode.Text);

			CommandEventArgs commandEventArgs =
					CreateCommandEventArgs("UpdateSelection",
					new Dictionary<String, Object>()
						{
							{"SelectionList", selectionList},
							{"SelectionState", treeNode.Checked}
						});

			FireViewPropertyChanged(this, commandEventArgs);

			TreeNodeCollection siblingNodes = treeNode.Parent.Nodes;
			bool allSiblingSelected = true;
			foreach (TreeNode siblingNode in siblingNodes)
			{
				if (!siblingNode.Checked)
				{
					allSiblingSelected = false;
					break;
				}
			}
			// Removing a new delegate works because delegates compare equal by target and method;
			// detaching here keeps the parent's change from re-entering manageSelection and
			// sending a second update.
			treeView.AfterCheck -= new TreeViewEventHandler(treeView_AfterCheck);
			treeNode.Parent.Checked = allSiblingSelected;
			treeView.AfterCheck += new TreeViewEventHandler(treeView_AfterCheck);
		}

		/// <summary>
		/// Copies the state to direct children only, so unchecking root "Pumps" unchecks "Loop A"
		/// and "Spare" but not P1 and P2, and sends ["Loop A","Spare"] with false. The handler
		/// stays detached until the node's own parent has been recomputed from its siblings, and
		/// the command is sent after that.
		/// </summary>
		private void manageParentLevelSelection(TreeNode treeNode)
		{
			this.treeView.AfterCheck -= new TreeViewEventHandler(treeView_AfterCheck);

			List<String> selectionList = new List<String>();
			foreach (TreeNode childNode in treeNode.Nodes)
			{
				childNode.Checked = treeNode.Checked;
				selectionList.Add(childNode.Text);
			}

			TreeNode parentNode = treeNode.Parent;
			if (parentNode != null)
			{
				parentNode.Checked = true;
				foreach (TreeNode siblingNode in parentNode.Nodes)
				{
					if (!siblingNode.Checked)
					{
						parentNode.Checked = false;
						break;
					}
				}
			}

			this.treeView.AfterCheck += new TreeViewEventHandler(treeView_AfterCheck);

			CommandEventArgs commandEventArgs =
					CreateCommandEventArgs("UpdateSelection",
					new Dictionary<String, Object>()
						{
							{"SelectionList", selectionList},
							{"SelectionState", treeNode.Checked}
						});

			FireViewPropertyChanged(this, commandEventArgs);
		}

		private void buttonClose_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void buttonRefresh_Click(object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Sets roots and their direct children with AfterCheck detached, then sends the
		/// m_childNodeNames list object itself with the box state.
		/// </summary>
		private void checkBoxSelectAll_CheckedChanged(object sender, EventArgs e)
		{
			TreeNodeCollection rootNodes = treeView.Nodes;

			this.treeView.AfterCheck -= new TreeViewEventHandler(treeView_AfterCheck);
			foreach (TreeNode rootNode in rootNodes)
			{
				rootNode.Checked = checkBoxSelectAll.Checked;

				foreach (TreeNode childNode in rootNode.Nodes)
				{
					childNode.Checked = checkBoxSelectAll.Checked;
				}
			}
			this.treeView.AfterCheck += new TreeViewEventHandler(treeView_AfterCheck);

			CommandEventArgs commandEventArgs =
					CreateCommandEventArgs("UpdateSelection",
					new Dictionary<String, Object>()
						{
							{"SelectionList", m_childNodeNames},
							{"SelectionState", checkBoxSelectAll.Checked}
						});

			FireViewPropertyChanged(this, commandEventArgs);
		}
		#endregion
		#endregion

		#region Overriden Methods
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Designer generated code
		private IContainer components = null;
		private System.Windows.Forms.GroupBox groupBoxModelTree;
		private System.Windows.Forms.CheckBox checkBoxSelectAll;
		private System.Windows.Forms.Button buttonClose;
		private System.Windows.Forms.Button buttonRefresh;

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.groupBoxModelTree = new System.Windows.Forms.GroupBox();
			this.checkBoxSelectAll = new System.Windows.Forms.CheckBox();
			this.buttonClose = new System.Windows.Forms.Button();
			this.buttonRefresh = new System.Windows.Forms.Button();
			this.groupBoxModelTree.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupBoxModelTree
			// 
			this.groupBoxModelTree.Controls.Add(this.checkBoxSelectAll);
			this.groupBoxModelTree.Location = new System.Drawing.Point(4, -1);
			this.groupBoxModelTree.Name = "groupBoxModelTree";
			this.groupBoxModelTree.Size = new System.Drawing.Size(277, 259);
			this.groupBoxModelTree.TabIndex = 0;
			this.groupBoxModelTree.TabStop = false;
			// 
			// checkBoxSelectAll
			// 
			this.checkBoxSelectAll.AutoSize = true;
			this.checkBoxSelectAll.Location = new System.Drawing.Point(9, 17);
			this.checkBoxSelectAll.Name = "checkBoxSelectAll";
			this.checkBoxSelectAll.Size = new System.Drawing.Size(70, 17);
			this.checkBoxSelectAll.TabIndex = 2;
			this.checkBoxSelectAll.Text = "Select All";
			this.checkBoxSelectAll.UseVisualStyleBackColor = true;
			this.checkBoxSelectAll.CheckedChanged += new System.EventHandler(this.checkBoxSelectAll_CheckedChanged);
			// 
			// buttonClose
			// 
			this.buttonClose.Location = new System.Drawing.Point(215, 263);
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.Size = new System.Drawing.Size(66, 23);
			this.buttonClose.TabIndex = 5;
			this.buttonClose.Text = "Close";
			this.buttonClose.UseVisualStyleBackColor = true;
			this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
			// 
			// buttonRefresh
			// 
			this.buttonRefresh.Location = new System.Drawing.Point(4, 263);
			this.buttonRefresh.Name = "buttonRefresh";
			this.buttonRefresh.Size = new System.Drawing.Size(66, 23);
			this.buttonRefresh.TabIndex = 6;
			this.buttonRefresh.Text = "Refresh";
			this.buttonRefresh.UseVisualStyleBackColor = true;
			this.buttonRefresh.Click += new System.EventHandler(this.buttonRefresh_Click);
			// 
			// ModelTreeView
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(284, 293);
			this.ControlBox = false;
			this.Controls.Add(this.buttonRefresh);
			this.Controls.Add(this.buttonClose);
			this.Controls.Add(this.groupBoxModelTree);
			this.Name = "ModelTreeView";
			this.Text = "Model Tree Viewer";
			this.groupBoxModelTree.ResumeLayout(false);
			this.groupBoxModelTree.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
