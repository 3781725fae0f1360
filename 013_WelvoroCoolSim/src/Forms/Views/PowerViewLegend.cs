/*
 * Shows a small painted key card for heat load per rack: a heading with a close cross, one
 * coloured swatch row per scale band plus an optional no-heat row, and a footer with the range
 * source and an "Edit range…" link. SetData fills the rows and texts, then layoutKey works out the
 * close and edit hit rectangles and the card size, and place pins the card to the parent's
 * bottom-right corner. OnPaint and the mouse handlers both read those same rectangles. A left
 * click on one of them raises TurnOff or EditRange, and the Perform methods raise the same events
 * without a click.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Models;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views {
    using Graphics = System.Drawing.Graphics;

    public sealed class PowerViewLegend : Control {

        public const string ControlName = "powerViewLegend";
        /// <summary>
        /// Logical sizes, not pixels; each one goes through px before use, so the layout scales
        /// with the control's DPI.
        /// </summary>
        private const int LogicalWidth = 236, Pad = 12, Swatch = 14, Margin = 16;

        private sealed class Row {
            public Color Color;
            public string Label, Count;
        }

        private readonly List<Row> m_rows = new List<Row>();
        private string m_heading = string.Empty;
        private string m_source = string.Empty;
        /// <summary>
        /// Hit rectangles for the close cross and the edit link, set by layoutKey; they stay empty
        /// until SetData has run once.
        /// </summary>
        private Rectangle m_close, m_edit;
        private bool m_hoverClose, m_hoverEdit;

        public event EventHandler EditRange;
        public event EventHandler TurnOff;

        public PowerViewLegend() {
            Name = ControlName;
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            SetStyle(ControlStyles.Selectable, false);
            TabStop = false;
            BackColor = DaylightTheme.Surface;
            ForeColor = DaylightTheme.Ink;
            Font = DaylightTheme.Body;
            AccessibleName = "Power View key";
            AccessibleRole = AccessibleRole.Grouping;
        }

        /// <summary>
        /// Builds a new snapshot on each call: the heading, then one "label | count" line per row
        /// (no separator when the count is blank), then the source line.
        /// </summary>
        public List<string> Lines {
            get {
                List<string> list = new List<string> { m_heading };
                foreach (Row row in m_rows)
                    list.Add(row.Label + (string.IsNullOrEmpty(row.Count) ? string.Empty : " | " + row.Count));
                list.Add(m_source);
                return list;
            }
        }

        /// <summary>
        /// counts is indexed by band and may be null or shorter than the band count, so missing
        /// entries count as zero; below and above only tell scale.Label whether any racks fall
        /// outside the range, and none adds a last row only when it is positive.
        /// </summary>
        public void SetData(PowerScale scale, string unit, int[] counts, int none, int below, int above) {
            m_heading = "Heat load per rack · " + unit;
            m_source = scale.IsFitted ? "Fitted to this model" : "Custom range";
            m_rows.Clear();
            // Walks from the top band down, so the highest band is listed first; with 4 bands the
            // rows are bands 3, 2, 1, 0.
            for (int band = scale.Bands - 1; band >= 0; band--)
                m_rows.Add(new Row { Color = scale.ColorOf(band), Label = scale.Label(band, below > 0, above > 0), Count = racks(counts != null && band < counts.Length ? counts[band] : 0) });
            if (none > 0)
                m_rows.Add(new Row { Color = PowerScale.NoHeat, Label = "No heat load", Count = racks(none) });
            AccessibleDescription = string.Join("; ", Lines);
            layoutKey();
            Invalidate();
        }

        /// <summary>
        /// Zero gives an empty string, which leaves the count column blank; 1 gives "1 rack", and
        /// 1200 gives "1,200 racks" under a culture that groups with commas.
        /// </summary>
        private static string racks(int n) { return n == 0 ? string.Empty : n.ToString("N0") + (n == 1 ? " rack" : " racks"); }
        private int px(int logical) { return DpiUnits.Px(this, logical); }
        /// <summary>
        /// The taller of the swatch and the data font, plus 6 px of spacing, so neither is clipped.
        /// </summary>
        private int rowHeight { get { return Math.Max(px(Swatch), DaylightTheme.Data.Height) + px(6); } }

        /// <summary>
        /// The width is fixed and the height grows with the row count; the close box is a
        /// Margin-sized square inside the right padding, nudged 4 px right, and vertically centred
        /// on the heading line.
        /// </summary>
        private void layoutKey() {
            int w = px(LogicalWidth), pad = px(Pad), head = DaylightTheme.Strong.Height, m = px(Margin);
            m_close = new Rectangle(w - pad - m + px(4), pad + (head - m) / 2, m, m);
            // body is the y just below the rows and their bottom gap; OnPaint reaches the same y
            // by adding row heights, so the link and the painted rows stay aligned.
            int body = pad + head + px(8) + m_rows.Count * rowHeight + px(8);
            Size edit = TextRenderer.MeasureText("Edit range…", DaylightTheme.Body);
            m_edit = new Rectangle(w - pad - edit.Width, body + px(9), edit.Width, edit.Height);
            // Size is set before place() because placement subtracts the new Width and Height from
            // the parent's size.
            Size = new Size(w, body + px(9) + DaylightTheme.Body.Height + pad);
            place();
        }

        /// <summary>
        /// Keeps a Margin gap from the parent's bottom-right corner; the clamp at 0 pins the card
        /// to the top-left when the parent is smaller than the card.
        /// </summary>
        private void place() {
            if (Parent != null)
                Location = new Point(Math.Max(0, Parent.ClientSize.Width - Width - px(Margin)), Math.Max(0, Parent.ClientSize.Height - Height - px(Margin)));
        }

        protected override void OnParentChanged(EventArgs e) {
            base.OnParentChanged(e);
            // Removing the handler first keeps a repeat attach to the same parent from subscribing
            // twice.
            if (Parent != null) { Parent.Resize -= parent_Resize; Parent.Resize += parent_Resize; place(); }
        }

        private void parent_Resize(object sender, EventArgs e) { place(); }

        protected override void OnPaint(PaintEventArgs e) {
            Graphics g = e.Graphics;
            int pad = px(Pad), width = ClientSize.Width;
            // Drawn at width-1 and height-1 so the right and bottom edges fall inside the client
            // area.
            using (Pen line = new Pen(DaylightTheme.Hairline)) g.DrawRectangle(line, 0, 0, width - 1, ClientSize.Height - 1);

            int head = DaylightTheme.Strong.Height;
            // The heading stops 4 px before the close box and ends in an ellipsis when it is too
            // long.
            TextRenderer.DrawText(g, m_heading, DaylightTheme.Strong, new Rectangle(pad, pad, m_close.Left - pad - px(4), head), DaylightTheme.Ink, TextFormatFlags.NoPrefix | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            // The cross turns darker while hovered; the pen is at least 1 px wide and scales with
            // DPI.
            using (Pen x = new Pen(m_hoverClose ? DaylightTheme.Ink : DaylightTheme.InkSecondary, Math.Max(1f, px(1) * 1.25f))) {
                Rectangle c = Rectangle.Inflate(m_close, -px(4), -px(4));
                g.DrawLine(x, c.Left, c.Top, c.Right, c.Bottom);
                g.DrawLine(x, c.Left, c.Bottom, c.Right, c.Top);
            }

            // Starts at the same y that layoutKey used for the row block.
            int y = pad + head + px(8), swatch = px(Swatch);
            foreach (Row row in m_rows) {
                int height = rowHeight;
                using (SolidBrush brush = new SolidBrush(row.Color))
                    g.FillRectangle(brush, pad, y + (height - swatch) / 2, swatch, swatch);
                // The label (left) and the count (right-aligned) share one rectangle to the right
                // of the swatch.
                Rectangle line = new Rectangle(pad + swatch + px(8), y, width - 2 * pad - swatch - px(8), height);
                TextRenderer.DrawText(g, row.Label, DaylightTheme.Data, line, DaylightTheme.Ink, TextFormatFlags.NoPrefix | TextFormatFlags.VerticalCenter);
                TextRenderer.DrawText(g, row.Count, DaylightTheme.Data, line, DaylightTheme.InkSecondary, TextFormatFlags.NoPrefix | TextFormatFlags.VerticalCenter | TextFormatFlags.Right);
                y += height;
            }

            y += px(8);
            using (Pen line = new Pen(DaylightTheme.Hairline)) g.DrawLine(line, pad, y, width - pad, y);
            // The source text sits in the link's vertical band and ends 8 px before the link.
            TextRenderer.DrawText(g, m_source, DaylightTheme.Body, new Rectangle(pad, m_edit.Top, m_edit.Left - pad - px(8), m_edit.Height), DaylightTheme.InkSecondary, TextFormatFlags.NoPrefix | TextFormatFlags.EndEllipsis);
            // The underline font is made on each paint and disposed right after.
            using (Font font = new Font(DaylightTheme.Body, m_hoverEdit ? FontStyle.Underline : FontStyle.Regular))
                TextRenderer.DrawText(g, "Edit range…", font, m_edit, DaylightTheme.Accent, TextFormatFlags.NoPrefix);
        }

        protected override void OnMouseMove(MouseEventArgs e) {
            base.OnMouseMove(e);
            // Repaints and changes the cursor only when the hover state changes, not on every
            // move.
            bool close = m_close.Contains(e.Location), edit = m_edit.Contains(e.Location);
            if (close != m_hoverClose || edit != m_hoverEdit) { m_hoverClose = close; m_hoverEdit = edit; Cursor = close || edit ? Cursors.Hand : Cursors.Default; Invalidate(); }
        }

        protected override void OnMouseLeave(EventArgs e) {
            base.OnMouseLeave(e);
            if (m_hoverClose || m_hoverEdit) { m_hoverClose = m_hoverEdit = false; Cursor = Cursors.Default; Invalidate(); }
        }

        protected override void OnMouseClick(MouseEventArgs e) {
            base.OnMouseClick(e);
            if (e.Button != MouseButtons.Left)
                return;
            if (m_close.Contains(e.Location)) { if (TurnOff != null) TurnOff(this, EventArgs.Empty); return; }
            if (m_edit.Contains(e.Location)) { if (EditRange != null) EditRange(this, EventArgs.Empty); }
        }

        /// <summary>
        /// Lets callers raise the link's or the cross's event without a mouse click.
        /// </summary>
        public void PerformEditRange() { if (EditRange != null) EditRange(this, EventArgs.Empty); }
        public void PerformTurnOff() { if (TurnOff != null) TurnOff(this, EventArgs.Empty); }

        /// <summary>
        /// Detaches from the parent's Resize so the parent stops calling place on a disposed
        /// control.
        /// </summary>
        protected override void Dispose(bool disposing) { if (disposing && Parent != null) Parent.Resize -= parent_Resize; base.Dispose(disposing); }
    }
}
