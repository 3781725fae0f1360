using System.Collections.Generic;
using System.Linq;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// The warnings shown before a run that would not do what was asked: a CRAC parameter
    /// variation that would solve only the baseline, perforated tiles in a solid floor, and
    /// cable cutouts outside the room.
    /// </summary>
    public static class RunWarningRules
    {
        /// <summary>
        /// True when a unit breaks scenarios, with the supply temperature method off or both of its
        /// fans and coil off.
        /// </summary>
        /// <param name="supplyTemperature">True when the unit sets its room temperature.</param>
        /// <param name="fanOn">True when the unit still moves air.</param>
        /// <param name="coilOn">True when the unit still cools.</param>
        /// <returns>True when CRAC scenarios will not run as asked.</returns>
        public static bool BreaksVariation(bool supplyTemperature, bool fanOn, bool coilOn)
        {
            // Either condition alone is enough. A unit off Supply Temperature breaks scenarios
            // even when its fan and coil run. A unit on it breaks them only when both fan and coil
            // are off.
            return supplyTemperature == false || (fanOn == false && coilOn == false);
        }

        /// <summary>
        /// The warning behind the parameter variation OK, or null when every unit would follow
        /// the scenarios.
        /// </summary>
        /// <param name="trials">How many trials the user asked for.</param>
        /// <param name="notSupplyTemperature">The units that are not on the Supply Temperature method.</param>
        /// <param name="allOff">The units with both fan and coil off.</param>
        /// <returns>The warning message, or null.</returns>
        public static string VariationWarning(int trials, IList<string> notSupplyTemperature, IList<string> allOff)
        {
            // A null list and an empty list both mean no unit to report.
            bool offMethod = notSupplyTemperature != null && notSupplyTemperature.Count > 0;
            bool offUnit = allOff != null && allOff.Count > 0;

            if (offMethod == false && offUnit == false)
            {
                // Nothing to warn about.
            }
            else
            {
                List<string> findings = new List<string>();

                if (offMethod == true)
                {
                    // The verb follows the count: one unit gives "is", three give "are".
                    findings.Add(HiddenObjectRules.Listed(notSupplyTemperature) + (notSupplyTemperature.Count == 1 ? " is" : " are") + " not on the Supply Temperature cooling method.");
                }

                if (offUnit == true)
                {
                    // A unit can appear in both lists and is then named in both findings.
                    findings.Add(HiddenObjectRules.Listed(allOff) + (allOff.Count == 1 ? " has" : " have") + " both fan and coil off.");
                }

                // The wording follows the count: 1 gives "the 1 trial", and 5 gives "the 5
                // trials". The count is not checked, so 0 gives "the 0 trials".
                string runs = trials == 1 ? "the 1 trial" : "the " + trials.ToString() + " trials";

                // The first line is the heading. The findings follow on one line, separated by
                // spaces, with the OK/Cancel meaning after them.
                return "CRAC Parameter Variation will not run\n" + string.Join(" ", findings) +
                    " This run solves only the baseline case, not " + runs + ". Choose OK to run the baseline only," +
                    " or Cancel to change the CRACs first.";
            }

            return null;
        }

        /// <summary>
        /// The warning behind the Update OK when perforated tiles sit in a room with no raised
        /// floor, or null when the tiles place normally.
        /// </summary>
        /// <param name="raisedFloor">True when the room has a raised floor.</param>
        /// <param name="tiles">How many perforated tiles this model has.</param>
        /// <param name="rows">The tile rows, for the message.</param>
        /// <returns>The warning message, or null.</returns>
        public static string SolidFloorTilesWarning(bool raisedFloor, int tiles, IList<string> rows)
        {
            // All four conditions must hold. With tiles but a null or empty row list, no warning
            // is given, and any nonzero count, even a negative one, passes the test.
            if (raisedFloor == false && tiles != 0 && rows != null && rows.Count > 0)
            {
                // The wording follows tiles, not rows.Count. Three tiles in one row read "3
                // perforated tiles are in a solid floor", followed by one row name.
                string count = tiles == 1 ? "1 perforated tile is in a solid floor" : tiles.ToString() + " perforated tiles are in a solid floor";
                string pronoun = tiles == 1 ? "it" : "them";

                return count + "\nThe room has no raised floor, so " + HiddenObjectRules.Listed(rows) +
                    " would be sent as vents through the floor. Choose OK to run with " + pronoun + ", or Cancel to delete " + pronoun +
                    " or give the room a supply plenum height first (Room Editor).";
            }

            return null;
        }

        /// <summary>
        /// The warning behind the Update OK when a cable cutout boundary sits outside its room, or
        /// null when every boundary is inside.
        /// </summary>
        /// <param name="names">The boundary names, for the message.</param>
        /// <returns>The warning message, or null.</returns>
        public static string CutoutsOutsideRoomWarning(IList<string> names)
        {
            // Null and empty both mean every boundary is inside the room.
            if (names == null || names.Count == 0)
            {
                // Nothing to warn about.
            }
            else
            {
                // One name gives the singular "1 cable cutout is outside the room" with "it". Two
                // or more give the plural with the count and "them".
                string count = names.Count == 1 ? "1 cable cutout is outside the room" : names.Count.ToString() + " cable cutouts are outside the room";
                string pronoun = names.Count == 1 ? "it" : "them";

                // "each" replaces "it" for several cutouts, because every cutout has to be opened
                // and confirmed in the editor on its own.
                return count + "\n" + HiddenObjectRules.Listed(names) + (names.Count == 1 ? " reaches" : " reach") +
                    " past the room walls and would be sent there. Choose OK to run with " + pronoun +
                    ", or Cancel to move " + pronoun + " inside first: open " + (names.Count == 1 ? "it" : "each") + " in the Cable Cutout editor and choose OK.";
            }

            return null;
        }
    }
}
