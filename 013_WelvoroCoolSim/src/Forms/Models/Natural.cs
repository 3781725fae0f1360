using System.Collections.Generic;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Compares two strings the way a person reads a list of names: ignoring capital
    /// letters and treating runs of digits as one number, so "Case 2" sits before
    /// "Case 10" — a plain <c>string.CompareOrdinal</c> puts "Case 10" first.
    /// </summary>
    sealed public class Natural : IComparer<string>
    {
        /// <summary>
        /// Compares two names without regard to capital letters or digit groups.
        /// </summary>
        /// 
        /// <param name="a">The name that comes first in the comparison.</param>
        /// <param name="b">The name that comes second in the comparison.</param>
        /// 
        /// <returns>
        /// Zero when the two names are the same. When they differ:
        /// less than zero if <paramref name="a"/> comes before <paramref name="b"/>, more
        /// than zero if it comes after. A name that runs out comes before a name that
        /// carries on, so "Point" sits before "Point 2".
        /// </returns>
        public int Compare(
            string a,
            string b)
        {
            // A null name compares as an empty one, so null sorts with "" and never throws.
            a = a ?? string.Empty;
            b = b ?? string.Empty;
            int i = 0, j = 0;

            while (i < a.Length && j < b.Length)
            {
                if (char.IsDigit(a[i]) && char.IsDigit(b[j]))
                {
                    int startI = i, startJ = j;
                    while (i < a.Length && char.IsDigit(a[i])) i++;
                    while (j < b.Length && char.IsDigit(b[j])) j++;
                    // Leading zeros are dropped so "007" and "7" compare as the same number; an
                    // all-zero run becomes empty and still sorts lowest.
                    string na = a.Substring(startI, i - startI).TrimStart('0');
                    string nb = b.Substring(startJ, j - startJ).TrimStart('0');
                    // With zeros trimmed, a longer run of digits is the larger number: 12 against
                    // 9 gives 2 - 1, positive, so "9" comes first.
                    if (na.Length != nb.Length)
                    {
                        return na.Length - nb.Length;
                    }
                    // Equal lengths of plain digits order the same way ordinally as numerically,
                    // and no parse can overflow on long runs.
                    int c = string.CompareOrdinal(na, nb);
                    if (c != 0)
                    {
                        return c;
                    }
                }
                else
                {
                    int c = char.ToUpperInvariant(a[i]).CompareTo(char.ToUpperInvariant(b[j]));
                    if (c != 0)
                    {
                        return c;
                    }
                    i++;
                    j++;
                }
            }

            // What is left unread decides next: "Point" against "Point 2" leaves 0 and 2, giving
            // -2.
            int remaining = (a.Length - i) - (b.Length - j);
            // Names equal under these rules, such as "a" and "A" or "7" and "07", still get a
            // fixed order from an ordinal compare, so zero means identical strings.
            return remaining == 0 ? string.CompareOrdinal(a, b) : remaining;
        }

        /// <summary>
        /// The Natural instance.
        /// </summary>
        public static readonly Natural Instance = new Natural();
    }
}
