using System;
using System.Globalization;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Helpers for measuring between axis-aligned bounding boxes. A point is an array
    /// of three coordinates; a box is given by its lower and its upper corner.
    /// </summary>
    public static class MeasureGeometry
    {
        /// <summary>
        /// The point at the given fraction of the way from <paramref name="min"/> to
        /// <paramref name="max"/>, axis by axis.
        /// </summary>
        /// 
        /// <param name="min">Lower corner of the box.</param>
        /// <param name="max">Upper corner of the box.</param>
        /// <param name="fraction">Fraction along each axis — zero at the lower corner,
        /// one at the upper corner.</param>
        /// 
        /// <returns>The point.</returns>
        public static double[] At(
            double[] min,
            double[] max,
            double[] fraction)
        {
            // A fraction of 0.5 on every axis gives the centre; fractions outside zero to one
            // reach past the box.
            double[] back = new double[3];
            for (int axis = 0; axis < 3; axis++)
            {
                back[axis] = min[axis] + fraction[axis] * (max[axis] - min[axis]);
            }
            return back;
        }

        /// <summary>
        /// The gap between two boxes and the points it runs between. On an axis where
        /// the boxes overlap, both points lie in the middle of the overlap.
        /// </summary>
        /// 
        /// <param name="aMin">Lower corner of the first box.</param>
        /// <param name="aMax">Upper corner of it.</param>
        /// <param name="bMin">Lower corner of the second box.</param>
        /// <param name="bMax">Upper corner of it.</param>
        /// <param name="from">Where the gap starts, on the first box.</param>
        /// <param name="to">Where the gap ends, on the second box.</param>
        /// 
        /// <returns>How long the gap is — zero where the two boxes touch or overlap.</returns>
        public static double Gap(
            double[] aMin,
            double[] aMax,
            double[] bMin,
            double[] bMax,
            out double[] from,
            out double[] to)
        {
            from = new double[3];
            to = new double[3];
            for (int axis = 0; axis < 3; axis++)
            {
                // Where the boxes are apart on an axis, the gap runs from the near face of one to
                // the near face of the other.
                if (aMax[axis] < bMin[axis])
                {
                    from[axis] = aMax[axis];
                    to[axis] = bMin[axis];
                }
                else if (bMax[axis] < aMin[axis])
                {
                    from[axis] = aMin[axis];
                    to[axis] = bMax[axis];
                }
                else
                {
                    // Overlapping axes add nothing to the gap: boxes [0,4] and [2,6] on X both get
                    // 3, the middle of [2,4].
                    from[axis] = to[axis] = 0.5 * (Math.Max(aMin[axis], bMin[axis])
                                                   + Math.Min(aMax[axis], bMax[axis]));
                }
            }
            // Boxes apart on two axes give a diagonal gap: 3 on X and 4 on Y make 5.
            return Distance(from, to);
        }

        /// <summary>
        /// The straight-line distance between two points.
        /// </summary>
        /// 
        /// <param name="p">A point.</param>
        /// <param name="q">Another.</param>
        /// 
        /// <returns>The distance — zero where the points are the same.</returns>
        public static double Distance(
            double[] p,
            double[] q)
        {
            double dx = q[0] - p[0];
            double dy = q[1] - p[1];
            double dz = q[2] - p[2];
            return Math.Sqrt(dx * dx + dy * dy + dz * dz);
        }

        /// <summary>
        /// The rotation that turns the Z axis onto the direction from
        /// <paramref name="p"/> to <paramref name="q"/>.
        /// </summary>
        /// 
        /// <param name="p">Where the direction starts.</param>
        /// <param name="q">Where the direction points to.</param>
        /// <param name="axis">Unit axis of the rotation, in the XY plane; the X axis
        /// where the direction runs along Z or the two points are the same.</param>
        /// <param name="angle">Angle of the rotation, in radians.</param>
        public static void TurnZOnto(
            double[] p,
            double[] q,
            out double[] axis,
            out double angle)
        {
            double length = Distance(p, q);
            // Matching points have no direction, so no rotation is returned.
            if (length <= 0.0)
            {
                axis = new double[] { 1.0, 0.0, 0.0 };
                angle = 0.0;
                return;
            }

            double dx = (q[0] - p[0]) / length;
            double dy = (q[1] - p[1]) / length;
            double dz = (q[2] - p[2]) / length;

            // The axis is Z crossed with the direction; where the direction is
            // (nearly) parallel to Z that cross product vanishes, so X is used.
            double ordinary = Math.Sqrt(dx * dx + dy * dy);
            // The cosine is clamped because rounding can leave dz slightly beyond one, where Acos
            // would give NaN.
            angle = Math.Acos(Math.Max(-1.0, Math.Min(1.0, dz)));
            // The axis (-dy, dx, 0) is normalised by the XY length, so it has unit length.
            axis = ordinary < 1.0e-12
                ? new double[] { 1.0, 0.0, 0.0 }
                : new double[] { -dy / ordinary, dx / ordinary, 0.0 };
        }

        /// <summary>
        /// Where <paramref name="p"/> lies between the corners of a box, axis by axis,
        /// as a fraction clamped to the range zero to one.
        /// </summary>
        /// 
        /// <param name="min">Lower corner of the box.</param>
        /// <param name="max">Upper corner.</param>
        /// <param name="p">The point.</param>
        /// 
        /// <returns>The fraction on each axis; 0.5 on an axis where the box has no
        /// extent.</returns>
        public static double[] Fraction(
            double[] min,
            double[] max,
            double[] p)
        {
            double[] back = new double[3];
            for (int axis = 0; axis < 3; axis++)
            {
                double span = max[axis] - min[axis];
                // A flat axis has no position to measure, so the middle is used instead of
                // dividing by zero.
                back[axis] = span > 0.0 ? Math.Max(0.0, Math.Min(1.0, (p[axis] - min[axis]) / span)) : 0.5;
            }
            return back;
        }

        /// <summary>
        /// The corner of a box nearest to <paramref name="click"/>, chosen axis by axis.
        /// </summary>
        /// 
        /// <param name="min">Lower corner of the box.</param>
        /// <param name="max">Upper corner of the box.</param>
        /// <param name="click">The point picked.</param>
        /// 
        /// <returns>The nearest corner.</returns>
        public static double[] SnapToCorner(
            double[] min,
            double[] max,
            double[] click)
        {
            double[] back = new double[3];
            for (int axis = 0; axis < 3; axis++)
            {
                // A click exactly midway picks the lower corner.
                bool high = max[axis] - click[axis] < click[axis] - min[axis];
                back[axis] = high ? max[axis] : min[axis];
            }
            return back;
        }

        /// <summary>
        /// The face of a box nearest to <paramref name="click"/>, given as a box that is
        /// flat on the face's axis.
        /// </summary>
        /// 
        /// <param name="min">Lower corner of the box.</param>
        /// <param name="max">Upper corner of the box.</param>
        /// <param name="click">The point picked.</param>
        /// <param name="faceMin">Lower corner of the face.</param>
        /// <param name="faceMax">Upper corner of the face.</param>
        public static void FaceOf(
            double[] min,
            double[] max,
            double[] click,
            out double[] faceMin,
            out double[] faceMax)
        {
            int axis = 0;
            bool high = false;
            double gap = double.PositiveInfinity;
            for (int a = 0; a < 3; a++)
            {
                // The nearest of the six face planes wins; on a tie the earlier axis and the lower
                // face are kept.
                double below = Math.Abs(click[a] - min[a]);
                double above = Math.Abs(max[a] - click[a]);
                if (below < gap) { gap = below; axis = a; high = false; }
                if (above < gap) { gap = above; axis = a; high = true; }
            }

            // Copies are made so flattening the face leaves the caller's corners untouched.
            faceMin = (double[])min.Clone();
            faceMax = (double[])max.Clone();
            // The face keeps the box's extent on the other two axes and has none on its own.
            faceMin[axis] = faceMax[axis] = high ? max[axis] : min[axis];
        }

        /// <summary>
        /// <paramref name="click"/> clamped into a face, axis by axis.
        /// </summary>
        /// 
        /// <param name="faceMin">Lower corner of the face.</param>
        /// <param name="faceMax">Upper corner of the face.</param>
        /// <param name="click">The point picked.</param>
        /// 
        /// <returns>The point of the face nearest to <paramref name="click"/>.</returns>
        public static double[] OntoFace(
            double[] faceMin,
            double[] faceMax,
            double[] click)
        {
            double[] back = new double[3];
            for (int axis = 0; axis < 3; axis++)
            {
                // A point in the face's extent is kept; outside it, the nearest edge value is
                // taken.
                back[axis] = Math.Max(faceMin[axis], Math.Min(faceMax[axis], click[axis]));
            }
            return back;
        }

        /// <summary>
        /// How many decimal places a length in the given unit is written with.
        /// </summary>
        /// 
        /// <param name="unit">The unit's short name.</param>
        /// 
        /// <returns>The number of decimals; three for a unit not listed.</returns>
        public static int Decimals(
            string unit)
        {
            switch (unit)
            {
                case "mm":
                    return 0;
                case "cm":
                case "in":
                    return 1;
                case "ft":
                case "yd":
                    return 2;
                case "mi":
                case "km":
                    return 4;
                default:
                    return 3;
            }
        }

        /// <summary>
        /// A length rounded to the decimals of its unit and written in the current culture.
        /// </summary>
        /// 
        /// <param name="value">The length.</param>
        /// <param name="unit">The unit's short name.</param>
        /// 
        /// <returns>The formatted number.</returns>
        public static string Format(
            double value,
            string unit)
        {
            int decimals = Decimals(unit);
            // Midpoints round away from zero: 2.5 mm gives 3, not the even 2.
            double rounded = Math.Round(value, decimals, MidpointRounding.AwayFromZero);

            // Turns a negative zero into zero, so no minus sign is printed.
            if (rounded == 0.0) rounded = 0.0;

            // "N" adds group separators, so 1234.5 ft prints as "1,234.50" in an English culture.
            return rounded.ToString("N" + decimals, CultureInfo.CurrentCulture);
        }
    }
}
