/*
 * Provides string extension methods for the comm layer: splitting and joining comma lists,
 * XML-style escaping that also hides commas, number and object conversion to and from text, and
 * field names shortened toward 27 characters. ConvertObjectToString and ConvertStringToObject work
 * as a pair, so for types such as DateTime, Color and the numeric lists, the text one writes is
 * the form the other reads. Overloads without a provider argument forward to
 * Config.Instance.NumberProvider. Shortened names are kept in a static concurrent dictionary, and
 * every caller shares the two compiled regexes.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Drawing;
using System.Security;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using System.Collections.Concurrent;

namespace Welvoro.Comm.Utils
{
    [System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage]
    public static class StringUtilities
    {
        // matches any complete tag
        private static Regex _htmlRegex = new Regex(@"<.*?>", RegexOptions.Compiled);

        // matches any sequence of whitespace characters
        private static Regex _whitespaceRegex = new Regex(@"\s+", RegexOptions.Compiled);

        //cache of proper short names
        private static readonly ConcurrentDictionary<string, string> s_finalProperShortNames = new ConcurrentDictionary<string, string>();

        #region Extension Methods
        /// <summary>
        /// Removes spaces, turns dots into underscores and upper-cases the rest with the current
        /// culture, so "Order Item.Qty" becomes "ORDERITEM_QTY".
        /// </summary>
        public static string GetProperName(this string fieldName)
        {
            return fieldName.Replace(" ", "").Replace(".", "_").ToUpper();
        }

        public static string UnicodeEscape(this string input)
        {
            string @string = new Regex(@"\\[uU]([0-9A-Fa-f]{4})").Replace(input, match => ((char)int.Parse(match.Groups[1].Value, NumberStyles.HexNumber)).ToString());
            return @string;
        }

        public static String GetFinalProperShortName(this String fieldName)
        {
            // The cache is keyed by the raw input, so each distinct spelling is shortened only
            // once. Under contention GetOrAdd may run finalProperShortName more than once for a
            // key, but it keeps a single result. A null fieldName makes GetOrAdd throw
            // ArgumentNullException.
            return s_finalProperShortNames.GetOrAdd(fieldName, finalProperShortName);
        }

        /// <summary>
        /// Sorts each position of GetProperName's output into a kept list or a droppable list, both
        /// in position order. It takes the surplus over 27 from the earliest droppable characters,
        /// then from kept entries if needed. Finally it stitches the remaining characters back
        /// together in their original order.
        /// </summary>
        private static string finalProperShortName(String fieldName)
        {
            String theName = fieldName.GetProperName();
            if (theName.Length > 27)  // Twenty-seven is the max length for the names of fields in our Firebird tables.
            {
                int originalLength = theName.Length;
                // upperCaseChars holds the positions to keep and lowerCaseChars the positions that
                // may be dropped. Letter case plays no part here, because theName is already
                // upper-case.
                List<CBPair<int, Char>> upperCaseChars = new List<CBPair<int, char>>();
                List<CBPair<int, Char>> lowerCaseChars = new List<CBPair<int, char>>();

                for (int i = 0; i < originalLength; i++)
                {
                    bool got = false;
                    // The first and last characters are kept, and so are digits and underscores.
                    if (i == 0 || i == originalLength - 1)
                    {
                        got = true;
                    }
                    else if (Regex.IsMatch(theName[i].ToString(), "[0-9_]+"))
                    {
                        got = true;
                    }
                    else
                    {
                        // Any other character is kept when a digit or underscore lies one or two
                        // places to either side, so the letters next to a suffix such as "_1"
                        // stay.
                        if (i < originalLength - 1)
                        {
                            if (Regex.IsMatch(theName[i + 1].ToString(), "[0-9_]+"))
                            {
                                got = true;
                            }
                        }
                        if (i > 0)
                        {
                            if (Regex.IsMatch(theName[i - 1].ToString(), "[0-9_]+"))
                            {
                                got = true;
                            }
                        }
                        if (i < originalLength - 2)
                        {
                            if (Regex.IsMatch(theName[i + 2].ToString(), "[0-9_]+"))
                            {
                                got = true;
                            }
                        }
                        if (i > 1)
                        {
                            if (Regex.IsMatch(theName[i - 2].ToString(), "[0-9_]+"))
                            {
                                got = true;
                            }
                        }
                    }
                    if (got)
                        upperCaseChars.Add(new CBPair<int, Char>(i, theName[i]));
                    else
                        lowerCaseChars.Add(new CBPair<int, Char>(i, theName[i]));
                }
                StringBuilder newName = new StringBuilder();
                // Example: "CUSTOMERACCOUNTBALANCEHISTORY_1" has 31 characters. Positions 0 and 27
                // to 30 are kept and 1 to 26 are droppable, so the surplus of 4 removes positions
                // 1 to 4. The result is "CMERACCOUNTBALANCEHISTORY_1".
                int lengthToRemove = (theName.Length - 27);
                // When the surplus is larger than the droppable count, every droppable character
                // goes and the remainder is carried into the loop below.
                if (lengthToRemove > lowerCaseChars.Count)
                {
                    lengthToRemove -= lowerCaseChars.Count;
                    lowerCaseChars.Clear();
                }
                else
                {
                    // Droppable characters are taken from the front, so the start of the name is
                    // shortened before its end.
                    lowerCaseChars.RemoveRange(0, lengthToRemove);
                    lengthToRemove = 0;
                }

                // Takes any remaining surplus from kept entries whose string form matches [A-Z],
                // walking from the second-to-last back to index 2. The first two entries and the
                // last are never removed.
                for (int i = upperCaseChars.Count - 2; lengthToRemove > 0 && i > 1; i--)
                {
                    if (Regex.IsMatch(upperCaseChars[i].ToString(), "[A-Z]+"))
                    {
                        upperCaseChars.RemoveAt(i);
                        lengthToRemove--;
                    }
                }

                int upperRemove = 0;
                int lowerRemove = 0;
                // Walks every original position and appends whichever list's next entry sits
                // there. Both lists are in ascending position order, so one pointer per list is
                // enough and dropped positions are simply skipped.
                for (int i = 0; i < originalLength; i++)
                {
                    if (upperCaseChars.Count > upperRemove && upperCaseChars[upperRemove].First == i)
                    {
                        newName.Append(upperCaseChars[upperRemove++].Second);
                    }
                    else if (lowerCaseChars.Count > lowerRemove && lowerCaseChars[lowerRemove].First == i)
                    {
                        newName.Append(lowerCaseChars[lowerRemove++].Second);
                    }
                }
                return newName.ToString();
            }
            // Names of 27 characters or fewer come back exactly as GetProperName produced them.
            return theName;
        }

        /// <summary>
        /// Rewrites custom delimiters into the % form that Environment.ExpandEnvironmentVariables
        /// reads: with "${" and "}", the text "${TEMP}/logs" becomes "%TEMP%/logs" before
        /// expansion. Every occurrence of either token is replaced, not only matched pairs, and
        /// variables that are not set stay in their %NAME% form.
        /// </summary>
        public static string ExpandEnvironment(this string inStr, string startToken, string endToken)
        {
            // Only the start token is tested. Without it the input is returned as is, even if it
            // holds % or the end token.
            if (inStr.IndexOf(startToken) >= 0)
            {
                // make sure the replacement string follows the expected format for environment variables
                if (startToken != "%")
                {
                    inStr = inStr.Replace(startToken, "%");
                }
                if (endToken != "%")
                {
                    inStr = inStr.Replace(endToken, "%");
                }

                // expand all environment variables using the built in functionality
                return Environment.ExpandEnvironmentVariables(inStr);
            }
            else
            {
                // input string doesn't contain anything that can be expanded
                return inStr;
            }
        }

        /// <summary>
        /// Building a Stack from another one's enumeration reverses it, so popping the copy yields
        /// the original from bottom to top. Pushing 1, 2, 3 therefore gives "1,2,3", and the
        /// caller's stack is not touched.
        /// </summary>
        public static String JoinStack(this Stack<Int32> joinst)
        {
            Stack<Int32> clonest = new Stack<int>(joinst);
            List<String> strlist = new List<String>();
            while (clonest.Count > 0)
            {
                Int32 n32 = clonest.Pop();
                strlist.Add(n32.ToString());
            }
            return strlist.JoinByComma();
        }

        public static List<String> SplitByComma(this String toSplit)
        {
            return SplitByComma(toSplit, false);
        }

        /// <summary>
        /// Inserts a space wherever a character equal to its own lower-case form is followed by one
        /// equal to its own upper-case form, so "OrderID" becomes "Order ID". Digits equal both
        /// forms, so "Item2" becomes "Item 2", while a run of capitals stays joined. An empty
        /// string throws at toexpand[0].
        /// </summary>
        public static String ExpandedSpaces(this String toexpand)
        {
            StringBuilder bldr = new StringBuilder(toexpand[0].ToString());  // Letter firsts do not have preceeding space.  The first letter/number can never be a space.
            for (int i = 1; i < toexpand.Length; i++)
            {
                String previousChar = toexpand[i - 1].ToString();
                String currentChar = toexpand[i].ToString();
                if (previousChar.ToLower().Equals(previousChar) && currentChar.ToUpper().Equals(currentChar))
                {
                    bldr.Append(" ");
                }
                bldr.Append(toexpand[i]);
            }
            return bldr.ToString();
        }

        /// <summary>
        /// Null or empty input gives an empty list. Entries are not trimmed. With keepEmptyEntries,
        /// "a,,b" gives three items including ""; without it, two.
        /// </summary>
        public static List<String> SplitByComma(this String toSplit, Boolean keepEmptyEntries)
        {
            if (String.IsNullOrEmpty(toSplit))
            {
                return new List<string>();
            }
            return toSplit.Split(new[] { ',' }, keepEmptyEntries ? StringSplitOptions.None : StringSplitOptions.RemoveEmptyEntries).ToList();
        }

        /// <summary>
        /// Unlike SplitByComma, this method and SplitByChar always drop empty entries.
        /// </summary>
        public static List<String> SplitByString(this String toSplit, String byString)
        {
            if (String.IsNullOrEmpty(toSplit))
            {
                return new List<string>();
            }
            return toSplit.Split(new[] { byString }, StringSplitOptions.RemoveEmptyEntries).ToList();
        }

        public static List<String> SplitByChar(this String toSplit, Char ch)
        {
            if (String.IsNullOrEmpty(toSplit))
            {
                return new List<string>();
            }
            return toSplit.Split(new[] { ch }, StringSplitOptions.RemoveEmptyEntries).ToList();
        }

        /// <summary>
        /// Items are joined without escaping, so an item containing a comma reads back as two;
        /// JoinByCommaEncoded handles that case.
        /// </summary>
        public static String JoinByComma(this List<String> toSplit)
        {
            return String.Join(",", toSplit.ToArray());
        }

        public static String JoinBy(this String toJoinFrom, String toJoinBy, String toJoinTo)
        {
            return toJoinFrom + toJoinBy + toJoinTo;
        }

        public static String JoinByString(this List<String> toSplit, String del)
        {
            return String.Join(del, toSplit.ToArray());
        }

        /// <summary>
        /// Union keeps first-seen order and drops duplicates both within and across the two lists,
        /// so "a,b,a" merged with "b,c" gives "a,b,c". Empty entries are already gone after
        /// SplitByComma.
        /// </summary>
        public static String MergeByComma(this String toMerge1, String toMerge2)
        {
            List<String> fields1 = toMerge1.SplitByComma();
            List<String> fields2 = toMerge2.SplitByComma();
            return fields1.Union(fields2).ToList().JoinByComma();
        }

        /// <summary>
        /// Removes every character listed by Path.GetInvalidFileNameChars, searching again from the
        /// end after each removal until none remain. Where ':' and '?' are invalid, "a:b?.txt"
        /// becomes "ab.txt".
        /// </summary>
        public static String RemoveNonSafeFilenameChars(this String filename)
        {
            char[] invalidchars = Path.GetInvalidFileNameChars();
            int idx = filename.LastIndexOfAny(invalidchars);
            while (idx >= 0)
            {
                filename = filename.Remove(idx, 1);
                idx = filename.LastIndexOfAny(invalidchars);
            }
            return filename;
        }

        /// <summary>
        /// First strips Path.GetInvalidPathChars, then turns each character outside codes 32 to 94
        /// (space through '^') into '_'. Control characters, 'a' to 'z', '_' and non-ASCII text all
        /// become '_', so "Ab-1" gives "A_-1".
        /// </summary>
        public static String GetSafeNameString(this String name)
        {
            char[] invalidchars = Path.GetInvalidPathChars();
            int idx = name.LastIndexOfAny(invalidchars);
            while (idx >= 0)
            {
                name = name.Remove(idx, 1);
                idx = name.LastIndexOfAny(invalidchars);
            }
            string safestr = "";
            for (int i = 0; i < name.Length; i++)
            {
                int charCode = (int)name[i];
                safestr += ((charCode > 31 && charCode < 95) ? name[i].ToString() : "_");
            }
            return safestr;
        }

        /// <summary>
        /// Splits on every comma, keeping empty entries, then reverses EscapeXML for each item.
        /// Because EscapeXML writes commas as "&amp;#44;", an item that held a comma arrives whole.
        /// Null or empty input gives an empty list.
        /// </summary>
        public static List<String> SplitByCommaEncoded(this String toSplit)
        {
            if (String.IsNullOrEmpty(toSplit))
            {
                return new List<string>();
            }
            List<String> rawlist = toSplit.Split(',').ToList();
            List<String> unescapedlist = new List<string>();
            foreach (String item in rawlist)
            {
                unescapedlist.Add(item.UnescapeXML());
            }
            return unescapedlist;
        }

        /// <summary>
        /// Escapes each item before joining, so ["a,b", "c&lt;d"] becomes "a&amp;#44;b,c&amp;lt;d",
        /// and SplitByCommaEncoded restores the two items.
        /// </summary>
        public static String JoinByCommaEncoded(this List<String> toSplit)
        {
            List<String> escapedlist = new List<string>();
            foreach (String item in toSplit)
            {
                escapedlist.Add(item.EscapeXML());
            }
            return String.Join(",", escapedlist.ToArray());
        }

        /// <summary>
        /// Paired with RestoreReplacedPeriods. The round trip holds only when the text has no '~'
        /// to begin with, because every '~' comes back as '.'.
        /// </summary>
        public static String ReplacePeriods(this String value)
        {
            return value.Replace(".", "~");
        }

        public static String RestoreReplacedPeriods(this String value)
        {
            return value.Replace("~", ".");
        }

        /// <summary>
        /// Compares the lower-cased text with on/yes/true/1 and off/no/false/0, then falls back to
        /// Boolean.TryParse, which also accepts "true" or "false" with surrounding whitespace.
        /// Anything else, including empty text, gives false. A null value throws at ToLower.
        /// </summary>
        public static Boolean ParseStringToBool(this String value)
        {
            switch (value.ToLower())
            {
                case "on":
                case "true":
                case "yes":
                case "1":
                    {
                        return true;
                    }
                case "no":
                case "off":
                case "false":
                case "0":
                    {
                        return false;
                    }
                default:
                    {
                        Boolean retVal;
                        if (Boolean.TryParse(value, out retVal))
                        {
                            return retVal;
                        }
                        else
                        {
                            return false;
                        }
                    }
            }
        }

        /// <summary>
        /// SecurityElement.Escape encodes &lt;, &gt;, &amp;, " and ' as entities. Null and empty
        /// input come back unchanged.
        /// </summary>
        public static String EscapeXML(this String s)
        {
            if (string.IsNullOrEmpty(s))
            {
                return s;
            }
            // Commas are encoded as "&#44;" after XML escaping so escaped text can sit inside
            // comma-separated lists.
            return SecurityElement.Escape(s).Replace(",", "&#44;");
        }

        /// <summary>
        /// Undoes EscapeXML, including the "&amp;#44;" comma form, so "a&amp;#44;b&amp;amp;c"
        /// becomes "a,b&amp;c". Other numeric entities are left as they are.
        /// </summary>
        public static String UnescapeXML(this String s)
        {
            if (string.IsNullOrEmpty(s))
            {
                return s;
            }

            // "&amp;" must be replaced last; replacing it first would turn "&amp;lt;" into "<"
            // instead of "&lt;".
            return new StringBuilder(s)
                .Replace("&apos;", "'")
                .Replace("&quot;", "\"")
                .Replace("&gt;", ">")
                .Replace("&lt;", "<")
                .Replace("&#44;", ",")
                .Replace("&amp;", "&").ToString();
        }

        /// <summary>
        /// Parse a float from a string.
        /// This function uses the preferred NumberFormatInfo and
        /// returns 0 when the string is not in a valid format.
        /// </summary>
        public static float ParseStringToSingle(this String floatStr)
        {
            return ParseStringToSingle(floatStr, Config.Instance.NumberProvider);
        }

        /// <summary>
        /// Only FormatException is turned into 0. Other exceptions from Single.Parse, such as
        /// ArgumentNullException for null, reach the caller.
        /// </summary>
        public static float ParseStringToSingle(this String floatStr, NumberFormatInfo provider)
        {
            try
            {
                return Single.Parse(floatStr, provider);
            }
            catch (FormatException)
            {
            }
            return 0;
        }

        public static double ParseStringToDouble(this String doubleStr)
        {
            return ParseStringToDouble(doubleStr, Config.Instance.NumberProvider);
        }

        /// <summary>
        /// Follows the same rule as the Single overload: badly formatted text gives 0, and other
        /// exceptions propagate.
        /// </summary>
        public static double ParseStringToDouble(this String doubleStr, NumberFormatInfo provider)
        {
            try
            {
                return Double.Parse(doubleStr, provider);
            }
            catch (FormatException)
            {
            }
            return 0;
        }

        public static String SingleAsString( this float singleVal)
        {
            return SingleAsString(singleVal, Config.Instance.NumberProvider);
        }

        public static String SingleAsString(this float singleVal, NumberFormatInfo provider)
        {
            return String.Format(provider, "{0:G}",singleVal );
        }

        public static String DoubleAsString(this double doubleVal)
        {
            return DoubleAsString(doubleVal, Config.Instance.NumberProvider);
        }

        public static String DoubleAsString(this double doubleVal, NumberFormatInfo provider)
        {
            return String.Format(provider, "{0:G}", doubleVal);
        }

        /// <summary>
        /// With usePrefs, reads "Significant Digits" and "Use Uppercase Letters" under
        /// "General/Number Format" from the application's "Preferences" object. Four digits in
        /// lower case produce the format "g4", turning 12345.678 into "1.235e+04". Without
        /// usePrefs, or without that setting, it uses the sigDigits overload with -1, which formats
        /// with plain "G" and Config.Instance.NumberProvider.
        /// </summary>
        public static String DoubleAsString(this double doubleVal, Boolean usePrefs, NumberFormatInfo provider, ICommContext context)
        {
            if (usePrefs)
            {
                IPreferencesComm prefs = (IPreferencesComm)((IContainerComm)context.CurrentMainApplication)["Preferences"];
                if (prefs != null && prefs.HasPreference("General/Number Format", "Significant Digits", context))
                {
                    Boolean doUpper = prefs.GetPreferenceAsBool("General/Number Format", "Use Uppercase Letters", context);
                    Int32 sigDigs = prefs.GetPreferenceAsInt("General/Number Format", "Significant Digits", context);
                    return doubleVal.ToString(string.Format("{0}{1}", doUpper ? 'G' : 'g', sigDigs), provider);
                }
            }
            return doubleVal.DoubleAsString(-1);
        }

        public static String DoubleAsString(this double doubleVal, Int32 sigDigits)
        {
            return DoubleAsString(doubleVal, sigDigits, 'G', "", Config.Instance.NumberProvider);
        }

        public static String DoubleAsString(this double doubleVal, Int32 sigDigits, String units)
        {
            return DoubleAsString(doubleVal, sigDigits, 'G', units, Config.Instance.NumberProvider);
        }

        /// <summary>
        /// Builds the format from numRep plus the digit count when that count is positive, so
        /// (3.14159, 3, 'G', "mm") uses "G3" and gives "3.14 mm". A sigDigits of 0 or less means
        /// plain numRep. The unit is added after one space only when it is not empty.
        /// </summary>
        public static String DoubleAsString(this double doubleVal, Int32 sigDigits, Char numRep, String units, NumberFormatInfo provider)
        {
            String sigfigStr = numRep.ToString() + (sigDigits > 0 ? sigDigits.ToString() : string.Empty);
            return doubleVal.ToString(sigfigStr, provider) + (string.IsNullOrEmpty(units) ? string.Empty : " " + units);
        }

        /// <summary>
        /// Trim removes the trailing space that an empty units string leaves, so 2.5 with "" gives
        /// "2.5".
        /// </summary>
        public static String DoubleAsString(this double doubleVal, String units, NumberFormatInfo provider)
        {
            return String.Format(provider, "{0:G} {1}", doubleVal, units).Trim();
        }

        /// <summary>
        /// Removes each &lt;...&gt; span using the shortest match, so "&lt;b&gt;x&lt;/b&gt;"
        /// becomes "x". Because '.' does not match a newline, a tag broken across lines is kept.
        /// </summary>
        public static string StripTags(this string source)
        {
            return _htmlRegex.Replace(source, string.Empty);
        }

        /// <summary>
        /// Collapses each whitespace run, tabs and newlines included, into one space and trims both
        /// ends, so "  a \t\n b " becomes "a b".
        /// </summary>
        public static string ConsolidateWhitespace(this string source)
        {
            return _whitespaceRegex.Replace(source, " ").Trim();
        }

        public static Object ConvertStringToObject(this String value, Type type)
        {
            return ConvertStringToObject(value, type, Config.Instance.NumberProvider);
        }

        /// <summary>
        /// Tests the requested type in the order shown; any unlisted type gets the string itself
        /// back. Empty text gives null for every type, and a null value throws at value.Length. The
        /// Int32, Int64, Single, Double and enum branches throw on bad text, while the Single and
        /// Double list branches turn each bad entry into 0.
        /// </summary>
        public static Object ConvertStringToObject(this String value, Type type, NumberFormatInfo formatter)
        {
            if (value.Length == 0)
            {
                return null;
            }
            if (type == typeof(Boolean))
            {
                // Only "true" in any letter case counts as true; "yes" or "1" give false here,
                // unlike ParseStringToBool.
                return (value.ToUpper() == "TRUE");
            }
            // Int32 and Int64 are parsed without the formatter, so the current culture's number
            // rules apply.
            if (type == typeof(Int32))
            {
                return Int32.Parse(value);
            }
            if (type == typeof(Int64))
            {
                return Int64.Parse(value);
            }
            if (type == typeof(Single))
            {
                return Single.Parse(value, formatter);
            }
            if (type == typeof(Double))
            {
                return Double.Parse(value, formatter);
            }
            if (type.IsEnum)
            {
                // Enum.Parse matches names case-sensitively and also accepts numeric text or
                // comma-separated flag names.
                return Enum.Parse(type, value);
            }
            // Empty entries are dropped, as in SplitByComma.
            if (type == typeof(List<String>))
            {
                return new List<string>(value.SplitByComma());
            }
            if (type == typeof(List<Double>))
            {
                List<Double> ret = new List<Double>();
                // Split keeps empty entries, so "1,,2" gives 1, 0, 2: the empty entry fails to
                // parse and becomes 0.
                foreach (String entryStr in new List<string>(value.Split(',')))
                {
                    ret.Add(entryStr.ParseStringToDouble(formatter));
                }
                return ret;
            }
            if (type == typeof(List<Int32>))
            {
                List<Int32> ret = new List<Int32>();
                // Int32.Parse throws on an empty or bad entry, so "1,,2" fails as a whole; the
                // Int64 branch below behaves the same way.
                foreach (String entryStr in new List<string>(value.Split(',')))
                {
                    ret.Add(Int32.Parse(entryStr));
                }
                return ret;
            }
            if (type == typeof(List<Single>))
            {
                List<Single> ret = new List<Single>();
                foreach (String entryStr in new List<string>(value.Split(',')))
                {
                    ret.Add(entryStr.ParseStringToSingle(formatter));
                }
                return ret;
            }
            if (type == typeof(List<Int64>))
            {
                List<Int64> ret = new List<Int64>();
                foreach(String entryStr in new List<string>(value.Split(',')))
                {
                    ret.Add(Int64.Parse(entryStr));
                }
                return ret;
            }
            // Reads the "R,G,B,A" numbers written by ConvertObjectToString, or otherwise a colour
            // by name.
            if (type == typeof(Color))
            {
                String[] parts = value.Split(',');
                if (parts.Length == 4)
                {
                    // FromArgb takes A, R, G, B, read here from parts 3, 0, 1, 2. Each part is
                    // parsed as a double and truncated, so "255.00,128.00,0.00,255.00" gives
                    // opaque R=255 G=128 B=0.
                    return Color.FromArgb((int)Double.Parse(parts[3], formatter), (int)Double.Parse(parts[0], formatter), (int)Double.Parse(parts[1], formatter), (int)Double.Parse(parts[2], formatter));
                }
                // Any other part count is treated as a colour name for Color.FromName.
                return Color.FromName(value);
            }
            if (type == typeof(TimeSpan))
            {
                return TimeSpan.Parse(value, CultureInfo.InvariantCulture);
            }
            if (type == typeof(DateTime))
            {
                try
                {
                    // A comma, leading minus or all-digit text marks the binary form written by
                    // ConvertObjectToString; only the part before the first comma is read.
                    if (value.Contains(",") || (value[0] == '-') || value.All(Char.IsDigit))
                    {
                        Int64 binaryDate;
                        if (Int64.TryParse(value.Contains(",") ? value.SplitByComma()[0] : value, out binaryDate))
                        {
                            return DateTime.FromBinary(binaryDate);
                        }
                    }
                    else
                    {
                        // Text not in the binary form is tried with the current culture first,
                        // then with the fr-FR culture.
                        DateTime theDate;
                        if (DateTime.TryParse(value, out theDate ))
                        {
                            return theDate;
                        }
                        else if (DateTime.TryParse(value, new CultureInfo("fr-FR"), DateTimeStyles.None, out theDate))
                        {
                            return theDate;
                        }
                    }
                }
                catch (Exception)
                {
                }
                // even if parse fails or throws exception return the current date-time and continue without crash
                return DateTime.Now;
            }
            // Unlisted types, string included, get the original text back.
            return value;
        }

        public static String ConvertObjectToString(this Object obj)
        {
            return ConvertObjectToString(obj, Config.Instance.NumberProvider);
        }

        /// <summary>
        /// Tests types in order. String must come before the IEnumerable fallback because a string
        /// is an enumerable of characters, and the list and dictionary branches must also precede
        /// that fallback to keep their own formats. Null gives an empty string.
        /// </summary>
        public static String ConvertObjectToString(this Object obj, NumberFormatInfo provider)
        {
            if (obj == null)
            {
                return string.Empty;
            }
            if (obj is ICommBase)
            {
                return obj.ToString();
            }
            if (obj is String)
            {
                return (String)obj;
            }
            if (obj.GetType().IsEnum)
            {
                // Enum.GetName returns null for a value with no single matching name, such as
                // combined flags.
                return Enum.GetName(obj.GetType(), obj);
            }
            if (obj is DateTime)
            {
                // ToBinary stores the DateTimeKind together with the ticks; this is the number the
                // binary branch of ConvertStringToObject reads back.
                return string.Format("{0}", ((DateTime)obj).ToBinary());
            }
            if (obj is Single)
            {
                // The "E" format keeps six decimals, so 1234.5 is written as "1.234500E+003" (with
                // a '.' separator), and any digits past the seventh significant one are lost.
                return string.Format(provider, "{0:E}", (Single)obj);
            }
            if (obj is Double)
            {
                return string.Format(provider, "{0:E}", (Double)obj);
            }
            if (obj is Int32)
            {
                return string.Format(provider, "{0:0}", (Int32)obj);
            }
            if (obj is Int64)
            {
                return string.Format(provider, "{0:0}", (Int64)obj);
            }
            if (obj is Color)
            {
                Color c = (Color)obj;
                // Written as R,G,B,A with two decimals each, such as "255.00,128.00,0.00,255.00"
                // when the provider uses '.', which is the four-part form ConvertStringToObject
                // reads.
                return string.Format(provider, "{0:F},{1:F},{2:F},{3:F}", c.R, c.G, c.B, c.A);
            }
            if (obj is List<String>)
            {
                return String.Join(",", ((List<String>)obj).ToArray());
            }
            if (obj is List<Single>)
            {
                // Each element goes through its own branch, and the resulting List<String> comes
                // back through this method to land in the comma-join branch.
                List<String> stringlist = new List<String>();
                foreach (Single single in (List<Single>)obj)
                {
                    stringlist.Add(ConvertObjectToString(single, provider));
                }
                return ConvertObjectToString(stringlist, provider);
            }
            if (obj is List<Double>)
            {
                List<String> stringlist = new List<String>();
                foreach (Double dubbl in (List<Double>)obj)
                {
                    stringlist.Add(ConvertObjectToString(dubbl, provider));
                }
                return ConvertObjectToString(stringlist, provider);
            }
            if (obj is List<Int32>)
            {
                List<String> stringlist = new List<String>();
                foreach (Int32 integer in (List<Int32>)obj)
                {
                    stringlist.Add(ConvertObjectToString(integer, provider));
                }
                return ConvertObjectToString(stringlist, provider);
            }
            if (obj is List<Int64>)
            {
                List<String> stringlist = new List<String>();
                foreach (long lnt in (List<Int64>)obj)
                {
                    stringlist.Add(ConvertObjectToString(lnt, provider));
                }
                return ConvertObjectToString(stringlist, provider);
            }
            if (obj is List<Object>)
            {
                List<String> stringlist = new List<String>();
                foreach (Object element in (List<Object>)obj)
                {
                    stringlist.Add(ConvertObjectToString(element, provider));
                }
                return stringlist.JoinByComma();
            }
            if (obj is Dictionary<String, Object>)
            {
                StringBuilder strbldr = new StringBuilder();
                Dictionary<String, Object> objs = (Dictionary<String, Object>)obj;
                foreach (String key in objs.Keys)
                {
                    // Writes one "key = value" line per entry, each ending in Environment.NewLine.
                    // Values go through the overload without a provider, so they are formatted
                    // with Config.Instance.NumberProvider.
                    strbldr.AppendFormat("{0} = {1}{2}", key, ConvertObjectToString(objs[key]), Environment.NewLine);
                }
                return strbldr.ToString();
            }
            // Any other sequence, such as an array, is formatted element by element and joined
            // with commas.
            if (obj is System.Collections.IEnumerable)
            {
                List<String> stringlist = new List<String>();
                foreach (Object element in (System.Collections.IEnumerable)obj)
                {
                    stringlist.Add(ConvertObjectToString(element, provider));
                }
                return ConvertObjectToString(stringlist, provider);
            }
            // Everything else falls back to its own ToString.
            return obj.ToString();
        }

        /// <summary>
        /// The backslash is escaped first, so the backslashes added in front of the other
        /// characters are not doubled again; "a.(b)" becomes "a\.\(b\)".
        /// </summary>
        private static String EscapeForRegex(this String unregexedPart)
        {
            return unregexedPart.Replace(@"\", @"\\")
                .Replace(@"(", @"\(")
                .Replace(@")", @"\)")
                .Replace(@".", @"\.")
                .Replace(@"[", @"\[")
                .Replace(@"]", @"\]")
                .Replace(@"^", @"\^")
                .Replace(@"$", @"\$")
                .Replace(@"-", @"\-");
        }

        /// <summary>
        /// Reverses EscapeForRegex, turning "\." back into "." and so on, and restores the escaped
        /// backslash last.
        /// </summary>
        private static String UnescapeForRegex(this String unregexedPart)
        {
            return unregexedPart.Replace(@"\(", @"(")
                .Replace(@"\)", @")")
                .Replace(@"\.", @".")
                .Replace(@"\[", @"[")
                .Replace(@"\]", @"]")
                .Replace(@"\^", @"^")
                .Replace(@"\$", @"$")
                .Replace(@"\-", @"-")
                .Replace(@"\\", @"\");
        }
        #endregion
    }
}
