/*
 * Draws a status banner by hand. Set stores the kind, busy flag, heading and detail, and every
 * paint or size query runs layout, which places the icon and text from the top inset. Text heights
 * come from measure, which caches them per text width, so Set and a font change clear that cache.
 * While the banner is busy and visible, a timer turns the spinner and repaints; Set and visibility
 * changes start or stop it. OnPaint fills a tinted rounded rectangle in the kind's colour, then
 * draws the spinner or MessageView's shared symbol, then the text over the same tint.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// A status message as a banner: a tinted rounded rectangle carrying the
    /// symbol, or a spinner while busy, with the heading and the detail
    /// beside it.
    /// </summary>
    public sealed class StatusBanner : Control
    {
        /// <summary>
        /// These are logical units, turned into pixels through px before use.
        /// </summary>
        private const int Pad = 12;
        private const int IconSize = 20;
        private const int IconGap = 10;
        private const int HeadingGap = 2;
        private const int Radius = 6;
        private const TextFormatFlags Flags =
            TextFormatFlags.NoPrefix | TextFormatFlags.TextBoxControl |
            TextFormatFlags.WordBreak | TextFormatFlags.NoPadding;

        /// <summary>
        /// Drives the spinner and runs only while the banner is both busy and visible.
        /// </summary>
        private readonly Timer m_spin;
        private bool m_busy;
        private int m_angle;

        /// <summary>
        /// A banner that was never Set shows the Info symbol in the accent colour.
        /// </summary>
        private MessageIcon m_icon = MessageIcon.Info;

        private string m_heading = String.Empty;
        private string m_detail = String.Empty;

        public MessageIcon Kind { get { return m_icon; } }
        public bool Busy { get { return m_busy; } }
        /// <summary>The banner's heading; empty when there is none.</summary>
        public string Heading { get { return m_heading; } }
        /// <summary>The banner's detail text.</summary>
        public string Detail { get { return m_detail; } }

        public StatusBanner()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw |
                     ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            SetStyle(ControlStyles.Selectable, false);
            TabStop = false;
            Font = DaylightTheme.Body;

            m_spin = new Timer();
            m_spin.Interval = 80;
            // Each tick advances 30 degrees modulo 360, so the head cycles through twelve
            // positions and makes a full turn every 12 × 80 = 960 ms.
            m_spin.Tick += delegate
            {
                m_angle = (m_angle + 30) % 360;
                Invalidate();
            };
        }

        /// <summary>
        /// Replaces the whole state at once. Null text becomes empty, so the Length checks in
        /// layout, measure and OnPaint never see null.
        /// </summary>
        public void Set(MessageIcon icon, bool busy, string heading, string detail)
        {
            m_icon = icon;
            m_busy = busy;
            m_heading = heading ?? String.Empty;
            m_detail = detail ?? String.Empty;
            m_measured.Clear(); // measured for the old text
            // Trim drops the joining space when one part is empty: an empty heading with the
            // detail "Saved" gives "Saved".
            AccessibleName = (m_heading + " " + m_detail).Trim();
            // A non-busy Set stops the timer at once. A busy Set on a hidden banner leaves it
            // stopped until OnVisibleChanged starts it.
            m_spin.Enabled = m_busy && Visible;
            Invalidate();
        }

        private int px(int logical)
        {
            return DpiUnits.Px(this, logical);
        }

        /// <summary>Icon, heading and detail rectangles, from the top inset.</summary>
        private void layout(int width, out Rectangle icon, out Rectangle heading, out Rectangle detail)
        {
            int pad = px(Pad);
            int iconEdge = px(IconSize);
            int textLeft = pad + iconEdge + px(IconGap);
            // Keeps the width at least 1 on a control narrower than its insets. With px at scale
            // one, a width of 400 gives textLeft 12+20+10 = 42 and textWidth 400-42-12 = 346.
            int textWidth = Math.Max(1, width - textLeft - pad);
            int top = pad;

            ValueTuple<int, int> measured = measure(textWidth);
            int headingHeight = measured.Item1;
            int detailHeight = measured.Item2;

            // Without a heading, the detail starts at the top inset and no heading gap is added.
            heading = Rectangle.Empty;
            if (m_heading.Length > 0)
            {
                heading = new Rectangle(textLeft, top, textWidth, headingHeight);
                top += headingHeight + px(HeadingGap);
            }
            detail = new Rectangle(textLeft, top, textWidth, detailHeight);

            Font lead = m_heading.Length > 0 ? DaylightTheme.Strong : Font;
            // Centres the icon on the first text line. For a lead height of 17 and an icon edge of
            // 20, the offset is (17-20)/2 = -1, so the icon sits one pixel above the inset.
            icon = new Rectangle(pad, pad + (lead.Height - iconEdge) / 2, iconEdge, iconEdge);
        }

        // Heading and detail heights, cached per text width so layout passes
        // do not measure the same text again.
        private readonly System.Collections.Generic.Dictionary<int, ValueTuple<int, int>> m_measured =
            new System.Collections.Generic.Dictionary<int, ValueTuple<int, int>>();

        /// <summary>
        /// The cache is keyed by width alone, so its entries hold only for the current text and
        /// font. Item1 is the heading height and Item2 the detail height, each 0 for empty text.
        /// </summary>
        private ValueTuple<int, int> measure(int textW)
        {
            ValueTuple<int, int> cached;
            if (!m_measured.TryGetValue(textW, out cached))
            {
                // Once 32 widths are stored, the whole cache is dropped before adding, which
                // bounds it during continuous resizing.
                if (m_measured.Count >= 32) m_measured.Clear();
                cached = new ValueTuple<int, int>(
                    m_heading.Length == 0 ? 0 : TextRenderer.MeasureText(
                        m_heading, DaylightTheme.Strong, new Size(textW, Int32.MaxValue), Flags).Height,
                    m_detail.Length == 0 ? 0 : TextRenderer.MeasureText(
                        m_detail, Font, new Size(textW, Int32.MaxValue), Flags).Height);
                m_measured[textW] = cached;
            }
            return cached;
        }

        protected override void OnFontChanged(EventArgs e)
        {
            // Detail heights were measured with the old font.
            m_measured.Clear();
            base.OnFontChanged(e);
        }

        public int PreferredHeight(int width)
        {
            Rectangle a, h, d;
            layout(width, out a, out h, out d);
            // Gives the bottom of the lowest of icon, heading and detail, plus the bottom inset.
            return Math.Max(Math.Max(h.Bottom, d.Bottom), a.Bottom) + px(Pad);
        }

        public override Size GetPreferredSize(Size proposedSize)
        {
            int width = Welvoro.Comm.Gui.Utils.EditorLayout.MeasureWidth(this, proposedSize);
            // A zero, negative or very large measured width falls back to the current width, but
            // never less than 320 logical units.
            if (width <= 0 || width >= Int32.MaxValue / 2)
                width = Math.Max(Width, px(320));
            return new Size(width, PreferredHeight(width));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            // Painting the parent's colour first lets the corners outside the rounded rectangle
            // match what lies behind the banner.
            g.Clear(Parent != null ? Parent.BackColor : DaylightTheme.Surface);

            Color accent = MessageView.IconColor(m_icon);
            // The fill colour is also passed as the text background, so the text cells match the
            // fill.
            Color seam = DaylightTheme.Tint(accent, 0.08);

            g.SmoothingMode = SmoothingMode.AntiAlias;
            // Width-1 and Height-1 keep the border's right and bottom edges inside the control.
            using (GraphicsPath path = DaylightTheme.RoundedRectangle(new Rectangle(0, 0, Width - 1, Height - 1), px(Radius)))
            using (SolidBrush fill = new SolidBrush(seam))
            using (Pen border = new Pen(DaylightTheme.Tint(accent, 0.3)))
            {
                g.FillPath(fill, path);
                g.DrawPath(border, path);
            }

            Rectangle icon, heading, detail;
            layout(Width, out icon, out heading, out detail);
            if (m_busy)
                drawSpinner(g, icon, accent);
            else
                MessageView.DrawIcon(g, m_icon, icon);

            // Antialiasing is needed only for the shapes and is turned off before the text.
            g.SmoothingMode = SmoothingMode.None;
            if (m_heading.Length > 0)
                TextRenderer.DrawText(g, m_heading, DaylightTheme.Strong, heading, DaylightTheme.Ink, seam, Flags);
            if (m_detail.Length > 0)
                TextRenderer.DrawText(g, m_detail, Font, detail, DaylightTheme.InkSecondary, seam, Flags);
        }

        /// <summary>
        /// The stroke is an eighth of the square and at least 2. The ellipse is inset by half of
        /// it, so a 20 px square gives weight 2.5 and an arc from +1.25 with size 16.5. The head is
        /// a 100 degree arc that starts at the top when m_angle is 0.
        /// </summary>
        private void drawSpinner(Graphics graphics, Rectangle r, Color color)
        {
            float weight = Math.Max(2f, r.Width / 8f);
            RectangleF arc = new RectangleF(r.Left + weight / 2, r.Top + weight / 2,
                                            r.Width - weight - 1, r.Height - weight - 1);
            using (Pen track = new Pen(DaylightTheme.Tint(color, 0.2), weight))
            using (Pen head = new Pen(color, weight) { StartCap = LineCap.Round, EndCap = LineCap.Round })
            {
                graphics.DrawEllipse(track, arc);
                graphics.DrawArc(head, arc, m_angle - 90, 100);
            }
        }

        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            // Hiding a busy banner stops its repaints, and showing it again restarts them.
            m_spin.Enabled = m_busy && Visible;
        }

        protected override void Dispose(bool disposing)
        {
            // The timer is created directly rather than through a container, so it is disposed
            // here.
            if (disposing) m_spin.Dispose();
            base.Dispose(disposing);
        }
    }
}
