/*
 * Paints a tab control flat instead of using the system look. The base control still lays out the
 * headers. tabRects reads them through GetTabRect, and FlatTabGeometry turns them into the pane,
 * divider, page area, accent bars and hit tests. Mouse movement records a hovered index and
 * repaints only when that index changes. DisplayRectangle uses the same geometry as painting, so
 * hosted pages sit exactly where the paint leaves the surface clear.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
    public class FlatTabControl : TabControl
    {
        /// <summary>
        /// Header text stays on one line, centered both ways, with an ellipsis when clipped. An
        /// ampersand is drawn literally, not turned into a mnemonic.
        /// </summary>
        private const TextFormatFlags TextFlags = TextFormatFlags.EndEllipsis
            | TextFormatFlags.HorizontalCenter | TextFormatFlags.NoPrefix
            | TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter;

        /// <summary>
        /// -1 means no header is hovered, the same value FlatTabGeometry.HitTest returns for a
        /// miss.
        /// </summary>
        private int m_hotIndex = -1;

        public FlatTabControl()
        {
            // UserPaint hands all drawing to OnPaint. Double buffering with AllPaintingInWmPaint
            // stops the clear-then-draw sequence from flickering, and ResizeRedraw repaints the
            // whole control on every resize.
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw
                | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            // Extra space around each header's text, which makes the headers that the base control
            // measures and GetTabRect returns larger.
            Padding = new Point(12, 7);
        }

        /// <summary>
        /// The free page area beside the tab strip. Matches the painted surface,
        /// so drawing and page placement share one authority.
        /// </summary>
        public override Rectangle DisplayRectangle
        {
            get
            {
                // Without a handle or without tabs there are no header rectangles to measure, so
                // the base layout is used.
                if (!IsHandleCreated || TabCount == 0)
                    return base.DisplayRectangle;
                var bottom = Alignment == TabAlignment.Bottom;
                var pane = FlatTabGeometry.Pane(ClientSize, tabRects(), bottom);
                // Example with headers ending at y 30, a 400 by 300 client, top alignment and a
                // gap of 6: the pane is (0, 30, 400, 270), and the page starts at y 37 with height
                // 263, below the one-pixel divider and the gap.
                return FlatTabGeometry.Page(pane, bottom, DpiUnits.Px(this, 6));
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var graphics = e.Graphics;
            // Clears the whole client area first, so nothing the base control might draw shows
            // through.
            graphics.Clear(DaylightTheme.Surface);

            var tabs = tabRects();
            var bottom = Alignment == TabAlignment.Bottom;
            using (var divider = new SolidBrush(DaylightTheme.Hairline))
                graphics.FillRectangle(divider, FlatTabGeometry.Divider(FlatTabGeometry.Pane(ClientSize, tabs, bottom), bottom));

            // Read once so that the comparison for every tab uses the same selection.
            var selectedIndex = SelectedIndex;
            for (var i = 0; i < tabs.Length; i++)
                drawTab(graphics, i, tabs[i], i == selectedIndex, bottom);
        }

        private Rectangle[] tabRects()
        {
            var tabs = new Rectangle[TabCount];
            for (var i = 0; i < tabs.Length; i++)
                tabs[i] = GetTabRect(i);
            return tabs;
        }

        /// <summary>
        /// Draws one header: an optional accent bar, the caption, and a focus rectangle when
        /// needed. A page that is disabled, or the control itself being disabled, mutes the caption
        /// and suppresses hover.
        /// </summary>
        private void drawTab(Graphics graphics, int index, Rectangle tab, bool selected, bool bottom)
        {
            var page = TabPages[index];
            var enabled = Enabled && page.Enabled;
            var hot = index == m_hotIndex && enabled;

            // A two-logical-pixel accent bar under (above, when bottom-aligned) the
            // selected tab, and a border-colored one under a hovered tab.
            var accent = selected
                ? (Enabled ? DaylightTheme.Accent : DaylightTheme.InkMuted)
                : (hot ? DaylightTheme.Border : Color.Empty);
            // Color.Empty marks an unselected, unhovered tab, which gets no bar at all.
            if (!accent.IsEmpty)
            {
                using (var bar = new SolidBrush(accent))
                    graphics.FillRectangle(bar, FlatTabGeometry.AccentBar(tab, bottom,
                        DpiUnits.Px(this, 2), DpiUnits.Px(this, 4)));
            }

            // Selected or hovered captions use full ink, other enabled ones use secondary ink, and
            // disabled ones use muted ink.
            var foreground = enabled
                ? (selected || hot ? DaylightTheme.Ink : DaylightTheme.InkSecondary)
                : DaylightTheme.InkMuted;
            // Swaps in the bold theme font only when the control still uses the theme's body size,
            // so a caller-set font size is left alone on the selected tab.
            var font = selected && Font.Size == DaylightTheme.BodySize ? DaylightTheme.Strong : Font;
            TextRenderer.DrawText(graphics, page.Text, font, tab, foreground, TextFlags);

            // The focus rectangle appears only on the selected tab, only while the control has
            // focus, and only when Windows is showing keyboard cues.
            if (selected && Focused && ShowFocusCues)
            {
                var inset = DpiUnits.Px(this, 3);
                ControlPaint.DrawFocusRectangle(graphics, Rectangle.Inflate(tab, -inset, -inset));
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            // Every move rebuilds all header rectangles and hit tests them in order, returning the
            // first tab that contains the pointer.
            setHotIndex(FlatTabGeometry.HitTest(tabRects(), e.Location));
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            setHotIndex(-1);
        }

        /// <summary>
        /// Returning early on an unchanged index means movement within one header, or over the
        /// pane, causes no repaint.
        /// </summary>
        private void setHotIndex(int index)
        {
            if (index == m_hotIndex)
                return;

            m_hotIndex = index;
            Invalidate();
        }
    }
}
