/*
 * Extension helpers for lists and arrays: converting object lists by type, slicing arrays, turning
 * integer lists into comma-joined text and back through StringUtilities, and order-sensitive
 * equality checks. Each method builds a new result and leaves its input unchanged.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Linq;

namespace Welvoro.Comm.Utils
{
    [ExcludeFromCodeCoverage]
	public static class ArrayUtilities
	{
        public static List<T> ConvertList<T>(this List<object> inList)
        {
            List<T> tempList = new List<T>();
            foreach (object o in inList)
            {
                // Elements that are not T, including null, become default(T), so the result always
                // has the same count as the input and positions line up.
                if (o is T)
                {
                    tempList.Add((T)o);
                }
                else
                {
                    tempList.Add(default(T));
                }
            }
            return tempList;
        }

        /// <summary>
        /// Copies source[start..end) into a new array, so end is exclusive.
        /// </summary>
        public static T[] Slice<T>(this T[] source, int start, int end)
        {
            // Handles negative ends.
            if (end < 0)
            {
                // A negative end counts back from the length. With Length 5, start 1 and end -1,
                // end becomes 4, len is 3, and elements 1 to 3 are copied.
                end = source.Length + end;
            }
            int len = end - start;

            // Return new array.
            T[] res = new T[len];
            for (int i = 0; i < len; i++)
            {
                res[i] = source[i + start];
            }
            return res;
        }

        /// <summary>
        /// Join a list of integers into an output string
        /// </summary>
        /// <returns>The joined list</returns>
        public static string JoinIntListByComma(this List<int> toJoin)
        {
            List<string> tempList = new List<string>();

            foreach (int o in toJoin)
            {
                tempList.Add(o.ToString());
            }

            return StringUtilities.JoinByComma(tempList);
        }

        /// <summary>
        /// Split an input string into list of integers
        /// </summary>
        /// <returns>The split list</returns>
        public static List<int> SplitIntListByComma(this string toSplit)
        {
            List<string> list = StringUtilities.SplitByComma(toSplit);

            List<int> tempList = new List<int>();

            foreach (string s in list)
            {
                // int.Parse throws FormatException on any piece that is not an integer.
                tempList.Add(int.Parse(s));
            }

            return tempList;
        }

        /// <summary>
        /// Check if one list is identical to another list
        /// </summary>
        public static bool IsEqualTo(this List<string> a, List<string> b)
        {
            if (a.Count != b.Count)
            {
                return false;
            }

            for (int i = 0; i < a.Count; i++)
            {
                // The comparison is ordinal and by position, so the same strings in another order
                // are unequal.
                if (a[i] != b[i])
                {
                    return false;
                }
            }

            return true;
        }

        public static bool CollectionOrderedEqual<T>(this ICollection<T> a, ICollection<T> b)
        {
            // The count check returns early, before SequenceEqual walks both collections with the
            // default equality comparer.
            if (a.Count != b.Count)
                return false;
            return a.SequenceEqual(b);
        }
    }
}
