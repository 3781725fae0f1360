/*
 * Color extensions that each convert a Color to HSLColor, shift its luminosity, hue or saturation
 * by delt, and convert back through HSLColor's implicit conversion to Color. The isNormalized flag
 * picks between the normalized property and the plain one, so delt must be given on that
 * property's scale. The caller's Color is a struct passed by value, so it is not changed.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using System.Drawing.Imaging;

namespace Welvoro.Comm.Utils
{
    public static class DrawingUtilities
    {
        public static Color AdjustBrightness(this Color color, double delt, bool isNormalized)
        {
            HSLColor hslColor = new HSLColor(color);
            if (isNormalized)
            {
                hslColor.NormalizedLuminosity += delt;
            }
            else
            {
                hslColor.Luminosity += delt;
            }
            return hslColor;
        }

        public static Color AdjustHue(this Color color, double delt, bool isNormalized)
        {
            HSLColor hslColor = new HSLColor(color);
            if (isNormalized)
            {
                hslColor.NormalizedHue += delt;
            }
            else
            {
                hslColor.Hue += delt;
            }
            return hslColor;
        }

        public static Color AdjustSaturation(this Color color, double delt, bool isNormalized)
        {
            HSLColor hslColor = new HSLColor(color);
            if (isNormalized)
            {
                hslColor.NormalizedSaturation += delt;
            }
            else
            {
                hslColor.Saturation += delt;
            }
            return hslColor;
        }
    }
}
