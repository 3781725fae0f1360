using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// Resamples a still image for DPI-aware presentation.
    /// </summary>
    public static class ImageScale
    {
        /// <summary>
        /// Height that preserves the source aspect at <paramref name="width"/>, rounded
        /// rather than truncated.
        /// </summary>
        public static Size FitWidth(Image source, int width)
        {
            // A null source or a zero width would divide by zero, so an empty size is returned
            // instead.
            if (source == null || source.Width <= 0)
                return Size.Empty;

            // A 400x300 source at a width of 200 gives a height of 150; 3x2 at a width of 2 gives
            // 1.33, which rounds to 1.
            return new Size(width,
                (int)Math.Round(width * (double)source.Height / source.Width));
        }

        /// <returns>Null on a missing source or a non-positive size, which is what a
        /// zero-width hosting region reports while it is being laid out.</returns>
        public static Bitmap ToSize(Image source, Size size)
        {
            if (source == null || size.Width <= 0 || size.Height <= 0)
                return null;

            // The caller owns the returned bitmap and must dispose it.
            var result = new Bitmap(size.Width, size.Height);
            using (Graphics canvas = Graphics.FromImage(result))
            {
                // These settings favor quality over speed, with bicubic resampling and half-pixel
                // offsets, which avoids edge artifacts when scaling.
                canvas.InterpolationMode = InterpolationMode.HighQualityBicubic;
                canvas.PixelOffsetMode = PixelOffsetMode.HighQuality;
                canvas.CompositingQuality = CompositingQuality.HighQuality;
                canvas.SmoothingMode = SmoothingMode.HighQuality;
                canvas.DrawImage(source, new Rectangle(Point.Empty, size));
            }
            return result;
        }
    }
}
