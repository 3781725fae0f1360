using System;
using System.Drawing;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// Where a window stands relative to the frame that owns it.
    /// Pure geometry, so the placement can be tested on its own.
    /// </summary>
    public static class PlacementGeometry
    {
        /// <summary>
        /// At the owner's right edge, under its toolbar, pulled in by the
        /// margin. When the toolbar's bottom lies above the frame's top, the
        /// frame's top is used instead. The caller decides whether the frame
        /// is wide enough for this at all (FitsBeside).
        /// </summary>
        public static Rectangle Beside(Rectangle owner, int toolbarBottom, Size size, int margin)
        {
            // Taking the larger of the two keeps the window inside the frame when the toolbar's
            // bottom lies above the frame.
            int top = Math.Max(owner.Top, toolbarBottom) + margin;
            return new Rectangle(owner.Right - margin - size.Width, top, size.Width, size.Height);
        }

        public static Rectangle Centered(Rectangle owner, Size size)
        {
            // When the window is larger than the owner the offsets are negative and it overhangs
            // on both sides; Clamp pulls it back.
            return new Rectangle(
                owner.Left + (owner.Width - size.Width) / 2,
                owner.Top + (owner.Height - size.Height) / 2,
                size.Width, size.Height);
        }

        /// <summary>
        /// Whether the frame is at least twice as wide as the window; on a
        /// narrower frame the window is centred over it instead.
        /// </summary>
        public static bool FitsBeside(Rectangle owner, Size size)
        {
            // An owner 800 wide fits a window up to 400 wide beside it.
            return owner.Width >= 2 * size.Width;
        }

        /// <summary>Brought onto the area the window should stay within.</summary>
        public static Rectangle Clamp(Rectangle window, Rectangle area)
        {
            // Shrunk to the area first, so the position limits below can always be met: a 500 wide
            // window in a 400 wide area becomes 400 wide at the area's left.
            int width = Math.Min(window.Width, area.Width);
            int height = Math.Min(window.Height, area.Height);
            int left = Math.Max(area.Left, Math.Min(window.Left, area.Right - width));
            int top = Math.Max(area.Top, Math.Min(window.Top, area.Bottom - height));
            return new Rectangle(left, top, width, height);
        }
    }
}
