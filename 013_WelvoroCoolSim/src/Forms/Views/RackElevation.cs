/*
 * Draws every rack of a layout as a column of slots on one shared vertical scale, and turns mouse
 * and keyboard input into selection changes and device moves. Geometry helpers convert 96-DPI
 * logical metrics to pixels in both directions, and hitTest maps a point to a rack header, a slot
 * or the topmost device there. The selection is a device list, a whole rack or a rectangular slot
 * range, and the select methods clear the other two. The select methods and the click handlers
 * report changes through selectionChanged. Moves go to the layout: a drag previews with
 * CheckMoveGroup and commits through MoveGroup on release, as do the arrow keys.
 */
using Welvoro.CoolSim.Forms.Models;
using Welvoro.Comm.Gui.UtilityControls;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    using Graphics = System.Drawing.Graphics;
    /// <summary>The vertical elevation — every rack side by side, U1 at the bottom.</summary>
    public sealed class RackElevation : Control
    {
        /// <summary>
        /// Gates editing: when false, RemoveSelected and MoveSelected do nothing, device drags
        /// never start, and a click on an open slot clears the selection instead of starting a
        /// range.
        /// </summary>
        public bool PlaceDevices { get; set; }
        /// <summary>
        /// The live list, so it reflects later edits. Each device is paired with the rack holding
        /// it, so removals and moves know which column to act on.
        /// </summary>
        public IReadOnlyList<(RackColumn Rack, RackDevice Device)> Selected => m_selected;

        /// <summary>
        /// Non-null only while a rack header is selected. Device and range selections clear it.
        /// </summary>
        public RackColumn SelectedRack => m_selectedRack;

        /// <summary>
        /// The slot rectangle picked on open slots. Null while devices or a rack are selected.
        /// </summary>
        public RackRange Range => m_range;

        /// <summary>Formats one watt quantity.</summary>
        public Func<double, string> HeatText { get; set; } = w => DetailsRules.Format(w) + " W";

        /// <summary>
        /// Raised after the control has invalidated itself, so handlers may repaint or query the
        /// selection straight away.
        /// </summary>
        public event EventHandler SelectionChanged;

        /// <summary>Raised after every click, drag and keyboard edit that moved or removed devices.</summary>
        public event EventHandler LayoutChanged;

        /// <summary>
        /// Carries the layout's reason when a move is rejected.
        /// </summary>
        public event EventHandler<string> Refused;

        /// <summary>Raised when an element wants to open its advanced dialog — e.g. double-click a rack header.</summary>
        public event EventHandler Activated;

        #region 96-DPI metrics

        /// <summary>
        /// Outer margin. All these metrics are logical units that go through px before use.
        /// </summary>
        private const int c_pad = 16;
        private const int c_gutter = 30;      // The slot ruler down the left.
        private const int c_column = 136;     // One rack's width — narrow enough that several fit.
        private const int c_gap = 14;         // Space between rack columns.
        private const int c_header = 42;      // Bold name + the second line beneath it.
        private const int c_slot = 16;        // One U.
        private const int c_rail = 8;         // The rack's side rail each way of its slots.

        #endregion

        /// <summary>
        /// In the order picked. Ctrl-click appends, and a move rebuilds the list from the layout's
        /// result.
        /// </summary>
        private readonly List<(RackColumn Rack, RackDevice Device)> m_selected = new List<(RackColumn, RackDevice)>();
        /// <summary>
        /// The caller's own model: removals and moves edit it in place.
        /// </summary>
        private RackLayout m_layout;
        /// <summary>
        /// Slot count of the tallest rack. All columns share this scale so U1 lines up along one
        /// floor line, and shorter racks leave blank space above their top slot.
        /// </summary>
        private int m_maxSlots;
        private RackColumn m_selectedRack;
        private RackRange m_range;
        /// <summary>
        /// Slot where a left-button range drag began. Set only by a press on an open slot, cleared
        /// on every release.
        /// </summary>
        private (int Rack, int U)? m_rangeAnchor;

        /// <summary>
        /// Rack and slot under the cursor when a device drag was pressed. The shift is measured
        /// from here, not from the device's own slots.
        /// </summary>
        private (int Rack, int U)? m_dragStart;
        private Point m_dragFrom;
        private bool m_dragging;
        /// <summary>
        /// The preview offset in whole racks and slots; (0, 0) when nothing would move.
        /// </summary>
        private (int Racks, int U) m_dragShift;
        /// <summary>
        /// The layout's refusal text for the current shift, empty when the move would be accepted.
        /// paintDrag tests its length.
        /// </summary>
        private string m_dragProblem = "";
        private RackDevice m_clicked;            // A click on a device already in the selection.
        private RackDevice m_hovered;

        /// <summary>
        /// Delays are in milliseconds.
        /// </summary>
        private readonly System.Windows.Forms.ToolTip m_tip = new System.Windows.Forms.ToolTip { InitialDelay = 600, ReshowDelay = 200 };

        public RackElevation()
        {
            // Double buffering with all painting in WM_PAINT keeps the full repaint in OnPaint
            // from flickering. Selectable and TabStop let the control take focus for keyboard
            // edits.
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable
                    | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            TabStop = true;
            BackColor = DaylightTheme.Ground;
            ForeColor = DaylightTheme.Ink;
            DaylightToolTip.Style(m_tip);
        }

        /// <summary>This view scales its own metrics with DPI — the framework must not also resize it.</summary>
        protected override void ScaleControl(System.Drawing.SizeF factor, BoundsSpecified specified)
        {
            // Width and height are stripped from the request, so only the location scales.
            // RefreshLayout sets the size from px values instead.
            base.ScaleControl(factor, specified & ~(BoundsSpecified.Width | BoundsSpecified.Height));
        }

        /// <summary>Adopts <paramref name="layout"/> — the caller keeps the one model and calls this whenever it rebuilds it.</summary>
        public void SetLayout(RackLayout layout)
        {
            // The old selection refers to racks and devices of the previous model, so it is
            // dropped here without raising SelectionChanged.
            m_layout = layout;
            m_selected.Clear();
            m_selectedRack = null;
            m_range = null;
            RefreshLayout();
        }

        /// <summary>Re-measures the control after the layout's contents changed without its shape — a device's heat, a rename.</summary>
        public void RefreshLayout()
        {
            // With no layout both counts are zero, leaving a control just the padding, gutter,
            // header and rail in size.
            int racks = m_layout?.Racks.Count ?? 0;
            m_maxSlots = racks == 0 ? 0 : m_layout.Racks.Max(r => r.Slots);
            // At 96 DPI, where the metrics apply as written, three racks with a tallest of 42U
            // give 32 + 30 + 408 + 28 = 498 wide and 66 + 672 + 8 + 16 = 762 high.
            Size = new Size(
                    px(c_pad) * 2 + px(c_gutter) + racks * px(c_column) + Math.Max(0, racks - 1) * px(c_gap),
                    bodyTop + m_maxSlots * slotHeight + px(c_rail) + px(c_pad));
            Invalidate();
        }

        public void ClearSelection()
        {
            // Nothing to clear: returns without a repaint or a SelectionChanged.
            if (m_selected.Count == 0 && m_selectedRack == null && m_range == null)
                return;
            m_selected.Clear();
            m_selectedRack = null;
            m_range = null;
            selectionChanged();
        }

        /// <summary>Replaces the selection with these elements — used to carry it across a device replace.</summary>
        public void Select(IEnumerable<(RackColumn Rack, RackDevice Device)> items)
        {
            m_selected.Clear();
            m_selected.AddRange(items);
            m_selectedRack = null;
            m_range = null;
            selectionChanged();
        }

        public void SelectRack(RackColumn rack)
        {
            m_selected.Clear();
            m_range = null;
            m_selectedRack = rack;
            selectionChanged();
        }

        public void SelectRange(RackRange range)
        {
            m_selected.Clear();
            m_selectedRack = null;
            m_range = range;
            selectionChanged();
        }

        public void RemoveSelected()
        {
            if (!PlaceDevices || m_selected.Count == 0)
                return;
            // Each pair is removed from its own rack, so a selection spanning several racks
            // empties each.
            foreach (var (rack, device) in m_selected)
                RackLayout.Remove(rack, device);
            m_selected.Clear();
            // LayoutChanged comes first, so listeners see the new layout before the emptied
            // selection.
            LayoutChanged?.Invoke(this, EventArgs.Empty);
            selectionChanged();
        }

        public void MoveSelected(int racks, int slots)
        {
            if (!PlaceDevices || m_selected.Count == 0)
                return;
            // MoveGroup gets a copy of the selection. On success, moved supplies the pairs to
            // select afterwards, and the selection is rebuilt from them because devices may now
            // sit in other racks.
            string error = m_layout.MoveGroup(m_selected.ToList(), racks, slots, out var moved);
            // An empty string means the move was applied. Anything else goes to Refused, and the
            // selection stays as it was.
            if (error.Length > 0)
            {
                Refused?.Invoke(this, error);   // Refused, not changed — the layout is untouched.
                return;
            }
            m_selected.Clear();
            m_selected.AddRange(moved);
            LayoutChanged?.Invoke(this, EventArgs.Empty);
            selectionChanged();
        }

        private void selectionChanged()
        {
            Invalidate();
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }

        #region Geometry

        /// <summary>
        /// Converts a 96-DPI logical length to this control's pixels. Results are not cached, so
        /// geometry follows the control's current DPI.
        /// </summary>
        private int px(int logical) => DpiUnits.Px(this, logical);

        private int slotHeight => px(c_slot);
        /// <summary>
        /// Y of the top edge of the tallest rack's highest slot: padding, header, then the top
        /// rail. At 96 DPI, 16 + 42 + 8 = 66.
        /// </summary>
        private int bodyTop => px(c_pad) + px(c_header) + px(c_rail);

        /// <summary>
        /// At 96 DPI rack 0 starts at 46, and each later rack 150 further right (136 wide plus a 14
        /// gap), so rack 2 starts at 346.
        /// </summary>
        private int columnLeft(int i) => px(c_pad) + px(c_gutter) + i * (px(c_column) + px(c_gap));

        /// <summary>Top edge of slot <paramref name="u"/>. U1 is nearest the floor, so it sits at the bottom.</summary>
        private int slotTop(int u) => bodyTop + (m_maxSlots - u) * slotHeight;

        /// <summary>
        /// Pixel box of slots bottom through top of one rack, inset by the rail on each side. With
        /// 42 slots at 96 DPI, slots 1–2 of rack 0 run from y = slotTop(2) = 706 down to slotTop(1)
        /// + 16 = 738, and x from 54 to 174.
        /// </summary>
        private Rectangle slotsBounds(int rack, int bottom, int top) =>
                Rectangle.FromLTRB(columnLeft(rack) + px(c_rail), slotTop(top), columnLeft(rack) + px(c_column) - px(c_rail), slotTop(bottom) + slotHeight);

        /// <summary>
        /// Spans the full column width but stops 6 short of the header band, leaving a gap above
        /// the rail.
        /// </summary>
        private Rectangle headerBounds(int rack) => new Rectangle(columnLeft(rack), px(c_pad), px(c_column), px(c_header) - px(6));

        /// <summary>The rack under <paramref name="x"/>, clamped into range — a drag outside the outer columns still previews the nearest.</summary>
        private int rackAtX(int x)
        {
            // The column pitch. Adding half a gap puts each boundary in the middle of the gap: at
            // 96 DPI, x = 190 gives (144 + 7) / 150 = 1.006, so rack 1, while x = 188 gives 0.993,
            // so rack 0.
            int slot = px(c_column) + px(c_gap);
            int i = (int)Math.Floor((x - columnLeft(0) + px(c_gap) / 2.0) / slot);
            return Math.Max(0, Math.Min(m_layout.Racks.Count - 1, i));
        }

        private int slotAtY(int y)
        {
            // Counts whole slots down from bodyTop and flips them. With 42 slots, y = 730 gives
            // floor(664 / 16) = 41, so U1. The clamp keeps drags past the floor or top resolvable,
            // even above a shorter rack's own top.
            int u = m_maxSlots - (int)Math.Floor((y - bodyTop) / (double)slotHeight);
            return Math.Max(1, Math.Min(m_maxSlots, u));
        }

        #endregion

        #region Hit-testing

        /// <summary>
        /// Rack stays -1 on a miss. A header hit leaves U at 0 and Device null; a slot hit sets U,
        /// with Device null on an open slot.
        /// </summary>
        private struct Hit
        {
            public int Rack;
            public bool Header;
            public int U;
            public RackDevice Device;
        }

        /// <summary>What lies under <paramref name="p"/> — the topmost device wins where several overlap a slot.</summary>
        private Hit hitTest(Point p)
        {
            var hit = new Hit { Rack = -1 };
            if (m_layout == null)
                return hit;
            for (int i = 0; i < m_layout.Racks.Count; i++)
            {
                int left = columnLeft(i);
                // A point in the gap between columns falls through every column and returns the
                // miss.
                if (p.X < left || p.X >= left + px(c_column))
                    continue;
                var rack = m_layout.Racks[i];
                if (headerBounds(i).Contains(p))
                {
                    hit.Rack = i;
                    hit.Header = true;
                    return hit;
                }
                // Inside this column but above the slots (the header's lower gap or the top rail)
                // is a miss. No other column can hold this x.
                if (p.Y < bodyTop)
                    return hit;
                // The same formula as slotAtY but unclamped: u above rack.Slots is the blank space
                // over a shorter rack, and u below 1 is the floor rail.
                int u = m_maxSlots - (int)Math.Floor((p.Y - bodyTop) / (double)slotHeight);
                if (u >= 1 && u <= rack.Slots)
                {
                    hit.Rack = i;
                    hit.U = u;
                    // The device latest in the rack's list wins, which is the one paintRack draws
                    // last, on top.
                    hit.Device = rack.Devices.LastOrDefault(d => d.Overlaps(u, u));
                }
                return hit;
            }
            return hit;
        }

        /// <summary>
        /// Only the device is compared. The rack half of each pair is ignored.
        /// </summary>
        private bool isSelected(RackDevice device) => m_selected.Any(s => s.Device == device);

        #endregion

        #region Input

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            // Focus follows the press, so keyboard edits apply to what was just clicked.
            Focus();
            var hit = hitTest(e.Location);
            // Reset on each press. Only the group-click path below sets it again.
            m_clicked = null;
            if (hit.Rack < 0)
            {
                // Only a left press on empty space clears. Other buttons leave the selection in
                // place.
                if (e.Button == MouseButtons.Left)
                    ClearSelection();
                return;
            }
            var rack = m_layout.Racks[hit.Rack];
            if (hit.Header)
            {
                // A header press selects the rack for any button and never starts a drag.
                SelectRack(rack);
                return;
            }
            if (hit.Device != null)
            {
                // ModifierKeys is the keyboard state now, not as recorded with the mouse event.
                bool add = (ModifierKeys & Keys.Control) != 0;
                if (e.Button == MouseButtons.Left && add)
                {
                    // Ctrl-click edits the selection — it never starts a drag or a deselection.
                    if (isSelected(hit.Device))
                    {
                        m_selected.RemoveAll(s => s.Device == hit.Device);
                        selectionChanged();
                        return;
                    }
                    m_selectedRack = null;
                    m_range = null;
                    m_selected.Add((rack, hit.Device));
                    selectionChanged();
                    return;
                }
                if (!isSelected(hit.Device))
                    Select(new[] { (rack, hit.Device) });   // Acts on what you last clicked, never on a stale pick.
                else
                    m_clicked = hit.Device;                 // On a GROUP, the click may turn out to be a deselect.
                // This only records a possible drag. Nothing moves until OnMouseMove passes the
                // drag threshold.
                if (e.Button == MouseButtons.Left && PlaceDevices)
                {
                    m_dragStart = (hit.Rack, hit.U);
                    m_dragFrom = e.Location;
                }
                return;
            }
            // Without editing, an open slot cannot start a range.
            if (!PlaceDevices)
            {
                ClearSelection();
                return;
            }
            // Right-mouse-down on an open slot inside the current range keeps the range selected.
            if (e.Button == MouseButtons.Right && m_range != null
                && hit.Rack >= m_range.FirstRack && hit.Rack <= m_range.LastRack
                && hit.U >= m_range.Bottom && hit.U <= m_range.Top)
                return;
            // Starts a one-slot range at the pressed slot. Only the left button anchors it, so
            // only a left drag can grow it.
            SelectRange(new RackRange { FirstRack = hit.Rack, LastRack = hit.Rack, Bottom = hit.U, Top = hit.U });
            if (e.Button == MouseButtons.Left)
                m_rangeAnchor = (hit.Rack, hit.U);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            // rackAtX and slotAtY below need at least one rack.
            if (m_layout == null || m_layout.Racks.Count == 0)
                return;
            // A press sets either the range anchor or the drag start, so at most one of these
            // branches applies to a given press.
            if (m_rangeAnchor != null && (e.Button & MouseButtons.Left) != 0)
            {
                // Drag across racks × slots from the anchor slot to here.
                var a = m_rangeAnchor.Value;
                var range = new RackRange
                {
                    FirstRack = Math.Min(a.Rack, rackAtX(e.X)), LastRack = Math.Max(a.Rack, rackAtX(e.X)),
                    Bottom = Math.Min(a.U, slotAtY(e.Y)), Top = Math.Max(a.U, slotAtY(e.Y)),
                };
                // Reselects only when the rectangle changes, so motion within one slot raises no
                // SelectionChanged.
                if (m_range == null || range.FirstRack != m_range.FirstRack || range.LastRack != m_range.LastRack
                        || range.Bottom != m_range.Bottom || range.Top != m_range.Top)
                    SelectRange(range);
                return;
            }
            if (m_dragStart != null && (e.Button & MouseButtons.Left) != 0)
            {
                // Past the system's drag threshold before anything moves — a sloppy double-click must not shift a device.
                var threshold = SystemInformation.DragSize;
                if (!m_dragging && Math.Abs(e.X - m_dragFrom.X) < threshold.Width && Math.Abs(e.Y - m_dragFrom.Y) < threshold.Height)
                    return;
                m_dragging = true;
                m_clicked = null;   // A drag is not a click — releasing must not deselect.
                // Measured between the slots under the press and under the cursor, so where the
                // device was grabbed does not matter. Pressing at rack 1 U10 and moving to rack 2
                // U13 gives (1, 3).
                var shift = (rackAtX(e.X) - m_dragStart.Value.Rack, slotAtY(e.Y) - m_dragStart.Value.U);
                // The layout check and repaint run only when the shift changes, not on every mouse
                // move.
                if (shift != m_dragShift || m_dragProblem == null)
                {
                    m_dragShift = shift;
                    m_dragProblem = m_layout.CheckMoveGroup(m_selected.ToList(), shift.Item1, shift.Item2);
                    Invalidate();
                }
                return;
            }
            // Hover tooltips are handled only when no button drag is in progress. SetToolTip runs
            // only when the hovered device changes, and null removes the tip over slots and empty
            // space.
            var h = hitTest(e.Location);
            if (h.Device != m_hovered)
            {
                m_hovered = h.Device;
                m_tip.SetToolTip(this, m_hovered == null ? null : describe(m_hovered));
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (m_dragging)
            {
                // The drag state is cleared before MoveSelected, whose events may trigger
                // repaints. A zero shift commits nothing.
                var shift = m_dragShift;
                m_dragging = false;
                m_dragStart = null;
                m_dragShift = (0, 0);
                Invalidate();
                if (shift != (0, 0))
                    MoveSelected(shift.Item1, shift.Item2);
            }
            else if (m_clicked != null && e.Button == MouseButtons.Left && m_selected.Count > 1)
            {
                // A plain click (no drag) on a device already part of a multi-selection collapses it
                // to just that device — done on release, so a drag off the same device still moves.
                var clicked = m_clicked;
                // Keeps every pair for the clicked device, collapsing the group to it alone.
                Select(m_selected.Where(s => s.Device == clicked).ToList());
            }
            // All press state is reset on every release, whichever branch ran.
            m_clicked = null;
            m_dragStart = null;
            m_rangeAnchor = null;
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            // Forgetting the hovered device makes re-entering over the same device set its tip
            // again.
            m_hovered = null;
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            // Acts on a device or a header only. The first click of the pair has already selected
            // the target through OnMouseDown.
            if (e.Button == MouseButtons.Left && (hitTest(e.Location).Device != null || hitTest(e.Location).Header))
                Activated?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);
            // Losing focus mid-drag abandons the preview without committing a move.
            if (m_dragging)
            {
                m_dragging = false;
                m_dragStart = null;
                Invalidate();
            }
        }

        /// <summary>
        /// Tell WinForms that Escape and the arrows belong to this control. Without it the arrows lose to dialog
        /// navigation and Escape closes the owning dialog.
        /// </summary>
        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
        {
            // Escape is claimed only when there is something to cancel, so with nothing selected
            // it still reaches the dialog.
            case Keys.Escape: return m_dragging || m_selected.Count > 0 || m_selectedRack != null || m_range != null;
            case Keys.Left: case Keys.Right: case Keys.Up: case Keys.Down: return true;
            default: return base.IsInputKey(keyData);
        }
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            switch (e.KeyCode)
            {
                case Keys.Delete:
                    RemoveSelected();
                    e.Handled = true;
                    break;
                case Keys.Left:
                case Keys.Up:
                case Keys.Right:
                case Keys.Down:
                    // U counts up from the floor, so Up gives dy = +1 even though screen y
                    // decreases.
                    int dx = e.KeyCode == Keys.Left ? -1 : e.KeyCode == Keys.Right ? 1 : 0;
                    int dy = e.KeyCode == Keys.Up ? 1 : e.KeyCode == Keys.Down ? -1 : 0;
                    // Devices take priority over a range. With neither, the arrows do nothing but
                    // are still marked handled.
                    if (m_selected.Count > 0)
                        MoveSelected(dx, dy);
                    else if (m_range != null)
                        moveRange(dx, dy);
                    e.Handled = true;
                    break;
                case Keys.Escape:
                    if (m_dragging)
                    {
                        m_dragging = false;
                        m_dragStart = null;
                        Invalidate();
                    }
                    else
                        ClearSelection();
                    e.Handled = true;
                    break;
                // Raised whatever is selected. Listeners decide what to open.
                case Keys.Return:
                    Activated?.Invoke(this, EventArgs.Empty);
                    e.Handled = true;
                    break;
                case Keys.A:
                    if (e.Control && m_layout != null)
                    {
                        // Selects every device of every rack, which also drops any rack or range
                        // selection.
                        Select(m_layout.Racks.SelectMany(r => r.Devices.Select(d => (r, d))).ToList());
                        e.Handled = true;
                    }
                    break;
            }
        }

        private void moveRange(int racks, int slots)
        {
            var range = new RackRange
            {
                FirstRack = m_range.FirstRack + racks, LastRack = m_range.LastRack + racks,
                Bottom = m_range.Bottom + slots, Top = m_range.Top + slots,
            };
            // The range moves whole or not at all. A step that would push any edge past the first
            // or last rack, below U1 or above the tallest rack is ignored, with no feedback.
            if (range.FirstRack >= 0 && range.LastRack < m_layout.Racks.Count && range.Bottom >= 1 && range.Top <= m_maxSlots)
                SelectRange(range);
        }

        #endregion

        #region Tooltips

        private string describe(RackDevice device)
        {
            // Slot wording comes from the layout, so tooltips match the layout's own texts.
            string slots = RackLayout.SlotText(device.Bottom, device.Top);
            switch (device.Kind)
            {
                case RackDeviceKind.Server:
                    string heat = device.Name + " · " + slots + " · " + HeatText(device.HeatLoad);
                    // The liquid share appears only when positive.
                    if (device.LiquidPercent > 0)
                        heat += " · " + DetailsRules.Format(device.LiquidPercent) + " % to liquid";
                    return heat;
                case RackDeviceKind.Blank:
                    return "Blanking panel · " + slots;
                default:
                    // Covers every kind other than Server and Blank.
                    return "Open gap · " + slots + " · air passes through";
            }
        }

        #endregion

        #region Painting

        /// <summary>
        /// Paint order matters: the ruler, then each rack with its devices, then the range overlay,
        /// and last the drag preview on top of all.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            g.Clear(BackColor);
            if (m_layout == null || m_layout.Racks.Count == 0)
                return;
            paintRuler(g);
            for (int i = 0; i < m_layout.Racks.Count; i++)
                paintRack(g, i);
            paintRange(g);
            paintDrag(g);
        }

        private void paintRuler(Graphics g)
        {
            // One rectangle is reused and only its Y changes per slot. Numbers are right-aligned 6
            // short of the gutter's edge.
            var area = new Rectangle(px(c_pad), 0, px(c_gutter) - px(6), slotHeight);
            var flags = TextFormatFlags.NoPrefix | TextFormatFlags.Right | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding;
            for (int u = 1; u <= m_maxSlots; u++)
            {
                area.Y = slotTop(u);
                TextRenderer.DrawText(g, u.ToString(), DaylightTheme.Data, area, DaylightTheme.InkMuted, flags);
            }
        }

        private void paintRack(Graphics g, int i)
        {
            var rack = m_layout.Racks[i];
            bool selectedRack = rack == m_selectedRack;
            var header = headerBounds(i);
            if (selectedRack)
            {
                // Antialiasing is switched on only for the rounded fill and back off at once, so
                // later rectangles and hairlines draw without it.
                using (var path = DaylightTheme.RoundedRectangle(header, px(4)))
                using (var brush = new SolidBrush(DaylightTheme.AccentDim))
                {
                    g.SmoothingMode = SmoothingMode.AntiAlias;
                    g.FillPath(brush, path);
                    g.SmoothingMode = SmoothingMode.None;
                }
            }
            var flags = TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix;
            var nameArea = new Rectangle(header.Left + px(6), header.Top + px(3), header.Width - px(12), px(16));
            TextRenderer.DrawText(g, rack.Name, DaylightTheme.Strong, nameArea, selectedRack ? DaylightTheme.AccentHover : DaylightTheme.Ink, flags);

            // With no heat a 42-slot rack reads "42U · no heat".
            double heat = RackLayout.Heat(rack);
            string summary = rack.Slots + "U · " + (heat > 0 ? HeatText(heat) : "no heat");
            TextRenderer.DrawText(g, summary, DaylightTheme.Data, new Rectangle(nameArea.Left, nameArea.Bottom + px(2), nameArea.Width, px(15)), DaylightTheme.InkSecondary, flags);

            // The rail, then the empty slots.
            var body = slotsBounds(i, 1, rack.Slots);
            // The body grown by the rail on every side to the full column width. It is filled
            // first, and the body drawn over it leaves a frame, accented for the selected rack.
            var rail = Rectangle.FromLTRB(columnLeft(i), body.Top - px(c_rail), columnLeft(i) + px(c_column), body.Bottom + px(c_rail));
            using (var brush = new SolidBrush(selectedRack ? DaylightTheme.Accent : DaylightTheme.Border))
                g.FillRectangle(brush, rail);
            using (var brush = new SolidBrush(DaylightTheme.Surface))
                g.FillRectangle(brush, body);
            using (var pen = new Pen(DaylightTheme.Hairline))
                for (int u = 1; u < rack.Slots; u++)
                {
                    // The top edge of slot u is its boundary with slot u + 1. The loop stops one
                    // short, so no line doubles the body's top edge.
                    int y = slotTop(u);
                    g.DrawLine(pen, body.Left, y, body.Right - 1, y);
                }

            // Drawn in list order, so later devices cover earlier ones, which matches hitTest.
            foreach (var device in rack.Devices)
                paintDevice(g, i, rack, device);
        }

        private void paintDevice(Graphics g, int i, RackColumn rack, RackDevice device)
        {
            // Clamps the device to this rack's slots. A device wholly outside them is not drawn.
            int bottom = Math.Max(1, device.Bottom), top = Math.Min(rack.Slots, device.Top);
            if (top < bottom)
                return;
            var bounds = slotsBounds(i, bottom, top);
            // Shrinking 1 px top and bottom leaves a visible seam between stacked devices.
            bounds.Inflate(0, -1);
            bool selected = isSelected(device);
            bool invalid = RackLayout.HasProblem(rack, device);
            // Selected devices are dimmed while dragged, so the preview at the target stands out.
            bool lifted = m_dragging && selected;

            var fill = device.Kind == RackDeviceKind.Server ? DaylightTheme.Pressed
                     : device.Kind == RackDeviceKind.Blank ? DaylightTheme.Well : DaylightTheme.Surface;
            if (invalid)
                fill = DaylightTheme.InvalidTint;
            // Alpha 110 of 255 for the lifted fill.
            using (var brush = new SolidBrush(lifted ? Color.FromArgb(110, fill) : fill))
                g.FillRectangle(brush, bounds);

            if (device.Kind == RackDeviceKind.Gap)
                using (var pen = new Pen(DaylightTheme.InkMuted) { DashStyle = DashStyle.Dash })
                    g.DrawRectangle(pen, bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1);
            if (device.Kind == RackDeviceKind.Server)
            {
                var colour = Color.FromArgb(device.Color);
                // device.Color is an ARGB value. A zero alpha means no colour stripe is drawn.
                if (colour.A > 0)
                    using (var brush = new SolidBrush(Color.FromArgb(device.Color)))
                        g.FillRectangle(brush, bounds.Left, bounds.Top, px(4), bounds.Height);
            }

            // The label row is one slot high at the device's top, or the whole device if it is
            // shorter.
            var area = Rectangle.FromLTRB(bounds.Left + px(9), bounds.Top, bounds.Right - px(6), Math.Min(bounds.Bottom, bounds.Top + slotHeight));
            var flags = TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter;
            var ink = lifted ? DaylightTheme.InkMuted : DaylightTheme.Ink;
            switch (device.Kind)
            {
                case RackDeviceKind.Server:
                    string watts = HeatText(device.HeatLoad);
                    // Measured without the ellipsis flag so the wattage keeps its full width. The
                    // name gets what is left, less a 6 px gap.
                    var wattsWidth = TextRenderer.MeasureText(g, watts, DaylightTheme.Data, Size.Empty, flags & ~TextFormatFlags.EndEllipsis).Width;
                    var wattsRect = Rectangle.FromLTRB(Math.Max(area.Left, area.Right - wattsWidth), area.Top, area.Right, area.Bottom);
                    TextRenderer.DrawText(g, watts, DaylightTheme.Data, wattsRect, lifted ? DaylightTheme.InkMuted : DaylightTheme.InkSecondary, flags | TextFormatFlags.Right);
                    // The model's Name — nothing synthesises a label in a view.
                    TextRenderer.DrawText(g, device.Name, Font, Rectangle.FromLTRB(area.Left, area.Top, Math.Max(area.Left, wattsRect.Left - px(6)), area.Bottom), ink, flags);
                    // Bounds lost 2 px to the Inflate, so this height means the device spans at
                    // least two slots.
                    if (device.LiquidPercent > 0 && bounds.Height >= 2 * slotHeight - 2)
                    {
                        // A device tall enough for a second line also shows its liquid share.
                        var split = new Rectangle(area.Left, area.Bottom, area.Width, slotHeight);
                        TextRenderer.DrawText(g, DetailsRules.Format(device.LiquidPercent) + " % to liquid", DaylightTheme.Data, split, DaylightTheme.InkSecondary, flags);
                    }
                    break;
                case RackDeviceKind.Blank:
                    TextRenderer.DrawText(g, "Blanking panel", Font, area, DaylightTheme.InkSecondary, flags);
                    break;
                default:
                    TextRenderer.DrawText(g, "Open gap", Font, area, DaylightTheme.InkMuted, flags);
                    break;
            }

            // The selection outline takes precedence over the problem colour.
            if (selected || invalid)
                using (var pen = new Pen(selected ? DaylightTheme.Accent : DaylightTheme.Danger, px(2)) { Alignment = PenAlignment.Inset })
                    g.DrawRectangle(pen, bounds);
        }

        private void paintRange(Graphics g)
        {
            if (m_range == null)
                return;
            using (var brush = new SolidBrush(Color.FromArgb(170, DaylightTheme.AccentDim)))
            using (var pen = new Pen(DaylightTheme.Accent, px(2)) { Alignment = PenAlignment.Inset })
                for (int i = m_range.FirstRack; i <= m_range.LastRack; i++)
                {
                    var rack = m_layout.Racks[i];
                    // A range may reach above a shorter rack: it is clipped to that rack's top,
                    // and the rack is skipped if nothing remains.
                    int top = Math.Min(m_range.Top, rack.Slots);
                    if (m_range.Bottom > top)
                        continue;
                    var area = slotsBounds(i, m_range.Bottom, top);
                    g.FillRectangle(brush, area);
                    g.DrawRectangle(pen, area);
                }
        }

        private void paintDrag(Graphics g)
        {
            // A zero shift draws no preview.
            if (!m_dragging || m_dragShift == (0, 0))
                return;
            bool valid = m_dragProblem.Length == 0;
            using (var brush = new SolidBrush(Color.FromArgb(150, valid ? DaylightTheme.AccentDim : DaylightTheme.InvalidTint)))
            using (var pen = new Pen(valid ? DaylightTheme.Accent : DaylightTheme.Danger, px(2)) { DashStyle = DashStyle.Dash, Alignment = PenAlignment.Inset })
            {
                foreach (var (rack, device) in m_selected)
                {
                    // The target column is the device's current rack index plus the rack shift.
                    // Targets past either end are skipped.
                    int i = m_layout.Racks.IndexOf(rack) + m_dragShift.Racks;
                    if (i < 0 || i >= m_layout.Racks.Count)
                        continue;
                    // Clipped to the target rack's slots, as paintDevice clips the devices
                    // themselves.
                    int bottom = Math.Max(1, device.Bottom + m_dragShift.U), top = Math.Min(m_layout.Racks[i].Slots, device.Top + m_dragShift.U);
                    if (top < bottom)
                        continue;
                    var area = slotsBounds(i, bottom, top);
                    g.FillRectangle(brush, area);
                    g.DrawRectangle(pen, area);
                }
                // The refusal is written under the elevation, so the drag itself stays undisturbed.
                if (!valid)
                {
                    // Placed 2 px below the bottom rail, in the bottom padding that RefreshLayout
                    // reserves.
                    var area = new Rectangle(columnLeft(0), bodyTop + m_maxSlots * slotHeight + px(c_rail) + px(2), Width - columnLeft(0), px(16));
                    TextRenderer.DrawText(g, m_dragProblem, DaylightTheme.Data, area, DaylightTheme.Danger, TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
                }
            }
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            // The tooltip component belongs to this control and goes with it.
            if (disposing)
                m_tip.Dispose();
            base.Dispose(disposing);
        }
    }
}
