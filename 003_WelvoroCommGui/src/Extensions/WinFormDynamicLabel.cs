using Welvoro.Comm.Gui.UtilityControls;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.Extensions
{
    /// <summary>
    /// Label variant that supports flush-left main text; the ellipsis shows on the right, and
    /// the tooltip appears only while the text is actually being cut off.
    /// </summary>
    public class WinFormDynamicLabel : Label
    {
        /// <summary>
        /// Static so every label uses one shared tooltip, created the first time any label is cut
        /// off.
        /// </summary>
        private static ToolTip s_tip;
        /// <summary>
        /// Whether the last paint cut the text, so the tooltip is only updated when this changes.
        /// </summary>
        private bool m_cut;

        /// <summary>
        /// Flush-left mode draws the text on a single line inside the padding, vertically
        /// centered, with an ellipsis at the end when it does not fit.
        /// </summary>
        public bool FlushLeft { get; set; }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (FlushLeft)
            {
                // Drawing area is the client area minus padding, so the ellipsis ends at the inner
                // padding edge.
                Rectangle r = new Rectangle(
                    Padding.Left,
                    Padding.Top,
                    Width - Padding.Horizontal,
                    Height - Padding.Vertical);

                TextFormatFlags flags = TextFormatFlags.EndEllipsis
                    | TextFormatFlags.SingleLine
                    | TextFormatFlags.VerticalCenter
                    | TextFormatFlags.NoPadding;

                // With UseMnemonic off, '&' is drawn as-is instead of underlining the next
                // character.
                if (!UseMnemonic)
                {
                    flags |= TextFormatFlags.NoPrefix;
                }

                TextRenderer.DrawText(
                    e.Graphics,
                    Text,
                    Font,
                    r,
                    Enabled ? ForeColor : DaylightTheme.InkMuted,
                    flags);

                // Measured without width limits so the full width is compared against the space
                // available.
                bool cut = TextRenderer.MeasureText(
                    e.Graphics,
                    Text,
                    Font,
                    new Size(int.MaxValue, int.MaxValue),
                    flags).Width > r.Width;

                // Also updates when the text changes while it stays cut, so the tooltip never
                // shows old text.
                if (cut != m_cut || (cut && s_tip.GetToolTip(this) != Text))
                {
                    m_cut = cut;

                    if (s_tip == null)
                    {
                        s_tip = new ToolTip();
                        DaylightToolTip.Style(s_tip);
                    }

                    // Passing null removes the tooltip once the text fits again.
                    s_tip.SetToolTip(this, cut ? Text : null);
                }
            }
            else
            {
                // Without flush-left the standard label paint is used and the tooltip is never
                // touched.
                base.OnPaint(e);
            }
        }
    }
}
