/*
 * Presents tabular data in an ExtendedDataGridView bound to a private DataTable, and keeps the
 * grid's row selection in step with the TableViewSpec's SelectedId. Setup runs in steps:
 * constructControls creates the grid, table and styles, and initializeControls configures a
 * read-only, single-row-select grid. InitializeControls then builds one data column and one grid
 * column per column spec. SetRowData reloads the rows, rebuilds the id-to-row index, sizes the
 * columns and restores the earlier selection. Selection flows both ways: grid_SelectionChanged
 * writes the spec and the SelectedId setter selects rows, while m_isSettingRowData mutes the grid
 * handler during a reload.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class TableWinProxy: WinFormsProxy,
	                            ITable
	{
		#region ========  Control Members

		private ExtendedDataGridView        m_view;
		private DataTable                   m_table;

		/// <summary>
		/// Sum of the measured column widths from the last SetRowData, without the padding added to
		/// each grid column.
		/// </summary>
		private int                         m_totalTableWidth = 0;

		/// <summary>
		/// Maps a row's id text to its row position as built in the last SetRowData; a later row
		/// with the same id overwrites the earlier entry.
		/// </summary>
		private Dictionary<string, int>     m_nameIndex;
		private DataGridViewCellStyle       m_cellStyle;
		private DataGridViewCellStyle       m_rowHeaderStyle;
		private DataGridViewCellStyle       m_colHeaderStyle;
		/// <summary>
		/// When true, SetRowData ignores new data and leaves the grid as it is.
		/// </summary>
		private bool                        m_dataIsFrozen = false;
		private List<string>                m_tableInfo;
		/// <summary>
		/// Set when grid_SelectionChanged writes a new id into the spec, and cleared when a
		/// mouse-driven selection is reported.
		/// </summary>
		private bool                 m_hasHadSelectionChange = false;
		private bool m_isTableAttached = false;
		/// <summary>
		/// True only while SetRowData refills the grid; meanwhile grid_SelectionChanged returns
		/// early and the SelectedId setter skips its selection work.
		/// </summary>
		private bool m_isSettingRowData = false;

		public bool DataIsFrozen
		{
			get
			{
				return m_dataIsFrozen;
			}
			set
			{
				m_dataIsFrozen = value;
			}
		}

		[System.ComponentModel.Category("DEBUG")]
		[System.ComponentModel.
			Description("Debugging information.")]
		public bool IsTableAttached
		{
			get
			{
				return m_isTableAttached;
			}
		}

		public override string SelectedId
		{
			get
			{
				if(m_control is ExtendedDataGridView)
				{
					// The id sits in the first column, or in the second when line numbers are
					// shown, since column 0 then holds the auto-increment number. For a row [1,
					// "abc"] with line numbers the result is "abc". The cell value is cast, so a
					// non-string id throws.
					if(((ExtendedDataGridView) m_control).SelectedRows.Count > 0)
					{
						int 
							idOffset = 
							(((TableViewSpec) ViewSpec).
								ShowLineNumbers ? 1 : 0);

						return (string) ((ExtendedDataGridView)m_control).
							SelectedRows[0].
							Cells[idOffset].Value;
					}
				}

				return string.Empty;
			}
			set
			{
				// Detaching keeps the programmatic selection below from running back through
				// grid_SelectionChanged into the spec; the events are reattached at the end.
				DetachEvents(ControlProxyMethods.Xtra2);

				if(!m_isSettingRowData)
				{
					m_tableInfo.Add(
						DataUtilities.GetTableDataAsString(m_table));

					if(m_control is ExtendedDataGridView)
					{
						if(((ExtendedDataGridView) m_control).Rows.Count > 0)
						{
							var grid = ((ExtendedDataGridView) m_control);

							// An empty id clears any selection, and an id absent from m_nameIndex
							// leaves the selection unchanged.
							if(String.IsNullOrEmpty(value))
							{
								if(grid.SelectedRows.Count > 0)
								{
									grid.DisableRowSelections(true);
									grid.ClearSelections();
									grid.DisableRowSelections(false);
								}
							}
							else
							{
								if(m_nameIndex.ContainsKey(value))
								{
									// Row selection is left disabled afterwards; AttachEvents
									// re-enables it if it reattaches the handlers below.
									grid.DisableRowSelections(false);
									grid.SelectRowId(m_nameIndex[value]);
									grid.DisableRowSelections(true);
								}
							}
						}
					}
				}

				AttachEvents(ControlProxyMethods.Xtra2);
			}
		}
		#endregion

		#region ========  Attachable Trait Members

		public override bool CanHaveLabel
		{
			get
			{ 
				return false;
			}
		}

		public override bool HasVisible
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasEnabled
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasExpanded
		{
			get
			{ 
				return false;
			}
		}

		public override bool HasChecked
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasSelected
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasTextFont
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasTextColor
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasMouseEvents
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasMouseMoveEvents
		{
			get
			{ 
				// This causes heartburn -- more
				// than you can imagine
				return false;
			}
		}

		public override bool HasKeyStrokeEvents
		{
			get
			{ 
				return true;
			}
		}

		public override bool CanSuspendLayoutUpdates
		{
			get
			{
				return true;
			}
		}
		#endregion

		public TableWinProxy()
		{
			// Field initializers run before this body, so this replaces the null that
			// m_cachedRowData gets at its declaration; SetRowData and InitializeControls expect
			// these collections to exist.
			m_nameIndex   = new Dictionary<string, int>();
			m_cachedRowData = new List<List<object>>();
			m_tableInfo = new List<string>();
		}

		#region ========  Control Construction

		protected override void constructControls()
		{
			m_forceAutoSizeOff = false;

			// A new grid and table are created on every call, replacing any earlier ones.
			m_view = new ExtendedDataGridView();
			m_suspendId = ControlUtilities.
				MonitoredSuspendLayout(m_view);
			m_table = new DataTable();

			m_control = m_view;
			// The grid auto-sizes now only when the spec does not ask for auto-size to be set at
			// layout time.
			m_view.AutoSize = !ViewSpec.SetAutoSizeAtLayout;

			m_cellStyle = new DataGridViewCellStyle();
			m_rowHeaderStyle = new DataGridViewCellStyle();
			m_colHeaderStyle = new DataGridViewCellStyle();

			base.constructControls();
		}

		protected override void updateInspectionColors(List<object> objs)
		{}
		#endregion

		#region ========  Control Attach/Detach

		#region ========  Control Initialization
		/// <summary>
		/// Initialize data columns and rows
		/// </summary>
		protected override void initializeControls()
		{
			m_table.TableName = "ProxyTable";
			// Binding to m_table makes the grid show whatever SetRowData loads into the table.
			m_view.DataSource = m_table;

			// Row selection starts disabled; AttachEvents enables it once the handlers are in
			// place.
			m_view.DisableRowSelections(true);
			m_view.EditMode = DataGridViewEditMode.EditProgrammatically;
			// Mono's grid begins an edit on a typed key whatever the EditMode; a read-only grid refuses it.
			m_view.ReadOnly = true;
			m_view.AllowUserToAddRows = false;
			m_view.AllowUserToDeleteRows = false;
			m_view.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			m_view.AllowUserToOrderColumns = false;
			m_view.AllowUserToResizeRows = false;
			m_view.AllowUserToResizeColumns = true;
			m_view.MultiSelect = false;
			// InitializeControls later forces row headers off after its base call.
			m_view.RowHeadersVisible = (ViewSpec is TableViewSpec) && ((TableViewSpec) ViewSpec).ShowLineNumbers;
			m_view.Anchor = (AnchorStyles)
			                ((int) AnchorStyles.Bottom | 
			                 (int) AnchorStyles.Top | 
			                 (int) AnchorStyles.Left | 
			                 (int) AnchorStyles.Right);
			// With auto-generation off, the grid shows only the columns added in
			// InitializeControls, each bound by its DataPropertyName.
			m_view.AutoGenerateColumns = false;

			m_cellStyle.Alignment  = DataGridViewContentAlignment.MiddleLeft;
			m_cellStyle.BackColor  = System.Drawing.SystemColors.Window;
			m_cellStyle.Font       = new System.Drawing.
				Font("Microsoft Sans Serif", 
				     8.25F, 
				     System.Drawing.FontStyle.Regular, 
				     System.Drawing.GraphicsUnit.Point, 
				     ((byte)(0)));
			m_cellStyle.WrapMode   = DataGridViewTriState.False;
			m_view.DefaultCellStyle= m_cellStyle;

			m_rowHeaderStyle.Alignment  = DataGridViewContentAlignment.MiddleLeft;
			m_rowHeaderStyle.BackColor  = System.Drawing.SystemColors.Control;
			m_rowHeaderStyle.Font       = new System.Drawing.Font("Microsoft Sans Serif", 
			                                                      8.25F, 
			                                                      System.Drawing.FontStyle.Regular, 
			                                                      System.Drawing.GraphicsUnit.Point, 
			                                                      ((byte)(0)));
			m_rowHeaderStyle.WrapMode   = DataGridViewTriState.True;
			m_view.RowHeadersDefaultCellStyle = m_rowHeaderStyle;

			m_colHeaderStyle.Alignment  = DataGridViewContentAlignment.MiddleLeft;
			m_colHeaderStyle.BackColor  = System.Drawing.SystemColors.Control;
			m_colHeaderStyle.Font       = new System.Drawing.Font("Microsoft Sans Serif", 
			                                                      8.25F, 
			                                                      System.Drawing.FontStyle.Regular, 
			                                                      System.Drawing.GraphicsUnit.Point,
			                                                      ((byte)(0)));
			m_colHeaderStyle.WrapMode   = DataGridViewTriState.True;
			m_view.ColumnHeadersDefaultCellStyle = m_colHeaderStyle;
			m_view.ColumnHeadersHeightSizeMode = 
				DataGridViewColumnHeadersHeightSizeMode.AutoSize;

			base.initializeControls();
		}
		#endregion

		#region ========  Control Events

		protected override void control_MouseDown(object sender, 
		                                       MouseEventArgs e)
		{
			// Selects the row under the pointer without calling the base handler; hits on headers
			// or empty space give a row index outside 0..RowCount-1 and are ignored.
			var view = (ExtendedDataGridView) sender;
			var info = view.HitTest(e.X, e.Y);

			if((info.RowIndex >= 0) && 
			   (info.RowIndex < view.RowCount))
			{
				view.Rows[info.RowIndex].Selected = true;
			}
		}

		private void grid_SelectionChanged(object sender, 
		                                        System.EventArgs e)
		{
			// Selection changes caused by a reload, or made while handlers are detached, are not
			// written back to the spec.
			if(m_isSettingRowData ||
			   !m_isTableAttached)
			{
				return;
			}

			m_tableInfo.Add(
				DataUtilities.GetTableDataAsString(m_table));

			var grid = (ExtendedDataGridView) sender;

			// With no selected row, a non-empty spec id is reset to empty; otherwise the spec is
			// written only when the id differs, so reselecting the same row raises no change.
			if((grid.SelectedRows.Count > 0) && 
			   (grid.SelectedRows[0].Cells.Count > 0))
			{
				int idOffset = (((TableViewSpec) ViewSpec).
				                       ShowLineNumbers ? 1 : 0);

				var id = (string) ((ExtendedDataGridView) sender).
					SelectedRows[0].Cells[idOffset].Value;

				if(((TableViewSpec) ViewSpec).SelectedId != id)
				{
					((TableViewSpec) ViewSpec).
						SelectedId = id;

					m_hasHadSelectionChange = true;
				}
			}
			else if(!string.
				IsNullOrEmpty(((TableViewSpec) ViewSpec).SelectedId))
			{
				((TableViewSpec) ViewSpec).
					SelectedId = string.Empty;

				m_hasHadSelectionChange = true;
			}
		}
		#endregion

		#region ========  AttachEvents
		/// <summary>
		/// Attaches DataGridView events to proxy events so that
		/// changes in UI events are propagated.
		/// </summary>
		public override void InitializeControls()
		{
			base.InitializeControls();

			if(m_control is ExtendedDataGridView)
			{
				((ExtendedDataGridView) m_control).RowHeadersVisible = false;
			}

			// Each column spec yields a DataColumn and a DataGridViewTextBoxColumn sharing its
			// Name, which binds them through DataPropertyName. Both lists keep spec order, which
			// SetRowData relies on when it indexes columns by position.
			var columnSpecs = ((TableViewSpec) ViewSpec).GetColumns();
			var includeIds  = ((TableViewSpec) ViewSpec).ShowLineNumbers;
			int columnCount = columnSpecs.Count;
			var dataColumns = new DataColumn[columnCount];
			var columns     = 
				new List<DataGridViewTextBoxColumn>();

			for(var columnIndex = 0; 
			         columnIndex < columnCount; 
			         columnIndex++)
			{
				var dataColumn                    = new DataColumn();

				if(columnIndex == 0 && includeIds)
				{
					// This is the header in the tool that uniquely
					// identifies the record.
					dataColumn.AutoIncrement      = true;
				}

				var columnSpec = columnSpecs[columnIndex];
				dataColumn.ColumnName         = columnSpec.Name;
				dataColumn.Caption            = 
					columnSpec.GetHeadingLabel(columnSpec.CurrentContext);

				// Date fields get a DateTime column type; every other field type keeps the
				// DataColumn default.
				if(columnSpec.DataType == FieldTypes.Date)
				{
					dataColumn.DataType      = 
						System.Type.GetType("System.DateTime");
				}
				dataColumns[columnIndex] = dataColumn;

				var dgColumn     = new DataGridViewTextBoxColumn();
				dgColumn.Name     = columnSpec.Name;
				dgColumn.DataPropertyName = columnSpec.Name;
				dgColumn.HeaderText       = dataColumn.Caption;

				// Hidden columns and absolute columns of size zero are still added, but invisible,
				// so grid column positions keep matching the spec list.
				if(!columnSpec.Visible || 
				   (columnSpec.ColumnType ==  ColumnSizeType.Absolute && 
				    columnSpec.ColumnSize == 0))
				{
					// The narrowest width a column takes (Mono's grid refuses less, where .NET
					// raises it to this minimum).
					dgColumn.Width = dgColumn.MinimumWidth;
					dgColumn.Visible = false;
				}
				else if(columnSpec.ColumnType == 
				        ColumnSizeType.Absolute)
				{
					dgColumn.Width = (int) columnSpec.ColumnSize;
					dgColumn.AutoSizeMode = 
						DataGridViewAutoSizeColumnMode.NotSet;
				}
				else if(columnSpec.ColumnType == 
				        ColumnSizeType.AutoSize)
				{
					dgColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
				}
				else if(columnSpec.ColumnType == 
				   ColumnSizeType.Fill)
				{
					dgColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
				}

				columns.Add(dgColumn);
			}

			// Old columns are removed before the new ones are added, with any selection cleared
			// first; the cached rows are emptied as well.
			if(m_view.Columns.Count > 0)
			{
				m_view.ClearSelections();
				m_view.Columns.Clear();
			}

			if(m_table.Columns.Count > 0)
			{
				m_table.Columns.Clear();
			}

			m_view.Columns.AddRange(columns.ToArray());
			m_table.Columns.AddRange(dataColumns);
			m_cachedRowData.Clear();
		}

		/// <summary>
		/// Override this to prevent children from being added
		/// to a table that can't contain child GUI elements.
		/// </summary>
		/// <param name="child"></param>
		public override void Add(IControlProxy child)
		{}

		/// <summary>
		/// Hides the grid and drops the cached rows before the base teardown runs.
		/// </summary>
		public override void DestroyElement()
		{
			m_view.PrepareToRemove();
			m_cachedRowData.Clear();

			m_view.Visible = false;

			base.DestroyElement();
		}
		#endregion

		#region ========  Attach/Detach

		public override void AttachEvents(ControlProxyMethods attacher)
		{
			base.AttachEvents(attacher);

			// The flag keeps SelectionChanged and SelectionChangedByMouse subscribed at most once.
			if(CanAttach()             &&
			   !m_isTableAttached)
			{
				m_isTableAttached = true;
				m_isActive = true;

				m_view.DisableRowSelections(false);

				m_view.SelectionChanged += grid_SelectionChanged;

				m_view.SelectionChangedByMouse += 
					m_view_SelectionChangedByMouse;
			}
		}

		private void m_view_SelectionChangedByMouse()
		{
			// Reports a mouse selection as a Selected event only when the spec is not busy and is
			// ready for user input; the flag set by grid_SelectionChanged is cleared either way.
			m_hasHadSelectionChange = false;

			if(!ViewSpec.IsBusy &&
				ViewSpec.GetIsReadyForUserInput())
			{
			   ViewSpec.FireSelected(true);
			}
		}

		public override void DetachEvents(ControlProxyMethods detacher)
		{
			base.DetachEvents(detacher);

			if(CanDetach()              &&
				m_isTableAttached)
			{
				m_isTableAttached = false;
				m_isActive        = false;

				m_view.DisableRowSelections(true);

				m_view.SelectionChanged -= 
					grid_SelectionChanged;
				m_view.SelectionChangedByMouse -= 
					m_view_SelectionChangedByMouse;
			}
		}

		public override void DoLayout()
		{
			base.DoLayout();

			// Resumes the layout suspended in constructControls, after the base layout has run.
			ControlUtilities.MonitoredResumeLayout(m_view, 
			                                       m_suspendId);
		}
		#endregion
		#endregion

		#region ITable Members

		private 
			List<List<object>> m_cachedRowData = null;

		public List<List<object>> LastRowData
		{
			get
			{
				return m_cachedRowData;
			}
		}

		public void SetRowData(List<List<object>> rowData)
		{
			// Frozen data or the very same list instance returns at once, so passing LastRowData
			// back in does nothing.
			if(DataIsFrozen || ReferenceEquals(m_cachedRowData, rowData))
			{
				return;
			}

			m_cachedRowData.Clear();

			// Each row list is copied so later changes to the caller's lists do not alter
			// LastRowData; the cell objects themselves are shared.
			foreach(List<object> rowList in rowData)
			{
				List<object> rowCopy = 
					new List<object>(rowList);

				m_cachedRowData.Add(rowCopy);
			}

			// From here to the end, grid_SelectionChanged ignores the selection changes that the
			// reload causes.
			m_isSettingRowData = true;

			var tableSpec  = (TableViewSpec) ViewSpec;

			if(m_control is ExtendedDataGridView)
			{
				var grid = (ExtendedDataGridView) m_control;

				if(!grid.IsDisposed)
				{
					// Rows are deselected while selection still works: with it disabled, rows the
					// reload removes would stay in the grid's selection.
					grid.ClearSelections();
					grid.DisableRowSelections(true);

					// Saved before the reload so the previous selection can be restored by id
					// afterwards.
					var initialSelectedId = tableSpec.SelectedId;

					// Reset utilities
					m_nameIndex.Clear();
					m_table.Clear();

					grid.DataSource = null;
					grid.DataSource = m_table;
					grid.ClearSelection();

					foreach(var rowObjs in rowData)
					{
						// Values are placed by position, so each row list must follow column
						// order, including the line-number column when it is shown.
						m_table.Rows.Add(rowObjs.ToArray());
					}

					m_table.AcceptChanges();

					var         columnSpecs = tableSpec.GetColumns();
					var         widths      = new List<int>();

					// Graphics is needed to measure text; if it cannot be created, the header pass
					// falls back to each spec's Width.
					Graphics g     = null;

					if(m_control is ExtendedDataGridView)
					{
						try
						{
							g = grid.CreateGraphics();
						}
						catch(Exception)
						{
						}
					}

					foreach(var col in columnSpecs)
					{
						// A negative Width asks for the header text width: the grid column's
						// header text when columns exist, otherwise the spec label.
						if(col.Width < 0 && g != null)
						{
							widths.Add((int) g.
								MeasureString(m_view.Columns.Count > 0 ?
								              m_view.Columns[col.Name].HeaderText :
								              col.Label,
								              grid.ColumnHeadersDefaultCellStyle.Font).Width);
						}
						else
						{
							widths.Add(col.Width);
						}
					}

					int rowIndex = 0;
					foreach(var rowObjs in rowData)
					{
						// The id column uses the same offset as SelectedId; for rows ["a", ...]
						// and ["b", ...] without line numbers the index becomes a→0, b→1.
						int offsetVal = tableSpec.ShowLineNumbers ? 1 : 0;
						m_nameIndex[rowObjs[offsetVal].ToString()] = rowIndex++;

						int objCounter = 0;

						foreach(var col in columnSpecs)
						{
							int width = 0;

							// Non-absolute columns take their widest cell text, capped by MaxWidth
							// unless it is -1; reaching the cap also fixes that grid column at the
							// cap width. Absolute columns use their ColumnSize.
							if(col.ColumnType != ColumnSizeType.Absolute)
							{
								width = (int)g.MeasureString(
									rowObjs[objCounter].ToString(),
									grid.DefaultCellStyle.Font).Width;

								if(col.MaxWidth != -1 &&
								   width > col.MaxWidth)
								{
									width = col.MaxWidth;

									m_view.Columns[objCounter].AutoSizeMode =
										DataGridViewAutoSizeColumnMode.None;
									m_view.Columns[objCounter].Width = width;
								}
							}
							else
							{
								width = (int) col.ColumnSize;
							}

							// widths keeps the largest of the header and cell widths; a header of
							// 40 with cells of 55 and 30 gives 55.
							if(width > widths[objCounter])
							{
								widths[objCounter] = width;
							}

							objCounter++;
						}
					}

					// Now widths contains the max cell content width for each column
					rowIndex      = 0;

					// rowIndex is reused here as a column position, pairing m_view.Columns with
					// widths and columnSpecs by order.
					foreach(DataGridViewColumn viewCol in m_view.Columns)
					{
						if(viewCol.Visible && widths[rowIndex] > 0)
						{
							// Visible columns get 10 pixels beyond their widest content, so 55
							// becomes 65; a zero width leaves the column as it is.
							viewCol.Width = widths[rowIndex] + 10;
						}

						// Columns that the table or the column spec forbid sorting get
						// Programmatic mode, so a header click does not sort them; the SortBy
						// column sets the view's sort string, such as "Name ASC".
						if(!tableSpec.CanSort ||
						   !columnSpecs[rowIndex].CanSort)
						{
							viewCol.SortMode =
								DataGridViewColumnSortMode.Programmatic;
						}
						else if(!string.IsNullOrEmpty(tableSpec.SortBy) &&
							viewCol.DataPropertyName ==  tableSpec.SortBy)
						{
							m_table.DefaultView.Sort = 
								string.Format("{0} {1}", 
								              viewCol.DataPropertyName,
								              tableSpec.SortAsc ? "ASC" : "DESC");
						}


						rowIndex++;
					}

					// Make sure that first row isn't initially selected
					if(grid.RowCount > 0)
					{
						grid.Rows[0].Selected = false;
					}
					grid.ClearSelection();

					// Determine total width of table and set width
					m_totalTableWidth = 0;

					foreach(var width in widths)
					{
						m_totalTableWidth += width;
					}

					// Selection is re-enabled before the saved id is restored; the restore is
					// skipped when that id is no longer in the data.
					grid.DisableRowSelections(false);

					if(!string.IsNullOrEmpty(initialSelectedId))
					{
						if(m_nameIndex.ContainsKey(initialSelectedId))
						{
							// The index stores raw row positions, so the row is selected by that
							// value directly; SelectRowId below receives the same value.
							grid.Rows[m_nameIndex[initialSelectedId]].
								Selected = true;

							grid.SelectRowId(m_nameIndex[initialSelectedId]);
						}
					}

					grid.Update();
				}
			}

			m_isSettingRowData = false;
		}
		#endregion

		/// <summary>
		/// Row selection is re-enabled before the base teardown; the control must be the grid or
		/// the cast throws.
		/// </summary>
		public override void PrepareToBeDestroyed()
		{
			((ExtendedDataGridView) m_control).DisableRowSelections(false);

			base.PrepareToBeDestroyed();
		}
	}
}
