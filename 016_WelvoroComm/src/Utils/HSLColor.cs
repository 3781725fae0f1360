/*
 * Converts between System.Drawing colours and HSL. The constructor stores hue, saturation and
 * lightness from Color's own getters on a 0 to 1 scale, and the implicit conversion back to Color
 * runs the usual HSL-to-RGB formula through hueToRgb and toByte.
 */
using System;
using System.Drawing;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// A colour as hue, saturation and luminosity. Hue, Saturation and Luminosity run from 0 to 240
    /// as in the Windows colour dialog; the Normalized values are the same on a 0 to 1 scale.
    /// Values set out of range are clamped.
    /// </summary>
    public class HSLColor
    {
        private const double Scale = 240.0;

        private double m_hue;
        private double m_saturation;
        private double m_luminosity;
        /// <summary>
        /// Carried through both conversions unchanged, so a round trip keeps transparency.
        /// </summary>
        private int m_alpha = 255;

        public HSLColor(Color color)
        {
            m_alpha = color.A;
            // GetHue returns degrees from 0 up to 360, so dividing by 360 gives 0 to 1;
            // GetSaturation and GetBrightness already lie in 0 to 1, so nothing is clamped here.
            m_hue = color.GetHue() / 360.0;
            m_saturation = color.GetSaturation();
            m_luminosity = color.GetBrightness();
        }

        public double NormalizedHue
        {
            get { return m_hue; }
            set { m_hue = clamp(value); }
        }

        public double NormalizedSaturation
        {
            get { return m_saturation; }
            set { m_saturation = clamp(value); }
        }

        public double NormalizedLuminosity
        {
            get { return m_luminosity; }
            set { m_luminosity = clamp(value); }
        }

        public double Hue
        {
            get { return m_hue * Scale; }
            // Setting goes through the normalized setter, so it clamps rather than wraps: 300
            // becomes 1.0 and reads back as 240.
            set { NormalizedHue = value / Scale; }
        }

        public double Saturation
        {
            get { return m_saturation * Scale; }
            set { NormalizedSaturation = value / Scale; }
        }

        public double Luminosity
        {
            get { return m_luminosity * Scale; }
            set { NormalizedLuminosity = value / Scale; }
        }

        private static double clamp(double value)
        {
            return value < 0.0 ? 0.0 : (value > 1.0 ? 1.0 : value);
        }

        public static implicit operator Color(HSLColor hsl)
        {
            double r = hsl.m_luminosity, g = hsl.m_luminosity, b = hsl.m_luminosity;
            // Zero saturation means grey, with r, g and b all equal to the luminosity.
            if (hsl.m_saturation > 0.0)
            {
                double q = hsl.m_luminosity < 0.5 ? hsl.m_luminosity * (1.0 + hsl.m_saturation) : hsl.m_luminosity + hsl.m_saturation - hsl.m_luminosity * hsl.m_saturation;
                double p = 2.0 * hsl.m_luminosity - q;
                // Example: hue 0, saturation 1, luminosity 0.5 give q 1 and p 0; red gets t 1/3
                // and returns q = 1, green gets t 0 and returns 0, and blue's t of -1/3 wraps to
                // 2/3 and returns p = 0, so the result is pure red.
                r = hueToRgb(p, q, hsl.m_hue + 1.0 / 3.0);
                g = hueToRgb(p, q, hsl.m_hue);
                b = hueToRgb(p, q, hsl.m_hue - 1.0 / 3.0);
            }
            return Color.FromArgb(hsl.m_alpha, toByte(r), toByte(g), toByte(b));
        }

        public static implicit operator HSLColor(Color color)
        {
            return new HSLColor(color);
        }

        private static double hueToRgb(double p, double q, double t)
        {
            // t is the hue shifted by at most a third, so a single wrap brings it into 0 to 1.
            if (t < 0.0) t += 1.0;
            if (t > 1.0) t -= 1.0;
            if (t < 1.0 / 6.0) return p + (q - p) * 6.0 * t;
            if (t < 0.5) return q;
            if (t < 2.0 / 3.0) return p + (q - p) * (2.0 / 3.0 - t) * 6.0;
            return p;
        }

        private static int toByte(double value)
        {
            // Math.Round rounds halves to even: a value of 0.5 gives 127.5, which becomes 128.
            return (int)Math.Round(clamp(value) * 255.0);
        }
    }
}
