using System;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// Stateless placement rules. Each method is a small, single-responsibility rule evaluated
    /// on its own, with no dependency on other methods.
    /// </summary>
    public static class PlacementRules
    {
        /// <summary>Floor-up lift (m) for a supply extension.</summary>
        public const double PduFloorLift = 0.1524;

        /// <summary>
        /// Two coordinates closer than this count as equal.
        /// </summary>
        private const double Tolerance = 1E-06;   // round-off slack on coordinate comparisons

        /// <summary>Rule: start the vane one half-CRAC + one half-vane from the CRAC centre in the supply direction.</summary>
        public static double VaneOffsetY(double supplyNormalY, double cracHeight, double vaneHeight)
        {
            // Example: normal -1, CRAC 2.0, vane 0.5 gives -1.25.
            return supplyNormalY * (cracHeight + vaneHeight) * 0.5;
        }

        /// <summary>Rule: how far (m, >= 0) to lift a solid-floor supply extension so it stays inside the room.</summary>
        public static double SolidFloorLift(double cracCentreY, double cracHeight, double vaneOffsetY, double vaneHeight)
        {
            // Lowest point of either the CRAC body or the vane below its centre.
            double low = Math.Min(cracCentreY - cracHeight * 0.5, cracCentreY + vaneOffsetY - vaneHeight * 0.5);
            // Lifts by exactly the amount below floor level (y = 0); a low of -0.3 gives 0.3, and
            // anything within tolerance gives no lift.
            return low < -Tolerance ? -low : 0.0;
        }

        /// <summary>
        /// Rule: the duct run's optional end-point floor height (m): the lower boundary of the
        /// supply plenum when the run carries the end points, otherwise 0.
        /// </summary>
        public static double BaffleEndPointYFloor(bool useEndPoints, double supplyPlenumHeight)
        {
            return useEndPoints ? -supplyPlenumHeight : 0.0;
        }

        /// <summary>Rule: whether a supply extension starts at the floor lift height.</summary>
        public static bool IsFloorLifted(double startY)
        {
            return Math.Abs(startY - PduFloorLift) < Tolerance;
        }

        /// <summary>Rule: whether an extension keeps a positive height once lifted (a lift at or above it collapses it to nothing).</summary>
        public static bool KeepsExtension(double extensionHeight, double lift)
        {
            // Example: height 0.1524 with lift 0.1524 leaves nothing, so the extension is dropped.
            return extensionHeight - lift > Tolerance;
        }

        /// <summary>Rule: whether the interval [lo, hi] pokes beyond the room's [roomLo, roomHi].</summary>
        public static bool PastWalls(double lo, double hi, double roomLo, double roomHi)
        {
            // Sitting exactly on a wall, within tolerance, is not a breach.
            return lo < roomLo - Tolerance || hi > roomHi + Tolerance;
        }
    }
}
