using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Models;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    // The embedded library browser: a searchable, filterable view of one catalog of a library,
    // with a sortable grid and a details pane.
    //
    // The host gives the browser a listing (LibraryList) and listens for the events: another
    // library or catalog picked, a drag begun and finished, a part to remove. DragData gives a
    // drop target the selected part.
    public class LibraryBrowserView : UserControl
    {
        // The text a dragged part carries: this prefix followed by the part's GUID.
        public const string DragPrefix = "ListBoxDrop_Key=GUID:";

        // The spacing around the browser's controls.
        private const int Edge = 12;
        private const int Gap = 8;

        // The space each column gives up to its sort arrow.
        private const int SortArrow = 19;

        // The Win32 edit control's own cue banner.
        private const int EM_SETCUEBANNER = 5377;

        private const TextFormatFlags WrappedText =
            TextFormatFlags.NoPrefix | TextFormatFlags.TextBoxControl | TextFormatFlags.WordBreak;
        private const TextFormatFlags CenteredText = WrappedText | TextFormatFlags.HorizontalCenter;

        /// <summary>
        /// Used once, when the search box's handle is created, to set the edit control's cue
        /// banner. A wParam of 1 keeps the cue visible while the box has focus.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessage", CharSet = CharSet.Unicode)]
        private static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wParam, string lParam);

        public event Action<string> LibraryPicked;
        public event Action<string> CatalogPicked;
        public event Action<Point> DragBegun;
        public event Action DragFinished;
        public event Action<LibraryPart> RemoveRequested;

        // ----- Public API ---------------------------------------------------

        public LibraryList Listing { get { return m_list; } }
        public string Library { get { return m_library; } }
        public string Catalog { get { return m_list == null ? null : m_list.Catalog; } }

        // Whether the host lets the user take parts out of the shown library.
        public bool Removable { get; set; }

        // The part on the selected row, or null when no row is selected.
        public LibraryPart Selected
        {
            get
            {
                // With MultiSelect off, at most one row is selected. The range check guards
                // against a selection left over from before m_shown changed.
                int row = grid.SelectedRows.Count > 0 ? grid.SelectedRows[0].Index : -1;
                if (row < 0 || row >= m_shown.Count)
                    return null;
                return m_shown[row];
            }
        }

        // What the user drags out of the grid: the part's database GUID. Null when nothing is
        // selected to drag.
        public string DragData()
        {
            LibraryPart part = Selected;
            // A part without a GUID cannot be dragged, so DragData returns null for it just as it
            // does for no selection.
            return part != null && !string.IsNullOrEmpty(part.Guid) ? DragPrefix + part.Guid : null;
        }

        // ----- State --------------------------------------------------------

        LibraryList m_list;                 // current catalog's filter state + listing, or null
        string m_library;
        string m_selectedGuid;              // identity of the selected part, for preserving across filter changes
        List<LibraryPart> m_shown = new List<LibraryPart>();   // what rows index into
        List<LibraryColumn> m_columns = new List<LibraryColumn>();
        readonly Dictionary<LibraryColumn, int> m_widths = new Dictionary<LibraryColumn, int>();
        bool m_updating;                    // suppress recursion during programmatic filter updates
        int m_fittedWidth = -1;             // grid width the columns were last fitted to
        bool m_splitPlaced;                 // fitting the splitter is one-shot after the first layout

        // Drag and the right click menu.
        int m_dragRow = -1;                 // row the left mouse button went down on, for a drag
        Rectangle m_dragBox = Rectangle.Empty;
        int m_removedRow = -1;              // row the part being removed was on
        bool m_menuOffRow;                  // the right click landed on the header or below the rows

        readonly List<ComboBox> facetCombos = new List<ComboBox>();

        // Controls.
        System.ComponentModel.IContainer components;
        ComboBox libraryCombo;
        ComboBox catalogCombo;
        TextBox searchBox;
        Label countLabel;
        LinkLabel clearLink;
        SplitContainer split;
        Panel gridFrame;
        DataGridView grid;
        Panel emptyPanel;
        Label emptyTitle;
        Label emptyText;
        LinkLabel emptyClear;
        Panel details;
        Label detailTitle;
        Label detailSubtitle;
        TableLayoutPanel detailRows;
        Label detailHint;
        LinkLabel removeLink;
        ContextMenuStrip rowMenu;
        ToolStripMenuItem removeItem;
        ToolTip tips;

        public LibraryBrowserView()
        {
            InitializeComponent();
            DaylightTheme.Apply(this);
            styleGrid();
            showDetails(null);
        }

        // Shows one catalog of one library. `libraries` lists every library the host can offer
        // and `catalogs` every catalog within the current library. list is the listing built
        // for that catalog, or null if the host has nothing to show.
        public void ShowCatalog(IList<string> libraries, string library,
                                IList<string> catalogs, LibraryList list)
        {
            // While this is set, the combo, search and facet handlers ignore their events, so
            // filling the controls here cannot raise LibraryPicked or CatalogPicked or start a
            // nested refresh.
            m_updating = true;
            try
            {
                fill(libraryCombo, libraries.Select(l => new Named(l, LibraryList.FriendlyLibrary(l))), library);
                fill(catalogCombo, catalogs.Select(c => new Named(c, LibraryList.FriendlyCatalog(c))), list == null ? null : list.Catalog);

                // The user's search, facet choices and sort survive when the same catalog of
                // the same library is shown again.
                LibraryList previous = m_list;
                // The previous filters are carried over only when both listings exist and the
                // library and catalog are unchanged. Any other switch starts clean and forgets the
                // selected part as well.
                bool kept = previous != null && list != null
                            && m_library == library && previous.Catalog == list.Catalog;
                m_library = library;
                m_list = list;
                if (list != null && kept)
                {
                    list.Search = previous.Search;
                    foreach (LibraryFacet facet in previous.Facets.Where(f => f.Selected != null))
                        list.Choose(facet.Key, facet.Selected);
                    if (previous.SortKey != null)
                    {
                        list.SortBy(previous.SortKey);
                        if (list.Ascending != previous.Ascending)
                            list.SortBy(previous.SortKey);   // Setting the same key again flips it.
                    }
                }
                else
                    m_selectedGuid = null;
                searchBox.Text = list == null ? string.Empty : list.Search;
                searchBox.Visible = list != null && list.Count > 0;
                buildFacets();
                measureColumns();
                // Minus one can never equal a real target width, so the next fitColumns always
                // recomputes the column set for the new catalog.
                m_fittedWidth = -1;        // Force the columns to be fitted to the now visible grid.
            }
            finally { m_updating = false; }
            refresh();
        }

        private static void fill(ComboBox combo, IEnumerable<Named> items, string selected)
        {
            combo.BeginUpdate();
            combo.Items.Clear();
            foreach (Named item in items)
                combo.Items.Add(item);
            if (combo.Items.Count > 0)
                combo.SelectedIndex = Math.Max(0, combo.Items.Cast<Named>().ToList().FindIndex(n =>
                    string.Equals(n.Value, selected, StringComparison.OrdinalIgnoreCase)));
            else
                combo.SelectedIndex = -1;
            combo.EndUpdate();
            // A combo with one item or none is disabled, since there is nothing to pick.
            combo.Enabled = combo.Items.Count > 1;
        }

        // One drop-down list per facet of the listing, replacing the previous catalog's.
        private void buildFacets()
        {
            foreach (ComboBox box in facetCombos)
            {
                // Each catalog has its own facets, so the old boxes are removed and disposed
                // before new ones are made.
                Controls.Remove(box);
                box.Dispose();
            }
            facetCombos.Clear();
            // An empty catalog shows no facet boxes, like the hidden search box.
            if (m_list == null || m_list.Count == 0)
                return;

            foreach (LibraryFacet facet in m_list.Facets)
            {
                var combo = new ComboBox
                {
                    Name = "facet_" + facet.Key.Replace(" ", ""),
                    AccessibleName = facet.Label,
                    Tag = facet.Key,
                    DropDownStyle = ComboBoxStyle.DropDownList,
                    FlatStyle = FlatStyle.Flat,
                    IntegralHeight = false,
                    MaxDropDownItems = 20
                };
                combo.SelectedIndexChanged += facet_SelectedIndexChanged;
                repaintWhenResized(combo);
                tips.SetToolTip(combo, facet.Label);
                facetCombos.Add(combo);
                Controls.Add(combo);
            }
        }

        // Everything that can change where the rows are: the filters, the sort and the columns.
        // The selection follows the part where it is still shown; after a removal it falls to
        // the row that took the removed one's place.
        private void refresh()
        {
            // The part to keep is looked up in the rows still on screen, before m_shown is
            // replaced by the new listing.
            LibraryPart keep = m_shown.FirstOrDefault(p => p.Guid == m_selectedGuid);
            // If the selected part is no longer among the shown rows, its GUID is still kept, so
            // it is selected again when a filter brings it back.
            string keepGuid = keep == null ? m_selectedGuid : keep.Guid;

            m_shown = m_list == null ? new List<LibraryPart>() : m_list.Shown();
            m_updating = true;
            try
            {
                // The facet boxes are refilled from the listing every time, so their choices
                // and selection always match its filters.
                for (int i = 0; i < facetCombos.Count && m_list != null; i++)
                {
                    LibraryFacet facet = m_list.Facets[i];
                    ComboBox combo = facetCombos[i];
                    combo.BeginUpdate();
                    combo.Items.Clear();
                    foreach (LibraryChoice choice in facet.Choices)
                        combo.Items.Add(choice);
                    // As in fill, a facet value not among the choices selects the first choice.
                    combo.SelectedIndex = Math.Max(0, facet.Choices.FindIndex(c =>
                        string.Equals(c.Value, facet.Selected, StringComparison.OrdinalIgnoreCase)));

                    // The dropped list is wide enough for its longest choice.
                    combo.DropDownWidth = Math.Max(combo.Width,
                        facet.Choices.Select(c => TextRenderer.MeasureText(c.Text, combo.Font).Width).DefaultIfEmpty(0).Max()
                        + SystemInformation.VerticalScrollBarWidth + px(8));
                    combo.EndUpdate();
                }

                fitColumns();

                // The row count is reset to zero first, so the grid drops its old rows.
                grid.RowCount = 0;
                grid.RowCount = m_shown.Count;
                // The kept part is found by GUID, not by row, because a filter or sort can move it
                // to any position.
                int after = keepGuid == null ? -1 : m_shown.FindIndex(p => p.Guid == keepGuid);
                // A removal falls back to the row that now holds the removed row's index, clamped
                // to the last row. For example, removing row 5 when 5 rows remain selects row 4.
                if (after < 0 && m_removedRow >= 0 && m_shown.Count > 0)
                    after = Math.Min(m_removedRow, m_shown.Count - 1);
                grid.ClearSelection();
                // A cell address needs at least one column, so with no columns nothing is
                // selected.
                if (after >= 0 && grid.ColumnCount > 0)
                {
                    grid.CurrentCell = grid[0, after];
                    grid.Rows[after].Selected = true;
                }
                else if (grid.ColumnCount > 0 && grid.RowCount > 0)
                    grid.CurrentCell = null;
                showSort();
            }
            finally { m_updating = false; }

            // SelectionChanged was ignored while m_updating was set, so the selection is read back
            // here and the details are shown once for the final state.
            LibraryPart keepPart = Selected;
            m_selectedGuid = keepPart == null ? null : keepPart.Guid;
            showDetails(keepPart);
            countLabel.Text = m_list == null ? string.Empty : m_list.CountText(m_shown.Count);
            countLabel.Visible = m_list != null && m_list.Count > 0;
            clearLink.Visible = m_list != null && m_list.IsFiltered;
            showEmpty();
            PerformLayout();
        }

        // A number column uses the grid's own cell font, every other column the theme's body font.
        private Font cellFont(LibraryColumn column)
        {
            // When the grid has no cell font of its own, the control's font is used.
            return column.IsNumber ? (grid.DefaultCellStyle.Font ?? Font) : DaylightTheme.Body;
        }

        // ----- Columns ------------------------------------------------------

        // Measures every column from the widest of its heading and the parts currently shown.
        // The widths stay until another catalog is shown, so a filter cannot make a column
        // jump around.
        private void measureColumns()
        {
            m_widths.Clear();
            if (m_list == null)
                return;

            Font header = DaylightTheme.Strong;

            // Measuring renders every cell, so on a big catalog that is a few hundred parts
            // rather than the whole library.
            List<LibraryPart> sample = m_list.Shown().Take(400).ToList();
            foreach (LibraryColumn column in m_list.GridColumns)
            {
                // Measured per line, so a column whose heading wraps is sized to its widest
                // line; the padding and the sort arrow's space are added to it.
                int headerWidth = column.Header.Split('\n')
                                        .Max(line => TextRenderer.MeasureText(line, header).Width)
                                  + px(31) + 6;
                int cellWidth = 0;
                Font cellFont = this.cellFont(column);
                foreach (LibraryPart part in sample)
                    cellWidth = Math.Max(cellWidth,
                                         TextRenderer.MeasureText(m_list.Text(part, column), cellFont).Width);

                // A number column is right aligned and keeps the sort arrow's space free, so
                // its cells need a bigger margin than a text column's.
                int pad = px(column.IsNumber ? 33 : 14);
                int max = px(column.IsNumber ? 140 : 200);
                // The width is clamped between 56 and the column's cap. At 100% scaling, a text
                // column with 250-wide cells gets 250 + 14 = 264, capped to 200. A column whose
                // heading and cells are both narrow still gets 56.
                m_widths[column] = Math.Max(px(56), Math.Min(max, Math.Max(headerWidth, cellWidth + pad)));
            }
        }

        // Works out which columns the current grid width can show, loses and re-creates the
        // DataGridViewColumns only when that set changes, and sets every column's width otherwise.
        // Returns whether the columns themselves changed, so the caller knows to redraw the rows.
        private bool fitColumns()
        {
            // The target leaves room for a vertical scroll bar, whether or not one is showing, so
            // its appearance does not change the fit.
            int target = grid.ClientSize.Width
                         - SystemInformation.VerticalScrollBarWidth - px(2);
            // Repeated resizes at the same width cost nothing unless the grid has lost its
            // columns.
            if (target == m_fittedWidth && grid.ColumnCount == m_columns.Count)
                return false;
            m_fittedWidth = target;

            // Columns not measured, which happens before measureColumns has run for this listing,
            // are assumed to be 80 wide.
            var visible = m_list == null
                ? new List<LibraryColumn>()
                : m_list.Fit(c => m_widths.TryGetValue(c, out int w) ? w : px(80), target);

            // The DataGridViewColumns are rebuilt only when the fitted set differs. Rebuilding
            // resets user-dragged widths and repaints everything.
            bool columnsChanged = !visible.SequenceEqual(m_columns) || grid.ColumnCount != visible.Count;
            if (columnsChanged)
            {
                m_columns = visible;
                grid.Columns.Clear();
                foreach (LibraryColumn column in visible)
                {
                    var col = new DataGridViewTextBoxColumn
                    {
                        Name = column.Key,
                        Tag = column.Key,                 // The column's key, for sorting on.
                        HeaderText = column.Header,
                        SortMode = DataGridViewColumnSortMode.Programmatic,
                        Resizable = DataGridViewTriState.True,
                        AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    };
                    col.HeaderCell.Style.Alignment = column.IsNumber
                        ? DataGridViewContentAlignment.BottomRight : DataGridViewContentAlignment.BottomLeft;
                    col.DefaultCellStyle.Alignment = column.IsNumber
                        ? DataGridViewContentAlignment.MiddleRight : DataGridViewContentAlignment.MiddleLeft;

                    // A number column's cells keep the sort arrow's space free on the right, so
                    // the numbers line up with the heading's text.
                    if (column.IsNumber)
                        col.DefaultCellStyle.Padding = new Padding(px(6), 0, px(25), 0);
                    col.DefaultCellStyle.Font = cellFont(column);
                    grid.Columns.Add(col);
                }
                showSort();
            }

            // The widths are set on every resize, not only when the columns change, so a grid
            // wider than the measured totals is shared out rather than left as a gap.
            int total = 0;
            for (int i = 0; i < m_columns.Count; i++)
            {
                grid.Columns[i].Width = m_widths.TryGetValue(m_columns[i], out int w) ? w : px(80);
                total += grid.Columns[i].Width;
            }
            // Any spare width goes to the first column. With a target of 600 and columns totalling
            // 520, the first column grows by 80.
            if (m_columns.Count > 0 && total < target)
                grid.Columns[0].Width += target - total;

            return columnsChanged;
        }

        private void showSort()
        {
            // Only the header strip is invalidated, because the sort arrow lives there.
            grid.Invalidate(new Rectangle(0, 0, grid.Width, grid.ColumnHeadersHeight));
        }

        private void grid_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            // Only the heading cell of the column that matches the current sort key is custom
            // painted. Every other cell is left to the grid.
            if (e.RowIndex != -1 || e.ColumnIndex < 0 || m_list == null
                || !string.Equals(m_list.SortKey, grid.Columns[e.ColumnIndex].Tag as string, StringComparison.OrdinalIgnoreCase))
                return;

            // The sorted column's heading is painted with an anti-aliased triangle after its text.
            e.Paint(e.CellBounds, e.PaintParts);
            DataGridViewColumn column = grid.Columns[e.ColumnIndex];
            Font font = e.CellStyle.Font ?? DaylightTheme.Strong;
            // This matches the right padding of 25 that styleGrid gives the headings, so the arrow
            // sits in that reserved strip.
            int right = e.CellBounds.Right - px(25);    // The heading's right padding.

            // A left aligned heading's arrow follows the text of its last line rather than
            // sitting at the cell's far right.
            if (column.HeaderCell.Style.Alignment == DataGridViewContentAlignment.BottomLeft)
            {
                string last = (column.HeaderText ?? string.Empty).Split('\n').Last();
                right = Math.Min(right, e.CellBounds.Left + px(6)
                                          + TextRenderer.MeasureText(e.Graphics, last, font, Size.Empty,
                                                                     TextFormatFlags.NoPadding).Width);
            }

            float arrowWidth = px(7), arrowHeight = px(4);
            // The arrow's centre is half of the 19-unit arrow space past the text's right edge.
            float cx = right + px(SortArrow) / 2f;                 // Centred on the column's arrow space.
            float cy = e.CellBounds.Bottom - px(4) - font.Height / 2f;
            // An ascending sort draws the point upwards, a descending sort downwards.
            PointF[] arrow = m_list.Ascending
                ? new[] { new PointF(cx - arrowWidth / 2f, cy + arrowHeight / 2f), new PointF(cx + arrowWidth / 2f, cy + arrowHeight / 2f), new PointF(cx, cy - arrowHeight / 2f) }
                : new[] { new PointF(cx - arrowWidth / 2f, cy - arrowHeight / 2f), new PointF(cx + arrowWidth / 2f, cy - arrowHeight / 2f), new PointF(cx, cy + arrowHeight / 2f) };
            // The graphics object is shared with the grid's other painting, so its smoothing mode
            // is restored afterwards.
            SmoothingMode smoothing = e.Graphics.SmoothingMode;
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            using (var brush = new SolidBrush(DaylightTheme.InkSecondary))
                e.Graphics.FillPolygon(brush, arrow);
            e.Graphics.SmoothingMode = smoothing;
            e.Handled = true;
        }

        private void showEmpty()
        {
            bool empty = m_shown.Count == 0;
            emptyPanel.Visible = empty;
            // With no rows, the details pane is collapsed so the empty message fills the frame.
            split.Panel2Collapsed = empty;
            if (!empty)
                return;

            // An empty catalog and a filter that matches nothing get different messages. Only the
            // second offers to clear the filters.
            if (m_list == null || m_list.Count == 0)
            {
                string nouns = m_list == null ? "parts" : LibraryList.Noun(m_list.Catalog, 2);
                string noun = m_list == null ? "part" : LibraryList.Noun(m_list.Catalog, 1);
                emptyTitle.Text = "No " + nouns + " in this catalog yet";
                emptyText.Text = "To add one, right-click a " + noun + " in the room and choose Add to Library.";
                emptyClear.Visible = false;
            }
            else
            {
                emptyTitle.Text = "No " + LibraryList.Noun(m_list.Catalog, 2) + " match";
                emptyText.Text = "Try fewer words, or another manufacturer or type.";
                emptyClear.Visible = true;
            }
            emptyPanel.BringToFront();
            layoutEmpty();
        }

        private void showDetails(LibraryPart part)
        {
            details.SuspendLayout();
            detailRows.SuspendLayout();
            // Controls.Clear does not dispose the removed labels, so they are disposed here to
            // release their handles.
            foreach (Control child in detailRows.Controls.Cast<Control>().ToList()) child.Dispose();
            detailRows.Controls.Clear();
            detailRows.RowStyles.Clear();

            if (part == null || m_list == null)
            {
                detailTitle.Text = string.Empty;
                detailSubtitle.Text = string.Empty;
                detailTitle.Visible = detailSubtitle.Visible = false;
                detailRows.RowCount = 0;
                detailRows.Visible = false;
                detailHint.Text = m_shown.Count == 0 ? string.Empty : "Select a part to see all its values. Drag one into the room to add it.";
            }
            else
            {
                detailTitle.Text = m_list.Title(part);
                detailSubtitle.Text = m_list.Subtitle(part);
                detailTitle.Visible = true;
                detailSubtitle.Visible = detailSubtitle.Text.Length > 0;

                List<KeyValuePair<string, string>> rows = m_list.Details(part);
                detailRows.RowCount = rows.Count;
                detailRows.Visible = rows.Count > 0;
                for (int r = 0; r < rows.Count; r++)
                {
                    detailRows.RowStyles.Add(new RowStyle(SizeType.AutoSize));
                    detailRows.Controls.Add(new Label
                    {
                        Text = rows[r].Key, AutoSize = true, ForeColor = DaylightTheme.InkSecondary,
                        Margin = new Padding(0, px(2), px(Edge), px(2)), UseMnemonic = false
                    }, 0, r);
                    detailRows.Controls.Add(new Label
                    {
                        Name = "value_" + r, Text = rows[r].Value, AutoSize = true, ForeColor = DaylightTheme.Ink,
                        Font = DaylightTheme.Body, Margin = new Padding(0, px(2), 0, px(2)), UseMnemonic = false
                    }, 1, r);
                }
                detailHint.Text = "Drag it into the room to add it.";
            }
            // The remove link depends on Removable and on a subscribed RemoveRequested handler,
            // not only on a part being shown.
            removeLink.Visible = m_list != null && canRemove(part);
            detailRows.ResumeLayout();
            details.ResumeLayout();
            layoutDetails();
        }

        // ----- Layout and styling -------------------------------------------

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            if (split == null)
                return;

            int edge = px(Edge), gap = px(Gap);
            // Below 160 the controls keep a minimum width and are clipped rather than collapsing
            // to nothing.
            int width = Math.Max(px(160), ClientSize.Width - 2 * edge);   // Still usable when the host shrinks.
            int top = edge;
            // The library and catalog combos split the row. At width 300 with a gap of 8, each is
            // 146 wide.
            int half = (width - gap) / 2;
            libraryCombo.SetBounds(edge, top, half, libraryCombo.Height);
            catalogCombo.SetBounds(edge + half + gap, top, width - half - gap, catalogCombo.Height);
            top = libraryCombo.Bottom + gap;

            if (searchBox.Visible)
            {
                searchBox.SetBounds(edge, top, width, searchBox.Height);
                top = searchBox.Bottom + gap;
            }
            if (facetCombos.Count > 0)
            {
                // The filters share one row, side by side, the last one taking what is left.
                int count = facetCombos.Count;
                // Integer division leaves a remainder, which the last box absorbs. At width 300
                // with three boxes, the first two get 94 and the last gets 96.
                int itemWidth = (width - (count - 1) * gap) / count;
                for (int i = 0; i < count; i++)
                {
                    int x = edge + i * (itemWidth + gap);
                    facetCombos[i].SetBounds(x, top,
                                             i == count - 1 ? edge + width - x : itemWidth,
                                             facetCombos[i].Height);
                }
                top = facetCombos[0].Bottom + gap;
            }
            int labelHeight = countLabel.Font.Height + px(4);
            int clearWidth = clearLink.Visible ? TextRenderer.MeasureText(clearLink.Text, clearLink.Font).Width + px(4) : 0;
            if (countLabel.Visible || clearLink.Visible)
            {
                clearLink.SetBounds(edge + width - clearWidth, top, clearWidth, labelHeight);
                countLabel.SetBounds(edge, top, width - clearWidth - (clearLink.Visible ? gap : 0), labelHeight);
                top += labelHeight + px(4);
            }

            // The split never gets less than 220 in height, even if that runs past the control's
            // bottom.
            split.SetBounds(edge, top, width, Math.Max(px(220), ClientSize.Height - top - edge));

            // The split point is placed once, from the control's own height on first layout, so
            // the grid shows most of the rows with the details pane below it. After that the
            // user's own dragging counts.
            if (!m_splitPlaced && split.Height > px(320))
            {
                // The details pane gets a third of the height, at least 180. At height 600 the
                // splitter sits at 400.
                split.SplitterDistance = Math.Max(split.Panel1MinSize, split.Height - Math.Max(px(180), split.Height / 3));
                m_splitPlaced = true;
            }
        }

        private void layoutEmpty()
        {
            if (!emptyPanel.Visible) return;
            int width = Math.Max(px(80), emptyPanel.ClientSize.Width - 2 * px(16));
            int titleHeight = TextRenderer.MeasureText(emptyTitle.Text, emptyTitle.Font,
                new Size(width, int.MaxValue), CenteredText).Height;
            int textHeight = TextRenderer.MeasureText(emptyText.Text, emptyText.Font,
                new Size(width, int.MaxValue), CenteredText).Height;
            int linkHeight = emptyClear.Visible ? emptyClear.Font.Height + px(4) : 0;
            int total = titleHeight + px(6) + textHeight + (emptyClear.Visible ? px(10) + linkHeight : 0);
            // The message sits a third of the way down, not centred, and never closer than 16 to
            // the top.
            int top = Math.Max(px(16), (emptyPanel.ClientSize.Height - total) / 3);   // A third down, not dead centre.

            emptyTitle.SetBounds(px(16), top, width, titleHeight);
            emptyText.SetBounds(px(16), emptyTitle.Bottom + px(6), width, textHeight);
            emptyClear.SetBounds(px(16), emptyText.Bottom + px(10), width, linkHeight);
        }

        private void layoutDetails()
        {
            if (details == null) return;
            int pad = px(10);
            int width = Math.Max(px(80), details.ClientSize.Width - 2 * pad);
            // Positions are offset by the scroll position because children of a scrolled panel are
            // placed in scrolled coordinates.
            int scroll = details.AutoScrollPosition.Y;   // Negative when the pane is scrolled down.
            int top = pad + scroll;

            if (!detailTitle.Visible)
            {
                details.AutoScrollMinSize = Size.Empty;
                // No part selected: the hint alone is centred in the pane.
                detailHint.TextAlign = ContentAlignment.TopCenter;
                int hintHeightCentred = TextRenderer.MeasureText(detailHint.Text, detailHint.Font,
                    new Size(width, int.MaxValue), WrappedText).Height;
                detailHint.SetBounds(pad, Math.Max(pad, (details.ClientSize.Height - hintHeightCentred) / 2),
                    width, hintHeightCentred);
                return;
            }

            detailHint.TextAlign = ContentAlignment.TopLeft;
            if (detailTitle.Visible)
            {
                int h = TextRenderer.MeasureText(detailTitle.Text, detailTitle.Font,
                    new Size(width, int.MaxValue), WrappedText).Height;
                detailTitle.SetBounds(pad, top, width, h);
                top = detailTitle.Bottom + px(2);
            }
            if (detailSubtitle.Visible)
            {
                int h = TextRenderer.MeasureText(detailSubtitle.Text, detailSubtitle.Font,
                    new Size(width, int.MaxValue), WrappedText).Height;
                detailSubtitle.SetBounds(pad, top, width, h);
                top = detailSubtitle.Bottom + px(8);
            }
            if (removeLink.Visible)
            {
                // A subtitle already provides the gap below it; with none, the link gets a
                // little of its own so it does not sit against the title.
                removeLink.SetBounds(pad, top + (detailSubtitle.Visible ? 0 : px(4)),
                    Math.Min(width, TextRenderer.MeasureText(removeLink.Text, removeLink.Font).Width + px(4)),
                    removeLink.Font.Height + px(4));
                top = removeLink.Bottom + px(8);
            }
            if (detailRows.RowCount > 0)
            {
                // Neither label may be wider than the pane, so long values wrap instead of
                // giving the pane a horizontal scroll bar. The name column keeps its own
                // measured width, capped so a long name cannot starve the values.
                var labels = detailRows.Controls.Cast<Control>().ToList();
                // The name column is as wide as its longest name plus 2, capped at half the pane.
                // The values get the rest, minus 14, and at least 40.
                int nameWidth = Math.Min(width / 2, labels.Where(c => detailRows.GetColumn(c) == 0)
                                   .Select(c => TextRenderer.MeasureText(c.Text, c.Font).Width).DefaultIfEmpty(0).Max() + px(2));
                foreach (Control label in labels)
                    label.MaximumSize = new Size(detailRows.GetColumn(label) == 0 ? nameWidth
                                                                                   : Math.Max(px(40), width - nameWidth - px(14)), 0);
                Size rowsSize = detailRows.GetPreferredSize(new Size(width, 0));
                detailRows.SetBounds(pad, top, width, rowsSize.Height);
                top = detailRows.Bottom + px(8);
            }
            int hintHeight = TextRenderer.MeasureText(detailHint.Text, detailHint.Font,
                new Size(width, int.MaxValue), WrappedText).Height;
            detailHint.SetBounds(pad, top, width, hintHeight);
            // Adding back the scroll offset turns the hint's on-screen bottom into the content's
            // full height, so the scroll range does not shrink while scrolled.
            details.AutoScrollMinSize = new Size(0, detailHint.Bottom - details.AutoScrollPosition.Y + pad);
        }

        private void styleGrid()
        {
            // The headings are two lines tall, bottom aligned and padded top and bottom.
            grid.ColumnHeadersDefaultCellStyle.ForeColor = DaylightTheme.Ink;
            grid.ColumnHeadersDefaultCellStyle.SelectionForeColor = DaylightTheme.Ink;
            grid.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True;
            grid.ColumnHeadersDefaultCellStyle.Padding = new Padding(px(6), px(4), px(25), px(4));
            grid.DefaultCellStyle.Padding = new Padding(px(6), 0, px(6), 0);
            grid.DefaultCellStyle.WrapMode = DataGridViewTriState.False;
            grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            // The header height is fixed at two lines of the heading font plus padding. Headings
            // of three lines or more are cut.
            grid.ColumnHeadersHeight = 2 * DaylightTheme.Strong.Height + px(14);

            // Rows a little taller than the cell font, never under 26 pixels.
            grid.RowTemplate.Height = Math.Max(px(26), (grid.DefaultCellStyle.Font ?? Font).Height + px(10));
            foreach (LinkLabel link in new[] { clearLink, emptyClear, removeLink })
            {
                link.LinkColor = DaylightTheme.Accent;
                link.ActiveLinkColor = DaylightTheme.AccentHover;
                link.LinkBehavior = LinkBehavior.HoverUnderline;
            }
            countLabel.ForeColor = DaylightTheme.InkSecondary;
            emptyText.ForeColor = DaylightTheme.InkSecondary;

            detailSubtitle.ForeColor = DaylightTheme.InkSecondary;
            detailHint.ForeColor = DaylightTheme.InkMuted;
            detailTitle.Font = DaylightTheme.Title;
            emptyTitle.Font = DaylightTheme.Strong;
        }

        /// <summary>
        /// Every layout constant is in 96-DPI units and scaled to the control's current DPI here.
        /// </summary>
        private int px(int logical) { return DpiUnits.Px(this, logical); }

        // ----- Library, catalog and filters ---------------------------------

        private void library_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_updating) return;
            // Only a real change is passed to the host. Reselecting the current library does
            // nothing.
            if (libraryCombo.SelectedItem is Named pick && pick.Value != m_library)
                LibraryPicked?.Invoke(pick.Value);
        }

        private void catalog_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_updating) return;
            if (catalogCombo.SelectedItem is Named pick && pick.Value != Catalog)
                CatalogPicked?.Invoke(pick.Value);
        }

        private void search_TextChanged(object sender, EventArgs e)
        {
            if (m_updating || m_list == null) return;
            m_list.Search = searchBox.Text;
            refresh();
        }

        private void search_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape && searchBox.TextLength > 0)
            {
                searchBox.Clear();
                e.SuppressKeyPress = true;
            }
            else if (e.KeyCode == Keys.Down && grid.RowCount > 0)
            {
                grid.Focus();
                grid.CurrentCell = grid[0, Math.Max(0, grid.CurrentRow?.Index ?? 0)];
                grid.CurrentRow.Selected = true;
                e.SuppressKeyPress = true;
            }
        }

        // Fires for the user's choice only: refresh fills the boxes under m_updating, so this
        // never recurses into refresh.
        private void facet_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_updating || m_list == null
                || !(sender is ComboBox combo)
                || !(combo.SelectedItem is LibraryChoice choice))
                return;
            // The box's Tag holds the facet key it was built for in buildFacets.
            m_list.Choose((string)combo.Tag, choice.Value);
            refresh();
        }

        private void clear_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            if (m_list == null)
                return;
            // The search text is cleared without its TextChanged handler running, so the filters
            // are cleared and the rows refreshed just once.
            m_updating = true;
            searchBox.Text = string.Empty;
            m_updating = false;
            m_list.ClearFilters();
            refresh();
        }

        // ----- The grid -----------------------------------------------------

        private void grid_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            // In virtual mode the grid can ask for cells while the rows or columns are being
            // rebuilt, so out-of-range requests are ignored.
            if (e.RowIndex >= 0 && e.RowIndex < m_shown.Count && e.ColumnIndex >= 0 && e.ColumnIndex < m_columns.Count)
                e.Value = m_list.Text(m_shown[e.RowIndex], m_columns[e.ColumnIndex]);
        }

        private void grid_CellToolTipTextNeeded(object sender, DataGridViewCellToolTipTextNeededEventArgs e)
        {
            if (e.RowIndex >= 0 && e.RowIndex < m_shown.Count)
                e.ToolTipText = "Drag into the room to add";
        }

        // Clicking a heading sorts by that column's key.
        private void grid_ColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (m_list == null || e.Button != MouseButtons.Left
                || e.ColumnIndex < 0 || e.ColumnIndex >= m_columns.Count)
                return;
            m_list.SortBy(m_columns[e.ColumnIndex].Key);
            refresh();
        }

        private void grid_SelectionChanged(object sender, EventArgs e)
        {
            if (m_updating) return;
            LibraryPart part = Selected;
            m_selectedGuid = part == null ? null : part.Guid;
            showDetails(part);
        }

        private void grid_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            m_dragRow = -1;
            if (e.Button == MouseButtons.Left && e.RowIndex >= 0 && e.RowIndex < m_shown.Count)
            {
                m_dragRow = e.RowIndex;
                Size drag = SystemInformation.DragSize;
                // The box is centred on the press point. A drag starts only once the mouse leaves
                // it, so a plain click never starts one.
                Point screen = grid.PointToClient(Cursor.Position);
                m_dragBox = new Rectangle(screen.X - drag.Width / 2, screen.Y - drag.Height / 2,
                                          drag.Width, drag.Height);
            }
        }

        private void grid_MouseMove(object sender, MouseEventArgs e)
        {
            if ((e.Button & MouseButtons.Left) == 0 || m_dragRow < 0 || m_dragBox.Contains(e.Location))
                return;

            int row = m_dragRow;
            // The row is cleared before dragging, so one press starts at most one drag.
            m_dragRow = -1;
            if (row >= m_shown.Count || string.IsNullOrEmpty(m_shown[row].Guid))
                return;

            string data = DragPrefix + m_shown[row].Guid;
            DragBegun?.Invoke(Cursor.Position);
            // DoDragDrop blocks until the drop ends. The finally makes sure the host hears
            // DragFinished even if the drop throws. Under Mono the drop reaches the view as an X
            // message that can come after DoDragDrop returns: asking the pointer's place waits on
            // the X server, so the drop is in hand and handled before DragFinished.
            try { grid.DoDragDrop(data, DragDropEffects.Move); }
            finally { _ = Cursor.Position; Application.DoEvents(); DragFinished?.Invoke(); }
        }

        private void grid_MouseUp(object sender, MouseEventArgs e)
        {
            m_dragRow = -1;
        }

        // Right click anywhere in the grid opens the row menu. The grid selects the row under
        // the cursor first, so the menu's remove is about what was right clicked.
        private void grid_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right)
                return;
            DataGridView.HitTestInfo hit = grid.HitTest(e.X, e.Y);
            // A right click on the header, on the empty area or on a stale row marks the menu to
            // be cancelled when it opens.
            m_menuOffRow = hit.Type != DataGridViewHitTestType.Cell || hit.RowIndex < 0 || hit.RowIndex >= m_shown.Count;
            if (!m_menuOffRow && !grid.Rows[hit.RowIndex].Selected)
            {
                // The row under the cursor is selected before the menu opens, so Remove acts on
                // the row that was clicked.
                grid.CurrentCell = grid[0, hit.RowIndex];
                grid.Rows[hit.RowIndex].Selected = true;
            }
        }

        private void grid_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete && e.Modifiers == Keys.None && canRemove(Selected))
            {
                requestRemove();
                e.Handled = true;
            }
        }

        private void rowMenu_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // The flag is one-shot and is reset here, so a later menu opened by keyboard is judged
            // only on the selection.
            e.Cancel = m_menuOffRow || !canRemove(Selected);
            m_menuOffRow = false;
        }

        private void remove_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            requestRemove();
        }

        // Taking a part out of the library is the host's to do, and only where the host has
        // made the library removable.
        private bool canRemove(LibraryPart part)
        {
            // Removing needs the host's permission, a part and a listener. Without a handler the
            // menu and the link stay hidden.
            return Removable && part != null && RemoveRequested != null;
        }

        private void requestRemove()
        {
            LibraryPart part = Selected;
            if (!canRemove(part))
                return;
            // The removed row's index is held only while the handler runs, so a refresh during it
            // falls back to the same position.
            m_removedRow = grid.SelectedRows[0].Index;
            try { RemoveRequested(part); }
            finally { m_removedRow = -1; }
        }

        // Repaints a combo box when it is resized, so its frame is redrawn whole.
        private static void repaintWhenResized(ComboBox combo)
        {
            // A flat combo box keeps parts of its old frame after a resize unless it is
            // invalidated.
            combo.SizeChanged += (a, b) => combo.Invalidate();
        }

        // ----- Controls -----------------------------------------------------

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            tips = new ToolTip(components);
            DaylightToolTip.Style(tips);

            libraryCombo = new ComboBox
            {
                Name = "libraryCombo", AccessibleName = "Library",
                DropDownStyle = ComboBoxStyle.DropDownList, FlatStyle = FlatStyle.Flat, TabIndex = 0
            };
            libraryCombo.SelectedIndexChanged += library_SelectedIndexChanged;
            repaintWhenResized(libraryCombo);
            tips.SetToolTip(libraryCombo, "Library");

            catalogCombo = new ComboBox
            {
                Name = "catalogCombo", AccessibleName = "Catalog",
                DropDownStyle = ComboBoxStyle.DropDownList, FlatStyle = FlatStyle.Flat, TabIndex = 1
            };
            catalogCombo.SelectedIndexChanged += catalog_SelectedIndexChanged;
            repaintWhenResized(catalogCombo);
            tips.SetToolTip(catalogCombo, "Catalog");

            searchBox = new TextBox { Name = "searchBox", AccessibleName = "Search", TabIndex = 2 };
            searchBox.HandleCreated += (a, b) =>
            {
                // Mono has no user32: the box then simply shows no cue banner.
                try { SendMessage(searchBox.Handle, EM_SETCUEBANNER, (IntPtr)1, "Search model, manufacturer or any value"); }
                catch (EntryPointNotFoundException) { }
                catch (DllNotFoundException) { }
            };
            searchBox.TextChanged += search_TextChanged;
            searchBox.KeyDown += search_KeyDown;

            countLabel = new Label
            {
                Name = "countLabel", AutoSize = false, AutoEllipsis = true,
                TextAlign = ContentAlignment.MiddleLeft, UseMnemonic = false
            };
            clearLink = new LinkLabel
            {
                Name = "clearLink", Text = "Clear filters", AutoSize = false,
                TextAlign = ContentAlignment.MiddleRight, Visible = false, TabStop = true
            };
            clearLink.LinkClicked += clear_LinkClicked;

            grid = new DataGridView
            {
                Name = "grid",
                AccessibleName = "Parts",
                Dock = DockStyle.Fill,
                BorderStyle = BorderStyle.None,
                VirtualMode = true,
                ReadOnly = true,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                AllowUserToResizeRows = false,
                AllowUserToResizeColumns = true,
                AllowUserToOrderColumns = false,
                RowHeadersVisible = false,
                SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                MultiSelect = false,
                ShowCellToolTips = true,
                StandardTab = true,
                CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal,
                ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText,
                TabIndex = 0
            };
            grid.CellValueNeeded += grid_CellValueNeeded;
            grid.CellToolTipTextNeeded += grid_CellToolTipTextNeeded;
            grid.ColumnHeaderMouseClick += grid_ColumnHeaderMouseClick;
            grid.CellPainting += grid_CellPainting;
            grid.SelectionChanged += grid_SelectionChanged;
            grid.CellMouseDown += grid_CellMouseDown;
            grid.MouseMove += grid_MouseMove;
            grid.MouseUp += grid_MouseUp;
            grid.MouseDown += grid_MouseDown;
            grid.KeyDown += grid_KeyDown;

            removeItem = new ToolStripMenuItem("Remove from library…") { Name = "removeItem", ShortcutKeyDisplayString = "Del" };
            removeItem.Click += (a, b) => requestRemove();
            rowMenu = new ContextMenuStrip(components) { Name = "rowMenu" };
            rowMenu.Items.Add(removeItem);
            rowMenu.Opening += rowMenu_Opening;
            grid.ContextMenuStrip = rowMenu;
            grid.Resize += (a, b) =>
            {
                if (m_list != null && fitColumns())
                    refresh();
            };

            emptyTitle = new Label { Name = "emptyTitle", AutoSize = false, TextAlign = ContentAlignment.TopCenter, UseMnemonic = false };
            emptyText = new Label { Name = "emptyText", AutoSize = false, TextAlign = ContentAlignment.TopCenter, UseMnemonic = false };
            emptyClear = new LinkLabel { Name = "emptyClear", Text = "Clear filters", AutoSize = false, TextAlign = ContentAlignment.TopCenter };
            emptyClear.LinkClicked += clear_LinkClicked;
            emptyPanel = new Panel { Name = "emptyPanel", Dock = DockStyle.Fill, BackColor = DaylightTheme.Surface, Visible = false };
            emptyPanel.Controls.AddRange(new Control[] { emptyTitle, emptyText, emptyClear });
            emptyPanel.Resize += (a, b) => layoutEmpty();

            // The grid's one-pixel frame is the panel's border colour showing through its padding.
            gridFrame = new Panel { Name = "gridFrame", Dock = DockStyle.Fill, BackColor = DaylightTheme.Border, Padding = new Padding(1) };
            gridFrame.Controls.Add(emptyPanel);
            gridFrame.Controls.Add(grid);

            detailTitle = new Label { Name = "detailTitle", AutoSize = false, UseMnemonic = false };
            detailSubtitle = new Label { Name = "detailSubtitle", AutoSize = false, UseMnemonic = false };
            detailRows = new TableLayoutPanel { Name = "detailRows", ColumnCount = 2, AutoSize = false, GrowStyle = TableLayoutPanelGrowStyle.AddRows };
            detailRows.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            detailRows.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));
            detailHint = new Label { Name = "detailHint", AutoSize = false, UseMnemonic = false };
            removeLink = new LinkLabel { Name = "removeLink", Text = "Remove from library…", AutoSize = false, Visible = false, UseMnemonic = false };
            removeLink.LinkClicked += remove_LinkClicked;
            details = new Panel { Name = "details", Dock = DockStyle.Fill, AutoScroll = true, BackColor = DaylightTheme.Surface };
            details.Controls.AddRange(new Control[] { detailTitle, detailSubtitle, detailRows, detailHint, removeLink });
            details.Resize += (a, b) => layoutDetails();

            split = new SplitContainer
            {
                Name = "split", Orientation = Orientation.Horizontal, Size = new Size(400, 600),
                FixedPanel = FixedPanel.Panel2, SplitterWidth = 6, TabStop = false
            };
            split.Panel1.Controls.Add(gridFrame);
            split.Panel2.Controls.Add(details);
            split.Panel1MinSize = 120;
            split.Panel2MinSize = 80;

            Name = "LibraryBrowserView";
            BackColor = DaylightTheme.Ground;
            Controls.AddRange(new Control[] { libraryCombo, catalogCombo, searchBox, countLabel, clearLink, split });
            split.TabIndex = 4;
        }

        protected override void Dispose(bool disposing)
        {
            // components owns the tooltip and the row menu.
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        // A combo box item: the value the host knows and the text the user sees.
        private sealed class Named
        {
            public string Value { get; }
            public string Text { get; }

            public Named(string value, string text)
            {
                Value = value;
                Text = text;
            }

            /// <summary>
            /// The combo box shows an item's ToString, so the user sees the friendly text while
            /// Value goes to the host.
            /// </summary>
            public override string ToString() { return Text; }
        }
    }
}
