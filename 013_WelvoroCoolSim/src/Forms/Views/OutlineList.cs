/*
 * Shows categories of entries as an owner-drawn, scrollable outline with a persistent
 * multi-selection. OutlineList calls Outline.Flatten with the categories, the Expanded key set and
 * the filter to build the rows. It paints only the rows in view and turns mouse and key input into
 * calls on OutlineSelection and into events for the host. Each change to the categories, Expanded
 * or Filter goes through rebuild, which re-finds the focused row by key and re-clamps the scroll
 * bar. The selection is keyed by entry id, so it survives rebuilds, and Sync and ViewportIds
 * translate it to and from the viewport's own ids.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Welvoro.Comm.Gui.UtilityControls;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    using Graphics = System.Drawing.Graphics;
    /// <summary>
    /// Persistent multi-select. The anchor is the row id, not an index, because
    /// expanding or collapsing would otherwise silently re-point every shift-click range.
    /// </summary>
    public sealed class OutlineSelection
    {
        /// <summary>
        /// Ids of the selected entries. Rows without an Entry (category headers) can never be
        /// added, so the set holds only entry ids.
        /// </summary>
        private readonly HashSet<string> m_ids = new HashSet<string>();
        /// <summary>
        /// Id of the row that last received a non-range click; null before any click and after
        /// Clear.
        /// </summary>
        private string m_anchor;

        public IReadOnlyCollection<string> Ids { get { return m_ids; } }

        /// <summary>
        /// A header row has no Entry, so it always reports unselected.
        /// </summary>
        public bool Contains(OutlineRow row) { return row.Entry != null && m_ids.Contains(row.Entry.Id); }
        public bool Contains(OutlineEntry entry) { return m_ids.Contains(entry.Id); }

        /// <summary>
        /// Plain click replaces; ctrl toggles; shift selects the range from the anchor,
        /// additively under ctrl. A range endpoint that landed on a group header selects
        /// only that header - expanding it is a separate, deliberate act.
        /// </summary>
        public void Click(IReadOnlyList<OutlineRow> rows, int index, bool ctrl, bool shift)
        {
            // A click on a row without an Entry changes nothing, not even the anchor.
            OutlineRow row = rows[index];
            if (row.Entry == null)
                return;
            // The anchor id is re-found at its current index. If it is null, or its row has been
            // collapsed or filtered away, indexOf gives -1 and the click falls through to plain or
            // ctrl handling, which sets a new anchor.
            int anchor = shift ? indexOf(rows, m_anchor) : -1;
            if (anchor >= 0)
            {
                if (!ctrl)
                    m_ids.Clear();
                // Example: anchor at row 7, shift-click at row 3, so rows 3 through 7 are added
                // and any header rows between them are skipped.
                int lo = Math.Min(anchor, index);
                int hi = Math.Max(anchor, index);
                for (int i = lo; i <= hi; i++)
                    if (rows[i].Entry != null)
                        m_ids.Add(rows[i].Entry.Id);
                // The range path leaves m_anchor alone, so a later shift-click pivots on the same
                // origin and can shrink or flip the range.
                return;
            }
            if (ctrl)
            {
                // Remove returns false when the id was absent, so one lookup decides between
                // deselecting and selecting.
                if (!m_ids.Remove(row.Entry.Id))
                    m_ids.Add(row.Entry.Id);
            }
            else
            {
                m_ids.Clear();
                m_ids.Add(row.Entry.Id);
            }
            // The anchor moves even when ctrl has just deselected this row, so the next shift
            // range starts here.
            m_anchor = row.Entry.Id;
        }

        /// <summary>
        /// Only entries present in rows are selected, so members of collapsed groups are left out;
        /// the anchor is kept.
        /// </summary>
        public void SelectAll(IReadOnlyList<OutlineRow> rows)
        {
            m_ids.Clear();
            foreach (OutlineRow row in rows)
                if (row.Entry != null)
                    m_ids.Add(row.Entry.Id);
        }

        public void Clear()
        {
            m_ids.Clear();
            m_anchor = null;
        }

        /// <summary>
        /// Seeds entry ids from what is selected in the viewport; a group counts when all
        /// of its members are selected. True when the seeded selection differs from the
        /// current one.
        /// </summary>
        public bool Sync(IEnumerable<OutlineEntry> entries, ISet<string> selectedIds)
        {
            // The new set is built apart from m_ids so it can be compared first; when nothing
            // differs, the selection is left untouched and false is returned.
            HashSet<string> seeded = new HashSet<string>();
            foreach (OutlineEntry entry in entries)
            {
                if (isSelected(entry, selectedIds))
                    seeded.Add(entry.Id);
                // Only top-level entries and their direct members are seeded; deeper members only
                // count through isSelected on their group.
                foreach (OutlineEntry member in entry.Members)
                    if (isSelected(member, selectedIds))
                        seeded.Add(member.Id);
            }
            if (seeded.SetEquals(m_ids))
                return false;
            m_ids.Clear();
            m_ids.UnionWith(seeded);
            return true;
        }

        /// <summary>
        /// Viewport ids of the selected entries, in outline order, de-duplicated.
        /// </summary>
        public List<string> ViewportIds(IEnumerable<OutlineEntry> entries)
        {
            // The list keeps outline order while seen drops any viewport id already added, so an
            // id listed by two selected entries appears once, at its first position.
            List<string> list = new List<string>();
            HashSet<string> seen = new HashSet<string>();
            foreach (OutlineEntry entry in entries)
            {
                add(entry, list, seen);
                foreach (OutlineEntry member in entry.Members)
                    add(member, list, seen);
            }
            return list;
        }

        private void add(OutlineEntry entry, List<string> list, HashSet<string> seen)
        {
            // An unselected entry adds nothing here; its members are visited one by one by the
            // caller.
            if (!m_ids.Contains(entry.Id))
                return;
            foreach (string id in entry.SelectIds)
                if (seen.Add(id))
                    list.Add(id);
        }

        private static bool isSelected(OutlineEntry entry, ISet<string> selectedIds)
        {
            // A group counts as selected only when every member does, checked recursively; a group
            // with no members returns true because the loop never fails.
            if (entry.IsGroup)
            {
                foreach (OutlineEntry member in entry.Members)
                    if (!isSelected(member, selectedIds))
                        return false;
                return true;
            }
            // A leaf matches on its own id or on any one of its SelectIds.
            if (selectedIds.Contains(entry.Id))
                return true;
            foreach (string id in entry.SelectIds)
                if (selectedIds.Contains(id))
                    return true;
            return false;
        }

        /// <summary>
        /// Linear scan over the rows; a null id gives -1 without scanning.
        /// </summary>
        private static int indexOf(IReadOnlyList<OutlineRow> rows, string id)
        {
            if (id == null)
                return -1;
            for (int i = 0; i < rows.Count; i++)
                if (rows[i].Entry != null && rows[i].Entry.Id == id)
                    return i;
            return -1;
        }
    }

    /// <summary>
    /// Carries the row an event concerns and where it happened.
    /// </summary>
    public sealed class OutlineRowEventArgs : EventArgs
    {
        public OutlineRow Row { get; private set; }
        /// <summary>Client coordinates of the triggering click, or a point under the focused row for keyboard input.</summary>
        public Point Location { get; private set; }
        public OutlineRowEventArgs(OutlineRow row, Point location) { Row = row; Location = location; }
    }

    /// <summary>
    /// Multi-select hierarchy. Click selects, double-click opens, right-click is the
    /// context menu, and the eye is a visibility control - never selection.
    /// </summary>
    public sealed class OutlineList : Control
    {
        /// <summary>
        /// Its Value is the index of the first row drawn, counted in rows and not pixels; RowBounds
        /// turns it into pixels.
        /// </summary>
        private readonly VScrollBar m_scroll = new VScrollBar();
        private IReadOnlyList<OutlineCategory> m_categories = new List<OutlineCategory>();
        /// <summary>
        /// Flattened rows, replaced as a whole by rebuild. m_focus and m_hover are indices into it
        /// and are reset there.
        /// </summary>
        private List<OutlineRow> m_rows = new List<OutlineRow>();
        private string m_filter;
        /// <summary>
        /// Index of the keyboard focus row, -1 for none.
        /// </summary>
        private int m_focus = -1;
        private int m_hover = -1;
        /// <summary>
        /// True while the pointer is over the eye of the hovered row; it brightens that eye.
        /// </summary>
        private bool m_hoverEye;
        /// <summary>
        /// Whether the focus rectangle is drawn. Key presses turn it on and mouse presses turn it
        /// off.
        /// </summary>
        private bool m_keyboard;

        /// <summary>
        /// Lives for the whole control; rebuilds never reset it, since it is keyed by id.
        /// </summary>
        public OutlineSelection Selection { get; } = new OutlineSelection();

        /// <summary>Keys of the expanded rows; the host may supply its own set.</summary>
        public ISet<string> Expanded { get; set; } = new HashSet<string>();

        public IReadOnlyList<OutlineRow> Rows { get { return m_rows; } }
        public IReadOnlyList<OutlineCategory> Categories { get { return m_categories; } }
        /// <summary>
        /// Null when there is no focus or the index has fallen outside the rows.
        /// </summary>
        public OutlineRow FocusedRow { get { return m_focus < 0 || m_focus >= m_rows.Count ? null : m_rows[m_focus]; } }

        public event EventHandler SelectionChanged;
        /// <summary>Eye clicked. <see cref="OutlineRowEventArgs.Location"/> is where the click happened.</summary>
        public event EventHandler<OutlineRowEventArgs> EyeClicked;
        /// <summary>
        /// Raised by a double-click or Return on an entry row, never on a header.
        /// </summary>
        public event EventHandler<OutlineRowEventArgs> EntryActivated;
        /// <summary>
        /// Raised by a right-click or by Apps or Shift+F10, after the selection has been adjusted.
        /// </summary>
        public event EventHandler<OutlineRowEventArgs> ContextRequested;

        /// <summary>Text shown when there are no rows.</summary>
        public string EmptyText { get; set; } = "";

        /// <summary>
        /// Setting the same value does nothing. Any other value scrolls to the top and rebuilds.
        /// </summary>
        public string Filter
        {
            get { return m_filter; }
            set
            {
                if (value != m_filter)
                {
                    m_filter = value;
                    // The reset comes before rebuild so updateScroll starts clamping from the top
                    // of the new row list.
                    m_scroll.Value = 0;
                    rebuild();
                }
            }
        }

        // Metrics scale with the screen's DPI through DpiUnits.Px.
        private int rowHeight { get { return Math.Max(DpiUnits.Px(this, 24), Font.Height + DpiUnits.Px(this, 8)); } }
        /// <summary>
        /// Width of one depth level, which is also the width of the chevron column.
        /// </summary>
        private int indent { get { return DpiUnits.Px(this, 16); } }
        private int pad { get { return DpiUnits.Px(this, 6); } }
        /// <summary>
        /// First drawn row index; 0 whenever the bar is hidden, whatever its stored Value.
        /// </summary>
        private int top { get { return m_scroll.Visible ? m_scroll.Value : 0; } }
        /// <summary>
        /// Whole rows that fit, at least 1. Example: a height of 100 with rows of 24 gives 4.
        /// </summary>
        private int visibleRows { get { return Math.Max(1, ClientSize.Height / rowHeight); } }
        /// <summary>
        /// The eye column and the hit tests stop at the scroll bar when it is shown.
        /// </summary>
        private int rowsWidth { get { return ClientSize.Width - (m_scroll.Visible ? m_scroll.Width : 0); } }

        public OutlineList()
        {
            // Double buffering with all painting in WM_PAINT keeps redraws from flickering,
            // ResizeRedraw repaints on resize, and Selectable lets the control take keyboard
            // focus.
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable
                | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            TabStop = true;
            BackColor = DaylightTheme.Surface;
            ForeColor = DaylightTheme.Ink;

            // Docked right and hidden until updateScroll finds more rows than fit.
            m_scroll.Dock = DockStyle.Right;
            m_scroll.Visible = false;
            // Each scroll change, by wheel, keys or bar, triggers a repaint.
            m_scroll.ValueChanged += delegate { Invalidate(); };
            Controls.Add(m_scroll);
        }

        /// <summary>
        /// Null is taken as an empty list, so the other members never see a null m_categories.
        /// </summary>
        public void SetCategories(IReadOnlyList<OutlineCategory> categories)
        {
            m_categories = categories ?? new List<OutlineCategory>();
            rebuild();
        }

        /// <summary>
        /// Yields each category's top-level entries only, not their members.
        /// </summary>
        public IEnumerable<OutlineEntry> AllEntries()
        {
            foreach (OutlineCategory category in m_categories)
                foreach (OutlineEntry entry in category.Entries)
                    yield return entry;
        }

        public void Toggle(OutlineRow row)
        {
            // Non-expandable rows are ignored, and category rows cannot be toggled while a
            // non-blank filter is set.
            if (row == null || !row.Expandable || (row.Kind == OutlineRowKind.Category && !string.IsNullOrWhiteSpace(m_filter)))
                return;
            // Expansion is stored by row key in Expanded; the row's own flag reflects that set as
            // it was at the last flatten.
            if (row.Expanded)
                Expanded.Remove(row.Key);
            else
                Expanded.Add(row.Key);
            rebuild();
        }

        /// <summary>
        /// Only category keys are added or removed; the keys of expanded groups inside them stay as
        /// they are.
        /// </summary>
        public void SetAllExpanded(bool expanded)
        {
            foreach (OutlineCategory category in m_categories)
            {
                string key = Outline.CategoryKey(category);
                if (expanded)
                    Expanded.Add(key);
                else
                    Expanded.Remove(key);
            }
            rebuild();
        }

        /// <summary>
        /// Rebuilds only when the key was not already present.
        /// </summary>
        public void Expand(string key)
        {
            if (Expanded.Add(key))
                rebuild();
        }

        /// <summary>
        /// Does nothing while the bar is hidden, since then every row fits. Example: 4 rows
        /// visible, Value 10 and index 15 give Value 12, so row 15 becomes the last full row.
        /// </summary>
        public void EnsureVisible(int index)
        {
            if (index < 0 || index >= m_rows.Count || !m_scroll.Visible)
                return;
            if (index < m_scroll.Value)
                m_scroll.Value = index;
            else if (index >= m_scroll.Value + visibleRows)
                m_scroll.Value = Math.Min(maxTop(), index - visibleRows + 1);
        }

        /// <summary>
        /// Linear search by key; -1 when the key has no row, for example because its parent is
        /// collapsed.
        /// </summary>
        public int IndexOf(string key)
        {
            for (int i = 0; i < m_rows.Count; i++)
                if (m_rows[i].Key == key)
                    return i;
            return -1;
        }

        /// <summary>
        /// Client coordinates; rows above the first drawn row get a negative Y. Example: top 5,
        /// index 7 and row height 24 give Y 48.
        /// </summary>
        public Rectangle RowBounds(int index)
        {
            return new Rectangle(0, (index - top) * rowHeight, rowsWidth, rowHeight);
        }

        private void rebuild()
        {
            // Focus is remembered by key, because flattening can move the focused row to another
            // index.
            string anchor = FocusedRow == null ? null : FocusedRow.Key;
            m_rows = Outline.Flatten(m_categories, Expanded, m_filter);
            m_focus = anchor == null ? -1 : IndexOf(anchor);
            // If the focused row disappeared, focus falls back to the first row; a list that had
            // no focus stays without one.
            if (m_focus < 0 && m_rows.Count > 0 && anchor != null)
                m_focus = 0;
            // The old hover index may now point at another row; the next mouse move recomputes it.
            m_hover = -1;
            updateScroll();
            Invalidate();
        }

        private int maxTop()
        {
            // Largest first-row index that still fills the view. Example: 10 rows with 4 visible
            // give 6.
            return Math.Max(0, m_rows.Count - visibleRows);
        }

        private void updateScroll()
        {
            // The bar is needed only when there are more rows than whole rows fit.
            bool needed = m_rows.Count > ClientSize.Height / Math.Max(1, rowHeight);
            // Clamps the old position, so a list that has shrunk does not leave the view scrolled
            // past its end.
            int value = Math.Min(m_scroll.Value, Math.Max(0, m_rows.Count - visibleRows));
            m_scroll.Minimum = 0;
            m_scroll.SmallChange = 1;
            // With LargeChange at visibleRows and Maximum at Count - 1, the highest Value a user
            // can reach on a WinForms scroll bar is Count - visibleRows, which matches maxTop.
            m_scroll.LargeChange = visibleRows;
            m_scroll.Maximum = Math.Max(0, m_rows.Count - 1);
            // Value is assigned after the new Maximum, so it always falls inside the range.
            m_scroll.Value = Math.Max(0, value);
            if (m_scroll.Visible != needed)
            {
                m_scroll.Visible = needed;
                // Hiding the bar also zeroes Value, so showing it again starts at the first row.
                if (!needed)
                    m_scroll.Value = 0;
            }
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            // A resize changes visibleRows, so the scroll range and position are recomputed.
            updateScroll();
        }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            // The font feeds rowHeight, so a font change alters how many rows fit.
            updateScroll();
        }

        /// <summary>
        /// Points over the scroll bar or above the client area hit nothing. Integer division maps Y
        /// to a row, and points below the last row give -1.
        /// </summary>
        private int hitRow(Point p)
        {
            if (p.X >= rowsWidth || p.Y < 0)
                return -1;
            int index = top + p.Y / rowHeight;
            return index < m_rows.Count ? index : -1;
        }

        /// <summary>
        /// A square as tall as the row, held pad / 2 in from the right edge of the row area.
        /// </summary>
        private Rectangle eyeBounds(int index)
        {
            Rectangle row = RowBounds(index);
            int size = row.Height;
            return new Rectangle(row.Right - size - pad / 2, row.Top, size, size);
        }

        /// <summary>
        /// A column one indent wide, placed at the row's depth.
        /// </summary>
        private Rectangle chevronBounds(int index)
        {
            Rectangle row = RowBounds(index);
            int left = pad + m_rows[index].Depth * indent;
            return new Rectangle(left, row.Top, indent, row.Height);
        }

        private bool overEye(int index, Point p)
        {
            return index >= 0 && eyeBounds(index).Contains(p);
        }

        private bool overChevron(int index, Point p)
        {
            return index >= 0 && m_rows[index].Expandable && chevronBounds(index).Contains(p);
        }

        // ---- mouse -------------------------------------------------------

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            // Taking focus lets keys work right after a click. Clearing m_keyboard hides the focus
            // rectangle while the mouse is in use.
            Focus();
            m_keyboard = false;
            int index = hitRow(e.Location);
            if (index < 0)
            {
                // A left-click on empty space clears the selection; the event fires only when
                // something was selected.
                if (e.Button == MouseButtons.Left && Selection.Ids.Count > 0)
                {
                    Selection.Clear();
                    Invalidate();
                    if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty);
                }
                return;
            }
            OutlineRow row = m_rows[index];
            // Focus follows any clicked row, including eye and context clicks.
            m_focus = index;
            // The eye is tested first, so an eye click never changes selection or expansion.
            if (e.Button == MouseButtons.Left && overEye(index, e.Location))
            {
                Invalidate();
                if (EyeClicked != null) EyeClicked(this, new OutlineRowEventArgs(row, e.Location));
                return;
            }
            // Category headers toggle on a left-click and open the menu on a right-click, without
            // touching the selection.
            if (row.Kind == OutlineRowKind.Category)
            {
                if (e.Button == MouseButtons.Left)
                    Toggle(row);
                else if (e.Button == MouseButtons.Right)
                {
                    Invalidate();
                    if (ContextRequested != null) ContextRequested(this, new OutlineRowEventArgs(row, e.Location));
                }
                return;
            }
            // A chevron click expands or collapses without selecting the row.
            if (e.Button == MouseButtons.Left && overChevron(index, e.Location))
            {
                Toggle(row);
                return;
            }
            if (e.Button == MouseButtons.Left)
            {
                // Modifier keys are read when the button goes down.
                Selection.Click(m_rows, index, (ModifierKeys & Keys.Control) != 0, (ModifierKeys & Keys.Shift) != 0);
                Invalidate();
                if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty);
            }
            else if (e.Button == MouseButtons.Right)
            {
                if (!Selection.Contains(row))
                {
                    // Right-clicking an unselected row selects it; right-clicking inside an
                    // existing multi-selection keeps the selection and applies to all of it.
                    Selection.Click(m_rows, index, false, false);
                    if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty);
                }
                Invalidate();
                if (ContextRequested != null) ContextRequested(this, new OutlineRowEventArgs(row, e.Location));
            }
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            int index = hitRow(e.Location);
            // Headers, the eye and the chevron do not activate. The mouse-down before a
            // double-click has already updated the selection.
            if (e.Button != MouseButtons.Left || index < 0 || m_rows[index].Entry == null || overEye(index, e.Location) || overChevron(index, e.Location))
                return;
            if (EntryActivated != null)
                EntryActivated(this, new OutlineRowEventArgs(m_rows[index], e.Location));
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            int index = hitRow(e.Location);
            // Repaints only when the hovered row or the eye-hover state changes, not on every
            // move.
            bool eye = overEye(index, e.Location);
            if (index != m_hover || eye != m_hoverEye)
            {
                m_hover = index;
                m_hoverEye = eye;
                Invalidate();
            }
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (m_hover >= 0)
            {
                m_hover = -1;
                m_hoverEye = false;
                Invalidate();
            }
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (!m_scroll.Visible)
                return;
            int lines = SystemInformation.MouseWheelScrollLines;
            // A negative MouseWheelScrollLines means page-at-a-time scrolling, so each notch moves
            // one view. Otherwise, with 3 lines and a Delta of -120, the view moves 3 rows down.
            int delta = lines < 0 ? -Math.Sign(e.Delta) * visibleRows : -e.Delta * Math.Max(1, lines) / 120;
            m_scroll.Value = Math.Max(0, Math.Min(maxTop(), m_scroll.Value + delta));
        }

        // ---- keyboard ----------------------------------------------------

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            // Keyboard mode starts only when focus arrived with no mouse button held, such as by
            // Tab.
            m_keyboard = MouseButtons == MouseButtons.None;
            // Gives keyboard users a focused row as soon as there are rows.
            if (m_focus < 0 && m_rows.Count > 0)
                m_focus = 0;
            Invalidate();
        }

        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);
            Invalidate();
        }

        protected override bool IsInputKey(Keys keyData)
        {
            Keys key = keyData & Keys.KeyCode;
            // Space through Down covers Space, PageUp, PageDown, End, Home and the four arrows.
            // Claiming these and Return keeps the form from using them for its own navigation.
            if (key == Keys.Return || (key >= Keys.Space && key <= Keys.Down))
                return true;
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            // Any non-modifier key switches on keyboard mode; pressing Ctrl or Shift alone does
            // not.
            if (!m_keyboard && e.KeyCode != Keys.ControlKey && e.KeyCode != Keys.ShiftKey)
            {
                m_keyboard = true;
                Invalidate();
            }
            if (m_rows.Count == 0)
                return;
            // May be null when no row has focus; the navigation cases then clamp into range.
            OutlineRow row = FocusedRow;
            switch (e.KeyCode)
            {
                // From no focus (-1), Up asks for -2, which moveFocus clamps to 0.
                case Keys.Up: moveFocus(m_focus - 1, e); break;
                case Keys.Down: moveFocus(m_focus + 1, e); break;
                case Keys.Home: moveFocus(0, e); break;
                case Keys.End: moveFocus(m_rows.Count - 1, e); break;
                // Moves a page less one row, so one row stays in view. Example: 10 rows visible
                // and focus 25 give 16.
                case Keys.PageUp: moveFocus(m_focus - visibleRows + 1, e); break;
                case Keys.PageDown: moveFocus(m_focus + visibleRows - 1, e); break;
                case Keys.Left:
                    if (row == null) break;
                    // Left collapses only when no filter is set; under a filter it jumps to the
                    // parent instead.
                    if (row.Expandable && row.Expanded && string.IsNullOrWhiteSpace(m_filter))
                    {
                        Toggle(row);
                        break;
                    }
                    // Child -> parent.
                    for (int i = m_focus - 1; i >= 0; i--)
                        if (m_rows[i].Depth < row.Depth)
                        {
                            moveFocus(i, null);
                            break;
                        }
                    break;
                case Keys.Right:
                    // Right expands a collapsed row and steps into the first child of an expanded
                    // one. A non-expandable row is left alone.
                    if (row == null || !row.Expandable) break;
                    if (!row.Expanded)
                        Toggle(row);
                    else if (m_focus + 1 < m_rows.Count)
                        moveFocus(m_focus + 1, null);
                    break;
                case Keys.Apps:
                case Keys.F10:
                    // No mouse position for a keyboard menu: anchor it under the focused
                    // row. The selection follows the focus, as a right-click does.
                    if (row != null && (e.KeyCode == Keys.Apps || e.Shift))
                    {
                        // Header rows have no Entry, so the selection stays as it is for them.
                        if (row.Entry != null && !Selection.Contains(row))
                        {
                            Selection.Click(m_rows, m_focus, false, false);
                            if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty);
                        }
                        Invalidate();
                        if (ContextRequested != null) ContextRequested(this, new OutlineRowEventArgs(row, contextPoint()));
                        e.Handled = true;
                    }
                    break;
                case Keys.Return:
                    if (row == null) break;
                    // Entry rows activate; header rows expand or collapse instead.
                    if (row.Entry != null)
                    {
                        if (EntryActivated != null) EntryActivated(this, new OutlineRowEventArgs(row, contextPoint()));
                    }
                    else
                        Toggle(row);
                    e.Handled = true;
                    break;
                case Keys.Space:
                    if (row == null || row.Entry == null) break;
                    // Plain Space selects only this row; Ctrl+Space toggles it in or out.
                    Selection.Click(m_rows, m_focus, e.Control, false);
                    Invalidate();
                    if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty);
                    break;
                case Keys.A:
                    // Ctrl+A selects every listed entry row; plain A does nothing.
                    if (!e.Control) break;
                    Selection.SelectAll(m_rows);
                    Invalidate();
                    if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty);
                    e.Handled = true;
                    break;
            }
        }

        private Point contextPoint()
        {
            // With no focus, the menu is placed under row 0.
            Rectangle row = RowBounds(Math.Max(0, m_focus));
            // 48 units in from the row's left edge, on its bottom edge.
            return new Point(row.Left + DpiUnits.Px(this, 48), row.Bottom);
        }

        private void moveFocus(int index, KeyEventArgs e)
        {
            // Clamps to the valid rows, so navigation past either end stops at the first or last
            // row.
            index = Math.Max(0, Math.Min(m_rows.Count - 1, index));
            m_focus = index;
            EnsureVisible(index);
            // Ctrl with an arrow moves focus without selecting, so Space can then toggle the new
            // row. Shift extends from the anchor, and header rows are never selected.
            if (e != null && !e.Control && m_rows[index].Entry != null)
            {
                Selection.Click(m_rows, index, false, e.Shift);
                if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty);
            }
            Invalidate();
        }

        // ---- paint -------------------------------------------------------

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            // The whole area is cleared and then only the rows in view are drawn.
            g.Clear(BackColor);
            if (m_rows.Count == 0)
            {
                // The empty message goes in a band inset 16 units each side, 24 units down and 64
                // units tall, wrapping within it.
                if (!string.IsNullOrEmpty(EmptyText))
                {
                    Rectangle area = ClientRectangle;
                    area.Inflate(-DpiUnits.Px(this, 16), 0);
                    area.Y += DpiUnits.Px(this, 24);
                    area.Height = DpiUnits.Px(this, 64);
                    TextRenderer.DrawText(g, EmptyText, Font, area, DaylightTheme.InkSecondary,
                        TextFormatFlags.HorizontalCenter | TextFormatFlags.NoPrefix | TextFormatFlags.WordBreak);
                }
                return;
            }
            int first = top;
            // Draws one row past the whole rows that fit, so a partly visible last row is shown.
            // Example: top 5 with 4 visible draws rows 5 to 9.
            int last = Math.Min(m_rows.Count - 1, first + visibleRows);
            for (int i = first; i <= last; i++)
                paintRow(g, i);
        }

        private void paintRow(Graphics g, int index)
        {
            OutlineRow row = m_rows[index];
            Rectangle bounds = RowBounds(index);
            // A selected row gets the accent fill even when hovered.
            bool selected = Selection.Contains(row);
            bool hover = index == m_hover;

            if (selected)
            {
                using (SolidBrush brush = new SolidBrush(DaylightTheme.AccentDim))
                    g.FillRectangle(brush, bounds);
            }
            else if (hover)
            {
                using (SolidBrush brush = new SolidBrush(DaylightTheme.Ground))
                    g.FillRectangle(brush, bounds);
            }
            // Drawn only while the control has focus and is in keyboard mode. Width - 1 and Height
            // - 1 keep the right and bottom edges inside the row.
            if (index == m_focus && Focused && m_keyboard)
            {
                using (Pen pen = new Pen(DaylightTheme.Accent))
                    g.DrawRectangle(pen, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1);
            }

            // A category's eye shows the consensus of its children - painting a plain
            // 'all on' button the moment the first child is hidden misreports the scene.
            OutlineVisibility visibility = row.Kind == OutlineRowKind.Category
                ? Outline.Combine(visibilities(row.Entries))
                : row.Entry.Visibility;
            // Only expandable rows get a chevron, but every row keeps the column, so labels stay
            // aligned.
            if (row.Expandable)
                paintChevron(g, chevronBounds(index), row.Expanded);

            Rectangle eye = eyeBounds(index);
            // The label starts after the chevron column of its depth: pad + (depth + 1) * indent +
            // 2 units.
            int labelLeft = pad + (row.Depth + 1) * indent + DpiUnits.Px(this, 2);
            // The label ends pad before the eye; the width is clamped at zero on narrow controls.
            Rectangle label = new Rectangle(labelLeft, bounds.Top, Math.Max(0, eye.Left - labelLeft - pad), bounds.Height);

            Font font = row.Kind == OutlineRowKind.Category ? DaylightTheme.Strong : Font;
            string text = row.Kind == OutlineRowKind.Category ? row.Category.Label : row.Entry.Name;
            // Ghosted rows use the secondary ink and hidden rows the muted ink.
            Color ink = visibility == OutlineVisibility.Ghosted ? DaylightTheme.InkSecondary
                : visibility == OutlineVisibility.Hidden ? DaylightTheme.InkMuted : DaylightTheme.Ink;
            TextFormatFlags flags = TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding;

            // The occurrence count is its own column after the label, not appended to
            // it: a long IES name must not push it off the row or past the eye.
            string count = row.Kind == OutlineRowKind.Category || row.Entry.IsGroup ? row.Count.ToString() : null;
            // The count's width includes an 8-unit gap.
            int countWidth = count == null ? 0 : TextRenderer.MeasureText(g, count, Font, Size.Empty, flags).Width + DpiUnits.Px(this, 8);
            // The name takes its natural width, capped at what the count leaves. Example: a label
            // of 200, a count of 30 and a name of 260 cut the name to 170 with an ellipsis and
            // start the count at 178.
            int nameWidth = Math.Min(TextRenderer.MeasureText(g, text, font, Size.Empty, flags).Width, Math.Max(0, label.Width - countWidth));
            TextRenderer.DrawText(g, text, font,
                new Rectangle(label.Left, label.Top, nameWidth, label.Height), ink, flags | TextFormatFlags.EndEllipsis);
            if (count != null && countWidth > 0)
            {
                Rectangle countRect = new Rectangle(label.Left + nameWidth + DpiUnits.Px(this, 8), label.Top, countWidth, label.Height);
                TextRenderer.DrawText(g, count, Font, countRect, DaylightTheme.InkMuted, flags);
            }

            // Unselected shown rows draw no eye unless hovered.
            if (visibility != OutlineVisibility.Visible || hover || selected)
            {
                // Only the eye under the pointer gets the full ink colour.
                bool pointed = hover && m_hoverEye;
                Color eyeInk = pointed ? DaylightTheme.Ink : visibility == OutlineVisibility.Visible ? DaylightTheme.InkMuted : DaylightTheme.InkSecondary;
                // The ground matches the row's fill, so the gap under a hidden eye's slash blends
                // into the row.
                Color eyeGround = selected ? DaylightTheme.AccentDim : hover ? DaylightTheme.Ground : BackColor;
                paintEye(g, eye, visibility, eyeInk, eyeGround);
            }
        }

        /// <summary>
        /// A null sequence yields no values rather than throwing.
        /// </summary>
        private static IEnumerable<OutlineVisibility> visibilities(IEnumerable<OutlineEntry> entries)
        {
            if (entries == null)
                yield break;
            foreach (OutlineEntry entry in entries)
                yield return entry.Visibility;
        }

        private void paintChevron(Graphics g, Rectangle box, bool expanded)
        {
            // Expanded rows draw a V that points down; collapsed rows draw a chevron that points
            // right.
            float cx = box.Left + box.Width / 2f;
            float cy = box.Top + box.Height / 2f;
            float size = DpiUnits.Px(this, 3) + 0.5f;
            PointF[] points = expanded
                ? new[] { new PointF(cx - size, cy - size / 2), new PointF(cx, cy + size / 2), new PointF(cx + size, cy - size / 2) }
                : new[] { new PointF(cx - size / 2, cy - size), new PointF(cx + size / 2, cy), new PointF(cx - size / 2, cy + size) };
            // The smoothing mode is saved here and restored at the end, so later drawing is not
            // anti-aliased.
            SmoothingMode previous = g.SmoothingMode;
            g.SmoothingMode = SmoothingMode.AntiAlias;
            using (Pen pen = new Pen(DaylightTheme.InkSecondary, DpiUnits.Px(this, 1) * 1.5f))
            {
                pen.StartCap = LineCap.Round;
                pen.EndCap = LineCap.Round;
                pen.LineJoin = LineJoin.Round;
                g.DrawLines(pen, points);
            }
            g.SmoothingMode = previous;
        }

        /// <summary>
        /// Almond outline with a pupil - hollow when ghosted - and, when hidden, a slash
        /// drawn over a gap in the ground colour.
        /// </summary>
        private void paintEye(Graphics g, Rectangle box, OutlineVisibility visibility, Color ink, Color ground)
        {
            float cx = box.Left + box.Width / 2f;
            float cy = box.Top + box.Height / 2f;
            float width = DpiUnits.Px(this, 14);
            float height = DpiUnits.Px(this, 9);
            float stroke = DpiUnits.Px(this, 1) * 1.4f;
            SmoothingMode previous = g.SmoothingMode;
            g.SmoothingMode = SmoothingMode.AntiAlias;

            using (GraphicsPath path = new GraphicsPath())
            {
                PointF left = new PointF(cx - width / 2, cy);
                PointF right = new PointF(cx + width / 2, cy);
                // Upper and lower lids are two cubic Béziers with control points at a quarter of
                // the width and 0.66 of the height above and below the centre.
                path.AddBezier(left, new PointF(cx - width / 4, cy - height * 0.66f), new PointF(cx + width / 4, cy - height * 0.66f), right);
                path.AddBezier(right, new PointF(cx + width / 4, cy + height * 0.66f), new PointF(cx - width / 4, cy + height * 0.66f), left);
                path.CloseFigure();
                using (Pen pen = new Pen(ink, stroke))
                {
                    pen.LineJoin = LineJoin.Round;
                    g.DrawPath(pen, path);
                }
            }

            // The pupil radius is 24% of the eye height; the filled pupil is drawn half a unit
            // larger on every side.
            float pupil = height * 0.24f;
            if (visibility == OutlineVisibility.Ghosted)
            {
                using (Pen pen = new Pen(ink, stroke))
                    g.DrawEllipse(pen, cx - pupil, cy - pupil, 2f * pupil, 2f * pupil);
            }
            else
            {
                using (SolidBrush brush = new SolidBrush(ink))
                    g.FillEllipse(brush, cx - pupil - 0.5f, cy - pupil - 0.5f, 2f * pupil + 1f, 2f * pupil + 1f);
            }

            if (visibility == OutlineVisibility.Hidden)
            {
                // The slash runs from lower left to upper right, pulled in by one stroke width at
                // each end.
                PointF from = new PointF(cx - width / 2 + stroke, cy + height / 2 + stroke);
                PointF to = new PointF(cx + width / 2 - stroke, cy - height / 2 - stroke);
                // A ground-coloured line three strokes wide is drawn first, cutting a gap in the
                // outline, and then the thin ink slash goes on top.
                using (Pen erase = new Pen(ground, stroke * 3))
                    g.DrawLine(erase, from, to);
                using (Pen pen = new Pen(ink, stroke))
                {
                    pen.StartCap = LineCap.Round;
                    pen.EndCap = LineCap.Round;
                    g.DrawLine(pen, from, to);
                }
            }
            g.SmoothingMode = previous;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                m_scroll.Dispose();
            base.Dispose(disposing);
        }
    }
}
