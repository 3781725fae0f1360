using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// The decisions the Variable Frequency Drive editors rest on, on their own rather than inside
    /// a view or a command, so they are read without building anything.
    /// </summary>
    public static class VfdRules
    {
        /// <summary>The bottom of the range a temperature may plausibly hold, in kelvins.</summary>
        public const double PlausibleLowK = 273.15;

        /// <summary>The top of the range a temperature may plausibly hold, in kelvins.</summary>
        public const double PlausibleHighK = 333.15;

        /// <summary>The pressure a pressure-following drive holds when nothing is set, in pascals.</summary>
        public const double DefaultPressure = 7.473;

        /// <summary>The temperature a temperature-following drive holds when nothing is set, in kelvins.</summary>
        public const double DefaultTemperature = 297.038889;

        /// <summary>What a sensor family is called, in either editor.</summary>
        public static string Kind(bool pressure) => pressure ? "pressure" : "temperature";

        /// <summary>"2 pressure sensors" — the count and the noun agreeing as one.</summary>
        public static string Follows(int count, bool pressure)
            => count + " " + Kind(pressure) + " sensor" + (count == 1 ? string.Empty : "s");

        /// <summary>What the drive reads, and how the other family would be asked for instead.</summary>
        public static string FollowsNote(IList<string> names, bool pressure)
        {
            // An empty list gets its own sentence, since Listed would give an empty string here.
            if (names.Count == 0)
                return "It reads no sensors yet; connect them in Sensor Connections.";
            return Listed(names) + ". To follow " + Kind(!pressure) + " instead, disconnect "
                 + (names.Count == 1 ? "it" : "them") + " in Sensor Connections.";
        }

        /// <summary>The names read aloud — "A, B and C", then "A, B and 2 more".</summary>
        public static string Listed(IList<string> names)
        {
            // Up to three names are all listed; e.g. 5 names give "A, B and 3 more". One name
            // gives just that name, and none gives "".
            if (names.Count <= 3)
                return names.Count > 1
                     ? string.Join(", ", names.Take(names.Count - 1)) + " and " + names[names.Count - 1]
                     : string.Join(string.Empty, names);
            // Two names plus a count: the three-name form would be no shorter than this one.
            return string.Join(", ", names.Take(2)) + " and " + (names.Count - 2) + " more";
        }

        /// <summary>
        /// Why a variable-VFD CRAC reads no sensor in a run: either it has none connected, or
        /// the connected ones are hidden or switched off.
        /// </summary>
        public static string NoneInRun(string crac, IList<string> hidden, IList<string> off)
        {
            // Nothing connected is worded apart from sensors that are connected but unusable.
            if (hidden.Count + off.Count == 0)
                return crac + " is set to follow its sensors (VFD) but has none connected. "
                     + "Connect one in Sensor Connections, or set its airflow to Constant or Fan Curve Data.";

            var parts = new List<string>();
            if (hidden.Count > 0) parts.Add(Listed(hidden) + (hidden.Count == 1 ? " is" : " are") + " hidden");
            if (off.Count > 0) parts.Add(Listed(off) + (off.Count == 1 ? " is" : " are") + " switched off");
            // The advice follows which groups are non-empty; "it" is used only when exactly one
            // sensor is hidden or off in total.
            string fix = off.Count == 0 ? "Show " + (hidden.Count + off.Count == 1 ? "it" : "one of them") + " again"
                       : hidden.Count == 0 ? "Switch " + (hidden.Count + off.Count == 1 ? "it" : "one of them") + " back on"
                       : "Show or switch on one of them";
            return crac + " is set to follow its sensors (VFD), but " + string.Join(" and ", parts)
                 + ", so it reads none in this run. " + fix + ", or set its airflow to Constant or Fan Curve Data.";
        }

        /// <summary>The set point a sensor family starts from.</summary>
        public static double DefaultSetPoint(bool pressure) => pressure ? DefaultPressure : DefaultTemperature;

        /// <summary>Whether a family's set point still holds when the editor reopens on the other family.</summary>
        public static bool KeepsSetPoint(bool wasPressure, bool pressure) => wasPressure == pressure;

        /// <summary>What the note under a fold selector says, as the count of sensors allows.</summary>
        public static string CombineNote(int count)
            => count == 1 ? "It reads one sensor, so this changes nothing until it reads more."
                          : "How its sensors' readings become the one held at the set point.";

        /// <summary>
        /// Which reading the drive compares against the set point — read from the count, because
        /// with one sensor no aggregate applies.
        /// </summary>
        public static string Held(int count, string trigger)
        {
            if (count == 1) return "its sensor's reading";
            switch (trigger)
            {
                case "Max": return "the highest reading";
                case "Min": return "the lowest reading";
                case "RMS": return "the readings' root mean square";
                // Any unknown trigger string reads as the average, just as TriggerFromString maps
                // it to Avg.
                default:    return "the average reading";
            }
        }

        /// <summary>
        /// What the set-point field objects to, or <c>null</c> when nothing does: a number at all,
        /// and for temperature one above absolute zero.
        /// </summary>
        public static string SetPointProblem(bool isNumber, bool pressure, double kelvin)
        {
            if (!isNumber) return "Enter a number.";
            // The check is written as !(kelvin > 0), so NaN fails too. Pressures are never
            // range-checked here.
            if (!pressure && !(kelvin > 0)) return "Enter a temperature above absolute zero.";
            return null;
        }

        /// <summary>A temperature outside 0–60 °C.</summary>
        public static bool Implausible(bool pressure, double kelvin)
            => !pressure && (kelvin < PlausibleLowK || kelvin > PlausibleHighK);

        /// <summary>What the flow field objects to, or <c>null</c>.</summary>
        public static string FlowProblem(bool isNumber, double shown)
        {
            if (!isNumber) return "Enter a number.";
            // Zero, negative and NaN flows are all refused.
            return shown > 0 ? null : "Enter an airflow above zero.";
        }
    }
}
