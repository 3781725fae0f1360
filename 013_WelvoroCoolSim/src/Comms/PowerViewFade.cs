/*
 * Keeps an object's original color and line values next to faded copies capped at Faded, and
 * restores an original only while the current value still matches its faded copy within 1e-9.
 */
using System;

namespace Welvoro.CoolSim.Comms {
    /// <summary>
    /// Tracks fading of faded objects in PowerView.
    /// </summary>
    public sealed class PowerViewFade {

        public const double Faded = 0.2;

        public double Color;

        public double Line;

        public double FadedColor;

        public double FadedLine;

        public static PowerViewFade Of(double color, double line) {
            return new PowerViewFade {
                Color = color,
                Line = line,
                FadedColor = Math.Min(color, Faded),
                FadedLine = Math.Min(line, Faded)
            };
        }

        /// <summary>
        /// True when either current value has moved off its faded copy.
        /// </summary>
        public bool ChangedSince(double color, double line) {
            return !same(color, FadedColor) || !same(line, FadedLine);
        }

        public double RestoredColor(double current) {
            return same(current, FadedColor) ? Color : current;
        }

        public double RestoredLine(double current) {
            return same(current, FadedLine) ? Line : current;
        }

        private static bool same(double a, double b) {
            return Math.Abs(a - b) < 1e-9;
        }

    }
}
