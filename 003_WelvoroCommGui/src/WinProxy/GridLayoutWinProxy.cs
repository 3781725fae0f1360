/*
 * Hosts child control proxies in a table layout panel. Each child is placed either at the cell
 * named by its GridCellViewSpec or, failing that, in a newly appended row as a label and control
 * pair. Every placement goes through setControl, which records the cell in three shared
 * structures: the ordered cell list, the map keyed by column and row, and the row-to-column
 * control map that also caches controls taken out of hidden rows. Reset rebuilds row and column
 * styles from the view spec through ResetRowCols, and the first column also widens as wider labels
 * arrive. Layout is suspended when the table is created in constructControls and resumed in
 * DoLayout, so adds in between do not trigger layout.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.UtilityControls;
using DynamicTypeDescriptor;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.WinProxy;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Extensions;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class GridLayoutWinProxy : WinFormsProxy
    {
        /// <summary>
        /// Row index to column index to control, filled by setControl. updateRowStyles also parks
        /// controls removed from hidden rows here and re-adds them from here when the row is
        /// visible again.
        /// </summary>
        private Dictionary<int, Dictionary<int, Control>> m_tableControls;
        /// <summary>
        /// Every placement made by setControl, in order, including repeated placements at the same
        /// cell. NumAddedRows is computed from it.
        /// </summary>
        private List<ProxyCellInfo> m_allCells;
        /// <summary>
        /// Latest placement per (column, row) origin. A second placement at the same origin
        /// replaces the entry here, while m_allCells keeps both.
        /// </summary>
        private Dictionary<CBPair<int, int>, ProxyCellInfo> m_cellOrientations;
        public ExtendedTableLayoutPanel Table
        {
            get
            {
                return (ExtendedTableLayoutPanel)GetContainerObject();
            }
        }

        public GridLayoutViewSpec TableSpec
        {
            get
            {
                return (GridLayoutViewSpec)this.ViewSpec;
            }
        }

        [Category("Table"), Description("Number of added rows.")]
        public int NumAddedRows
        {
            get
            {
                // Rows covered by recorded cells: the largest Row plus RowSpan, never below 1.
                // Cells at row 0 with span 1 and at row 2 with span 2 give max(1, 1, 4) = 4, and
                // no cells give 1.
                int rows = 1;
                foreach (var cell in m_allCells)
                {
                    rows = Math.Max(rows, cell.Row + cell.RowSpan);
                }
                return rows;
            }
        }

        public List<ProxyCellInfo> CurrentCellInfo 
        { 
            get 
            { 
                return m_allCells; 
            } 
        }

        /// <summary>
        /// The grid does not take a label of its own; instead AddControl places its children's
        /// labels in column 0.
        /// </summary>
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
                return false;
            }
        }

        public override bool HasSelected
        {
            get
            {
                return false;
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
        
        /// <summary>
        /// Size of the widest label measured in AddControl. updateColumnStyles uses its width for
        /// column 0 when the table has no column styles yet.
        /// </summary>
        SizeF m_textSize = new SizeF(0, 0);

        public GridLayoutWinProxy()
        {
            m_textSize = new SizeF(0.0f, 0.0f);
            m_tableControls = new Dictionary<int, Dictionary<int, Control>>();
            m_allCells = new List<ProxyCellInfo>();
            m_cellOrientations = new Dictionary<CBPair<int, int>, ProxyCellInfo>();
        }

        protected override void constructControls()
        {
            MainGridLayoutTable table = new MainGridLayoutTable();
            // The same table serves as both the control and the container.
            this.m_control = this.m_container = table;
            // Layout stays suspended until DoLayout resumes it with this id, so children added
            // meanwhile do not each trigger layout.
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(table);
            base.constructControls();
        }

        protected override void initializeControls()
        {
            base.initializeControls();

            m_tableControls.Clear();

            GridLayoutViewSpec spec = (GridLayoutViewSpec)this.ViewSpec;
            ExtendedTableLayoutPanel extendedTableLayoutPanel = (ExtendedTableLayoutPanel)GetContainerObject();
            // The table starts empty and sizes itself to its contents, growing and shrinking,
            // while scrolling follows the spec.
            extendedTableLayoutPanel.Controls.Clear();
            extendedTableLayoutPanel.AutoSize = true;
            extendedTableLayoutPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            extendedTableLayoutPanel.AutoScroll = spec.AutoScroll;

            if (EditorLayout.Applies(this.ViewSpec))
            {
                // Editor layout removes the table's outer spacing.
                extendedTableLayoutPanel.Margin = Padding.Empty;
                extendedTableLayoutPanel.Padding = Padding.Empty;
            }
        }

        public override void MinimalReset()
        {
            // Reads Table only for its cast, so a container that is not an
            // ExtendedTableLayoutPanel fails here before the base reset runs.
            _ = this.Table;
            base.MinimalReset();
        }

        protected virtual void updateColumnStyles()
        {
            if (!(m_container is ExtendedTableLayoutPanel))
            {
                return;
            }

            GridLayoutViewSpec gridSpec = (GridLayoutViewSpec)this.ViewSpec;
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            // Direct ColumnViewSpec children, if any, define the columns one by one.
            List<ColumnViewSpec> columns = gridSpec.GetCommChildren<ColumnViewSpec>(false);

            if (columns.Count > 0)
            {
                if (extendedTableLayoutPanel.ColumnCount != columns.Count)
                {
                    extendedTableLayoutPanel.ColumnCount = columns.Count;
                }
                List<ColumnViewSpec>.Enumerator enumerator = columns.GetEnumerator();

                int pos = 0;
                while (enumerator.MoveNext())
                {
                    // When the table has no column styles and a label has been measured, column 0
                    // takes the measured label width instead of the first spec's style. This adds
                    // a style, so later specs go through the else branch at their own position.
                    if (extendedTableLayoutPanel.ColumnStyles.Count == 0 && m_textSize.Width > 0)
                    {
                        setColumn(0, ColumnSizeType.Absolute, m_textSize.Width);
                    }
                    else
                    {                        
                        setColumn(pos, enumerator.Current.ColumnType, enumerator.Current.ColumnSize);
                    }
                    pos++;
                }

                // Fixed columns force the count to NumCols; otherwise the count follows the number
                // of styles, and styles past the count are then trimmed. With fixed columns,
                // NumCols 2 and three specs, the count drops to 2 and the third style is removed.
                if (gridSpec.ColumnsAreFixed && extendedTableLayoutPanel.ColumnCount != gridSpec.NumCols)
                {
                    extendedTableLayoutPanel.ColumnCount = gridSpec.NumCols;
                }
                else if (!gridSpec.ColumnsAreFixed && extendedTableLayoutPanel.ColumnCount != pos)
                {
                    extendedTableLayoutPanel.ColumnCount = extendedTableLayoutPanel.ColumnStyles.Count;
                }
                trimColumn(extendedTableLayoutPanel.ColumnCount);
            }
            else if (!gridSpec.ColumnsAreFixed)
            {
                if (gridSpec.NumCols <= 1)
                {
                    setColumn(0, ColumnSizeType.Percent, 100);
                }
                else if (gridSpec.NumCols == 2)
                {
                    if (extendedTableLayoutPanel.ColumnCount != gridSpec.NumCols)
                    {
                        extendedTableLayoutPanel.ColumnCount = gridSpec.NumCols;
                    }
                    setColumn(0, ColumnSizeType.Percent, 30);
                    setColumn(1, ColumnSizeType.Percent, 70);
                    trimColumn(2);
                }
                else if (gridSpec.NumCols == 3)
                {
                    if (extendedTableLayoutPanel.ColumnCount != gridSpec.NumCols)
                    {
                        extendedTableLayoutPanel.ColumnCount = gridSpec.NumCols;
                    }
                    setColumn(0, ColumnSizeType.Percent, 30);
                    setColumn(1, ColumnSizeType.Percent, 68);
                    setColumn(2, ColumnSizeType.Absolute, 30);
                    trimColumn(3);
                }
            }
        }

        protected virtual void updateRowStyles()
        {
            GridLayoutViewSpec gridSpec = (GridLayoutViewSpec)this.ViewSpec;
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            // One extra row is reserved for the filler row when AutoKeepLastRowToFill is set, so
            // with NumRows 4 the fixed count becomes 5.
            int numExtra = (((GridLayoutViewSpec)this.ViewSpec).AutoKeepLastRowToFill ? 1 : 0);
            if (((GridLayoutViewSpec)this.ViewSpec).RowsAreFixed && extendedTableLayoutPanel.RowCountEx != gridSpec.NumRows + numExtra)
            {
                extendedTableLayoutPanel.RowCountEx = gridSpec.NumRows + numExtra;
            }

            List<RowViewSpec> rows = gridSpec.GetCommChildren<RowViewSpec>(false);
            if (rows.Count > 0)
            {
                List<RowViewSpec>.Enumerator enumerator = rows.GetEnumerator();

                int pos = 0;
                while (enumerator.MoveNext())
                {
                    float size = enumerator.Current.RowSize;
                    // Rows from NumVisibleRows onward collapse to zero height. A negative
                    // NumVisibleRows shows every row, while 0 collapses all of them in this
                    // branch.
                    if (gridSpec.NumVisibleRows >= 0 && pos >= gridSpec.NumVisibleRows)
                    {
                        setRow(pos, RowSizeType.Absolute, 0);
                    }
                    else
                    {
                        setRow(pos, enumerator.Current.RowType, size);
                    }
                    pos++;
                }
            }
            else
            {
                int fixedRows = gridSpec.NumRows;
                // Without row specs, NumRows rows are styled, and zero or fewer leaves the rows
                // untouched.
                if (fixedRows <= 0)
                {
                    return;
                }
                extendedTableLayoutPanel.RowCountEx = fixedRows + (((GridLayoutViewSpec)this.ViewSpec).AutoKeepLastRowToFill ? 1 : 0);
                for (int i = 0; i < fixedRows; i++)
                {
                    // Here only a positive NumVisibleRows hides rows. With NumRows 5 and
                    // NumVisibleRows 3, rows 3 and 4 get zero height and lose their controls.
                    bool hideRow = gridSpec.NumVisibleRows > 0 && i >= gridSpec.NumVisibleRows;
                    if (hideRow)
                    {
                        setRow(i, RowSizeType.Absolute, 0);
                    }
                    else
                    {
                        setRow(i, RowSizeType.AutoSize, 0);
                    }
                    for (int j = 0; j <= extendedTableLayoutPanel.ColumnCount; j++)
                    {
                        Control control = extendedTableLayoutPanel.GetControlFromPosition(j, i);

                        // A visible empty cell gets back the control cached for it. A hidden
                        // occupied cell has its control cached in m_tableControls, hidden and
                        // removed from the table, so controls move in and out as NumVisibleRows
                        // changes.
                        if (control == null && !hideRow && m_tableControls.ContainsKey(i) && m_tableControls[i].ContainsKey(j))
                        {
                            extendedTableLayoutPanel.Controls.Add(m_tableControls[i][j], j, i);
                        }
                        else if (control != null && hideRow)
                        {
                            if (!m_tableControls.ContainsKey(i))
                            {
                                m_tableControls[i] = new Dictionary<int, Control>();
                            }
                            m_tableControls[i][j] = extendedTableLayoutPanel.GetControlFromPosition(j, i);
                            m_tableControls[i][j].Hide();
                            extendedTableLayoutPanel.Controls.Remove(m_tableControls[i][j]);
                        }
                    }
                }
                // Styles past NumRows are dropped before the filler row is appended, so the 100%
                // filler is the last style and takes the remaining height.
                trimRow(fixedRows);
                if (gridSpec.AutoKeepLastRowToFill)
                {
                    addRow(RowSizeType.Percent, 100);
                }
            }
        }

        public override void AddedToParent(IControlProxy parent)
        {
            base.AddedToParent(parent);
        }

        public override void PostAddChildControl(IControlProxy child)
        {
            base.PostAddChildControl(child);
        }

        public override void Add(IControlProxy child)
        {
            // base.Add runs first, and placement below then uses the child's raw controls.
            base.Add(child);

            GridLayoutViewSpec spec = (GridLayoutViewSpec)this.ViewSpec;
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            // A GridCellViewSpec child gives an explicit cell, and only the first one is used.
            List<GridCellViewSpec> gridCells = child.ViewSpec.GetCommChildren<GridCellViewSpec>(false);
            if (gridCells.Count > 0)
            {
                GridCellViewSpec cell = gridCells[0];
                // The child's own control is placed if it is a Control, otherwise its container
                // control.
                Control container = child.RawControl is Control ? (Control)child.RawControl : (Control)child.RawContainerControl;
                int rowSpan = 1;
                int colSpan = 1;
                // Spans below 2, including 0 or negative values, become 1.
                if (cell.RowSpan > 1)
                {
                    rowSpan = cell.RowSpan;
                }
                if (cell.ColumnSpan > 1)
                {
                    colSpan = cell.ColumnSpan;
                }
                setControl(child, container, cell.Column, colSpan, cell.Row, rowSpan);
            }
            else
            {
                Control raw_label = null;
                Control raw_control = null;

                // Otherwise the child is appended as a new row. Its label is used when the child
                // can have one and the label is a Control, and its control prefers RawControl over
                // RawContainerControl.
                if (child.CanHaveLabel && extendedTableLayoutPanel != null && child.RawLabel != null && (child.RawLabel is Control))
                {
                    raw_label = (Control)child.RawLabel;
                }
                if ((extendedTableLayoutPanel != null) && (child.RawControl is Control))
                {
                    raw_control = (Control)child.RawControl;
                }
                else if ((extendedTableLayoutPanel != null) && (child.RawContainerControl is Control))
                {
                    raw_control = (Control)child.RawContainerControl;
                }

                if (raw_label != null && raw_label is Label)
                {
                    Label label = (Label)raw_label;
                    // Labels fill their cell and get a top padding of 10, which pushes their text
                    // down within the row.
                    label.AutoSize = true;
                    label.Dock = DockStyle.Fill;
                    label.Padding = new Padding(5, 10, 3, 3);
                }

                AddControl(child, raw_label, raw_control);
            }
        }

        public virtual void AddControl(IControlProxy child, Control label, Control control)
        {
            GridLayoutViewSpec spec = (GridLayoutViewSpec)this.ViewSpec;
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            int numExtra = (((GridLayoutViewSpec)this.ViewSpec).AutoKeepLastRowToFill ? 1 : 0);
            // The child goes to the row at the current count. With 3 rows, the child goes to
            // row 3 and the count becomes 4.
            int gridRow = extendedTableLayoutPanel.RowCountEx;
            // Unfixed rows grow by one per child. Fixed rows reset the count to NumRows plus the
            // filler row, and gridRow keeps the count read before this.
            if (!((GridLayoutViewSpec)this.ViewSpec).RowsAreFixed)
            {
                extendedTableLayoutPanel.RowCountEx = gridRow + 1;
            }
            else
            {
                extendedTableLayoutPanel.RowCountEx = ((GridLayoutViewSpec)this.ViewSpec).NumRows + numExtra;
            }

            this.ViewSpec.CurrentContext.CurrentApplication.IsRunningDebugGUILayoutMode(this.ViewSpec.CurrentContext);

            bool haveLabel = (label != null);
            bool haveControl = (control != null);
            if (haveLabel)
            {
                Label l = (Label)label;

                // Label width is measured with the label's own font, and column 0 only grows, to
                // the widest text plus 5. If the widest so far is 80, a label 120 wide sets column
                // 0 to 125. This assumes column 0 already has a style.
                SizeF size = l.CreateGraphics().MeasureString(l.Text, l.Font);
                if (m_textSize.Width < size.Width)
                {
                    m_textSize = size;
                    extendedTableLayoutPanel.ColumnStyles[0] = new ColumnStyle(SizeType.Absolute, size.Width + 5);
                }
                // The label goes to column 0, spanning 2 columns when a control follows and 1
                // otherwise.
                setControl(child, label, 0, 1 + (haveControl ? 1 : 0), gridRow, 1);
            }
            if (haveControl)
            {
                // Only an undocked control is made to fill its cell; an explicit Dock is kept.
                if (control.Dock == DockStyle.None)
                {
                    control.Dock = DockStyle.Fill;
                }
                // The control goes to column 1 with span 1 after a label, or to column 0 with span
                // 2 when alone.
                setControl(child, control, 1 - (!haveLabel ? 1 : 0), 1 + (!haveLabel ? 1 : 0), gridRow, 1);
            }
        }

        public override void Reset()
        {
            base.Reset();
            GridLayoutViewSpec spec = (GridLayoutViewSpec)this.ViewSpec;
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            // With ForceAutoSizeOff, editor layout drops docking; otherwise the proxy sets
            // m_forceAutoSizeOff and docks to fill.
            if (spec.ForceAutoSizeOff)
            {
                if (EditorLayout.Applies(this.ViewSpec))
                {
                    Dock = AlignmentTypes.None;
                }
                else
                {
                    m_forceAutoSizeOff = true;
                    Dock = AlignmentTypes.DockFill;
                }
            }
            // Styles are rebuilt after the base reset so they reflect the current spec.
            ResetRowCols();
        }

        protected void setControl(IControlProxy proxy, Control control, int col, int colSpan, int row, int rowSpan)
        {
            // Records the placement in all three structures before adding the control to the
            // table.
            ProxyCellInfo info = new ProxyCellInfo();
            info.Proxy = (ControlProxy)proxy;
            info.Item = control;
            info.Row = row;
            info.RowSpan = rowSpan;
            info.Column = col;
            info.ColumnSpan = colSpan;
            m_allCells.Add(info);
            m_cellOrientations[new CBPair<int, int>(col, row)] = info;
            
            ExtendedTableLayoutPanel tableLayoutPanel = this.Table;
            // Add sets the origin cell, and the spans are applied right after.
            tableLayoutPanel.Controls.Add(control, col, row);
            tableLayoutPanel.SetRowSpan(control, rowSpan);
            tableLayoutPanel.SetColumnSpan(control, colSpan);

            if (!m_tableControls.ContainsKey(row))
            {
                m_tableControls[row] = new Dictionary<int, Control>();
            }
            m_tableControls[row][col] = control;

            // Editor layout styles buttons, styles check boxes when this grid sits in a
            // TableBaseViewSpec, and repacks choices after every placement.
            if (EditorLayout.Applies(this.ViewSpec))
            {
                ButtonBase button = control as ButtonBase;
                if (button != null)
                {
                    EditorLayout.Button(button);
                }
                CheckBox checkBox = control as CheckBox;
                if (checkBox != null && this.ViewSpec.Parent is TableBaseViewSpec)
                {
                    EditorLayout.TableCheckBox(checkBox);
                }
                EditorLayout.PackChoices(tableLayoutPanel);

            }
        }

        public virtual void ResetRowCols()
        {
            // Horizontal proxies style only columns and vertical ones only rows. Any other grid
            // styles both, columns first, so the cell scan in updateRowStyles sees the final
            // ColumnCount.
            if (this is HorizontalLayoutWinProxy)
            {
                updateColumnStyles();
                if (EditorLayout.Applies(this.ViewSpec))
                {
                    EditorLayout.PackChoices(Table);
                }
            }
            else if (this is VerticalLayoutWinProxy)
            {
                updateRowStyles();
            }
            else
            {
                updateColumnStyles();
                updateRowStyles();
                if (EditorLayout.Applies(this.ViewSpec))
                {
                    EditorLayout.PackChoices(Table);
                }
            }
        }

        public override void DoLayout()
        {
            // Resumes the layout suspended in constructControls, with the same id, before the base
            // layout runs.
            ControlUtilities.MonitoredResumeLayout((ExtendedTableLayoutPanel)GetContainerObject(), m_suspendId);
            base.DoLayout();
        }

        public override void PostLayout()
        {
            base.PostLayout();
            TableLayoutPanel container = ((TableLayoutPanel)m_container);
            // Turning Dock and AutoSize off and back on makes the table re-evaluate its size, and
            // Update then repaints any invalidated area at once.
            if (((GridLayoutViewSpec)this.ViewSpec).ReapplyAutosizeOnLayout)
            {
                container.Dock = DockStyle.None;
                container.AutoSize = false;
                container.Dock = DockStyle.Fill;
                container.AutoSize = true;
            }            
            container.Update();
        }

        private RowStyle getRowStyle(RowSizeType rowType, float amount)
        {
            RowStyle newStyle = null;

            // Any type other than Absolute or Percent maps to AutoSize, which ignores amount.
            switch (rowType)
            {
                case RowSizeType.Absolute:
                    newStyle = new RowStyle(SizeType.Absolute, amount);
                    break;
                case RowSizeType.Percent:
                    newStyle = new RowStyle(SizeType.Percent, amount);
                    break;
                default:
                    newStyle = new RowStyle(SizeType.AutoSize);
                    break;
            }
            return newStyle;
        }

        private ColumnStyle getColumnStyle(ColumnSizeType rowType, float amount)
        {
            ColumnStyle newStyle = null;

            switch (rowType)
            {
                case ColumnSizeType.Absolute:
                    newStyle = new ColumnStyle(SizeType.Absolute, amount);
                    break;
                case ColumnSizeType.Percent:
                    newStyle = new ColumnStyle(SizeType.Percent, amount);
                    break;
                default:
                    newStyle = new ColumnStyle(SizeType.AutoSize);
                    break;
            }
            return newStyle;
        }

        protected virtual void addRow(RowSizeType rowType, float amount)
        {
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            extendedTableLayoutPanel.RowStyles.Add(getRowStyle(rowType, amount));
        }

        protected virtual void setRow(int pos, RowSizeType rowType, float amount)
        {
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            // Pads with AutoSize styles until pos exists. With 2 styles, setRow(4, ...) adds 3 and
            // then replaces index 4.
            while (pos > extendedTableLayoutPanel.RowStyles.Count - 1)
            {
                addRow(RowSizeType.AutoSize, 0);
            }

            extendedTableLayoutPanel.RowStyles[pos] = getRowStyle(rowType, amount);
        }

        protected virtual void trimRow(int cnt)
        {
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            // Drops styles from the end until at most cnt remain.
            while (cnt < extendedTableLayoutPanel.RowStyles.Count)
            {
                extendedTableLayoutPanel.RowStyles.RemoveAt(extendedTableLayoutPanel.RowStyles.Count - 1);
            }
        }

        protected virtual void trimColumn(int cnt)
        {
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            while (cnt < extendedTableLayoutPanel.ColumnStyles.Count)
            {
                extendedTableLayoutPanel.ColumnStyles.RemoveAt(extendedTableLayoutPanel.ColumnStyles.Count - 1);
            }
        }

        protected virtual void addColumn(ColumnSizeType columnType, float amount)
        {
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            extendedTableLayoutPanel.ColumnStyles.Add(getColumnStyle(columnType, amount));
        }

        protected virtual void setColumn(int pos, ColumnSizeType columnType, float amount)
        {
            ExtendedTableLayoutPanel extendedTableLayoutPanel = this.Table;

            // Pads with AutoSize column styles until pos exists, as setRow does for rows.
            while (pos > extendedTableLayoutPanel.ColumnStyles.Count - 1)
            {
                addColumn(ColumnSizeType.AutoSize, 0);
            }

            extendedTableLayoutPanel.ColumnStyles[pos] = getColumnStyle(columnType, amount);
        }

        public override System.Drawing.Rectangle GetChildrenArea()
        {
            Rectangle childrenArea = new Rectangle(0, 0, 0, 0);

            ExtendedTableLayoutPanel container = (ExtendedTableLayoutPanel)this.GetContainerObject();

            // A zero Width or Height yields an empty area. Otherwise positive spec sizes override
            // the table's preferred size and negative ones keep it, so Width -1 and Height 200
            // give the preferred width by 200.
            if (this.ViewSpec.Width != 0 && this.ViewSpec.Height != 0)
            {
                Size preferredSize = container.PreferredSize;

                if (this.ViewSpec.Width > 0)
                {
                    preferredSize.Width = this.ViewSpec.Width;
                }
                if (this.ViewSpec.Height > 0)
                {
                    preferredSize.Height = this.ViewSpec.Height;
                }
                childrenArea.Width = preferredSize.Width;
                childrenArea.Height = preferredSize.Height;
            }
            return childrenArea;
        }

        public override object GetScrollableObject()
        {
            return this.GetContainerObject();
        }

    }
}
