/*
 * Draws the top-level tool strips in one of two sizes and keeps large-bar items at a fixed
 * icon-above-caption size. Apply picks one of the two shared renderer instances, themes the strip
 * and its tooltips, and for large bars hooks the overflow button once per strip. StyleItem and fit
 * give each large item its fixed size; overflowRows turns those items into one-line rows while the
 * overflow list is open, and closing it refits them. The render overrides use isRow and isLarge to
 * choose between the row layout, the large layout or the menu renderer's base drawing. Two
 * ConditionalWeakTables, keyed by strip and by item, make the hooks and styling happen only once
 * per instance.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
    // Top-level toolbar look for the Daylight theme. Two trim levels:
    //
    // small -- icon-left caption on the flat bar.
    // large -- a 42x36 icon above a centred caption of up to two lines; the caption width sets
    //          the button width. Overflow items are drawn as one-line rows.
    //
    // Drop-downs keep the menu renderer's look.
    public class DaylightToolbarRenderer : DaylightMenuRenderer
    {
        /// <summary>
        /// Large glyph size: Apply sets it as the strip's ImageScalingSize, and fit uses its width
        /// as the minimum caption width and its height to place the caption.
        /// </summary>
        public static readonly Size IconSize = new Size(42, 36);
        private static readonly Size RowIcon = new Size(28, 24);     // overflow rows: smaller glyph beside one-line text
        private const int Pad = 4;                                  // strip margin
        private const int Gap = 2;                                  // icon/caption gap
        private const int Lines = 2;                                // caption row count
        private const int RowHeight = 32;                           // one-line overflow row
        private const int RowMinWidth = 160;

        private static readonly Color s_bar = Color.White;
        private static readonly Color s_pressed = Color.FromArgb(208, 208, 208);
        private static readonly Color s_checked = Color.FromArgb(227, 237, 249);
        private static readonly Color s_checkedHover = Color.FromArgb(210, 226, 245);

        /// <summary>
        /// The constructor is private, so these two instances are the only renderers; m_large is
        /// what separates them.
        /// </summary>
        private static readonly DaylightToolbarRenderer s_small = new DaylightToolbarRenderer(false);
        private static readonly DaylightToolbarRenderer s_large = new DaylightToolbarRenderer(true);

        public static void Apply(ToolStrip strip, bool large)
        {
            strip.Renderer = large ? s_large : s_small;
            strip.Font = DaylightTheme.Body;
            strip.BackColor = s_bar;
            strip.Padding = large ? new Padding(Pad, 2, Pad, 2) : new Padding(Pad, 1, Pad, 1);
            // Attach returns false when a strip's tooltip cannot be reached; the result is ignored
            // here because the bar still works with the default tooltip.
            DaylightToolTip.Attach(strip);                          // themed tooltip on the bar
            DaylightToolTip.Attach(strip.OverflowButton.DropDown);  // and on its overflow list

            if (!large) return;

            strip.ImageScalingSize = IconSize;
            // Without this guard, calling Apply again on the same strip would add duplicate
            // overflow handlers.
            if (s_hooked.TryGetValue(strip, out _)) return;
            s_hooked.Add(strip, null);
            // Rows are resized on every opening because which items sit in the overflow changes
            // with the bar's width.
            strip.OverflowButton.DropDownOpening += (a, b) => overflowRows(strip);
            // Closing the overflow refits the items to their captioned size.
            strip.OverflowButton.DropDownClosed += (a, b) => { foreach (ToolStripItem i in strip.Items) if (!i.AutoSize && !(i is ToolStripSeparator)) fit(i); };
        }

        // Sizes every fixed-size overflow item to a one-line row as wide as the widest caption needs.
        private static void overflowRows(ToolStrip strip)
        {
            List<ToolStripItem> rows = new List<ToolStripItem>();
            int width = RowMinWidth;
            foreach (ToolStripItem item in strip.Items)
            {
                if (item.Placement != ToolStripItemPlacement.Overflow || item.AutoSize || item is ToolStripSeparator) continue;
                rows.Add(item);
                // Row width is the left margin 12, the 28px icon, an 8px gap, the text and 16 on
                // the right; a 100px caption gives 164, while a 50px caption gives 114 and the 160
                // floor wins.
                width = Math.Max(width, 12 + RowIcon.Width + 8 + TextRenderer.MeasureText(oneLine(item.Text), DaylightTheme.Body, Size.Empty, TextFormatFlags.NoPadding).Width + 16);
            }
            // Every row gets the same width, so the highlights line up down the list.
            foreach (ToolStripItem item in rows) item.Size = new Size(width, RowHeight);
            strip.OverflowButton.DropDown.Padding = new Padding(1, Pad, 1, Pad);
        }

        private static string oneLine(string text)
        {
            // A two-line caption such as "Save\nAll" becomes "Save All" for row measuring and
            // drawing.
            return (text ?? string.Empty).Replace('\n', ' ');
        }

        // Gives a large-bar item a fixed icon-above-caption size, refitted whenever its text changes.
        // Each item is styled once.
        public static void StyleItem(ToolStripItem item, bool large)
        {
            // Separators and small-bar items stay autosized; the s_fitted check makes a second
            // call a no-op, so the TextChanged handler is added only once.
            if (!large || item is ToolStripSeparator || s_fitted.TryGetValue(item, out _)) return;
            s_fitted.Add(item, null);

            item.AutoSize = false;                                  // keep the shared icon/caption size
            item.TextImageRelation = TextImageRelation.ImageAboveText;  // glyph on top, caption below
            fit(item);
            item.TextChanged += (a, b) => fit(item);
        }

        /// <summary>
        /// Returns false for items StyleItem never handled; styled items on the main bar are
        /// refitted first, while overflow items keep their row size.
        /// </summary>
        public static bool KeepsSize(ToolStripItem item)
        {
            if (!s_fitted.TryGetValue(item, out _)) return false;
            if (item.Placement != ToolStripItemPlacement.Overflow) fit(item);  // overflow rows stay full width
            return true;
        }

        /// <summary>
        /// Width is the wider of 42 and the widest caption line, plus 8. Height always reserves two
        /// caption lines, so one-line and two-line buttons are equally tall; with a 15px font it is
        /// 4+36+2+30+4 = 76.
        /// </summary>
        private static void fit(ToolStripItem item)
        {
            Font font = DaylightTheme.Body;
            int width = IconSize.Width;
            foreach (string line in (item.Text ?? string.Empty).Split('\n'))
                width = Math.Max(width, TextRenderer.MeasureText(line, font, Size.Empty, TextFormatFlags.NoPadding).Width);
            item.Size = new Size(width + 8, Pad + IconSize.Height + Gap + Lines * font.Height + Pad);
        }

        private bool isLarge(ToolStripItem item)
        {
            // Overflow items have the Overflow placement, so only items on the main bar itself get
            // the icon-above-caption layout.
            return m_large && item.Placement == ToolStripItemPlacement.Main && !item.IsOnDropDown;
        }

        private readonly bool m_large;

        private DaylightToolbarRenderer(bool large)
        {
            m_large = large;
        }

        protected override void OnRenderToolStripBackground(ToolStripRenderEventArgs e)
        {
            // Drop-downs, including the overflow list, keep the menu renderer's background.
            if (e.ToolStrip is ToolStripDropDown) { base.OnRenderToolStripBackground(e); return; }
            e.Graphics.Clear(s_bar);                                // the menu fill must not flood the bar
        }

        protected override void OnRenderToolStripBorder(ToolStripRenderEventArgs e)
        {
            if (e.ToolStrip is ToolStripDropDown) { base.OnRenderToolStripBorder(e); return; }
            using (Pen border = new Pen(s_separator))               // hairline under the bar
                e.Graphics.DrawLine(border, 0, e.ToolStrip.Height - 1, e.ToolStrip.Width, e.ToolStrip.Height - 1);
        }

        protected override void OnRenderButtonBackground(ToolStripItemRenderEventArgs e)
        {
            ToolStripButton b = e.Item as ToolStripButton;
            // Only a ToolStripButton can show the checked band; other item types pass false.
            band(e.Graphics, e.Item, b != null && b.Checked);
        }

        protected override void OnRenderDropDownButtonBackground(ToolStripItemRenderEventArgs e)
        {
            // A drop-down button inside a menu is drawn as a menu item, not as a bar button.
            if (e.Item.IsOnDropDown) { base.OnRenderDropDownButtonBackground(e); return; }
            band(e.Graphics, e.Item, false);
        }

        protected override void OnRenderSplitButtonBackground(ToolStripItemRenderEventArgs e)
        {
            band(e.Graphics, e.Item, false);
            ToolStripSplitButton button = e.Item as ToolStripSplitButton;
            // The arrow is drawn after the band so the fill does not cover it.
            if (button != null) DrawArrow(new ToolStripArrowRenderEventArgs(e.Graphics, button, button.DropDownButtonBounds, s_textSecondary, ArrowDirection.Down));
        }

        protected override void OnRenderOverflowButtonBackground(ToolStripItemRenderEventArgs e)
        {
            band(e.Graphics, e.Item, false);
            ToolStripItem item = e.Item;
            float cx = item.Width / 2f, cy = item.Height / 2f;
            // The chevron is 8px wide and 3.5px tall, centred in the overflow button.
            PointF[] chevron = { new PointF(cx - 4, cy - 1.5f), new PointF(cx, cy + 2f), new PointF(cx + 4, cy - 1.5f) };
            drawLines(e.Graphics, chevron, s_textSecondary);
        }

        // A fixed-size item in the overflow list; its highlight is inset 4px at the sides.
        private static bool isRow(ToolStripItem item)
        {
            // This does not check m_large, so band insets overflow rows on both renderers.
            return item.Placement == ToolStripItemPlacement.Overflow && !item.AutoSize;
        }

        private static void band(Graphics graphics, ToolStripItem item, bool isChecked)
        {
            Rectangle body = isRow(item)
                ? new Rectangle(Pad, 1, item.Width - 2 * Pad, item.Height - 2)
                : new Rectangle(1, 1, item.Width - 2, item.Height - 2);
            // Pressed takes priority over checked and hover. A checked band is filled even when
            // the item is disabled, but hover is shown only on enabled items.
            if (item.Pressed) { fillRounded(graphics, body, 4, s_pressed); return; }
            if (isChecked) fillRounded(graphics, body, 4, item.Selected ? s_checkedHover : s_checked);
            else if (item.Selected && item.Enabled) fillRounded(graphics, body, 4, s_hover);
        }

        private static readonly ConditionalWeakTable<ToolStrip, object> s_hooked = new ConditionalWeakTable<ToolStrip, object>();
        private static readonly ConditionalWeakTable<ToolStripItem, object> s_fitted = new ConditionalWeakTable<ToolStripItem, object>();

        protected override void OnRenderItemImage(ToolStripItemImageRenderEventArgs e)
        {
            if (m_large && isRow(e.Item) && e.Image != null)
            {
                // The glyph is scaled into 28x24 at x = 12; with a 32px row the top is (32-24)/2 =
                // 4.
                Rectangle bounds = new Rectangle(12, (e.Item.Height - RowIcon.Height) / 2, RowIcon.Width, RowIcon.Height);
                if (e.Item.Enabled)
                {
                    e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
                    e.Graphics.DrawImage(e.Image, bounds);
                }
                else using (Bitmap shrunk = new Bitmap(e.Image, RowIcon))
                    ControlPaint.DrawImageDisabled(e.Graphics, shrunk, bounds.X, bounds.Y, s_dropDown);
                return;
            }
            // Small bars, items without an image and drop-down items fall back to the menu
            // renderer.
            if (!isLarge(e.Item) || e.Image == null)
            {
                base.OnRenderItemImage(e);
                return;
            }
            // The glyph is centred horizontally and its top is at Pad, which matches the space fit
            // reserves above the icon.
            int x = (e.Item.Width - e.Image.Width) / 2;                     // centred glyph
            if (e.Item.Enabled)
                e.Graphics.DrawImage(e.Image, new Rectangle(x, Pad, e.Image.Width, e.Image.Height));
            else
                ControlPaint.DrawImageDisabled(e.Graphics, e.Image, x, Pad, s_bar);  // disabled glyphs are embossed on white
        }

        protected override void OnRenderItemText(ToolStripItemTextRenderEventArgs e)
        {
            if (m_large && isRow(e.Item))
            {
                // One-line row: icon at the left margin, caption after it.
                int left = 12 + RowIcon.Width + 8;
                // The text is placed at the same 48px offset that overflowRows measured, so the
                // row width fits the caption.
                e.Text = oneLine(e.Text);
                e.TextRectangle = new Rectangle(left, 0, e.Item.Width - left, e.Item.Height);
                e.TextFormat = TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter;
            }
            else if (isLarge(e.Item))
            {
                // The caption starts below the icon: 4 + 36 + 2 = 42px from the item's top.
                int top = Pad + IconSize.Height + Gap;
                e.TextRectangle = new Rectangle(0, top, e.Item.Width, e.Item.Height - top);
                e.TextFormat = TextFormatFlags.HorizontalCenter | TextFormatFlags.NoPrefix;
            }
            // The base renderer draws the text using whatever rectangle and flags were set above.
            base.OnRenderItemText(e);
        }
    }
}
