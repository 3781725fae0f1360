/*
 * Builds a table view whose top data row is a "default" row, made of an option toggle and cells
 * for a default list of paths, followed by labelled rows whose cells come from per-label path
 * lists resolved against a single data object. Row labels and paths arrive as comma-separated
 * state properties or through AddRowData and SetRowData, and live in m_cellLabels and m_cellData
 * keyed by label. The constructor switches off the inherited lifecycle steps, so DoRefresh must
 * run to build the table once; afterwards it keeps rebuild and initialize skipped. On reset, the
 * default option's boolean value enables or disables every collected input cell.
 */
using System.Collections.Generic;
using System;
using System.Data;
using System.Drawing.Design;
using System.ComponentModel;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class TableSpecialViewSpec : TableBaseViewSpec
    {
        protected string m_defaultLabel;
        /// <summary>
        /// Paths shown in the default row after the default option cell; their count is also the
        /// number of cells per row that CellData expects.
        /// </summary>
        protected List<string> m_defaultList;
        /// <summary>
        /// Row labels in order; each label is also the key into m_cellData.
        /// </summary>
        protected List<string> m_cellLabels;
        /// <summary>
        /// Path of the boolean option shown first in the default row; when empty, buildTable adds
        /// no option cell for setup-aid data and Reset allows one fewer extra row.
        /// </summary>
        protected string m_defaultOptionIsOnPath;
        /// <summary>
        /// Flat cell paths as last set through CellData, row after row.
        /// </summary>
        protected List<string> m_cellDataCache;
        /// <summary>
        /// Label to the list of paths whose view specs fill that row's cells.
        /// </summary>
        protected Dictionary<string, List<string>> m_cellData;
        /// <summary>
        /// Spec of the default option cell, read in reset to decide whether the inputs are enabled.
        /// </summary>
        protected IValueSpec m_defaultViewSpec;
        /// <summary>
        /// Value specs of every labelled row, collected by AddRow and enabled or disabled together
        /// in reset.
        /// </summary>
        protected List<IValueSpec> m_allInputs;
        protected float m_firstColumnPercentWidth;
        /// <summary>
        /// Set once buildTable has run past its guards, even when no rows were made, so the table
        /// is never built twice.
        /// </summary>
        protected bool m_hasBuiltTable;
        /// <summary>
        /// Keeps buildTable from doing anything until DoRefresh clears it.
        /// </summary>
        protected bool m_waitToBuild = true;
        /// <summary>
        /// Guards the one-time build and editor fitting in DoRefresh, and lets the Reset override
        /// apply row visibility.
        /// </summary>
        bool m_hasSetup = false;

        [StateProperty(FieldTypes.Text)]
        [Category("TableSpecialViewSpec")]
        [Description("")]
        public virtual string DefaultData
        {
            // Default paths round-trip as one comma-separated string.
            get { return m_defaultList.JoinByComma(); }
            set { m_defaultList = value.SplitByComma(); }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("TableSpecialViewSpec")]
        [Description("")]
        public virtual string DefaultDataLabel
        {
            get { return m_defaultLabel; }
            set { m_defaultLabel = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("TableSpecialViewSpec")]
        [Description("")]
        public virtual string RowLabels
        {
            get { return m_cellLabels.JoinByComma(); }
            set { m_cellLabels = value.SplitByComma(); }
        }

        [StateProperty(FieldTypes.Double)]
        [Category("TableSpecialViewSpec")]
        [Description("")]
        public virtual float FirstColumnPercentWidth
        {
            get { return m_firstColumnPercentWidth; }
            set { m_firstColumnPercentWidth = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("TableSpecialViewSpec")]
        [Description("")]
        public virtual string CellData
        {
            // The getter returns the flat cache, not the m_cellData dictionary, so later row
            // changes through AddRowData or SetRowData do not show here.
            get { return m_cellDataCache.JoinByComma(); }
            set
            {
                // RowLabels and DefaultData must be set before this so the row and column counts
                // are known; the cache must hold at least labels × defaults entries.
                m_cellDataCache = value.SplitByComma();
                for(int r=0; r<m_cellLabels.Count; r++)
                {
                    List<string> data = new List<string>();
                    for(int c=0; c<m_defaultList.Count; c++)
                    {
                        // Row-major indexing: with three default paths, row 1 column 2 reads entry
                        // 1*3+2 = 5.
                        data.Add(m_cellDataCache[r*m_defaultList.Count+c]);
                    }
                    // Assigning by key replaces any earlier paths for a repeated label.
                    m_cellData[m_cellLabels[r]] = data;
                }
            }
        }

        [Category("TableSpecialViewSpec")]
        [Description("AllSpecs")]
        public List<IValueSpec> AllSpecs
        {
            // Returns the live list, so callers see inputs added later and can change it.
            get { return m_allInputs; }
        }

        [Category("TableSpecialViewSpec")]
        [Description("AllCellData")]
        public Dictionary<string, List<string>> AllCellData
        {
            get { return m_cellData; }
        }

        public TableSpecialViewSpec()
        {
            m_defaultList = new List<string>();
            m_cellData = new Dictionary<string,List<string>>();
            m_cellLabels = new List<string>();
            m_cellDataCache = new List<string>();
            m_defaultViewSpec = null;
            m_allInputs = new List<IValueSpec>();
            m_firstColumnPercentWidth = 10;

            // All four lifecycle steps start skipped; DoRefresh turns them on for its first build.
            m_skipRebuild = true;
            m_skipInitialize = true;
            m_skipReset = true;
            m_skipRefresh = true;
        }

        /// <summary>
        /// Renames a row in place, keeping its cell paths under the new key and updating the
        /// visible label in the first cell of the stored row at the same index.
        /// </summary>
        public virtual void SetRowLabel(int row, string label, ICommContext context)
        {
            string oldLabel = m_cellLabels[row];
            if (oldLabel != label)
            {
                // A row whose old label has no data is left untouched, including its entry in
                // m_cellLabels.
                if (m_cellData.ContainsKey(oldLabel))
                {
                    List<string> data = m_cellData[oldLabel];
                    m_cellData.Remove(oldLabel);
                    m_cellLabels[row] = label;
                    m_rowSpecs[row][0].Label = label;
                    // If the new label already had data, that data is overwritten by this row's
                    // paths.
                    m_cellData[label] = data;
                }
            }
        }

        /// <summary>
        /// Must be called before the table is built; buildTable reads these values only once. The
        /// list is stored as given, not copied.
        /// </summary>
        public virtual void SetDefaults(string label, string optionPath, List<string> comms)
        {
            m_defaultLabel = label;
            m_defaultList = comms;
            m_defaultOptionIsOnPath = optionPath;
        }

        public virtual bool HasRowData(string label)
        {
            return m_cellData.ContainsKey(label);
        }

        public virtual void AddRowDataFromScript(string label, List<string> comms, ICommContext context)
        {
            this.AddRowData(label, comms, context);
        }

        /// <summary>
        /// Records the row, then adds it to the visible table only when the table already exists;
        /// before that, buildTable creates it from m_cellLabels.
        /// </summary>
        public virtual void AddRowData(string label, List<string> comms, ICommContext context)
        {
            m_cellData[label] = comms;
            m_cellLabels.Add(label);
            List<ICommBase> datas = GetData(context);
            // Rows can only be resolved against exactly one container data object; otherwise only
            // the stored label and paths change.
            if(datas.Count == 1 && datas[0] is IContainerComm)
            {
                IContainerComm parent = (IContainerComm)datas[0];

                if (!m_hasBuiltTable)
                    return;

                // The new row goes at the current row count, so it lands after the existing rows.
                List<IViewSpec> rowViewSpecs = this.AddRow(label, parent, m_table.NumRows, context);


                foreach (IViewSpec rowViewSpec in rowViewSpecs)
                {
                    // The new cell specs missed the table's own lifecycle pass, so each one is
                    // taken through build, update, rebuild, initialize and reset here.
                    rowViewSpec.BuildSpec(context, true);
                    rowViewSpec.UpdateSpec(context, true);
                    rowViewSpec.Rebuild(context, true);
                    rowViewSpec.InitializeControl(context, true);
                    rowViewSpec.Reset(context, true);
                }
            }
        }

        /// <summary>
        /// Same as AddRowData but overwrites the label at index and builds the row at that table
        /// row number; the previous label's paths stay in m_cellData.
        /// </summary>
        public virtual void SetRowData(int index, string label, List<string> comms, ICommContext context)
        {
            m_cellData[label] = comms;
            m_cellLabels[index] = label;
            List<ICommBase> datas = GetData(context);
            if (datas.Count == 1 && datas[0] is IContainerComm)
            {
                IContainerComm parent = (IContainerComm)datas[0];

                if (!m_hasBuiltTable)
                    return;

                List<IViewSpec> rowViewSpecs = this.AddRow(label, parent, index, context);


                foreach (IViewSpec rowViewSpec in rowViewSpecs)
                {
                    rowViewSpec.BuildSpec(context, true);
                    rowViewSpec.UpdateSpec(context, true);
                    rowViewSpec.Rebuild(context, true);
                    rowViewSpec.InitializeControl(context, true);
                    rowViewSpec.Reset(context, true);
                }
            }

        }

        public virtual void RemoveAllRows(ICommContext context)
        {
            // Column specs are taken before ClearAll so they can be put back afterwards; only rows
            // and cell specs are dropped.
            List<ColumnViewSpec>  colSpecs = m_table.GetCommChildren<ColumnViewSpec>(false);

            foreach (IViewSpec viewSpec in m_table.GetCommChildren<IViewSpec>(false))
            {
                // Each child spec is closed out before the table is cleared.
                viewSpec.CloseOut(context);
            }
            m_table.ClearAll();

            m_cellLabels.Clear();
            m_cellData.Clear();

            foreach (ColumnViewSpec c in colSpecs)
                m_table.Add(c);

            // Headers are re-added and the row cursor restarts at 0. m_hasBuiltTable stays true,
            // so later AddRowData calls add rows straight away.
            AddHeaderLabels(m_headerLabels);
            m_curRow = 0;
        }

        protected override void buildSpec(ICommContext context)
        {
            base.buildSpec(context);
        }

        public virtual void RefreshColumnHeader(ICommContext context)
        {
            SetColumnInfo(columnInfo());
        }

        private List<CBTriplet<string, ColumnSizeType, float>> columnInfo()
        {
            // Example: with w = 10 and four value columns, each gets (100 - 10) / 4 = 22.5
            // percent. Checkbox columns in the editor layout size to their checkbox and do not
            // share the percent.
            float w = m_firstColumnPercentWidth;
            List<CBTriplet<string, ColumnSizeType, float>> colInfo = new List<CBTriplet<string, ColumnSizeType, float>>();
            colInfo.Add(new CBTriplet<string, ColumnSizeType, float>("RowLabel", ColumnSizeType.Percent, w));

            bool isEditorLayout = EditorLayout.Applies(this);
            List<bool> checkboxCols = new List<bool>();
            for (int i = 1; i < m_numCols; i++)
                checkboxCols.Add(isEditorLayout && isCheckboxColumn(i));

            // Math.Max keeps the divisor at least 1 when every column is a checkbox column, so the
            // division never divides by zero.
            int numValueColumns = Math.Max(1, checkboxCols.FindAll(b => b == false).Count);
            float colPercent = (100 - w) / numValueColumns;
            for (int i = 1; i < m_numCols; i++)
            {
                // Header text is used only when a header exists and has an entry for this column;
                // otherwise the column is named "Col 1", "Col 2" and so on.
                string label = (HasHeader && m_headerLabels.Count > i) ? m_headerLabels[i] : "Col " + i.ToString();
                if (checkboxCols[i - 1])
                    colInfo.Add(new CBTriplet<string, ColumnSizeType, float>(label, ColumnSizeType.AutoSize, 0));
                else
                    colInfo.Add(new CBTriplet<string, ColumnSizeType, float>(label, ColumnSizeType.Percent, colPercent));
            }

            return colInfo;
        }

        /// <summary>
        /// True if this column contains checkbox ViewSpecs in all data rows (ignoring the header).
        /// </summary>
        private bool isCheckboxColumn(int column)
        {
            bool atLeastOneCell = false;
            foreach (KeyValuePair<CBPair<int, int>, IViewSpec> kvp in m_cellViewSpecs)
            {
                if (kvp.Key.Second != column) continue;
                if (HasHeader && kvp.Key.First == 0) continue; // skip header row

                if (!(kvp.Value is BooleanViewSpec))
                    return false;
                atLeastOneCell = true;
            }
            // A column with no data cells returns false, so it keeps a percent width.
            return atLeastOneCell;
        }

        public virtual void DoRefresh(ICommContext context)
        {
            // Lifts the wait and every skip flag so buildTable and the lifecycle calls below
            // actually run.
            m_waitToBuild = false;
            m_skipRefresh = false;
            m_skipInitialize = false;
            m_skipRebuild = false;
            m_skipReset = false;

            // The build and full lifecycle happen only on the first call; later calls just refresh
            // headers, reset and values.
            if (!m_hasSetup)
            {
                this.buildTable(context);
                if (EditorLayout.Applies(this))
                    fitToEditor();
                // Set before the lifecycle calls so the Reset override already applies row
                // visibility during this first pass.
                m_hasSetup = true;
                BuildSpec(context, true);
                UpdateSpec(context, true);
                Rebuild(context, true);
                InitializeControl(context, true);
            }

            // Column info is recomputed here because checkbox detection depends on the cell specs
            // that now exist.
            RefreshColumnHeader(context);
            Reset(context, true);
            RefreshValues(context, true);

            m_skipRefresh = false;
            m_skipReset = false;
            // After the refresh, rebuild and initialize are skipped again, while reset and value
            // refresh stay enabled for later calls.
            m_skipInitialize = true;
            m_skipRebuild = true;
        }

        // Crunches the display into a more dense table, removing some padding and sizing required for the general workbench.
        private void fitToEditor()
        {
            LeftMargin = 0;
            RightMargin = 0;
            TopMargin = 8; //px
            BottomMargin = 0;

            // Runs once, during the first DoRefresh; rows added later by AddRowData or SetRowData
            // are not adjusted here.
            foreach (KeyValuePair<CBPair<int, int>, IViewSpec> kvp in m_cellViewSpecs)
            {
                IViewSpec spec = kvp.Value;

                // First-column cells sit flush left; every other column gets a 6 px gap.
                spec.LeftMargin = kvp.Key.Second == 0 ? 0 : 6;
                spec.RightMargin = 0;

                if (spec is LabelViewSpec)
                {
                    spec.TopMargin = 0;
                    spec.BottomMargin = 0;
                    spec.LeftPadding = 0;
                    spec.TopPadding = 0;
                    spec.Dock = AlignmentTypes.DockFill;
                    spec.Alignment = AlignmentTypes.LeftBottom;

                    // Header labels are drawn in the secondary ink colour to set them apart from
                    // row labels.
                    if (HasHeader && kvp.Key.First == 0)
                        spec.TextColor = DaylightTheme.InkSecondary;
                }
                else if (spec is BooleanViewSpec)
                {
                    spec.LeftPadding = 0;
                    spec.TopPadding = 0;
                    spec.RightPadding = 0;
                    spec.BottomPadding = 0;
                    spec.Alignment = AlignmentTypes.LeftBottom;
                }
                else
                {
                    // Other editors keep 4 px above and below so rows do not touch.
                    spec.TopMargin = 4;
                    spec.BottomMargin = 4;
                }
            }
        }

        protected virtual void buildTable(ICommContext context)
        {
            // Nothing is built until there is at least one column besides the label column,
            // DoRefresh has cleared the wait flag, and no earlier build has happened.
            if (m_numCols <= 1)
                return;

            if (m_waitToBuild)
                return;

            if (m_hasBuiltTable)
                return;

            RefreshColumnHeader(context);

            // Row 1 holds the default row; labelled rows follow from row 2 through the
            // pre-increment below.
            int curRow = 1;

            List<ICommBase> datas = GetData(context);
            // Inputs are collected again from scratch as AddRow builds each row.
            m_allInputs.Clear();

            // for the first column, look through all the data and make rows out of them
            if (datas.Count == 1)
            {
                ICommBase data = datas[0];
                SetColumnInfo(columnInfo());
                List<IViewSpec> rowViewSpecs = new List<IViewSpec>();

                if(data is IGuiSetupAid)
                {
                    IGuiSetupAid aid = (IGuiSetupAid)data;

                    // With setup-aid data the option cell is added only when both its path and its
                    // label are set, and the label is registered with the aid first.
                    if (!string.IsNullOrEmpty(m_defaultOptionIsOnPath) && !string.IsNullOrEmpty(m_defaultLabel))
                    {
                        aid.AddLabel(m_defaultOptionIsOnPath, m_defaultLabel);
                        rowViewSpecs.Add(((IGuiSetupAid)data).GetViewSpecForPath(m_defaultOptionIsOnPath, this, false, context));
                    }
                }
                else
                {
                    // For other data the option object is looked up by path and turned into a view
                    // by the spec manager.
                    ICommBase def = data.FindObject<ICommBase>(m_defaultOptionIsOnPath, context);
                    rowViewSpecs.Add(GuiSpecManager.Instance.GetView(def, this));
                }

                if (rowViewSpecs.Count > 0)
                {
                    // At this point the list holds only the option cell, so that cell becomes
                    // m_defaultViewSpec when it is a value spec.
                    IViewSpec viewSpec = rowViewSpecs[rowViewSpecs.Count - 1];
                    if (viewSpec is IValueSpec)
                        m_defaultViewSpec = (IValueSpec)viewSpec;
                    // Default-path cells that cannot be resolved to a spec are skipped rather than
                    // left as empty placeholders.
                    foreach (string p in m_defaultList)
                    {
                        if (data is IGuiSetupAid)
                        {
                            IViewSpec spec = ((IGuiSetupAid)data).GetViewSpecForPath(p, this, false, context);
                            if (spec != null)
                                rowViewSpecs.Add(spec);
                        }
                        else
                        {
                            ICommBase commData = data.FindObject<ICommBase>(p, context);
                            IViewSpec dataSpec = GuiSpecManager.Instance.GetView(commData, this);
                            if (dataSpec != null)
                                rowViewSpecs.Add(dataSpec);
                        }
                    }

                    // The row count is set to the target row before the row specs are appended.
                    m_table.NumRows = curRow;
                    this.AddViewSpecRow(rowViewSpecs);
                }

            
                
                foreach (string label in m_cellLabels)
                {
                    // The data object must be an IContainerComm here, or the cast throws.
                    this.AddRow(label, (IContainerComm)data, ++curRow, context);
                }
            }

            m_hasBuiltTable = true;
        }

        public List<IViewSpec> AddRow(string label, IContainerComm parent, int rowNum, ICommContext context)
        {
            List<string> paths = m_cellData[label];
            // Each row starts with a padded label cell named after its label, followed by one cell
            // per path.
            List<IViewSpec> rowViewSpecs = new List<IViewSpec>() { new LabelViewSpec() { Name = "Row_" + label, Label = label, Dock = AlignmentTypes.Default, TopPadding = 5, LeftPadding = 10 } };
            foreach(string path in paths)
            {
                if(parent is IGuiSetupAid)
                {
                    var spec = ((IGuiSetupAid)parent).GetViewSpecForPath(path, this, false, context);
                    // A missing spec becomes an empty label, so setup-aid rows keep one cell per
                    // path and stay aligned with the columns.
                    if (spec == null)
                        spec = new LabelViewSpec();

                    // When cell units are hidden, float cells have their unit display turned off.
                    if(!ShowCellUnits)
                    {
                        FloatViewSpec float_cell = spec as FloatViewSpec;
                        if (float_cell != null)
                            float_cell.ShowUnits = false;
                    }

                    rowViewSpecs.Add(spec);
                }
                else
                {
                    ICommBase comm = parent.FindObject<ICommBase>(path, context);
                    IViewSpec newSpec = GuiSpecManager.Instance.GetView(comm, this);

                    // For other data an unresolved path adds no cell, so that row can be shorter
                    // than others.
                    if (newSpec != null)
                        rowViewSpecs.Add(newSpec);
                }

                // The last cell in the row is checked after each path, and value specs are
                // collected for the enable and disable logic in reset.
                IViewSpec viewSpec = rowViewSpecs[rowViewSpecs.Count - 1];
                if (viewSpec is IValueSpec)
                    m_allInputs.Add((IValueSpec)viewSpec);
            }

            // The table's row count is set to rowNum before the row is appended; the caller
            // chooses the position.
            m_table.NumRows = rowNum;
            this.AddViewSpecRow(rowViewSpecs);

            return rowViewSpecs;
        }

        public override void Reset(ICommContext context, bool recurse)
        {
            if (m_hasSetup)
            {
                if (MaximumVisibleRows < 0)
                {
                    // A negative maximum means no limit, marked as -1, and every row stays
                    // visible.
                    m_table.NumVisibleRows = -1;
                }
                else
                {
                    // Extra rows are allowed above the data rows: one, or two when a default
                    // option path exists. Example: MaximumVisibleRows 3 with a default path gives
                    // 5, so rows 0 to 4 are shown.
                    m_table.NumVisibleRows = MaximumVisibleRows + (string.IsNullOrEmpty(m_defaultOptionIsOnPath) ? 1 : 2);
                }

                foreach (int rowIndex in m_rowSpecs.Keys)
                {
                    // Row visibility is set on every cell of every stored row, by row index.
                    bool rowVisible = m_table.NumVisibleRows == -1 || (rowIndex < m_table.NumVisibleRows);

                    foreach (IViewSpec viewSpec in m_rowSpecs[rowIndex])
                    {
                        viewSpec.Visible = rowVisible;
                    }
                }
            }
            base.Reset(context, recurse);
        }

        public override void RefreshValues(ICommContext context, bool recurse)
        {
            // Refresh stays off from construction until DoRefresh clears the flag.
            if (m_skipRefresh) return;
            base.RefreshValues(context, recurse);
        }

        protected override void reset(Welvoro.Comm.Context.ICommContext context)
        {
            // Does nothing until a control exists and the default option cell has been found.
            if (ControlProxy != null && m_defaultViewSpec != null)
            {
                List<ICommBase> data = GetData(context);
                bool onVal = false;

                if(data.Count == 1 && data[0] is IGuiSetupAid)
                {
                    // For setup-aid data the option value is read from the data under the option
                    // spec's name; any value that is not a BoolComm leaves the inputs enabled.
                    ICommBase comm = ((IGuiSetupAid)data[0]).GetData(m_defaultViewSpec.Name, context);
                    if (comm is BoolComm)
                        onVal = ((BoolComm)comm).Value;
                }
                else
                {
                    // Otherwise the value comes from the control proxy, either as a raw bool or by
                    // parsing its string value.
                    onVal = m_defaultViewSpec.ProxyRawValue is bool ? (bool)m_defaultViewSpec.ProxyRawValue : m_defaultViewSpec.ProxyStringValue.ParseStringToBool();
                }

                foreach (IValueSpec input in m_allInputs)
                {
                    // When the default option is on, every input cell is disabled so only the
                    // default row applies; when it is off, they are all enabled.
                    input.Enabled = !onVal;
                }
            }

            base.reset(context);
        }
    }
}
