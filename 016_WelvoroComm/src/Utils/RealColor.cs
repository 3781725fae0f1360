#region USINGZ

using System;
using System.Collections.Generic;
using System.Drawing;

#endregion

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Converts between lists of 0.0-1.0 components ordered R, G, B, A and System.Drawing colours,
    /// and derives random, opposite, readable and adjusted colours. Four-component lists are
    /// expected wherever color[3] is read.
    /// </summary>
    public class RealColor
    {
        #region SCTORZ

        static RealColor()
        {
            // The seed is the DateTime binary form reduced modulo int.MaxValue so it fits the int
            // constructor; the cast can still give a negative seed, which Random accepts.
            s_random = new Random((int)(DateTime.Now.ToBinary() % int.MaxValue));
        }

        #endregion

        #region SORTERZ

        /// <summary>
        /// Orders colours by GetBrightness ascending; equal brightness compares as 0, so a sort may
        /// reorder such colours.
        /// </summary>
        public class BrightnessSorter : IComparer<Color>
        {
            #region UTILZ

            public int Compare(Color x, Color y)
            {
                if (x.GetBrightness()       >        y.GetBrightness()) { return       1; }
                else if (x.GetBrightness()  <        y.GetBrightness()) { return      -1; }
                else                                                    { return       0; }
            }

            #endregion
        }


        /// <summary>
        /// Orders colours by GetHue ascending, 0 to 360 degrees; greys report hue 0 and sort with
        /// reds.
        /// </summary>
        public class HueSorter : IComparer<Color>
        {
            #region UTILZ

            public int Compare(Color x, Color y)
            {
                if (x.GetHue()       >               y.GetHue()) { return       1; }
                else if (x.GetHue()  <               y.GetHue()) { return      -1; }
                else                                             { return       0; }
            }

            #endregion
        }


        /// <summary>
        /// Orders colours by GetSaturation ascending.
        /// </summary>
        public class SaturationSorter : IComparer<Color>
        {
            #region UTILZ

            public int Compare(Color x, Color y)
            {
                if (x.GetSaturation() >              y.GetSaturation()) { return  1; }
                else if (x.GetSaturation() <         y.GetSaturation()) { return -1; }
                else                                                    { return  0; }
            }

            #endregion
        }

        #endregion

        #region COLORZ

        /// <summary>
        /// Takes a color from 0.0-1.0 and gives you a system colour. A color without
        /// alpha is given alpha 255.
        /// </summary>
        public static Color GetAsSystemColor(List<double> realColor)
        {
            // Fewer than three components cannot form a colour, so white is returned instead of
            // throwing.
            if (realColor.Count < 3) { return Color.White; }
            // This appends to the caller's list, so a three-item list passed in grows to four
            // items.
            if (realColor.Count == 3) { realColor.Add(1.0); }
            return GetAsSystemColor(realColor[0], realColor[1], realColor[2], realColor[3]);
        }

        /// <summary>
        /// Takes color components from 0.0-1.0 and gives you a system colour.
        /// </summary>
        public static Color GetAsSystemColor(double r, double g, double b, double a)
        {
            // Each component is scaled from 0.0-1.0 to 0-255, truncated, then clamped, so 0.5
            // gives 127 and 1.3 gives 255 rather than an exception from FromArgb.
            int realA = Math.Max(0, Math.Min(255, (int)NumericUtilities.Interpolate(a, 0.0, 1.0, 0.0, 255.0)));
            int realR = Math.Max(0, Math.Min(255, (int)NumericUtilities.Interpolate(r, 0.0, 1.0, 0.0, 255.0)));
            int realG = Math.Max(0, Math.Min(255, (int)NumericUtilities.Interpolate(g, 0.0, 1.0, 0.0, 255.0)));
            int realB = Math.Max(0, Math.Min(255, (int)NumericUtilities.Interpolate(b, 0.0, 1.0, 0.0, 255.0)));

            return Color.FromArgb(realA, realR, realG, realB);
        }

        /// <summary>
        /// Takes a system colour and converts it to a 0.0-1.0 colour list, including alpha.
        /// Values outside that range are capped.
        /// </summary>
        public static List<double> GetFromSystemColor(Color color)
        {
            // Scaling 0-255 back to 0.0-1.0 gives, for example, 128 as about 0.502; the result
            // always has four items in R, G, B, A order.
            return new List<double>
            {
                Math.Max(0.0, Math.Min(1.0, NumericUtilities.Interpolate(color.R, 0.0, 255.0, 0.0, 1.0))),
                Math.Max(0.0, Math.Min(1.0, NumericUtilities.Interpolate(color.G, 0.0, 255.0, 0.0, 1.0))),
                Math.Max(0.0, Math.Min(1.0, NumericUtilities.Interpolate(color.B, 0.0, 255.0, 0.0, 1.0))),
                Math.Max(0.0, Math.Min(1.0, NumericUtilities.Interpolate(color.A, 0.0, 255.0, 0.0, 1.0)))
            };
        }

        /// <summary>
        /// Returns a random color. The alpha component is set to 1.0, meaning
        /// fully visible.
        /// </summary>
        public static List<double> GetARandomColor()
        {
            return GetARandomColor(false);
        }

        /// <summary>
        /// Returns a random color.
        /// </summary>
        /// <param name="includeAlpha">Whether or not to submit the color with alpha, or just at 1.0.</param>
        public static List<double> GetARandomColor(bool includeAlpha)
        {
            // NextDouble yields values in [0.0, 1.0), so a component never reaches exactly 1.0
            // here.
            return new List<double>
            {
                s_random.NextDouble(),
                s_random.NextDouble(),
                s_random.NextDouble(),
                (includeAlpha) ? s_random.NextDouble() : 1.0
            };
        }

        /// <summary>
        /// Returns the opposite color from the arguement. Alpha is always returned
        /// as 1.0.
        /// </summary>
        public static List<double> GetOppositeColor(List<double> color)
        {
            // Reads only the first three items; the input's alpha is ignored.
            return new List<double> { 1.0 - color[0], 1.0 - color[1], 1.0 - color[2], 1.0 };
        }

        /// <summary>
        /// Returns a color that a human eye would think is the good fore color, based on the back
        /// color that's supplied.  E.g. if the color argument is dark, this will usually return a 
        /// color that is light - not the opposite of the color given, but light in brightness
        /// while maintaining the hue of the background.
        /// </summary>
        public static List<double> GetGoodForeColor(List<double> color)
        {
            // Starts from the inverted colour so the result keeps the hue on the opposite side of
            // the wheel, then replaces its luminosity.
            List<double> opposite = new List<double>();

            for (int ind = 0; ind < 3; ind++)
            {
                opposite.Add(1.0 - color[ind]);
            }

            Color oppositeSystem = GetAsSystemColor(opposite[0], opposite[1], opposite[2], 1.0);
            // Needs color[3]; a three-item list throws here.
            Color incomingColorSystem = GetAsSystemColor(color[0], color[1], color[2], color[3]);
            HSLColor oppositeHsl = new HSLColor(oppositeSystem);
            HSLColor incomingHsl = new HSLColor(incomingColorSystem);

            // Luminosity bands map to a fixed target: below 0.25 gives 0.75, 0.25-0.5 gives 1.0,
            // 0.5-0.75 gives 0.0, and 0.75 and above gives 0.25. For example, a background at 0.6
            // gets a black foreground.
            if (incomingHsl.NormalizedLuminosity < 0.25)
            {
                oppositeHsl.NormalizedLuminosity = 0.75;
            }
            else if (incomingHsl.NormalizedLuminosity >= 0.25 && incomingHsl.NormalizedLuminosity < 0.50)
            {
                oppositeHsl.NormalizedLuminosity = 1.0;
            }
            else if (incomingHsl.NormalizedLuminosity >= 0.50 && incomingHsl.NormalizedLuminosity < 0.75)
            {
                oppositeHsl.NormalizedLuminosity = 0.0;
            }
            else if (incomingHsl.NormalizedLuminosity >= 0.75)
            {
                oppositeHsl.NormalizedLuminosity = 0.25;
            }

            return GetFromSystemColor((Color)oppositeHsl);
        }

        /// <summary>
        /// Adjust the brightness of the color given.
        /// </summary>
        /// <param name="isNormalized">True if any adjustments to be done should be normalized, false if these are only positive adjustments.</param>
        public static List<double> AdjustBrightness(List<double> color, double delt, bool isNormalized)
        {
            // Round-trips through a System.Drawing colour, so components are truncated to 1/255
            // steps before and after the adjustment.
            return GetFromSystemColor(DrawingUtilities.AdjustBrightness(GetAsSystemColor(color[0], color[1], color[2], color[3]), delt, isNormalized));
        }

        /// <summary>
        /// Adjust the hue of the color given.
        /// </summary>
        /// <param name="isNormalized">True if any adjustments to be done should be normalized, false if these are only positive adjustments.</param>
        public static List<double> AdjustHue(List<double> color, double delt, bool isNormalized)
        {
            return GetFromSystemColor(DrawingUtilities.AdjustHue(GetAsSystemColor(color[0], color[1], color[2], color[3]), delt, isNormalized));
        }

        /// <summary>
        /// Adjust the saturation of the color given.
        /// </summary>
        /// <param name="isNormalized">True if any adjustments to be done should be normalized, false if these are only positive adjustments.</param>
        public static List<double> AdjustSaturation(List<double> color, double delt, bool isNormalized)
        {
            return GetFromSystemColor(DrawingUtilities.AdjustSaturation(GetAsSystemColor(color[0], color[1], color[2], color[3]), delt, isNormalized));
        }

        #endregion

        #region DATAZ

        private static Random s_random;

        #endregion
    }
}
