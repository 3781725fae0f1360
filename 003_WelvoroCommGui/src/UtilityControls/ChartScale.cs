using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// Axis mathematics for charts: data-aware bounds, nice tick values, and
    /// the mapping from data space to pixels.
    /// </summary>
    public static class ChartScale
    {
        /// <summary>
        /// Sentinel minimum meaning "fit the data".
        /// </summary>
        public const double AutoMin = double.MaxValue;

        /// <summary>
        /// Sentinel maximum meaning "fit the data".
        /// </summary>
        public const double AutoMax = double.MinValue;

        /// <summary>
        /// The default fraction of the data span a <see cref="GetAxisRange">
        /// data-fit range</see> is padded past each automatic end.
        /// </summary>
        public const double DefaultPadFraction = 0.15;
        /// <summary>
        /// True when the minimum bound is "fit the data" rather than a value.
        /// </summary>
        /// <param name="min">The configured minimum bound.</param>
        /// <returns><c>true</c> to fit the data; otherwise <c>false</c>.</returns>
        public static bool IsAutoMin(double min)
        {
            // Exact comparison: only the sentinel itself is automatic, not a computed value near
            // it.
            return min == AutoMin;
        }

        /// <summary>
        /// True when the maximum bound is "fit the data" rather than a value.
        /// </summary>
        /// <param name="max">The configured maximum bound.</param>
        /// <returns><c>true</c> to fit the data; otherwise <c>false</c>.</returns>
        public static bool IsAutoMax(double max)
        {
            return max == AutoMax;
        }

        /// <summary>
        /// Widens a running data range to include one sample, per side and
        /// only where that side is automatic.
        /// </summary>
        /// <param name="value">The sample, in data units.</param>
        /// <param name="isAutoMin">Whether the minimum bound fits the data.</param>
        /// <param name="isAutoMax">Whether the maximum bound fits the data.</param>
        /// <param name="min">Running minimum; widened when the sample is below it.</param>
        /// <param name="max">Running maximum; widened when the sample is above it.</param>
        public static void ExpandBounds(
            double value, bool isAutoMin, bool isAutoMax, ref double min, ref double max)
        {
            // Starting from min = AutoMin and max = AutoMax, the first sample sets both sides,
            // since every finite value lies between them. A NaN sample widens nothing. With no
            // samples min stays above max.
            if (isAutoMin && value < min)
                min = value;

            if (isAutoMax && value > max)
                max = value;
        }

        /// <summary>
        /// The range an axis should render over. Automatic sides extend
        /// <paramref name="padFraction"/> of the data span beyond the data,
        /// while a specified side is kept exactly.
        /// </summary>
        /// <param name="min">The minimum data value.</param>
        /// <param name="max">The maximum data value.</param>
        /// <param name="isAutoMin">Whether the minimum bound fits the data.</param>
        /// <param name="isAutoMax">Whether the maximum bound fits the data.</param>
        /// <param name="padFraction">
        /// The pad, as a fraction of the data span, applied past each
        /// automatic end. <c>0</c> fits the data exactly. For an empty span
        /// the fraction applies to the magnitude of <paramref name="min"/>,
        /// or the pad is <c>1</c> when that is zero.
        /// </param>
        /// <param name="rangeMin">The axis range; equals <paramref name="min"/> where the minimum is specified.</param>
        /// <param name="rangeMax">The axis range; equals <paramref name="max"/> where the maximum is specified.</param>
        public static void GetAxisRange(
            double min, double max, bool isAutoMin, bool isAutoMax,
            double padFraction, out double rangeMin, out double rangeMax)
        {
            double span = max - min;

            // Example: 0 and 100 with 0.15 give a pad of 15 and a range of -15 to 115, or 0 to 115
            // when the minimum is specified. Equal bounds of 20 give a pad of 3; equal bounds at
            // zero always give a pad of 1, whatever the fraction. A fraction of 0 with equal
            // nonzero bounds leaves the range empty.
            double pad = span <= 0
                ? (Math.Abs(min) > 1e-12 ? Math.Abs(min) * padFraction : 1.0)
                : span * padFraction;

            rangeMin = isAutoMin ? min - pad : min;
            rangeMax = isAutoMax ? max + pad : max;
        }

        /// <summary>
        /// A 1/2/5 x 10^N tick step giving at most roughly
        /// <paramref name="targetTicks"/> strides over the range.
        /// </summary>
        /// <param name="min">The range minimum.</param>
        /// <param name="max">The range maximum.</param>
        /// <param name="targetTicks">The desired maximum tick count; at least one.</param>
        /// <returns>The tick step; <c>1.0</c> for an empty range.</returns>
        public static double NiceTickStep(double min, double max, int targetTicks)
        {
            // Guards the division; 0 or a negative count is treated as 1.
            if (targetTicks < 1)
                targetTicks = 1;

            double span = max - min;

            // Empty or reversed ranges get a step of 1 rather than a division by a non-positive
            // span.
            if (span <= 0)
                return 1.0;

            double raw = span / targetTicks;

            // Splits the raw step into a power of ten and a factor, normally in [1, 10). When
            // Log10 rounds an exact power down, the factor reaches 10 and the last branch restores
            // the same step.
            double magnitude = Math.Pow(
                10.0, Math.Floor(Math.Log10(raw)));

            double normalised = raw / magnitude;

            double nice;

            // Rounding the factor up to 1, 2, 5 or 10 keeps the step at least the raw one, so the
            // range has at most targetTicks strides. Example: -15 to 115 with 5 gives raw 26,
            // factor 2.6 and step 50.
            if (normalised <= 1.0)
                nice = 1.0;
            else if (normalised <= 2.0)
                nice = 2.0;
            else if (normalised <= 5.0)
                nice = 5.0;
            else
                nice = 10.0;

            return nice * magnitude;
        }

        /// <summary>
        /// The multiples of the tick step within the range, snapped onto
        /// exact multiples.
        /// </summary>
        /// <param name="min">The range minimum.</param>
        /// <param name="max">The range maximum.</param>
        /// <param name="targetTicks">The desired maximum tick count; at least one.</param>
        /// <returns>The ticks in ascending order; only <paramref name="min"/> for a degenerate range.</returns>
        public static double[] NiceTicks(double min, double max, int targetTicks)
        {
            if (max <= min)
                return new double[] { min };

            double step = NiceTickStep(min, max, targetTicks);

            // Tolerance absorbs the rounding error of the division, so a
            // maximum lying on a multiple of the step is still ticked.
            double eps = step * 1e-9;

            // The first multiple at or above min: for -15 with step 50 that is 0, giving ticks 0,
            // 50 and 100.
            double first = SnapToStep(Math.Ceiling(min / step) * step, step);

            var ticks = new List<double>();

            // The iteration cap bounds the loop for degenerate input.
            int guard = 0;

            // The loop value accumulates by addition; only the stored tick is snapped. At 1000
            // ticks the list stops short of max, as for 0 to 1 with 5000 target ticks.
            for (double value = first; value <= max + eps && guard < 1000; value += step, guard++)
                ticks.Add(SnapToStep(value, step));

            return ticks.ToArray();
        }

        private static double SnapToStep(double value, double step)
        {
            // Only drift under a billionth of the step is corrected; other values are returned
            // unchanged.
            double nearest = Math.Round(value / step) * step;

            return Math.Abs(nearest - value) < step * 1e-9 ? nearest : value;
        }

        /// <summary>
        /// Maps a data value into a pixel coordinate, optionally inverted.
        /// </summary>
        /// <param name="value">The data value.</param>
        /// <param name="dataMin">The data minimum; a zero span maps every value to mid-scale.</param>
        /// <param name="dataMax">The data maximum.</param>
        /// <param name="pixelStart">The pixel corresponding to <paramref name="dataMin"/>.</param>
        /// <param name="pixelEnd">The pixel corresponding to <paramref name="dataMax"/>.</param>
        /// <param name="invert">
        /// Subtracts the fraction from <c>1</c>, so <paramref name="dataMin"/>
        /// maps to <paramref name="pixelEnd"/>.
        /// </param>
        /// <returns>The pixel coordinate.</returns>
        public static float MapToPixel(
            double value, double dataMin, double dataMax, float pixelStart, float pixelEnd, bool invert)
        {
            double span = dataMax - dataMin;
            // Values outside the data range are not clamped. Example: 0 to 100 over pixels 0 to
            // 200 maps 25 to 50, or to 150 when inverted.
            double fraction = span == 0 ? 0.5 : (value - dataMin) / span;

            if (invert)
                fraction = 1.0 - fraction;

            return (float)(pixelStart + fraction * (pixelEnd - pixelStart));
        }
    }
}
