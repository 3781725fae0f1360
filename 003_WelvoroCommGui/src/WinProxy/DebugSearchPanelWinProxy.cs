/*
 * Builds a search panel that finds comm objects by a path string and lists them in a read-only
 * grid. constructControls creates a four-column, three-row TableLayoutPanel unless a container
 * already exists, suspends its layout, then creates every child control and data object.
 * initializeControls places them in cells, and AddedToParent runs initializeComponents, which
 * names the table columns, binds the grid, sets sizes and wires the GO button. DoLayout resumes
 * the suspended layout. A click on GO passes the text box contents to PathComm.FindObjects in the
 * current context and appends one row per object found.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Overrides Add with an empty body, so the panel shows only its own fixed set of search
    /// controls.
    /// </summary>
    public class DebugSearchPanelWinProxy : PanelWinProxy
    {
        TextBox m_pathSearchTxt;
        Label label1;
        TabControl m_searchResultTabs;
        Button m_goBtn;
        /// <summary>
        /// Holds m_searchTable under the name SearchTable; m_goBtn_Click looks tables up here by
        /// name when a grid carries a Tag.
        /// </summary>
        System.Data.DataSet m_searchData;
        System.Data.DataTable m_searchTable;
        /// <summary>
        /// These columns are named in initializeComponents; their order in the table is Guid, Name,
        /// NumChildren, Parent, Type, Value, and addObjectToSearch fills rows in exactly that
        /// order.
        /// </summary>
        System.Data.DataColumn dataColumn9;
        System.Data.DataColumn dataColumn10;
        System.Data.DataColumn dataColumn11;
        System.Data.DataColumn dataColumnType;
        DataGridView m_searchGrid;
        System.Windows.Forms.BindingSource searchTableBindingSource;
        private System.Windows.Forms.DataGridViewTextBoxColumn nameDataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn guidDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn typeDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn valueDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn numChildrenDataGridViewTextBoxColumn;
        /// <summary>
        /// The Parent column; addObjectToSearch fills it with an empty string, and no grid column
        /// displays it.
        /// </summary>
        System.Data.DataColumn dataColumn12;
        Button m_addSearchTab;
        private System.Data.DataColumn dataColumn13;
        System.Windows.Forms.BindingSource m_searchBinding;
        Button m_saveSearchBtn;
        Button m_deleteBtn;
        TabPage tabPage9;
        /// <summary>
        /// Set only when constructControls creates the layout itself; initializeControls uses it to
        /// choose between cell placement and plain Panel adding.
        /// </summary>
        private TableLayoutPanel m_searchLayout;

        public override bool HasMouseMoveEvents { get { return false; } }
        public override bool CanHaveLabel { get { return false; } } // The label cannot have children so control cannot have label.
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return false; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        protected override void constructControls()
        {
            // The TableLayoutPanel is only built when no container exists yet; otherwise the
            // existing container is kept and m_searchLayout stays null.
            if (m_container == null)
            {
                m_basePanel = m_searchLayout = new TableLayoutPanel();
                // The returned id is kept in m_suspendId; DoLayout later resumes layout on this
                // same panel.
                m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_basePanel);
                m_container = m_basePanel;
                m_basePanel.AutoSize = false;
                // An m_control already set before this call is left in place; only an unset one
                // becomes the layout panel.
                if (m_control == null)
                {
                    m_control = m_basePanel;
                }
            }
            // The child controls and data objects are created after the base call, but their
            // properties are only set later in initializeComponents.
            base.constructControls();
            m_searchResultTabs = new TabControl();
            m_saveSearchBtn = new Button();
            m_deleteBtn = new Button();
            m_searchGrid = new DataGridView();
            nameDataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            guidDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            typeDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            valueDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            numChildrenDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            searchTableBindingSource = new System.Windows.Forms.BindingSource();
            m_searchBinding = new System.Windows.Forms.BindingSource();
            m_searchData = new System.Data.DataSet();
            m_searchTable = new System.Data.DataTable();
            dataColumn9 = new System.Data.DataColumn();
            dataColumn10 = new System.Data.DataColumn();
            dataColumn11 = new System.Data.DataColumn();
            dataColumn12 = new System.Data.DataColumn();
            dataColumnType = new System.Data.DataColumn();
            dataColumn13 = new System.Data.DataColumn();
            m_goBtn = new Button();
            m_pathSearchTxt = new TextBox();
            label1 = new Label();
            m_addSearchTab = new Button();
            tabPage9 = new TabPage();

        }

        protected override void initializeControls()
        {
            // Runs the base setup first, then places the children created in constructControls.
            base.initializeControls();
            if (m_searchLayout != null)
            {
                // Columns are 75 px for the label, two 50% columns sharing the remaining width,
                // and 75 px for GO. Rows are a 30 px search bar, the result tabs taking all
                // remaining height, and a 30 px button strip. For a 600 px wide panel, each middle
                // column gets about (600 - 150) / 2 = 225 px.
                m_searchLayout.ColumnCount = 4;
                m_searchLayout.RowCount = 3;
                m_searchLayout.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 75F));
                m_searchLayout.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
                m_searchLayout.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
                m_searchLayout.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 75F));
                m_searchLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 30F));
                m_searchLayout.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
                m_searchLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 30F));
                //Label and Search Bar on top
                m_searchLayout.Controls.Add(label1, 0, 0);
                m_searchLayout.Controls.Add(m_pathSearchTxt, 1, 0);
                // The text box spans both percentage columns, so it stretches with the panel
                // width.
                m_searchLayout.SetColumnSpan(m_pathSearchTxt, 2);
                m_searchLayout.Controls.Add(m_goBtn, 3, 0);
                //search results table
                m_searchLayout.Controls.Add(m_searchResultTabs, 0, 1);
                // The result tabs span all four columns of the middle row.
                m_searchLayout.SetColumnSpan(m_searchResultTabs, 4);
                //Buttons at bottom
                m_searchLayout.Controls.Add(m_addSearchTab, 3, 2);
                m_searchLayout.Controls.Add(m_saveSearchBtn, 2, 2);
                m_searchLayout.Controls.Add(m_deleteBtn, 1, 2);
                // Fill docking makes the layout panel follow its parent's size.
                m_searchLayout.Dock = DockStyle.Fill;
            }
            else if (m_container is Panel)
            {
                ((Panel)m_container).Controls.Add(m_addSearchTab);
                ((Panel)m_container).Controls.Add(m_saveSearchBtn);
                ((Panel)m_container).Controls.Add(m_deleteBtn);
                ((Panel)m_container).Controls.Add(m_searchResultTabs);
                ((Panel)m_container).Controls.Add(m_goBtn);
                ((Panel)m_container).Controls.Add(m_pathSearchTxt);
                ((Panel)m_container).Controls.Add(label1);
            }

            m_searchGrid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader);
            m_searchTable.Clear();
        }

        public override void AddedToParent(IControlProxy parent)
        {
            base.AddedToParent(parent);
            // Properties, data binding and the GO click handler are only set up once the proxy is
            // attached to a parent, after the base attach logic has run.
            initializeComponents();
        }

        public override void Refresh()
        {
            base.Refresh();
        }

        /// <summary>
        /// Children passed in are not added, so nothing can be placed into this panel through the
        /// proxy interface.
        /// </summary>
        public override void Add(IControlProxy child)
        {

        }

        public override void DoLayout()
        {
            base.DoLayout();
            // Resumes the layout suspended in constructControls; the cast requires the container
            // to be a Panel, which the TableLayoutPanel built there is.
            ControlUtilities.MonitoredResumeLayout((Panel)m_container);
            ControlUtilities.MonitoredResumeLayout(m_searchResultTabs);
            // Fill docking lets the grid take the whole tab page instead of the fixed size set in
            // initializeComponents.
            m_searchGrid.Dock = DockStyle.Fill;
        }

        void initializeComponents()
        {
            // Both offsets are subtracted from fixed coordinates to give starting positions and
            // sizes. For example, the Add button starts at (254 - 387, 331 - 131) = (-133, 200).
            // Inside the TableLayoutPanel, the cell layout positions the controls instead.
            int widthOffset = 387;
            int heightOffset = 131;
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle27 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle29 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle28 = new System.Windows.Forms.DataGridViewCellStyle();
            // Binding chain: searchTableBindingSource reads the SearchTable member through
            // m_searchBinding, which reads m_searchData. The grid itself binds straight to
            // m_searchTable further down.
            searchTableBindingSource.DataMember = "SearchTable";
            searchTableBindingSource.DataSource = this.m_searchBinding;
            this.m_searchBinding.DataSource = this.m_searchData;
            this.m_searchBinding.Position = 0;
            this.m_searchData.DataSetName = "SearchData";
            // Tables registered in m_searchData can be found by name when m_goBtn_Click handles a
            // tagged grid.
            this.m_searchData.Tables.AddRange(new System.Data.DataTable[] {
            this.m_searchTable});
            // This column order fixes the order of values in addObjectToSearch's row array.
            this.m_searchTable.Columns.AddRange(new System.Data.DataColumn[] {
            this.dataColumn9,
            this.dataColumn10,
            this.dataColumn11,
            this.dataColumn12,
            this.dataColumnType,
            this.dataColumn13});
            this.m_searchTable.TableName = "SearchTable";
            this.dataColumn9.ColumnName = "Guid";
            this.dataColumn10.ColumnName = "Name";
            this.dataColumn11.ColumnName = "NumChildren";
            // NumChildren is typed int to hold the child count; the other columns keep the
            // DataColumn default type of string.
            this.dataColumn11.DataType = typeof(int);
            this.dataColumn12.ColumnName = "Parent";
            this.dataColumnType.ColumnName = "Type";
            this.dataColumn13.ColumnName = "Value";
            //
            // addSearchTab
            //
            this.m_addSearchTab.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_addSearchTab.Location = new System.Drawing.Point(254 - widthOffset, 331 - heightOffset);
            this.m_addSearchTab.Name = "m_addSearchTab";
            this.m_addSearchTab.Size = new System.Drawing.Size(75, 23);
            this.m_addSearchTab.TabIndex = 7;
            this.m_addSearchTab.Text = "Add";
            this.m_addSearchTab.UseVisualStyleBackColor = true;
            // Only the Add button auto-sizes; Save and Delete keep their 75 x 23 size.
            this.m_addSearchTab.AutoSize = true;
            //
            // saveBtn
            //
            this.m_saveSearchBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_saveSearchBtn.Location = new System.Drawing.Point(416 - widthOffset, 331 - heightOffset);
            this.m_saveSearchBtn.Name = "m_saveSearchBtn";
            this.m_saveSearchBtn.Size = new System.Drawing.Size(75, 23);
            this.m_saveSearchBtn.TabIndex = 6;
            this.m_saveSearchBtn.Text = "Save";
            this.m_saveSearchBtn.UseVisualStyleBackColor = true;
            //
            // deleteBtn
            //
            this.m_deleteBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_deleteBtn.Location = new System.Drawing.Point(335 - widthOffset, 331 - heightOffset);
            this.m_deleteBtn.Name = "m_deleteBtn";
            this.m_deleteBtn.Size = new System.Drawing.Size(75, 23);
            this.m_deleteBtn.TabIndex = 5;
            this.m_deleteBtn.Text = "Delete";
            this.m_deleteBtn.UseVisualStyleBackColor = true;
            //
            // searchResults
            //
            this.m_searchResultTabs.Alignment = System.Windows.Forms.TabAlignment.Bottom;
            this.m_searchResultTabs.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            // tabPage9 is the only tab created here and carries the default result grid.
            this.m_searchResultTabs.Controls.Add(this.tabPage9);
            this.m_searchResultTabs.Location = new System.Drawing.Point(7, 33);
            this.m_searchResultTabs.Name = "m_searchResultTabs";
            this.m_searchResultTabs.SelectedIndex = 0;
            // Sizes also subtract a further 25. The tabs get 487 - 387 = 100 by 292 - 131 - 25 =
            // 136, the tab page gets 92 by 110, and the grid gets 79 by 97.
            this.m_searchResultTabs.Size = new System.Drawing.Size(487 - widthOffset, 292 - heightOffset - 25);
            this.m_searchResultTabs.TabIndex = 4;
            this.m_searchResultTabs.AutoSize = true;
            //
            // tabPage9
            //
            this.tabPage9.Controls.Add(this.m_searchGrid);
            this.tabPage9.Location = new System.Drawing.Point(4, 4);
            this.tabPage9.Name = "tabPage9";
            this.tabPage9.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage9.Size = new System.Drawing.Size(479 - widthOffset, 266 - heightOffset - 25);
            this.tabPage9.TabIndex = 0;
            this.tabPage9.Text = "Search Results";
            this.tabPage9.UseVisualStyleBackColor = true;
            this.tabPage9.Dock = DockStyle.Fill;
            this.tabPage9.AutoSize = true;
            //
            // searchGrid
            //
            this.m_searchGrid.AllowUserToAddRows = false;
            this.m_searchGrid.AllowUserToOrderColumns = true;
            this.m_searchGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            // Auto-generation is off, so only the five columns added below are shown, and the
            // table's Parent column stays hidden.
            this.m_searchGrid.AutoGenerateColumns = false;
            dataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle27.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.m_searchGrid.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle27;
            this.m_searchGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            // Display order is Name, Path, Type, Value, Num Children, which differs from the
            // DataTable's order; each column finds its data through DataPropertyName.
            this.m_searchGrid.Columns.AddRange(new DataGridViewColumn[] {
            this.nameDataGridViewTextBoxColumn2,
            this.guidDataGridViewTextBoxColumn,
            this.typeDataGridViewTextBoxColumn,
            this.valueDataGridViewTextBoxColumn,
            this.numChildrenDataGridViewTextBoxColumn});
            // Bound directly to m_searchTable, so rows that addObjectToSearch adds to it appear in
            // this grid.
            this.m_searchGrid.DataSource = this.m_searchTable;
            dataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle29.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle29.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle29.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle29.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle29.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle29.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.m_searchGrid.DefaultCellStyle = dataGridViewCellStyle29;
            this.m_searchGrid.Location = new System.Drawing.Point(7, 7);
            this.m_searchGrid.Name = "m_searchGrid";
            this.m_searchGrid.ReadOnly = true;
            dataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle28.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle28.Font = new System.Drawing.Font("Microsoft Sans Seri", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle28.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle28.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle28.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle28.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.m_searchGrid.RowHeadersDefaultCellStyle = dataGridViewCellStyle28;
            this.m_searchGrid.Size = new System.Drawing.Size(466 - widthOffset, 253 - heightOffset - 25);
            this.m_searchGrid.TabIndex = 0;
            this.m_searchGrid.AutoSize = false;
            // DataPropertyName values must match the DataColumn names set above, or the column
            // shows no data.
            this.nameDataGridViewTextBoxColumn2.DataPropertyName = "Name";
            this.nameDataGridViewTextBoxColumn2.HeaderText = "Name";
            this.nameDataGridViewTextBoxColumn2.Name = "nameDataGridViewTextBoxColumn2";
            this.nameDataGridViewTextBoxColumn2.ReadOnly = true;
            //
            // guidDataGridViewTextBoxColumn
            //
            this.guidDataGridViewTextBoxColumn.DataPropertyName = "Guid";
            // The Guid column is headed Path, because it holds the path string built from each
            // item's GuidPath.
            this.guidDataGridViewTextBoxColumn.HeaderText = "Path";
            this.guidDataGridViewTextBoxColumn.Name = "guidDataGridViewTextBoxColumn";
            this.guidDataGridViewTextBoxColumn.ReadOnly = true;
            //
            // typeDataGridViewTextBoxColumn
            //
            this.typeDataGridViewTextBoxColumn.DataPropertyName = "Type";
            this.typeDataGridViewTextBoxColumn.HeaderText = "Type";
            this.typeDataGridViewTextBoxColumn.Name = "typeDataGridViewTextBoxColumn";
            this.typeDataGridViewTextBoxColumn.ReadOnly = true;
            //
            // valueDataGridViewTextBoxColumn
            //
            this.valueDataGridViewTextBoxColumn.DataPropertyName = "Value";
            this.valueDataGridViewTextBoxColumn.HeaderText = "Value";
            this.valueDataGridViewTextBoxColumn.Name = "valueDataGridViewTextBoxColumn";
            this.valueDataGridViewTextBoxColumn.ReadOnly = true;
            //
            // numChildrenDataGridViewTextBoxColumn
            //
            this.numChildrenDataGridViewTextBoxColumn.DataPropertyName = "NumChildren";
            this.numChildrenDataGridViewTextBoxColumn.HeaderText = "Num Children";
            this.numChildrenDataGridViewTextBoxColumn.Name = "numChildrenDataGridViewTextBoxColumn";
            this.numChildrenDataGridViewTextBoxColumn.ReadOnly = true;
            //
            // goBtn
            //
            this.m_goBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            // GO starts at x = 454 - 387 = 67 with a fixed 37 x 20 size and is anchored to the top
            // right.
            this.m_goBtn.Location = new System.Drawing.Point(454 - widthOffset, 7);
            this.m_goBtn.Name = "m_goBtn";
            this.m_goBtn.Size = new System.Drawing.Size(37, 20);
            this.m_goBtn.TabIndex = 3;
            this.m_goBtn.Text = "GO";
            this.m_goBtn.UseVisualStyleBackColor = true;
            // Each run of initializeComponents attaches another handler, so it must run only once
            // for one click to add one set of rows.
            this.m_goBtn.Click += new System.EventHandler(this.m_goBtn_Click);
            //
            // PathSearchTxt
            //
            this.m_pathSearchTxt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.m_pathSearchTxt.Location = new System.Drawing.Point(58, 7);
            this.m_pathSearchTxt.Name = "m_pathSearchTxt";
            // 392 - 387 gives a starting width of only 5 px; in the table layout, the left and
            // right anchors stretch the box across its two spanned columns.
            this.m_pathSearchTxt.Size = new System.Drawing.Size(392 - widthOffset, 20);
            this.m_pathSearchTxt.TabIndex = 2;
            this.m_pathSearchTxt.AutoSize = true;
            //
            // label1
            //
            this.label1.AutoSize = false;
            this.label1.Location = new System.Drawing.Point(8, 11);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(44, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Search:";
            this.label1.AutoSize = true;
        }

        void addObjectToSearch(System.Data.DataTable table, ICommBase item)
        {
            // The first column gets the path from the item's last guid, the same form
            // DebugTreeWinProxy writes into ViewSpec.DataPath.
            GuidPath path = new GuidPath(item);
            string Value = string.Empty;
            int numChildren = 0;
            // Atoms supply their string value. Containers supply a child count but leave Value
            // empty, so they fall through to ToString below. Items that are neither get 0 children
            // and ToString.
            if (item is IAtomComm)
            {
                Value = ((IAtomComm)item).ValueAsString();
            }
            else if (item is IContainerComm)
            {
                numChildren = ((IContainerComm)item).Count;
            }
            // Also covers atoms whose ValueAsString returns null or empty; those show ToString
            // instead.
            if (string.IsNullOrEmpty(Value))
            {
                Value = item.ToString();
            }
            // Values follow the table's column order. For a container named X with 3 children, the
            // row is (path, X, 3, empty string, its type, X's ToString()).
            table.Rows.Add(new object[] {
                path.GetPathFromLastGuid(),
                item.Name,
                numChildren,
                "",
                item.Type,
                Value
            });
        }

        private void m_goBtn_Click(object sender, System.EventArgs e)
        {
            string s = m_pathSearchTxt.Text;
            ICommContext context = ViewSpec.CurrentContext;
            // Takes the first control of the selected tab as the grid. This throws if no tab is
            // selected or if that control is not a DataGridView.
            DataGridView view = (DataGridView)m_searchResultTabs.SelectedTab.Controls[0];
            System.Data.DataTable table = m_searchTable;
            // A grid with a Tag names its own table in m_searchData, while an untagged grid such
            // as the one on tabPage9 writes to m_searchTable. A Tag naming no table yields null
            // here.
            if (view.Tag != null)
            {
                table = m_searchData.Tables[(string)view.Tag];
            }
            // Rows are appended without clearing the table, so repeated searches accumulate; each
            // object found becomes one row.
            foreach (ICommBase comm in PathComm.FindObjects(s, context))
            {
                addObjectToSearch(table, comm);
            }
        }
    }
}
