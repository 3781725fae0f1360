using System;
using System.Drawing;
using System.Windows.Forms;

using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// Muted supporting text that wraps inside the width WinForms hands it and
    /// reports the height the wrapped text needs. Painted with TextRenderer, so
    /// the glyphs match the GDI measurements.
    /// </summary>
    public sealed class HintText : Control
    {
        /// <summary>
        /// WordBreak with TextBoxControl wraps as a text box would, and NoPadding keeps the
        /// measured height equal to the painted height.
        /// </summary>
        private const TextFormatFlags Flags = TextFormatFlags.NoPrefix
            | TextFormatFlags.TextBoxControl | TextFormatFlags.WordBreak
            | TextFormatFlags.NoPadding;

        public HintText()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw
                | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            // Hint text never takes keyboard focus.
            SetStyle(ControlStyles.Selectable, false);
            TabStop = false;
            Font = DaylightTheme.Body;
            AutoSize = true;
        }

        private int textHeight(int width)
        {
            // Empty text measures to zero height, so the control collapses.
            if (string.IsNullOrEmpty(Text))
                return 0;

            // A width of at least 1 prevents a zero-width proposal from breaking the measurement,
            // and the unbounded height lets every wrapped line be counted.
            return TextRenderer.MeasureText(Text, Font,
                new Size(Math.Max(1, width), int.MaxValue), Flags).Height;
        }

        public override Size GetPreferredSize(Size proposedSize)
        {
            var width = EditorLayout.MeasureWidth(this, proposedSize);
            // An unconstrained or missing width proposal falls back to the current width, with a
            // minimum of 320 logical pixels.
            if (width <= 0 || width >= int.MaxValue / 2)
                width = Math.Max(Width, DpiUnits.Px(this, 320));

            return new Size(width, textHeight(width));
        }

        protected override void OnTextChanged(EventArgs e)
        {
            // The accessible name follows the visible text so screen readers announce the hint.
            AccessibleName = Text;
            base.OnTextChanged(e);

            // A docked control does not resize itself, so the host is asked to
            // lay out again and measure the new text.
            var host = Parent;
            host?.PerformLayout(this, "Text");
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            // Painting with the parent's background makes the control blend into its host.
            var surface = Parent != null ? Parent.BackColor : DaylightTheme.Surface;
            e.Graphics.Clear(surface);
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle,
                DaylightTheme.InkSecondary, surface, Flags);
        }
    }
}
