/*
 * Draws a clickable row that behaves like a link: the control's Text is a bold accent-colored
 * title, and the optional Detail wraps beneath it. A chevron sits at the right inside a rounded,
 * bordered box. PreferredHeightFor and OnPaint use the same padding and text-width formula, so a
 * height measured by the host matches what is painted. Mouse handlers set hover and pressed flags
 * that only change colors. Enter on key down and Space on key up raise Click the way a mouse click
 * does, and Text and Detail are mirrored to the accessible name and description.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// A quiet link row: the full-width link title with its detail beneath, painted
    /// as a rounded, hairline-bordered row with a chevron, keeping the keyboard and
    /// accessibility behavior a real link has.
    /// </summary>
    public sealed class LinkRow : Control
    {
        /// <summary>
        /// These constants are logical units; every use goes through px so they scale with the
        /// control's DPI.
        /// </summary>
        private const int PadX = 12;
        private const int PadY = 10;
        private const int TitleGap = 2;
        private const int ChevronSpace = 28;
        private const int Radius = 6;

        /// <summary>
        /// The title is kept to one line and ends with an ellipsis when clipped, while the detail
        /// wraps at word boundaries to any number of lines.
        /// </summary>
        private const TextFormatFlags TitleFlags = TextFormatFlags.EndEllipsis
            | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.NoPadding;
        private const TextFormatFlags DetailFlags = TextFormatFlags.NoPrefix
            | TextFormatFlags.TextBoxControl | TextFormatFlags.WordBreak | TextFormatFlags.NoPadding;

        /// <summary>
        /// Hover and pressed state are used only to choose fill and border colors when painting.
        /// </summary>
        private bool m_hover;
        private bool m_down;

        /// <summary>
        /// The setter repaints but does not resize the row, so a host has to call
        /// PreferredHeightFor again after changing the detail.
        /// </summary>
        public string Detail
        {
            get { return m_detail; }
            set
            {
                m_detail = value ?? string.Empty;
                AccessibleDescription = m_detail;
                Invalidate();
            }
        }
        private string m_detail = string.Empty;

        /// <summary>
        /// StandardClick lets mouse clicks raise Click, and Selectable together with TabStop lets
        /// the row take keyboard focus for the key handlers below.
        /// </summary>
        public LinkRow()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.StandardClick
                | ControlStyles.Selectable | ControlStyles.AllPaintingInWmPaint
                | ControlStyles.OptimizedDoubleBuffer, true);
            TabStop = true;
            Cursor = Cursors.Hand;
            AccessibleRole = AccessibleRole.Link;
            Font = DaylightTheme.Body;
            BackColor = DaylightTheme.Surface;
        }

        /// <summary>Height the row needs at <paramref name="width"/>, for the host's prefill.</summary>
        public int PreferredHeightFor(int width)
        {
            // Example at a scale where px returns its input and a width of 300: the text width is
            // 300 − 24 − 28 = 248. The height is 20 plus the title height, plus 2 and the wrapped
            // detail height when a detail exists. Max(1, …) keeps the measuring width positive on
            // very narrow rows.
            var textWidth = Math.Max(1, width - px(PadX) * 2 - px(ChevronSpace));
            var titleHeight = TextRenderer.MeasureText(Text, DaylightTheme.Strong,
                new Size(textWidth, int.MaxValue), TitleFlags).Height;
            var detailHeight = m_detail.Length > 0
                ? px(TitleGap) + TextRenderer.MeasureText(m_detail, Font,
                        new Size(textWidth, int.MaxValue), DetailFlags).Height
                : 0;
            return px(PadY) * 2 + titleHeight + detailHeight;
        }

        // Layout passes the control's own remembered scale, never the machine default.
        private int px(int logical) { return DpiUnits.Px(this, logical); }

        /// <summary>
        /// Name and repaint are updated before the base raises TextChanged, so handlers of that
        /// event see the new accessible name.
        /// </summary>
        protected override void OnTextChanged(EventArgs e)
        {
            AccessibleName = Text;
            Invalidate();
            base.OnTextChanged(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            g.Clear(Parent != null ? Parent.BackColor : DaylightTheme.Surface);

            // One pixel smaller than the client area, so the border pen's right and bottom edges
            // stay inside the control.
            var bounds = new Rectangle(0, 0, Width - 1, Height - 1);
            // Pressed takes precedence over hover. The chosen fill is also passed as the text
            // background below, so text edges blend with it.
            var fill = m_down ? DaylightTheme.Well : m_hover ? DaylightTheme.Ground : DaylightTheme.Surface;
            var border = (m_hover || m_down) ? DaylightTheme.Border : DaylightTheme.Hairline;

            var smoothing = g.SmoothingMode;
            g.SmoothingMode = SmoothingMode.AntiAlias;
            using (var path = DaylightTheme.RoundedRectangle(bounds, px(Radius)))
            {
                using (var brush = new SolidBrush(fill))
                    g.FillPath(brush, path);
                using (var pen = new Pen(border))
                    g.DrawPath(pen, path);
            }
            // The focus ring is a second rounded path inset by two pixels, drawn in the accent
            // color only while focused and when keyboard cues are showing.
            if (Focused && ShowFocusCues)
                using (var focusPath = DaylightTheme.RoundedRectangle(Rectangle.Inflate(bounds, -2, -2), px(Radius) - 2))
                using (var focusPen = new Pen(DaylightTheme.Accent, 1.5f))
                    g.DrawPath(focusPen, focusPath);

            // Outlined chevron with round caps in the secondary ink, nothing filled.
            var cx = Width - px(PadX) - px(6);
            // The chevron is centered vertically. Its three points form a right-pointing angle
            // whose arms reach arm pixels above and below the center.
            var cy = Height / 2;
            var arm = px(4);
            using (var pen = new Pen(DaylightTheme.InkSecondary, 1.5f))
            {
                pen.StartCap = LineCap.Round;
                pen.EndCap = LineCap.Round;
                g.DrawLines(pen, new[]
                {
                    new Point(cx - arm / 2, cy - arm),
                    new Point(cx + arm / 2, cy),
                    new Point(cx - arm / 2, cy + arm)
                });
            }
            g.SmoothingMode = smoothing;

            // Same text-width formula as PreferredHeightFor, so the painted title and detail wrap
            // exactly as they were measured.
            var textWidth = Math.Max(1, Width - px(PadX) * 2 - px(ChevronSpace));
            var titleSize = TextRenderer.MeasureText(g, Text, DaylightTheme.Strong,
                new Size(textWidth, int.MaxValue), TitleFlags);
            var titleRect = new Rectangle(px(PadX), px(PadY), textWidth, titleSize.Height);
            TextRenderer.DrawText(g, Text, DaylightTheme.Strong, titleRect,
                Enabled ? DaylightTheme.Accent : DaylightTheme.InkMuted, fill, TitleFlags);

            if (m_detail.Length > 0)
            {
                // The detail starts just below the measured title and takes the remaining height
                // above the bottom padding, never less than zero.
                var detailRect = new Rectangle(px(PadX), titleRect.Bottom + px(TitleGap), textWidth,
                    Math.Max(0, Height - titleRect.Bottom - px(TitleGap) - px(PadY) + 2));
                TextRenderer.DrawText(g, m_detail, Font, detailRect,
                    DaylightTheme.InkSecondary, fill, DetailFlags);
            }
        }

        protected override void OnMouseEnter(EventArgs e) { m_hover = true; Invalidate(); base.OnMouseEnter(e); }
        /// <summary>
        /// Leaving also clears the pressed state, so releasing the button outside the row does not
        /// leave it drawn as pressed.
        /// </summary>
        protected override void OnMouseLeave(EventArgs e) { m_hover = false; m_down = false; Invalidate(); base.OnMouseLeave(e); }
        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Only the left button shows the pressed look, while any release clears it.
            if (e.Button == MouseButtons.Left) { m_down = true; Invalidate(); }
            base.OnMouseDown(e);
        }
        protected override void OnMouseUp(MouseEventArgs e) { m_down = false; Invalidate(); base.OnMouseUp(e); }
        protected override void OnGotFocus(EventArgs e) { Invalidate(); base.OnGotFocus(e); }
        protected override void OnLostFocus(EventArgs e) { Invalidate(); base.OnLostFocus(e); }

        /// <summary>
        /// Marks Return as an input key, so it reaches OnKeyDown instead of being consumed by the
        /// form as a dialog key.
        /// </summary>
        protected override bool IsInputKey(Keys keyData)
        {
            return keyData == Keys.Return || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            // Enter clicks on key down and Space clicks on key up, each only with no modifier
            // held, as a standard link does.
            if (e.KeyCode == Keys.Return && e.Modifiers == Keys.None)
            {
                e.Handled = true;
                OnClick(EventArgs.Empty);
            }
            base.OnKeyDown(e);
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Space && e.Modifiers == Keys.None)
            {
                e.Handled = true;
                OnClick(EventArgs.Empty);
            }
            base.OnKeyUp(e);
        }
    }
}
