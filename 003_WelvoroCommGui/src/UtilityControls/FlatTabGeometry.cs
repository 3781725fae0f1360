using System;
using System.Collections.Generic;
using System.Drawing;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// Pure layout math for <see cref="FlatTabControl"/>, kept free of every
    /// handle, theme and GDI+ call. The host centers its tab headers in the
    /// strip (Padding.Y > 0), so the strip is NOT wholly headers: this derives
    /// the painted pane and the clean content area from the headers alone.
    /// </summary>
    public static class FlatTabGeometry
    {
        /// <summary>
        /// The pane: the full client width beyond the tab headers, below the strip
        /// (above it when bottom-aligned). With no tabs it is the whole client area.
        /// </summary>
        public static Rectangle Pane(Size client, IReadOnlyList<Rectangle> tabs, bool bottom)
        {
            // With no tabs there is no strip, so the pane is the whole client area.
            if (tabs.Count == 0)
                return new Rectangle(Point.Empty, client);

            if (bottom)
            {
                // Bottom-aligned: the pane ends at the highest tab top. Math.Max keeps the height
                // from going negative when a tab rectangle extends above the client area.
                var top = int.MaxValue;
                foreach (var tab in tabs)
                    top = Math.Min(top, tab.Top);
                return new Rectangle(0, 0, client.Width, Math.Max(0, top));
            }

            // Top-aligned: the pane starts at the lowest tab bottom. For example, tabs ending at
            // y=30 in a 200-pixel-high client give a pane at y=30 that is 170 pixels high.
            var strip = 0;
            foreach (var tab in tabs)
                strip = Math.Max(strip, tab.Bottom);
            return new Rectangle(0, strip, client.Width, Math.Max(0, client.Height - strip));
        }

        /// <summary>
        /// The one-pixel hairline across the full width of the pane, on the edge
        /// that faces the tab strip.
        /// </summary>
        public static Rectangle Divider(Rectangle pane, bool bottom)
        {
            // For a bottom-aligned pane the last row of the pane faces the strip; otherwise the
            // first row does.
            return new Rectangle(pane.X, bottom ? pane.Bottom - 1 : pane.Y,
                pane.Width, 1);
        }

        /// <summary>
        /// The clean content area: nothing we paint lands here, so whatever the host
        /// renders on the surface beneath is fully visible.
        /// </summary>
        public static Rectangle Page(Rectangle pane, bool bottom, int gap)
        {
            // One row is subtracted for the divider and then the gap. A pane 170 high with a gap
            // of 6 gives a page 163 high, starting at pane.Y+7 when top-aligned.
            var height = Math.Max(0, pane.Height - 1 - gap);
            return new Rectangle(pane.X, bottom ? pane.Y : pane.Y + 1 + gap,
                pane.Width, height);
        }

        /// <summary>Index of the tab under <paramref name="point"/>, with -1 for none.</summary>
        public static int HitTest(IReadOnlyList<Rectangle> tabs, Point point)
        {
            // The first matching tab wins, so overlapping rectangles resolve to the lower index.
            for (var i = 0; i < tabs.Count; i++)
            {
                if (tabs[i].Contains(point))
                    return i;
            }

            return -1;
        }

        /// <summary>
        /// The selection accent: <paramref name="thickness"/> rows of the tab's own
        /// width inset by <paramref name="inset"/> on each side, along its bottom
        /// edge (its top edge when bottom-aligned).
        /// </summary>
        public static Rectangle AccentBar(Rectangle tab, bool bottom, int thickness, int inset)
        {
            // The width is clamped to zero when the tab is narrower than twice the inset. A tab 80
            // wide with an inset of 4 gives a bar 72 wide starting at X+4.
            var width = Math.Max(0, tab.Width - 2 * inset);
            return new Rectangle(tab.X + inset, bottom ? tab.Y : tab.Bottom - thickness, width, thickness);
        }
    }
}
