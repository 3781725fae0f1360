using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// A stepped colour scale over a range of total rack loads — one colour per band,
    /// cool colours for a low load and hot colours for a high one, so a glance tells which
    /// racks are the tough ones.
    /// </summary>
    public sealed class PowerScale
    {
        public const int MinBands = 2;
        public const int MaxBands = 12;
        /// <summary>Bands used when fitting to the loads rather than a user-set range.</summary>
        public const int FitBands = 8;

        public double Min { get; }
        public double Max { get; }
        public int Bands { get; }
        /// <summary>True when the range was fitted to one study's loads rather than set.</summary>
        public bool IsFitted { get; }

        public double Step { get { return Bands > 0 ? (Max - Min) / Bands : 0; } }

        PowerScale(double min, double max, int bands, bool fitted)
        {
            Min = min;
            Max = max;
            Bands = bands;
            IsFitted = fitted;
        }

        public bool SameAs(PowerScale other)
        {
            return other != null && other.Min == Min && other.Max == Max && other.Bands == Bands
                && other.IsFitted == IsFitted;
        }

        // Steps a human reads at a glance (1, 2, 2.5 and 5 times a power of ten) — 2 500, not
        // 2 100; 10 kW, not 9.8.
        static readonly double[] NiceSteps = { 1, 2, 2.5, 5 };

        // Tolerance for rounding error, as a fraction of the value or step it is applied to.
        const double GapFraction = 1e-09;

        /// <summary>
        /// The scale fitted to a set of loads — bottom and top rounded to step-aligned
        /// "nice" values, so the mapped range covers every rack. Non-positive loads and
        /// non-finite values are ignored.
        /// </summary>
        public static PowerScale Fit(IEnumerable<double> loads, int maxBands = FitBands)
        {
            var lo = double.MaxValue;
            var hi = double.MinValue;
            foreach (var load in loads)
            {
                if (!(load > 0) || double.IsInfinity(load)) continue;
                lo = Math.Min(lo, load);
                hi = Math.Max(hi, load);
            }
            // lo > hi only when no load was positive and finite (NaN fails load > 0). That gives a
            // zero-band scale.
            if (lo > hi) return new PowerScale(0, 0, 0, true);                 // nothing to map
            // uniform loads span nothing to divide: one warm band, whatever the load is
            if (hi - lo <= hi * GapFraction) return new PowerScale(lo, hi, 1, true);

            var step = NiceStep(lo, hi, Math.Max(2, maxBands));
            // The GapFraction nudge keeps a load that sits on a step boundary, but is slightly off
            // through rounding, from adding a band. Example: loads 3.2 to 17.9 with 8 bands give
            // step 2, min 2 and max 18.
            var min = Math.Floor(lo / step + GapFraction) * step;              // cover the smallest rack
            var max = Math.Ceiling(hi / step - GapFraction) * step;            // ... and the largest
            // Because min and max are multiples of the step, this division is near a whole number;
            // Round takes out the floating-point error.
            return new PowerScale(min, max, Math.Max(1, (int)Math.Round((max - min) / step)), true);
        }

        /// <summary>A scale set by the user.</summary>
        public static PowerScale Custom(double min, double max, int bands)
        {
            // Out-of-range band counts are clamped to 2..12 here. Problem gives the message the
            // user should see instead.
            return new PowerScale(min, max, Math.Max(MinBands, Math.Min(MaxBands, bands)), false);
        }

        /// <summary>Why a custom range cannot be used; null when it can.</summary>
        public static string Problem(double min, double max, int bands)
        {
            if (double.IsNaN(min) || double.IsNaN(max) || double.IsInfinity(min) || double.IsInfinity(max))
                return "Enter a number.";
            if (min < 0) return "The range can't start below zero.";
            if (max <= min) return "The top of the range must be above its bottom.";
            if (bands < MinBands || bands > MaxBands) return "Use " + MinBands + " to " + MaxBands + " bands.";
            return null;
        }

        // The smallest nice step whose bands cover the range in no more bands than asked for.
        static double NiceStep(double lo, double hi, int maxBands)
        {
            // The search starts one decade below range/maxBands so that smaller nice steps are
            // tried first. Example: range 14.7 over 8 bands gives 1.84, which starts the search at
            // magnitude 0.1.
            var magnitude = Math.Pow(10, Math.Floor(Math.Log10((hi - lo) / maxBands)) - 1);
            while (true)
            {
                foreach (var nice in NiceSteps)
                {
                    var step = nice * magnitude;
                    // the number of bands once both ends are aligned to the step
                    var n = Math.Ceiling(hi / step - GapFraction) - Math.Floor(lo / step + GapFraction);
                    // Each larger step covers the range in no more bands than the one before, so
                    // the first step that fits is the smallest. The loop always ends, because a
                    // large enough step fits into one or two bands.
                    if (n <= maxBands) return step;
                }
                magnitude *= 10;
            }
        }

        /// <summary>The band a load falls in; a load at or past the top of the range shares the top band.</summary>
        public int BandOf(double load)
        {
            // This returns -1 for an empty scale and 0 for a single-band scale.
            if (Bands <= 1) return Bands - 1;
            if (load <= Min) return 0;
            if (load >= Max) return Bands - 1;
            // Example: Min 2 with step 2: load 5 gives 1.5, floored to band 1. The clamp guards
            // against rounding past either end.
            return Math.Max(0, Math.Min(Bands - 1, (int)Math.Floor((load - Min) / Step + GapFraction)));
        }

        public double Lower(int band) { return Min + band * Step; }
        /// <summary>
        /// The top band ends exactly at Max, not at a sum that may be off by rounding.
        /// </summary>
        public double Upper(int band) { return band < Bands - 1 ? Min + (band + 1) * Step : Max; }

        /// <summary>The band's colour: cool at the bottom, hot at the top.</summary>
        public Color ColorOf(int band)
        {
            // one band only: a mildly-warm sample, whatever the load is
            if (Bands <= 1) return Ramp(0.625);
            // The bands span only the top three quarters of the ramp, so even the lowest band is
            // tinted rather than near white. With 8 bands, band 0 sits at 0.25 and band 7 at 1.
            return Ramp(0.25 + 0.75 * band / (Bands - 1));
        }

        /// <summary>
        /// The heat ramp from near white through amber and orange to a deep red.
        /// </summary>
        static readonly double[] RampAt = { 0, 0.3991, 0.6096, 0.7456, 1 };
        static readonly Color[] RampColor =
        {
            Color.FromArgb(245, 245, 245),             // near white
            Color.FromArgb(255, 167, 38),              // amber
            Color.FromArgb(255, 112, 67),              // deep orange
            Color.FromArgb(239, 83, 80),               // red
            Color.FromArgb(198, 40, 40)                // deep red
        };

        /// <summary>
        /// The grey shown where there is no heat load.
        /// </summary>
        public static readonly Color NoHeat = Color.FromArgb(158, 158, 158);

        /// <summary>
        /// The heat ramp at a position along it, 0 cool … 1 hot. Piecewise linear in colour
        /// space, so the scale moves evenly across it.
        /// </summary>
        public static Color Ramp(double t)
        {
            // t is clamped to 0..1, so out-of-range input takes an end colour.
            t = Math.Max(0, Math.Min(1, t));
            var i = 1;
            while (i < RampAt.Length - 1 && t > RampAt[i]) i++;
            // f is the fraction along segment i. Example: t = 0.25 falls in the first segment with
            // f of about 0.626, between near white and amber.
            var f = (t - RampAt[i - 1]) / (RampAt[i] - RampAt[i - 1]);
            var a = RampColor[i - 1];
            var b = RampColor[i];
            return Color.FromArgb(mix(a.R, b.R, f), mix(a.G, b.G, f), mix(a.B, b.B, f));
        }

        static int mix(int a, int b, double f) { return (int)Math.Round(a + (b - a) * f); }

        /// <summary>
        /// How many loads fall in each band — first the racks carrying no load at all, then
        /// each band from the bottom up — and how many sit outside a scale set by the user.
        /// Loads beyond a scale that was fitted to them have nothing to be outside.
        /// </summary>
        public int[] Tally(IEnumerable<double> loads, out int none, out int below, out int above)
        {
            var counts = new int[Math.Max(0, Bands)];
            none = below = above = 0;
            foreach (var load in loads)
            {
                // Zero, negative and NaN loads count as no load and go in no band.
                if (!(load > 0)) { none++; continue; }
                if (Bands == 0) continue;
                // Loads outside the range by more than a tiny rounding margin are counted as below
                // or above. They are still added to the end band through BandOf. A single-band
                // scale never counts loads as outside.
                if (Bands > 1 && load < Min - Step * GapFraction) below++;
                else if (Bands > 1 && load > Max + Step * GapFraction) above++;
                counts[BandOf(load)]++;
            }
            return counts;
        }

        /// <summary>
        /// Decimal places needed to show the range's ends and steps without rounding two of
        /// them together, at most three. The same steps always give the same columns, so the
        /// legend and the map read alike.
        /// </summary>
        public int Decimals
        {
            get
            {
                // Example: Min 2, Max 18 and step 2 need 0 decimals. A step of 0.25 needs 2.
                for (var dp = 0; dp < 3; dp++)
                {
                    var scale = Math.Pow(10, dp);
                    if (Whole(Min * scale) && Whole(Max * scale) && Whole(Step * scale)) return dp;
                }
                return 3;
            }
        }

        /// <summary>
        /// The tolerance is absolute for small values and relative for large ones, so a product
        /// like 0.1 * 10 still counts as whole.
        /// </summary>
        static bool Whole(double v) { return Math.Abs(v - Math.Round(v)) <= Math.Max(1e-06, Math.Abs(v) * 1e-09); }

        public string Format(double value) { return value.ToString("N" + Decimals, CultureInfo.CurrentCulture); }

        /// <summary>The band's range; the first band may read "Under" and the last "and over".</summary>
        public string Label(int band, bool openBelow, bool openAbove)
        {
            if (Bands == 1)
                return Max - Min <= Max * GapFraction ? Format(Min) : Format(Min) + " – " + Format(Max);
            if (band == 0 && openBelow) return "Under " + Format(Upper(0));
            if (band == Bands - 1 && openAbove) return Format(Lower(band)) + " and over";
            return Format(Lower(band)) + " – " + Format(Upper(band));
        }
    }
}
