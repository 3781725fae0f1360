/*
 * Works out where N copies of a selection of axis-aligned boxes would land when copy k is shifted
 * by k times a step vector, and finds the first copy that goes wrong. FirstOverlap turns one pair
 * of boxes into the first overlapping copy number. FirstClash runs it over pairs within the
 * selection and pairs against other boxes, FirstOutside checks the room bounds, and
 * PushedOntoTheOneBefore checks copies clamped back into the room. All coordinate arrays are
 * indexed by axis 0 to 2.
 */
using System;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Forms.Models
{
    // The geometry of "clone this selection N times and line the copies up with
    // the one you are working on". Pure arithmetic on boxes given as plain doubles.
    public static class ClonePlan
    {
        /// <summary>
        /// Tolerance: boxes must overlap by more than this on an axis to clash, so faces that only
        /// touch do not, and a box may stick out of the room by up to this much.
        /// </summary>
        public const double Touch = 0.001;
        public const int MaxCopies = 999;

        /// <summary>
        /// Min and Max keep the given array references. Only boxes with equal Layer are ever tested
        /// against each other.
        /// </summary>
        public sealed class Box
        {
            public string Name;
            public double[] Min;
            public double[] Max;
            public int Layer;

            public Box(string name, double[] min, double[] max, int layer = 0)
            {
                Name = name;
                Min = min;
                Max = max;
                Layer = layer;
            }
        }

        /// <summary>
        /// Copy is the 1-based copy number, Moved the selection box, Hit the box it lands on; Self
        /// is true when Hit is part of the selection.
        /// </summary>
        public sealed class Clash
        {
            public int Copy;
            public Box Moved;
            public Box Hit;
            public bool Self;
        }

        // Returns the first copy (1..count) of the moved box b, shifted by copy * step,
        // that overlaps the fixed box a; 0 when none does.
        public static int FirstOverlap(double[] aMin, double[] aMax, double[] bMin, double[] bMax, double[] step, int count)
        {
            double lower = double.NegativeInfinity;
            double upper = double.PositiveInfinity;
            for (int axis = 0; axis < 3; ++axis)
            {
                // When both boxes are thinner than Touch on this axis, the margin flips sign and
                // widens the window, so two coplanar flat boxes still count as overlapping.
                bool flat = aMax[axis] - aMin[axis] < Touch && bMax[axis] - bMin[axis] < Touch;
                // Open window (low, high) of shifts on this axis where b overlaps a by more than
                // Touch.
                double low = aMin[axis] - bMax[axis] + (flat ? -0.001 : Touch);
                double high = aMax[axis] - bMin[axis] - (flat ? -0.001 : Touch);
                double stride = step[axis];
                // With no stride every copy sits at shift 0, so either 0 lies in the window for
                // all copies or no copy ever overlaps.
                if (stride == 0.0)
                {
                    if (!(low < 0.0) || !(0.0 < high))
                        return 0;
                }
                else
                {
                    // Dividing by the stride turns shifts into copy numbers; a negative stride
                    // reverses the window's ends.
                    double from = low / stride;
                    double to = high / stride;
                    if (stride < 0.0)
                    {
                        double swap = from;
                        from = to;
                        to = swap;
                    }
                    lower = Math.Max(lower, from);
                    upper = Math.Min(upper, to);
                }
            }
            // Smallest whole copy strictly above lower, at least 1. Example: identical unit boxes,
            // x step 0.5: window (-0.999, 0.999) becomes (-1.998, 1.998), giving 1; with step 1.5
            // it is (-0.666, 0.666) and 1 is not below 0.666, giving 0. With all strides zero,
            // lower stays negative infinity and copy is 1.
            double copy = Math.Max(1.0, Math.Floor(lower) + 1.0);
            if (!(copy < upper) || !(copy <= count))
                return 0;
            return (int)copy;
        }

        /// <summary>
        /// Returns the lowest-copy clash, or null. Selection pairs, including a box with itself,
        /// are tried before pairs with others, and only a strictly lower copy replaces a found
        /// clash, so ties go to the earliest pair.
        /// </summary>
        public static Clash FirstClash(IList<Box> selection, IList<Box> others, double[] step, int count)
        {
            Clash best = null;
            foreach (Box moved in selection)
            {
                foreach (Box hit in selection)
                {
                    best = better(best, moved, hit, true, step, count);
                }
            }
            foreach (Box moved in selection)
            {
                foreach (Box hit in others)
                {
                    best = better(best, moved, hit, false, step, count);
                }
            }
            return best;
        }

        private static Clash better(Clash best, Box moved, Box hit, bool self, double[] step, int count)
        {
            if (moved.Layer != hit.Layer)
                return best;
            int copy = FirstOverlap(hit.Min, hit.Max, moved.Min, moved.Max, step, count);
            if (copy == 0 || (best != null && best.Copy <= copy))
                return best;
            return new Clash() { Copy = copy, Moved = moved, Hit = hit, Self = self };
        }

        /// <summary>
        /// Axes with zero stride are not checked, so a box already outside on such an axis is not
        /// reported.
        /// </summary>
        public static int FirstOutside(double[] min, double[] max, double[] roomMin, double[] roomMax, double[] step, int count)
        {
            for (int copy = 1; copy <= count; ++copy)
            {
                for (int axis = 0; axis < 3; ++axis)
                {
                    double stride = step[axis];
                    if (stride != 0.0)
                    {
                        if (min[axis] + copy * stride < roomMin[axis] - Touch || max[axis] + copy * stride > roomMax[axis] + Touch)
                            return copy;
                    }
                }
            }
            return 0;
        }

        /// <summary>
        /// True when some selection box at copy, clamped into the room, overlaps a same-layer
        /// selection box at copy - 1 (the original positions when copy is 1).
        /// </summary>
        public static bool PushedOntoTheOneBefore(IList<Box> selection, double[] roomMin, double[] roomMax, double[] step, int copy)
        {
            double[] noStep = new double[3];
            foreach (Box box in selection)
            {
                double[] pushedMin = new double[3];
                double[] pushedMax = new double[3];
                for (int axis = 0; axis < 3; ++axis)
                {
                    // The Min clamp runs last, so it wins when the box is wider than the room.
                    double shift = copy * step[axis];
                    if (step[axis] != 0.0)
                    {
                        if (box.Max[axis] + shift > roomMax[axis])
                            shift = roomMax[axis] - box.Max[axis];
                        if (box.Min[axis] + shift < roomMin[axis])
                            shift = roomMin[axis] - box.Min[axis];
                    }
                    pushedMin[axis] = box.Min[axis] + shift;
                    pushedMax[axis] = box.Max[axis] + shift;
                }
                foreach (Box before in selection)
                {
                    if (before.Layer == box.Layer)
                    {
                        double[] beforeMin = new double[3];
                        double[] beforeMax = new double[3];
                        for (int axis = 0; axis < 3; ++axis)
                        {
                            beforeMin[axis] = before.Min[axis] + (copy - 1) * step[axis];
                            beforeMax[axis] = before.Max[axis] + (copy - 1) * step[axis];
                        }
                        // A zero step with count 1 makes FirstOverlap a plain overlap test with
                        // the same Touch rules.
                        if (FirstOverlap(beforeMin, beforeMax, pushedMin, pushedMax, noStep, 1) == 1)
                            return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// An empty list leaves min at positive and max at negative infinity.
        /// </summary>
        public static void Union(IList<Box> boxes, out double[] min, out double[] max)
        {
            min = new double[] { double.PositiveInfinity, double.PositiveInfinity, double.PositiveInfinity };
            max = new double[] { double.NegativeInfinity, double.NegativeInfinity, double.NegativeInfinity };
            foreach (Box box in boxes)
            {
                for (int axis = 0; axis < 3; ++axis)
                {
                    min[axis] = Math.Min(min[axis], box.Min[axis]);
                    max[axis] = Math.Max(max[axis], box.Max[axis]);
                }
            }
        }

        /// <summary>
        /// Returns a message, or null when count is 1..999. Null text counts as empty; count keeps
        /// the parsed value when only the range is wrong.
        /// </summary>
        public static string CountProblem(string text, out int count)
        {
            count = 0;
            string trimmed = (text ?? string.Empty).Trim();
            if (trimmed.Length == 0)
                return "Enter how many copies to make.";
            if (!int.TryParse(trimmed, out count))
                return "Enter a whole number.";
            if (count < 1 || count > MaxCopies)
                return "Make 1 to " + MaxCopies.ToString() + " copies at a time.";
            return null;
        }

        public static bool AllZero(double[] step)
        {
            return step[0] == 0.0 && step[1] == 0.0 && step[2] == 0.0;
        }
    }
}
