using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Pure rules for running a simulation with objects the user has excluded.
    /// </summary>
    public static class HiddenObjectRules
    {
        /// <summary>
        /// The most names the message carries. Beyond that it reads as a count.
        /// </summary>
        private const int MostNamed = 5;

        /// <summary>
        /// What an entry point tells the user before it runs a room with objects left out, with
        /// the question of whether to run at all; null when nothing is hidden.
        /// </summary>
        public static string Warning(IList<string> names, bool noCooling)
        {
            // A null list and an empty list both mean nothing is hidden, and the caller gets null,
            // not an empty message.
            if (names == null || names.Count == 0)
            {
                return null;
            }
            // With one name the message names the object; with more it gives a count in the first
            // sentence and the list in the second.
            var one = names.Count == 1;
            var that = one ? $"{names[0]} is hidden" : $"{names.Count} objects are hidden";
            var omit = one ? "Hidden objects are left out of the simulation."
                                    : $"{Listed(names)} are left out of the simulation.";
            if (noCooling)
            {
                // Appended before Sentence is applied, so only the start of the combined text is
                // capitalised.
                omit += " With every CRAC hidden, the room has no cooling in this run.";
            }

            var them = one ? "it" : "them";
            // Example with names A, B and noCooling false: "2 objects are hidden\nA and B are left
            // out of the simulation. Choose OK to run without them, or Cancel to show them first
            // (right-click the room, then Show All)."
            return $"{Sentence(that)}\n{Sentence(omit)} Choose OK to run without {them}, or Cancel to "
                 + $"show {them} first (right-click the room, then Show All).";
        }

        /// <summary>
        /// True when the room has CRACs, every one of them is hidden, and nothing else shown
        /// supplies air.
        /// </summary>
        public static bool NoCooling(int cracs, int hiddenCracs, int otherSuppliesShown)
        {
            // A room with no CRACs at all never counts as uncooled here, even if nothing else
            // supplies air.
            return cracs > 0 && hiddenCracs == cracs && otherSuppliesShown == 0;
        }

        private static string Sentence(string text)
        {
            // Only the first character is upper-cased with the invariant culture; the rest is left
            // as given. Empty text comes back unchanged.
            return text.Length == 0 ? text : char.ToUpperInvariant(text[0]) + text.Substring(1);
        }

        /// <summary>
        /// Expects at least one name; an empty list reads names[-1] and throws. Up to five names
        /// are all listed, e.g. "A, B and C". With more, four are named and the rest counted: seven
        /// names give "A, B, C, D and 3 more".
        /// </summary>
        public static string Listed(IList<string> names)
        {
            return names.Count <= MostNamed
                ? names.Count == 1 ? names[0] : string.Join(", ", names.Take(names.Count - 1)) + " and " + names[names.Count - 1]
                : string.Join(", ", names.Take(MostNamed - 1)) + " and " + (names.Count - (MostNamed - 1)) + " more";
        }
    }
}
