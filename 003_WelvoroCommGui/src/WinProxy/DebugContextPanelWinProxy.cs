/*
 * Builds a panel for inspecting and editing named contexts: a group box holding a read-only object
 * text box, a combo box of context names and a Type/Name/Value grid bound to a DataTable, plus
 * Add, Remove, Apply Current and Save buttons below it. Controls are created in constructControls,
 * the group box and buttons are placed on the panel in initializeControls, and everything is
 * sized, bound and wired in initializeComponents when the proxy is added to a parent; DoLayout
 * then resumes the layout suspended at construction. Refresh picks the comm object to show, stores
 * its current context under "Current" in m_contextList, and reloads the combo box and grid. Each
 * button edits the context chosen in the combo box, or makes it the session's current context,
 * then rebuilds the grid.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Data;
using System.Linq;
using WeifenLuo.WinFormsUI.Docking;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class DebugContextPanelWinProxy : PanelWinProxy
	{
		#region Variables
		
		/// <summary>
		/// Middle link of the binding chain set in initializeComponents: m_eventData feeds
		/// m_bindingSource, which feeds contextDataBindingSource through the "ContextData" member.
		/// </summary>
		private BindingSource m_bindingSource;

		private GroupBox groupBox1;
		private Button m_addContextBtn;
		private Label label6;
		private ComboBox m_contextNameCmb;
		private Button m_setCurrentBtn;
		private Button m_applyContext;
		private Button m_removeContextBtn;
		private Label label9;
		private TextBox m_contextObjectTxt;
		private DataGridView m_contextGrid;
		private BindingSource contextDataBindingSource;

		/// <summary>
		/// Rows are (Type, Name, Value) strings, with Type being "Object" or "Data"; the table is
		/// named "ContextData" so RefreshContextGrid can find it in m_eventData.
		/// </summary>
		private DataTable m_contextTable;
		private DataColumn dataColumn16;
		private DataColumn dataColumn17;
		private DataColumn dataColumn18;
		private DataGridViewTextBoxColumn typeDataGridViewTextBoxColumn1;
		private DataGridViewTextBoxColumn nameDataGridViewTextBoxColumn3;
		private DataGridViewTextBoxColumn valueDataGridViewTextBoxColumn2;
		private DataSet m_eventData;
		
		/// <summary>
		/// Context name to context map shown in the combo box; this class only writes the "Current"
		/// entry, and GetSavedContextMap hands out this same dictionary to callers.
		/// </summary>
		Dictionary<string, ICommContext> m_contextList;
		/// <summary>
		/// The comm object whose context is stored as "Current"; Refresh sets it to the first item
		/// of the spec's data, or to the spec itself when that data is empty.
		/// </summary>
		ICommBase m_selectedComm;

		#endregion

		#region Properties

		public override bool HasMouseMoveEvents { get{ return false; } }

		public override bool CanHaveLabel { get { return false; } }
		public override bool HasVisible { get { return true; } }
		public override bool HasEnabled { get { return true; } }
		public override bool HasExpanded { get { return false; } }
		public override bool HasChecked { get { return false; } }
		public override bool HasSelected { get { return false; } }
		public override bool HasTextFont { get { return true; } }
		public override bool HasTextColor { get { return true; } }

		#endregion
		#region construction/destruction

		/// <summary>
		/// The map is created here so it exists before any Refresh or accessor call.
		/// </summary>
		public DebugContextPanelWinProxy() : base()
		{
			m_contextList = new Dictionary<string, ICommContext>();
		}
		#endregion

		#region UIProxyBase Implementation

		/// <summary>
		/// Only creates the controls; their properties are set later in initializeComponents.
		/// Layout is suspended on the group box and the grid, and the group box's suspend id is
		/// kept in m_suspendId; both suspends are resumed in DoLayout.
		/// </summary>
		protected  override void constructControls()
		{
			base.constructControls();

			this.groupBox1 = new System.Windows.Forms.GroupBox();
			m_suspendId = ControlUtilities.MonitoredSuspendLayout(this.groupBox1);
			this.m_contextGrid = new System.Windows.Forms.DataGridView();

			ControlUtilities.MonitoredSuspendLayout(this.m_contextGrid);
			this.typeDataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.nameDataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.valueDataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.contextDataBindingSource = new System.Windows.Forms.BindingSource();
			this.m_bindingSource = new System.Windows.Forms.BindingSource();
			this.m_eventData = new System.Data.DataSet();
			this.m_contextTable = new System.Data.DataTable();
			this.dataColumn16 = new System.Data.DataColumn();
			this.dataColumn17 = new System.Data.DataColumn();
			this.dataColumn18 = new System.Data.DataColumn();

			this.m_contextObjectTxt = new System.Windows.Forms.TextBox();
			this.label9 = new System.Windows.Forms.Label();
			this.m_contextNameCmb = new System.Windows.Forms.ComboBox();
			this.label6 = new System.Windows.Forms.Label();
			this.m_removeContextBtn = new System.Windows.Forms.Button();
			this.m_addContextBtn = new System.Windows.Forms.Button();
			this.m_setCurrentBtn = new System.Windows.Forms.Button();
			this.m_applyContext = new System.Windows.Forms.Button();
		}

		/// <summary>
		/// The grid, text box, labels and combo box are not added here; initializeComponents puts
		/// them inside the group box.
		/// </summary>
		protected override void initializeControls()
		{
			base.initializeControls();
			
			((Panel)m_container).Controls.Add(this.groupBox1);
			((Panel)m_container).Controls.Add(this.m_removeContextBtn);
			((Panel)m_container).Controls.Add(this.m_addContextBtn);
			((Panel)m_container).Controls.Add(this.m_setCurrentBtn);
			((Panel)m_container).Controls.Add(this.m_applyContext);
		}

		#endregion

		#region Control Proxy Implementation

		/// <summary>
		/// Child proxies are ignored; the panel holds only its own controls.
		/// </summary>
		public override void Add(IControlProxy child)
		{

		}
		
		/// <summary>
		/// initializeComponents runs after the base has added the proxy to its parent, and the
		/// container's width and height at that point drive every offset it computes.
		/// </summary>
		public override void AddedToParent(IControlProxy parent)
		{
			base.AddedToParent(parent);
			initializeComponents();

		}
		/// <summary>
		/// UpdateCurrentContext must run before RefreshContextPanel, because the combo box is
		/// filled from m_contextList and "Current" is the entry guaranteed to exist after it.
		/// </summary>
		public override void Refresh()
		{
			List<ICommBase> selectedComm = ViewSpec.GetData(ViewSpec.CurrentContext);
			m_selectedComm = ViewSpec;
			if (selectedComm.Count > 0)
			{
				m_selectedComm = selectedComm[0];
			}

			base.Refresh();
			
			m_contextObjectTxt.Text = m_selectedComm.ToString();
			
			UpdateCurrentContext();
			RefreshContextPanel();
		
		}
		#endregion

		#region Implementation

		/// <summary>
		/// Setting SelectedIndex to 0 requires at least one key, which Refresh ensures through
		/// "Current"; if the index actually changes, the SelectedIndexChanged handler also rebuilds
		/// the grid, so the grid can be rebuilt twice.
		/// </summary>
		public void RefreshContextPanel()
		{
			m_contextNameCmb.Items.Clear();
			m_contextNameCmb.Items.AddRange(m_contextList.Keys.ToArray());

			m_contextNameCmb.SelectedIndex = 0;
			RefreshContextGrid();
		}

		/// <summary>
		/// The table is cleared before the early returns, so with no selection, or no context
		/// behind it, the grid ends up empty rather than showing stale rows.
		/// </summary>
		public void RefreshContextGrid()
		{
			DataTable contextTable = m_eventData.Tables["ContextData"];

			contextTable.Clear();

			if( (string)m_contextNameCmb.SelectedItem == null )
				return;

			// Each name becomes one row: for a data item "count" holding 5 the row is ("Data",
			// "count", "5"), and an object item shows the path that GuidPath builds from its last
			// guid.
			ICommContext selectedContext = getSelectedContext();

			if( selectedContext == null )
				return;

			// Get all the items in the current context and put them in grid
			foreach (string name in selectedContext.GetNames())
			{
				bool isObject = selectedContext.IsObject(name);
				string type = isObject ? "Object" : "Data";
				string value = string.Empty;

				if(!isObject)
					value = selectedContext.GetDataItem(name).ToString();
				else
					value = new GuidPath(selectedContext.GetObject(name)).GetPathFromLastGuid();

				contextTable.Rows.Add(new object[]{ type, name, value});

			}
			
			
		}

		/// <summary>
		/// Wired in initializeComponents, so selection changes that happen before the proxy is
		/// added to a parent do not touch the grid.
		/// </summary>
		private void m_contextNameCmb_SelectedIndexChanged( object sender, EventArgs e )
		{
			RefreshContextGrid();
		}

		#endregion

		#region Event Handlers

		/// <summary>
		/// Nothing changes unless the dialog closes with OK; the dialog decides whether the new
		/// item is stored as an object or as a data value in the selected context.
		/// </summary>
		private void m_addContextBtn_Click(object sender, EventArgs e)
		{
			CreateContext createContextForm = new CreateContext();
			DialogResult dr = createContextForm.ShowDialog();

			if( dr != DialogResult.OK )
				return;

			string selctedItem = (string)m_contextNameCmb.SelectedItem;
			ICommContext selectedContext = getSelectedContext();

			if( selectedContext != null )
			{
				if( createContextForm.IsObject() )
					selectedContext.AddObjectItem(createContextForm.GetName(), createContextForm.GetObject());
				else
					selectedContext.AddDataItem(createContextForm.GetName(), createContextForm.GetValue());
			}

			RefreshContextGrid();

		}

		/// <summary>
		/// Works only on fully selected rows; cell 0 holds the Type and cell 1 the Name, following
		/// the column order declared in initializeComponents.
		/// </summary>
		private void m_removeContextBtn_Click(object sender, EventArgs e)
		{
			int rows = m_contextGrid.SelectedRows.Count;
			if( rows <= 0 )
				return;

			string selctedItem = (string)m_contextNameCmb.SelectedItem;
			ICommContext selectedContext = getSelectedContext();

			if( selectedContext != null )
			{
				for(int rowindx = 0; rowindx < rows; ++rowindx)
				{
					string name = (string)m_contextGrid.SelectedRows[rowindx].Cells[1].Value;
					if( (string)m_contextGrid.SelectedRows[rowindx].Cells[0].Value == "Object")
						selectedContext.RemoveObjectItem(name);
					else
						selectedContext.RemoveDataItem(name);
				}
			}

			RefreshContextGrid();
		}

		/// <summary>
		/// Only acts when the shown object is an IDocumentComm: the selected grid rows are written
		/// back first, so the context carries any edits before the session adopts it, and the combo
		/// box is then reloaded and reset to its first entry.
		/// </summary>
		private void m_setCurrentBtn_Click(object sender, EventArgs e)
		{
			if( m_selectedComm is IDocumentComm)
			{
				string selctedItem = (string)m_contextNameCmb.SelectedItem;
				saveContext();
				ICommContext selectedContext = getSelectedContext();
				if( selectedContext != null )
					ApplicationManager.Instance.CurrentApplication.Session.CurrentContext = selectedContext;
			
				RefreshContextPanel();
			}
		}
		/// <summary>
		/// Returns a new list, so changes to it do not affect the map.
		/// </summary>
		public List<string> GetContextList()
		{
			return m_contextList.Keys.ToArray().ToList<string>();
		}
		/// <summary>
		/// The dictionary indexer throws KeyNotFoundException for an unknown name.
		/// </summary>
		public ICommContext GetSavedContext(string context)
		{
			return m_contextList[context];
		}

		/// <summary>
		/// Falls back to the session's context when no comm object is selected, and overwrites the
		/// "Current" entry each time it runs.
		/// </summary>
		public void UpdateCurrentContext()
		{
			ICommBase curComm = m_selectedComm;
			if (curComm == null)
			{
				curComm = ApplicationManager.Instance.CurrentApplication.Session;
			}
			
			m_contextList["Current"] = curComm.CurrentContext;
		}
		
		public Dictionary<string, ICommContext> GetSavedContextMap()
		{
			return m_contextList;
		}

		/// <summary>
		/// The lookup uses the combo box text as the key; a null stored under "Current" is fetched
		/// once more through UpdateCurrentContext, while any other name returns whatever is stored,
		/// which may be null.
		/// </summary>
		ICommContext getSelectedContext()
		{
			string selctedItem = (string)m_contextNameCmb.SelectedItem;

			ICommContext selectedContext = m_contextList[selctedItem];

			// no context so fetch the current one again
			if(selctedItem == "Current" && selectedContext == null)
			{
				UpdateCurrentContext();
				selectedContext = m_contextList[selctedItem];
			}
			
			return selectedContext;
		}

		/// <summary>
		/// Writes the selected rows back into the selected context. Only the Value column is
		/// editable in the grid, so this is how edited values are stored. An Object row's value is
		/// treated as a path and resolved through SearchManager within that context; a Data row
		/// stores the value string as it stands.
		/// </summary>
		void saveContext()
		{
			ICommContext selectedContext = getSelectedContext();
			if (selectedContext == null)
			{
				return;
			}

			int rows = m_contextGrid.SelectedRows.Count;
			if( rows <= 0 )
				return;

			// Saving
			for (int rowindx = 0; rowindx < rows; ++rowindx)
			{
				string name = (string)m_contextGrid.SelectedRows[rowindx].Cells[1].Value;
				string type = (string)m_contextGrid.SelectedRows[rowindx].Cells[0].Value;
				string path = (string)m_contextGrid.SelectedRows[rowindx].Cells[2].Value;

				if (type == "Object")
				{
					IGuidComm objComm = SearchManager.Instance.GetGuidById<IGuidComm>(path, selectedContext);
					selectedContext.AddObjectItem(name, objComm);
				}
				else
				{
					selectedContext.AddDataItem(name, path);
				}
			}
		}
		/// <summary>
		/// The grid is rebuilt afterwards so it shows what the context now holds rather than the
		/// edited text.
		/// </summary>
		private void m_applyContext_Click(object sender, EventArgs e)
		{
			saveContext();
			RefreshContextGrid();
		}
		#endregion

		#region Layout

		/// <summary>
		/// AutoSize is set on every control so they size to their contents, then the group box is
		/// switched to fill the panel while layout resumes, and set back to undocked and AutoSize afterwards.
		/// </summary>
		public override void DoLayout()
		{
			base.DoLayout();

			// GrowAndShrink lets these controls become smaller than their designed size as well as
			// larger.
			this.groupBox1.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			this.m_removeContextBtn.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			this.m_addContextBtn.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			this.m_setCurrentBtn.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			this.m_applyContext.AutoSizeMode = AutoSizeMode.GrowAndShrink;

			this.label9.AutoSize = true;
			this.label6.AutoSize = true;
			this.m_contextGrid.AutoSize = true;
			this.groupBox1.AutoSize = true;
			this.m_contextNameCmb.AutoSize = true;
			this.m_removeContextBtn.AutoSize = true;
			this.m_addContextBtn.AutoSize = true;
			this.m_setCurrentBtn.AutoSize = true;
			this.m_applyContext.AutoSize = true;

			
			this.groupBox1.AutoSize = false;
			this.groupBox1.Dock = DockStyle.Fill;
			
			// Matches the two MonitoredSuspendLayout calls made in constructControls, so DoLayout
			// relies on constructControls having run first.
			ControlUtilities.MonitoredResumeLayout(this.groupBox1);
			ControlUtilities.MonitoredResumeLayout(this.m_contextGrid);

			this.groupBox1.Dock = DockStyle.None;
			this.groupBox1.AutoSize = true;
		}
	
		private void initializeComponents()
		{
			// The designed layout assumes a 522 by 380 container, and the offsets say how much
			// smaller the real one is: for a 422 by 330 container they are 100 and 50, giving a
			// 384 by 268 group box, a 371 by 192 grid, buttons at y 281 and the Save button at x
			// 316. A larger container gives negative offsets and so larger controls.
			int rightoffset= 522 - ((Control)this.m_container).Width;
			int bottomoffset = 380 - ((Control)this.m_container).Height;

			DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
			DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
			DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();

			// contextDataBindingSource and m_bindingSource are chained here, while the grid itself
			// is bound directly to m_contextTable further down.
			this.contextDataBindingSource.DataMember = "ContextData";
			this.contextDataBindingSource.DataSource = this.m_bindingSource;
			this.m_bindingSource.DataSource = this.m_eventData;
			this.m_bindingSource.Position = 0;
			// m_eventData
			this.m_eventData.DataSetName = "EventData";
			this.m_eventData.Tables.AddRange(new System.Data.DataTable[] {
			this.m_contextTable});
			// m_contextTable
			this.m_contextTable.Columns.AddRange(new System.Data.DataColumn[] {
			this.dataColumn16,
			this.dataColumn17,
			this.dataColumn18});
			// This name must match both the DataMember above and the table lookup in
			// RefreshContextGrid.
			this.m_contextTable.TableName = "ContextData";
			// dataColumn16
			this.dataColumn16.Caption = "Type";
			this.dataColumn16.ColumnName = "Type";
			// Type and Name are read-only, and Value is left editable so saveContext can read user
			// edits back.
			this.dataColumn16.ReadOnly = true;
			// dataColumn17
			this.dataColumn17.ColumnName = "Name";
			this.dataColumn17.ReadOnly = true;
			// dataColumn18
			this.dataColumn18.ColumnName = "Value";

			// groupBox1
			this.groupBox1.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) 
			| AnchorStyles.Left) 
			| AnchorStyles.Right));
			this.groupBox1.Controls.Add(this.m_contextGrid);
			this.groupBox1.Controls.Add(this.m_contextObjectTxt);
			this.groupBox1.Controls.Add(this.label9);
			this.groupBox1.Controls.Add(this.m_contextNameCmb);
			this.groupBox1.Controls.Add(this.label6);
			this.groupBox1.Location = new System.Drawing.Point(7, 7);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(484-rightoffset, 318-bottomoffset);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Context Management";
			// m_contextGrid
			this.m_contextGrid.AllowUserToAddRows = false;
			this.m_contextGrid.AllowUserToDeleteRows = false;
			this.m_contextGrid.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) 
			| AnchorStyles.Left) 
			| AnchorStyles.Right)));
			// With auto-generation off, only the three declared columns appear, each bound to a
			// table column through its DataPropertyName.
			this.m_contextGrid.AutoGenerateColumns = false;
			dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
			dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.m_contextGrid.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
			this.m_contextGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.m_contextGrid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
			this.typeDataGridViewTextBoxColumn1,
			this.nameDataGridViewTextBoxColumn3,
			this.valueDataGridViewTextBoxColumn2});
			this.m_contextGrid.DataSource = this.m_contextTable;
			dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.m_contextGrid.DefaultCellStyle = dataGridViewCellStyle2;
			this.m_contextGrid.Location = new System.Drawing.Point(7, 70);
			this.m_contextGrid.Name = "m_contextGrid";
			dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
			dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.m_contextGrid.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
			this.m_contextGrid.Size = new System.Drawing.Size(471-rightoffset, 242-bottomoffset);
			this.m_contextGrid.TabIndex = 11;
			// typeDataGridViewTextBoxColumn1
			this.typeDataGridViewTextBoxColumn1.DataPropertyName = "Type";
			this.typeDataGridViewTextBoxColumn1.HeaderText = "Type";
			this.typeDataGridViewTextBoxColumn1.Name = "typeDataGridViewTextBoxColumn1";
			this.typeDataGridViewTextBoxColumn1.ReadOnly = true;
			// nameDataGridViewTextBoxColumn3
			this.nameDataGridViewTextBoxColumn3.DataPropertyName = "Name";
			this.nameDataGridViewTextBoxColumn3.HeaderText = "Name";
			this.nameDataGridViewTextBoxColumn3.Name = "nameDataGridViewTextBoxColumn3";
			this.nameDataGridViewTextBoxColumn3.ReadOnly = true;
			this.nameDataGridViewTextBoxColumn3.Width = 150;
			// valueDataGridViewTextBoxColumn2
			this.valueDataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.valueDataGridViewTextBoxColumn2.DataPropertyName = "Value";
			this.valueDataGridViewTextBoxColumn2.HeaderText = "Value";
			this.valueDataGridViewTextBoxColumn2.Name = "valueDataGridViewTextBoxColumn2";
			
			// m_contextObjectTxt
			this.m_contextObjectTxt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this.m_contextObjectTxt.Location = new System.Drawing.Point(99, 16);
			this.m_contextObjectTxt.Name = "m_contextObjectTxt";
			this.m_contextObjectTxt.ReadOnly = true;
			this.m_contextObjectTxt.Size = new System.Drawing.Size(379-rightoffset, 20);
			this.m_contextObjectTxt.TabIndex = 9;
			// label9
			this.label9.Location = new System.Drawing.Point(15, 19);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(78, 13);
			this.label9.TabIndex = 8;
			this.label9.Text = "Current Object:";
			// m_contextNameCmb
			this.m_contextNameCmb.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this.m_contextNameCmb.FormattingEnabled = true;
			this.m_contextNameCmb.Location = new System.Drawing.Point(99, 43);
			this.m_contextNameCmb.Name = "m_contextNameCmb";
			this.m_contextNameCmb.Size = new System.Drawing.Size(379-rightoffset, 21);
			this.m_contextNameCmb.TabIndex = 2;
			// The handler is wired only here, so the combo box stays inert until the proxy has
			// been added to a parent.
			this.m_contextNameCmb.SelectedIndexChanged += new EventHandler( m_contextNameCmb_SelectedIndexChanged);
			// label6
			this.label6.Location = new System.Drawing.Point(16, 46);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(77, 13);
			this.label6.TabIndex = 3;
			this.label6.Text = "Context Name:";
			// m_removeContextBtn
			this.m_removeContextBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			// The bottom-anchored buttons move up by bottomoffset so they stay below the shrunken
			// group box.
			this.m_removeContextBtn.Location = new System.Drawing.Point(88, 331-bottomoffset);
			this.m_removeContextBtn.Name = "m_removeContextBtn";
			this.m_removeContextBtn.Size = new System.Drawing.Size(75, 23);
			this.m_removeContextBtn.TabIndex = 14;
			this.m_removeContextBtn.Text = "Remove";
			this.m_removeContextBtn.UseVisualStyleBackColor = true;
			this.m_removeContextBtn.Click += new EventHandler(m_removeContextBtn_Click);
			// m_addContextBtn
			this.m_addContextBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.m_addContextBtn.Location = new System.Drawing.Point(7, 331-bottomoffset);
			this.m_addContextBtn.Name = "m_addContextBtn";
			this.m_addContextBtn.Size = new System.Drawing.Size(75, 23);
			this.m_addContextBtn.TabIndex = 4;
			this.m_addContextBtn.Text = "Add";
			this.m_addContextBtn.UseVisualStyleBackColor = true;
			this.m_addContextBtn.Click += new EventHandler(m_addContextBtn_Click);
			// m_setCurrentBtn
			this.m_setCurrentBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			// The right-anchored buttons also shift left by rightoffset so they keep their
			// distance from the right edge.
			this.m_setCurrentBtn.Location = new System.Drawing.Point(330-rightoffset, 331-bottomoffset);
			this.m_setCurrentBtn.Name = "m_setCurrentBtn";
			this.m_setCurrentBtn.Size = new System.Drawing.Size(80, 23);
			this.m_setCurrentBtn.TabIndex = 1;
			this.m_setCurrentBtn.Text = "Apply Current";
			this.m_setCurrentBtn.UseVisualStyleBackColor = true;
			this.m_setCurrentBtn.Click += new EventHandler(m_setCurrentBtn_Click);
			// m_applyContext
			this.m_applyContext.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.m_applyContext.Location = new System.Drawing.Point(416-rightoffset, 331-bottomoffset);
			this.m_applyContext.Name = "m_applyContext";
			this.m_applyContext.Size = new System.Drawing.Size(75, 23);
			this.m_applyContext.TabIndex = 0;
			this.m_applyContext.Text = "Save";
			this.m_applyContext.UseVisualStyleBackColor = true;
			this.m_applyContext.Click += new EventHandler(m_applyContext_Click);
		}
		#endregion
	}

}
