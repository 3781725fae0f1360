using System;
using System.Text;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Math helpers
    /// </summary>
    public static class NumericUtilities {
        private const string DefaultAlphabet = "ABCDEFGHIJKLMNOPQRSTUVWXYZ";

        /// <summary>
        /// Method to add fuziness to comparing two doubles
        /// </summary>
        public static bool CompareIsClose(this double a, double b) {
            // The tolerance is absolute, not relative, and the comparison is strict: 1000.000005
            // and 1000 compare close, and so do 0.000001 and 0.000009.
            double epsilon = 0.00001;
            return System.Math.Abs(a - b) < epsilon;
        }

        /// <summary>
        /// Adding a helper to compare double and decimals
        /// </summary>
        public static bool CompareIsClose(this decimal a, double b) {
            return ((double)a).CompareIsClose(b);
        }

        /// <summary>
        /// Converts a unit vector to a string version -X...X -Y...Y -1...1
        /// </summary>
        /// <param name="vec"></param>
        public static string UnitVectorToString(this System.Collections.Generic.List<double> vec) {
            // Positive axes are tested before negative ones, in X, Y, Z order, so (1, 1, 0) gives
            // "+X". A vector with no component near 1 or -1 gives "+0". The list needs at least
            // three elements.
            if (vec[0].CompareIsClose(1))
                return "+X";
            if (vec[1].CompareIsClose(1))
                return "+Y";
            if (vec[2].CompareIsClose(1))
                return "+Z";

            if (vec[0].CompareIsClose(-1))
                return "-X";
            if (vec[1].CompareIsClose(-1))
                return "-Y";
            if (vec[2].CompareIsClose(-1))
                return "-Z";

            return "+0";
        }

        /// <summary>
        /// Converts a string version of a unit vector to a unit vector -X...X -Y...Y -1...1
        /// </summary>
        public static System.Collections.Generic.List<double> StringToUnitVector(this string dir_string) {
            AtomLists.TripletComm vec = new AtomLists.TripletComm();

            dir_string.StringToUnitVector(ref vec);

            return vec.Values;
        }

        /// <summary>
        /// Converts a string version of a unit vector to a unit vector -X...X -Y...Y -1...1
        /// </summary>
        public static void StringToUnitVector(this string dir_string, ref AtomLists.TripletComm vec) {
            // The vector is cleared before validation, so every early return leaves it at zero
            // rather than at its previous value.
            vec.X.Value = 0;
            vec.Y.Value = 0;
            vec.Z.Value = 0;

            // A direction that contains the zero character, equals "false" or is shorter than
            // two characters leaves the vector at zero
            bool hasZero = dir_string.IndexOf("0") >= 0;
            bool hasFalse = dir_string.ToLower() == "false";
            bool validNonAxial = dir_string.Length >= 2;
            if (hasZero || hasFalse || !validNonAxial)
                return;

            double sign = 1.0f;
            if (dir_string.StartsWith("-"))
                sign = -1;

            // The first character is always dropped as the sign, so "+x" and "-X" both parse. A
            // remainder other than x, y or z throws, and so does "+XY".
            dir_string = dir_string.Substring(1).ToLower();
            switch (dir_string) {
                case "x":
                    vec.X.Value = sign;
                    break;
                case "y":
                    vec.Y.Value = sign;
                    break;
                case "z":
                    vec.Z.Value = sign;
                    break;
                default:
                    throw new System.NotImplementedException();
            }
        }

        /// <summary>
        /// Rotate a given start point by a known angle and center point, returning the new position
        /// </summary>
        /// <param name="center"></param>
        /// <param name="start"></param>
        /// <param name="angle"></param>
        public static Base.CBPair<double, double> RotatePair(Base.CBPair<double, double> center, Base.CBPair<double, double> start, double angle) {
            Base.CBPair<double, double> newpos = new Base.CBPair<double, double>();
            double fx = start.First - center.First;
            double fy = start.Second - center.Second;

            // The angle is in degrees, and a positive angle turns counterclockwise when Y points
            // up. For example, center (0,0), start (1,0) and 90 give about (0,1).
            angle = (angle * System.Math.PI) / 180.0;
            newpos.First = fx * (double)System.Math.Cos(angle) - fy * (double)System.Math.Sin(angle) + center.First;
            newpos.Second = fx * (double)System.Math.Sin(angle) + fy * (double)System.Math.Cos(angle) + center.Second;
            return newpos;
        }

        /// <summary>
        /// Return a nicely formatted description of a boundary
        /// </summary>
        public static string ToNiceString(this Base.CBTuple<DoubleTriple> bounds) {
            return string.Format("Bounds = [{0}, {1}, {2}], [{3}, {4}, {5}]", bounds.First.X, bounds.First.Y, bounds.First.Z, bounds.Second.X, bounds.Second.Y, bounds.Second.Z);
        }

        /// <summary>
        /// Return a nicely formatted string description of a double pair
        /// </summary>
        public static string ToNiceString(this Base.CBPair<double, double> pair) {
            return string.Format("Pair = [{0}, {1}]", pair.First, pair.Second);
        }

        /// <summary>
        /// Return a nicely formatted string description of an array of double pairs
        /// </summary>
        public static string ToNiceString(this System.Collections.Generic.List<Base.CBPair<double, double>> lpair) {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            sb.Append("[ ");
            foreach (Base.CBPair<double, double> p in lpair) {
                sb.Append(p.ToNiceString()).Append(", ");
            }
            sb.Append(" ]");
            return sb.ToString();
        }

        /// <summary>
        /// This maps x1 linearly from [min1,max1] to [min2,max2] without clamping: 5 in [0,10] maps
        /// to 150 in [100,200], and 15 maps to 250. When min1 equals max1 the division gives
        /// Infinity or NaN.
        /// </summary>
        public static double Interpolate(double x1, double min1, double max1, double min2, double max2) {
            double targetRange = max2 - min2;
            double offset = x1 - min1;
            double sourceRange = max1 - min1;
            return targetRange * offset / sourceRange + min2;
        }

        public static float Interpolate(float x1, float min1, float max1, float min2, float max2) {
            float targetRange = max2 - min2;
            float offset = x1 - min1;
            float sourceRange = max1 - min1;
            return (targetRange * offset / sourceRange) + min2;
        }

        /// <summary>
        /// Given a bounded area and an area smaller to intersect with, return the intersection as a bounding box
        /// </summary>
        public static Base.CBTuple<DoubleTriple> GetInnerIntersectionBoundingBox(this Base.CBTuple<DoubleTriple> value, Base.CBTuple<DoubleTriple> intersectWith) {
            // The larger start and the smaller end are taken per axis: [0,10] and [5,20] give
            // [5,10]. Disjoint boxes give a start greater than the end, and the result is not
            // checked for that.
            Base.CBTuple<DoubleTriple> intersection = new Base.CBTuple<DoubleTriple>();

            intersection.First = new DoubleTriple();
            intersection.Second = new DoubleTriple();

            intersection.First.X = System.Math.Max(value.First.X, intersectWith.First.X);
            intersection.First.Y = System.Math.Max(value.First.Y, intersectWith.First.Y);
            intersection.First.Z = System.Math.Max(value.First.Z, intersectWith.First.Z);

            intersection.Second.X = System.Math.Min(value.Second.X, intersectWith.Second.X);
            intersection.Second.Y = System.Math.Min(value.Second.Y, intersectWith.Second.Y);
            intersection.Second.Z = System.Math.Min(value.Second.Z, intersectWith.Second.Z);
            return intersection;
        }


        /// <summary>
        /// Given two overlapping bounded areas, return the bounded area
        /// </summary>
        public static Base.CBTuple<DoubleTriple> GetOuterIntersectionBoundingBox(this Base.CBTuple<DoubleTriple> value, Base.CBTuple<DoubleTriple> intersectWith) {
            Base.CBTuple<DoubleTriple> intersection = new Base.CBTuple<DoubleTriple>();

            intersection.First = new DoubleTriple();
            intersection.Second = new DoubleTriple();

            // We cant just take max because the offset between the start and where the object to intersect is unknown
            if (value.First.X < intersectWith.First.X) {
                intersection.First.X = value.First.X;
                intersection.Second.X = System.Math.Min(value.Second.X, intersectWith.Second.X);
            } else {
                intersection.First.X = System.Math.Min(value.First.X, intersectWith.First.X);
                intersection.Second.X = System.Math.Min(value.Second.X, intersectWith.Second.X);
            }
            if (value.First.Y < intersectWith.First.Y) {
                intersection.First.Y = value.First.Y;
                intersection.Second.Y = System.Math.Min(value.Second.Y, intersectWith.Second.Y);
            } else {
                intersection.First.Y = System.Math.Min(value.First.Y, intersectWith.First.Y);
                intersection.Second.Y = System.Math.Min(value.Second.Y, intersectWith.Second.Y);
            }
            if (value.First.Z < intersectWith.First.Z) {
                intersection.First.Z = value.First.Z;
                intersection.Second.Z = System.Math.Min(value.Second.Z, intersectWith.Second.Z);
            } else {
                intersection.First.Z = System.Math.Min(value.First.Z, intersectWith.First.Z);
                intersection.Second.Z = System.Math.Min(value.Second.Z, intersectWith.Second.Z);
            }

            return intersection;
        }

        /// <summary>
        /// Convinience function to get the union of a given bounding box and another bounding box
        /// </summary>
        public static Base.CBTuple<DoubleTriple> GetUnionBoundingBox(this Base.CBTuple<DoubleTriple> value, Base.CBTuple<DoubleTriple> intersectWith) {
            Base.CBTuple<DoubleTriple> union = new Base.CBTuple<DoubleTriple>();

            union.First = new DoubleTriple();
            union.Second = new DoubleTriple();

            // For example, X ranges [0,10] and [5,20] give [0,20].
            union.First.X = System.Math.Min(value.First.X, intersectWith.First.X);
            union.First.Y = System.Math.Min(value.First.Y, intersectWith.First.Y);
            union.First.Z = System.Math.Min(value.First.Z, intersectWith.First.Z);

            union.Second.X = System.Math.Max(value.Second.X, intersectWith.Second.X);
            union.Second.Y = System.Math.Max(value.Second.Y, intersectWith.Second.Y);
            union.Second.Z = System.Math.Max(value.Second.Z, intersectWith.Second.Z);

            return union;
        }

        /// <summary>
        /// Convert a bounding box into a center location and a size
        /// </summary>
        public static Base.CBTuple<DoubleTriple> GetCenterAndSizeFromBoundingBox(this Base.CBTuple<DoubleTriple> value) {
            //we need to find [0] = center and [1] = size with value as the box of information
            Base.CBTuple<DoubleTriple> centerAndSize = new Base.CBTuple<DoubleTriple>();
            centerAndSize.First = new DoubleTriple();
            centerAndSize.Second = new DoubleTriple();

            // The size is computed first because the center depends on it: X range [2,6] gives
            // size 4 and center 4. An inverted box gives a negative size.
            centerAndSize.Second.X = value.Second.X - value.First.X;
            centerAndSize.First.X = value.First.X + (centerAndSize.Second.X * 0.5);

            centerAndSize.Second.Y = value.Second.Y - value.First.Y;
            centerAndSize.First.Y = value.First.Y + (centerAndSize.Second.Y * 0.5);

            centerAndSize.Second.Z = value.Second.Z - value.First.Z;
            centerAndSize.First.Z = value.First.Z + (centerAndSize.Second.Z * 0.5);

            return centerAndSize;
        }

        /// <summary>
        /// Convert a string from base 26 (A - Z) to a long
        /// </summary>
        public static long ConvertToBase10FromAlpha26(this string value) {
            // A single letter maps directly, so 'A' is 0 and 'Z' is 25.
            if (value.Length == 1)
                return value[0] - 'A';

            int digit = 0;
            long intValue = 0;
            int index = value.Length - 1;
            while (index >= 0) {
                long letterValue = (value[index] - 'A');
                long multiplier = (long)System.Math.Pow(26, digit);

                intValue += letterValue * multiplier;
                // An overflowing long wraps to a negative value, which is what this test catches.
                if (intValue < 0)
                    throw new OverflowException();

                index--;
                digit++;
            }
            return intValue;
        }

        /// <summary>
        /// Convert an integer value into a base 26 string (A - Z)
        /// </summary>
        public static string ConvertToAlpha26FromBase10(this int value) {
            StringBuilder sb = new StringBuilder();
            int toBase = 26;

            // Zero and negative values both give "A".
            if (value <= 0) {
                return DefaultAlphabet[0].ToString();
            }
            // DefaultAlphabet starts with 'A', so zeroScheme is always false here and the
            // leading-digit shift below applies.
            bool zeroScheme = DefaultAlphabet[0] == '0';
            bool lessThanScheme = value < toBase;

            while (value > 0) {
                int rem = value % toBase;

                // Only the leading digit of a value of 26 or more is shifted down by one: 25 gives
                // "Z", 26 gives "AA" and 27 gives "AB".
                if (zeroScheme == false && rem > 0 && value < toBase && lessThanScheme == false) {
                    rem--;
                }

                sb.Insert(0, DefaultAlphabet[rem]);
                value /= toBase;
            }

            return sb.ToString();
        }

        /// <summary>
        /// Convert from any number base using the given characters to a base 10 value
        /// </summary>
        public static long ConvertToBase10(this string value, int fromBase, string characters, int maxFromSchemeCharacter) {
            StringBuilder sb = new StringBuilder(value);
            int digit = 0;
            long intValue = 0;
            char[] validChars = characters.ToCharArray();
            // When the alphabet does not start with '0', each digit counts as its index plus one,
            // and 1 is subtracted at the end. With "ABC...Z" in base 26, "A" gives 0, "AA" gives
            // 26 and "AB" gives 27, which mirrors ConvertToAlpha26FromBase10.
            bool _zeroScheme = validChars[0] == '0';

            while (sb.Length > 0) {
                // Digits are consumed from the right, so the weights run 1, base, base², and so
                // on.
                int index = System.Array.IndexOf(validChars, sb[sb.Length - 1]);
                if (index < 0) {
                    throw new FormatException("Unsupported character in value string");
                }
                // maxFromSchemeCharacter limits which characters count as valid digits, even when
                // the character string is longer than that.
                if (index >= maxFromSchemeCharacter) {
                    throw new FormatException("Value contains character not valid for number base");
                }
                long multiplier = (long)System.Math.Pow(fromBase, digit);

                if (_zeroScheme)
                    intValue += index * multiplier;
                else {
                    intValue += (index + 1) * multiplier;
                }
                // The sum wraps to negative on long overflow, and this test catches it.
                if (intValue < 0) {
                    throw new OverflowException();
                }
                sb.Length -= 1;
                digit++;
            }

            if (_zeroScheme == false) {
                intValue -= 1;
            }

            return intValue;
        }


        /// <summary>
        /// Convert from base 10 to any number base using the given characters
        /// </summary>
        public static string ConvertFromBase10(this long value, int toBase, string characters) {
            StringBuilder sb = new StringBuilder();
            // Zero and negative values give the first character. Otherwise the leading-digit shift
            // works as in ConvertToAlpha26FromBase10.
            if (value <= 0) {
                return characters[0].ToString();
            }
            bool zeroScheme = characters.ToCharArray()[0] == '0';
            bool lessThanScheme = value < toBase;

            while (value > 0) {
                int rem = (int)(value % toBase);

                if (zeroScheme == false && rem > 0 && value < toBase && lessThanScheme == false) {
                    rem--;
                }

                sb.Insert(0, characters[rem]);
                value /= toBase;
            }

            return sb.ToString();
        }
    }
}
