using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Welvoro.Comm.Gui.Utils
{
    /// <summary>
    /// Conversions of images for window and document icons.
    /// </summary>
    public static class ImageUtilities
    {
        /// <summary>
        /// A square icon of size pixels drawn from the image; with keepAspectRatio the image is
        /// scaled to fit and centred on a transparent ground, else stretched to the square.
        /// </summary>
        public static Icon MakeIcon(Image image, int size, bool keepAspectRatio)
        {
            using (Bitmap square = new Bitmap(size, size))
            {
                using (Graphics g = Graphics.FromImage(square))
                {
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                    g.Clear(Color.Transparent);
                    int w = size, h = size;
                    if (keepAspectRatio && image.Width > 0 && image.Height > 0)
                    {
                        if (image.Width > image.Height)
                            h = Math.Max(1, size * image.Height / image.Width);
                        else
                            w = Math.Max(1, size * image.Width / image.Height);
                    }
                    g.DrawImage(image, (size - w) / 2, (size - h) / 2, w, h);
                }
                IntPtr handle = square.GetHicon();
                // The icon is cloned so it owns its own copy of the handle's image.
                using (Icon icon = Icon.FromHandle(handle))
                    return (Icon)icon.Clone();
            }
        }
    }
}
