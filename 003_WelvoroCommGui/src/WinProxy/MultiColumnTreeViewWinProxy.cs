using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using Ai.Control;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.WinProxy {
	/// <summary>
	/// MultiColumnTree-based extension of WinFormsTreeView class.
	/// </summary>
	public class MultiColumnTreeViewWinProxy : TreeViewWinProxy, IMultiColumnTreeProxy {


		#region Constructors
		#region Private Data Members

		/// <summary>Cast to a grapahical reference.</summary>
		private ExtendedMultiColumnTreeView m_multtree;

		/// <summary>Flag to indicate if TreeView events are attached.</summary>
		private bool m_isMultiTreeAttached;

		#endregion // Private Data Members
		#region Public Properties

		/// <summary>Debugging information.</summary>
		[Category("DEBUG"),
		Description("Debugging information.")]
		public bool IsMultiTreeAttached {
			get { return m_isMultiTreeAttached; }
		}

		#region Has-/Can- type properties

		/// <summary>Indicates whether element CAN have a label.</summary>
		/// <value>Value of read-only canHaveLabel property.</value>
		public override bool CanHaveLabel {
			get { return true; }
		}

		/// <summary>Indicates whether element has visible.</summary>
		/// <value>Value of read-only hasVisible property.</value>
		public override bool HasVisible {
			get { return true; }
		}

		/// <summary>Indicates whether element has enabled.</summary>
		/// <value>Value of read-only hasEnabled property.</value>
		public override bool HasEnabled {
			get { return true; }
		}

		/// <summary>Indicates whether element has expanded.</summary>
		/// <value>Value of read-only hasExpanded property.</value>
		public override bool HasExpanded {
			get { return true; }
		}

		/// <summary>Indicates whether element has checked.</summary>
		/// <value>Value of read-only hasChecked property.</value>
		public override bool HasChecked {
			get { return true; }
		}

		/// <summary>Indicates whether element has selected.</summary>
		/// <value>Value of read-only hasSelected property.</value>
		public override bool HasSelected {
			get { return true; }
		}

		/// <summary>Indicates whether element has text font.</summary>
		/// <value>Value of read-only hasTextFont property.</value>
		public override bool HasTextFont {
			get { return true; }
		}

		/// <summary>Indicates whether element has text color.</summary>
		/// <value>Value of read-only hasTextColor property.</value>
		public override bool HasTextColor {
			get { return true; }
		}

		/// <summary>Indicates whether element has mouse event functionality.</summary>
		/// <remarks>If this is false, the VS.NET Properties window will fail to see
		/// mouse events</remarks>
		/// <value>Value of read-only hasMouseEvents property.</value>
		public override bool HasMouseEvents {
			get { return true; }
		}

		/// <summary>Indicates whether element has mouse move event support.</summary>
		/// <remarks>This property can be inherently dependent upon HasMouseEvents:
		///     this depends upon the specific container implementation.</remarks>
		/// <value>Value of read-only hasMouseMoveEvents property.</value>
		public override bool HasMouseMoveEvents {
			get { return true; }
		}

		/// <summary>Indicates whether element has keystroke event functionality.</summary>
		/// <remarks>If this is false, the CONTROL will fail to see
		/// keyboard events.</remarks>
		/// <value>Value of read-only hasKeyStrokeEvents property.</value>
		public override bool HasKeyStrokeEvents {
			get { return true; }
		}

		/// <summary>Indicates whether control CAN INITIATE a drag-and-drop operation.</summary>
		public override bool CanInitiateDragAndDrop {
			get { return true; }
		}

		/// <summary>Indicates whether control CAN HANDLE a drag-and-drop operation.</summary>
		public override bool CanHandleDragAndDrop {
			get { return true; }
		}

		#endregion // Has-/Can- type Properties
		#endregion // Public Properties
		#endregion // Constructors
		#region Methods

		/// <summary>
		/// m_imageNames must exist before construction, because base code may fill it.
		/// </summary>
		public MultiColumnTreeViewWinProxy() {
			m_imageNames = new List<string>();
		}

		// various events
		protected override void constructControls() {
			m_multtree = new ExtendedMultiColumnTreeView();
			// Layout stays suspended from construction until DoLayout resumes it, so nodes and
			// columns added in between do not each trigger a relayout.
			m_multtree.SuspendLayout();

			m_control = m_multtree;

			base.constructControls();
		}

		protected override void initializeControls() {
		}

		public override void Reset() {
			base.Reset();
		}

		public override void Refresh() {
			base.Refresh();
		}

		/// <summary>
		/// The base layout runs first, then the suspended layout is resumed and hasDoneLayout is
		/// set. Calling it before constructControls skips the resume.
		/// </summary>
		public override void DoLayout() {
			base.DoLayout();

			if (m_multtree != null) {
				m_multtree.ResumeLayout(true);
				hasDoneLayout = true;
			}
		}

		public override void AttachEvents(ControlProxyMethods attacher) {
			base.AttachEvents(attacher);

			// The flag keeps handlers from being added twice; DetachEvents must remove the same
			// set, or the tree keeps calling this proxy.
			if (CanAttach() && (!m_isMultiTreeAttached)) {
				m_isMultiTreeAttached = true;
				m_isActive = true;

				m_multtree.AfterCheck += new MultiColumnTree.AfterCheckEventHandler(m_multtree_AfterCheck);
				m_multtree.AfterCollapse += new MultiColumnTree.AfterCollapseEventHandler(m_multtree_AfterCollapse);
				m_multtree.AfterExpand += new MultiColumnTree.AfterExpandEventHandler(m_multtree_AfterExpand);
				m_multtree.AfterSelect += new MultiColumnTree.AfterSelectEventHandler(m_multtree_AfterSelect);
				m_multtree.BeforeExpand += new MultiColumnTree.BeforeExpandEventHandler(m_multtree_BeforeExpand);
				m_multtree.NodeMouseDown += new MultiColumnTree.NodeMouseDownEventHandler(m_multtree_NodeMouseDown);
				m_multtree.NodeMouseHover += new MultiColumnTree.NodeMouseHoverEventHandler(m_multtree_NodeMouseHover);
				m_multtree.NodeMouseLeave += new MultiColumnTree.NodeMouseLeaveEventHandler(m_multtree_NodeMouseLeave);
				m_multtree.NodeMouseUp += new MultiColumnTree.NodeMouseUpEventHandler(m_multtree_NodeMouseUp);
				m_multtree.SelectedNodeChanged += new MultiColumnTree.SelectedNodeChangedEventHandler(m_multtree_SelectedNodeChanged);
			}
		}

		public override void DetachEvents(ControlProxyMethods detacher) {
			base.DetachEvents(detacher);

			if (CanDetach() && (m_isMultiTreeAttached)) {
				m_isMultiTreeAttached = false;
				m_isActive = false;

				m_multtree.AfterCheck -= new MultiColumnTree.AfterCheckEventHandler(m_multtree_AfterCheck);
				m_multtree.AfterCollapse -= new MultiColumnTree.AfterCollapseEventHandler(m_multtree_AfterCollapse);
				m_multtree.AfterExpand -= new MultiColumnTree.AfterExpandEventHandler(m_multtree_AfterExpand);
				m_multtree.AfterSelect -= new MultiColumnTree.AfterSelectEventHandler(m_multtree_AfterSelect);
				m_multtree.BeforeExpand -= new MultiColumnTree.BeforeExpandEventHandler(m_multtree_BeforeExpand);
				m_multtree.NodeMouseDown -= new MultiColumnTree.NodeMouseDownEventHandler(m_multtree_NodeMouseDown);
				m_multtree.NodeMouseHover -= new MultiColumnTree.NodeMouseHoverEventHandler(m_multtree_NodeMouseHover);
				m_multtree.NodeMouseLeave -= new MultiColumnTree.NodeMouseLeaveEventHandler(m_multtree_NodeMouseLeave);
				m_multtree.NodeMouseUp -= new MultiColumnTree.NodeMouseUpEventHandler(m_multtree_NodeMouseUp);
				m_multtree.SelectedNodeChanged -= new MultiColumnTree.SelectedNodeChangedEventHandler(m_multtree_SelectedNodeChanged);
			}
		}

		private void m_multtree_SelectedNodeChanged(object sender, EventArgs e) {
		}

		/// <summary>
		/// A right-button release is reported as RightRelease, and only once a node has
		/// been selected through AfterSelect.
		/// </summary>
		private void m_multtree_NodeMouseUp(object sender, TreeNodeMouseEventArgs e) {
			if(e.Button == MouseButtons.Right && !string.IsNullOrEmpty(SelectedId) && this.m_node != null)
			{
				Dictionary<string, object> mouseData = this.parseEventData(e);
				this.m_node.FireMouseAction(MouseActions.RightRelease, mouseData, true);
			}

		}

		private void m_multtree_NodeMouseLeave(object sender, TreeNodeEventArgs e) {
		}

		private void m_multtree_NodeMouseHover(object sender, TreeNodeEventArgs e) {
		}

		private void m_multtree_NodeMouseDown(object sender, TreeNodeMouseEventArgs e) {
		}

		private void m_multtree_AfterSelect(object sender, TreeNodeEventArgs e) {
			// The sender is taken to be the selected node, and its Tag must be a TreeItemViewSpec;
			// any other sender or tag throws here.
			SelectedId = ((TreeItemViewSpec)((System.Windows.Forms.TreeNode)sender).Tag).GUID;
			m_node = ((TreeItemViewSpec)((System.Windows.Forms.TreeNode)sender).Tag);

			Selected = true;
			this.ViewSpec.FireSelected(true);
		}

		private void m_multtree_AfterExpand(object sender, TreeNodeEventArgs e) {
		}

		private void m_multtree_BeforeExpand(object sender, TreeNodeEventArgs e) {
		}

		private void m_multtree_AfterCollapse(object sender, TreeNodeEventArgs e) {
		}

		private void m_multtree_AfterCheck(object sender, TreeNodeEventArgs e) {
		}
		public override ITreeNode GetNewTreeNode()
		{
			return m_multtree.GetNewTreeNode();
		}

		/// <summary>
		/// A tree item's proxy brings its node, which goes among the tree's top nodes once.
		/// </summary>
		public override void Add(IControlProxy child) {
			base.Add(child);
			if (m_multtree != null && child.RawControl is ITreeNode && !m_multtree.NodeCollection.Contains(child.RawControl))
				m_multtree.NodeCollection.Add(child.RawControl);
		}


		#region Treeview Proxy Methods

		public void InstallDependencyGroup(string groupName, IDataDependencyComm depends, ICommContext context)
		{
		}

		public void UninstallDependencyGroup(string groupName, ICommContext context)
		{
		}

		#endregion // Tree View Proxy Methods


		#endregion // Methods
	}
}
