using System;
using System.Drawing;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
    // The app's tooltips in the Daylight look: surface fill, 1px border, ink text.
    // A ToolTip with OwnerDraw=true moves all drawing to us:
    //   - Popup sets the size from the wrapped text
    //   - Draw fills the rect, strokes its border and draws the text inside the padding
    public static class DaylightToolTip
    {
        public const int MaxTextWidth = 360;
        private const int PadX = 8, PadY = 5;
        private const TextFormatFlags Flags = TextFormatFlags.NoPrefix | TextFormatFlags.WordBreak;

        // ToolStrip's non-public ToolTip property.
        private static readonly PropertyInfo s_stripTip = typeof(ToolStrip).GetProperty("ToolTip", BindingFlags.Instance | BindingFlags.NonPublic);
        private static readonly ConditionalWeakTable<ToolTip, object> s_styled = new ConditionalWeakTable<ToolTip, object>();

        // Idempotent per tooltip instance (ConditionalWeakTable tracks identity).
        public static void Style(ToolTip tip)
        {
            // Null is ignored; a second call is a no-op so Popup and Draw are never hooked twice.
            if (tip == null || s_styled.TryGetValue(tip, out _)) return;
            s_styled.Add(tip, null);
            // The Draw event only fires with OwnerDraw on.
            tip.OwnerDraw = true;
            tip.BackColor = DaylightTheme.Surface;
            tip.ForeColor = DaylightTheme.Ink;
            tip.Popup += onPopup;
            tip.Draw += onDraw;
        }

        // Gives a strip's item tooltips the themed look. Returns false if the strip's tooltip
        // is unreachable -- callers need not check.
        public static bool Attach(ToolStrip strip)
        {
            if (strip == null || s_stripTip == null) return false;
            ToolTip tip = s_stripTip.GetValue(strip, null) as ToolTip;
            if (tip == null) return false;
            Style(tip);
            return true;
        }

        // Text wraps at a 360px maximum; the size adds the padding on each side and the 1px border.
        public static Size Measure(string text, Font font)
        {
            Size s = TextRenderer.MeasureText(text ?? "", font, new Size(MaxTextWidth, int.MaxValue), TextFormatFlags.NoPrefix | TextFormatFlags.WordBreak);
            // A text measuring 200x15 gives 200 + 16 + 2 = 218 by 15 + 10 + 2 = 27.
            return new Size(s.Width + 2 * PadX + 2, s.Height + 2 * PadY + 2);
        }

        private static void onPopup(object sender, PopupEventArgs e)
        {
            ToolTip tip = (ToolTip)sender;
            string text = tip.GetToolTip(e.AssociatedControl);
            // Strip items' tooltips aren't set through SetToolTip, so the text comes from the item
            // under the cursor.
            if (string.IsNullOrEmpty(text) && e.AssociatedControl is ToolStrip)
            {
                ToolStrip strip = (ToolStrip)e.AssociatedControl;
                text = strip.GetItemAt(strip.PointToClient(Cursor.Position))?.ToolTipText;
            }
            // With no text found, the size ToolTip computed is kept.
            if (!string.IsNullOrEmpty(text))
                e.ToolTipSize = Measure(text, DaylightTheme.Body);
        }

        private static void onDraw(object sender, DrawToolTipEventArgs e)
        {
            Rectangle r = e.Bounds;
            using (SolidBrush fill = new SolidBrush(DaylightTheme.Surface))
                e.Graphics.FillRectangle(fill, r);
            using (Pen border = new Pen(DaylightTheme.Border))
                e.Graphics.DrawRectangle(border, r.X, r.Y, r.Width - 1, r.Height - 1);

            // Mirrors Measure: inside the 1px border and the padding, so text wraps at the same
            // width it was measured with.
            Rectangle text = new Rectangle(r.X + 1 + PadX, r.Y + 1 + PadY, r.Width - 2 - 2 * PadX, r.Height - 2 - 2 * PadY);
            TextRenderer.DrawText(e.Graphics, e.ToolTipText, DaylightTheme.Body, text, DaylightTheme.Ink, Flags);
        }
    }
}
