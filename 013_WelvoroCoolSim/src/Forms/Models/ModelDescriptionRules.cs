using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// The rules the model description is held to while it is written,
    /// so that every place that takes what the user typed reads it the same way.
    /// </summary>
    public static class ModelDescriptionRules
    {
        /// <summary>
        /// The most characters a model description may hold.
        /// </summary>
        public const int MaxLength = 2048;

        /// <summary>
        /// How many different characters are named one by one before the rest are
        /// only counted.
        /// </summary>
        private const int MostNamed = 8;

        private static readonly Dictionary<char, string> s_plain = new Dictionary<char, string>
        {
            { '‘', "'" }, { '’', "'" }, { '‚', "'" }, { '‛', "'" }, { '′', "'" },
            { '“', "\"" }, { '”', "\"" }, { '„', "\"" }, { '″', "\"" },
            { '‐', "-" }, { '‑', "-" }, { '‒', "-" }, { '–', "-" },
            { '—', "-" }, { '−', "-" }, { '•', "-" },
            { '…', "..." },
            { '\u00A0', " " }, { '\u2002', " " }, { '\u2003', " " },
            { '\u2009', " " }, { '\u202F', " " }
        };

        /// <summary>
        /// The text with typographic quotes, dashes, ellipses and special spaces
        /// replaced by their plain ASCII forms.
        /// </summary>
        /// 
        /// <param name="text">What is written.</param>
        /// 
        /// <returns>
        /// <see cref="string.Empty"/> when <paramref name="text"/> is null or empty; otherwise
        /// the same text, each mark <see cref="s_plain"/> keeps replaced by the plain form
        /// that stands for it. Every other character passes through unchanged.
        /// </returns>
        public static string Plain(string text)
        {
            if (string.IsNullOrEmpty(text)) return text ?? string.Empty;

            StringBuilder rewritten = null;
            for (int i = 0; i < text.Length; i++)
            {
                string plain;
                if (s_plain.TryGetValue(text[i], out plain))
                {
                    // The builder is made only at the first replaced mark, seeded with the text
                    // before it; text without such marks is returned as it is.
                    if (rewritten == null) rewritten = new StringBuilder(text, 0, i, text.Length + MostNamed);
                    rewritten.Append(plain);
                }
                else if (rewritten != null) rewritten.Append(text[i]);
            }
            return rewritten != null ? rewritten.ToString() : text;
        }

        /// <summary>
        /// Describes what in <paramref name="text"/> a simulation can't send.
        /// </summary>
        /// 
        /// <param name="text">What is written.</param>
        /// 
        /// <returns>A description of the problems found, or null where there are none.</returns>
        public static string Unsendable(string text)
        {
            int count;
            return unsendable(text, out count);
        }

        /// <summary>
        /// Same as <see cref="Unsendable"/>, also counting the problems found.
        /// </summary>
        /// 
        /// <param name="text">What is written.</param>
        /// <param name="count">How many characters and sequences were found.</param>
        /// 
        /// <returns>A description of the problems found, or null where there are none.</returns>
        private static string unsendable(string text, out int count)
        {
            count = 0;
            if (string.IsNullOrEmpty(text)) return null;

            List<string> named = new List<string>();
            HashSet<string> seen = new HashSet<string>();
            int more = 0;

            for (int i = 0; i < text.Length; i++)
            {
                char ch = text[i];
                // Anything outside seven-bit ASCII, and the NUL character, counts as unsendable.
                if (ch == 0 || ch >= 0x80)
                {
                    // A valid surrogate pair is treated as one character and both halves are
                    // stepped over; a lone half is reported alone.
                    string element = char.IsHighSurrogate(ch) && i + 1 < text.Length && char.IsLowSurrogate(text[i + 1])
                        ? text.Substring(i++, 2) : ch.ToString();
                    // Each character is reported once however often it appears.
                    if (!seen.Add(element)) continue;

                    // Past eight distinct characters the rest are only counted, as "N more".
                    if (named.Count < MostNamed) named.Add(show(element)); else more++;
                }
            }

            count = named.Count + more;
            List<string> parts = new List<string>();
            if (named.Count > 0)
            {
                if (more > 0) named.Add(more.ToString("N0", CultureInfo.InvariantCulture) + " more");
                parts.Add((count == 1 ? "the character " : "the characters ") + joined(named, " and "));
            }
            if (text.Contains("\"\"\"")) parts.Add("three double quotes in a row (\"\"\")");
            if (hasBadEscape(text)) parts.Add("a \\x without two hex digits after it");

            // The two sequence checks each add one; the line for characters already counted its
            // characters.
            count = count + (parts.Count - (named.Count > 0 ? 1 : 0));
            if (parts.Count == 0) return null;

            // A serial comma is used when an earlier part already contains " and ".
            bool several = parts.GetRange(0, parts.Count - 1).Exists(delegate(string part) { return part.Contains(" and "); });
            // Example: "the characters é and ü" plus a triple quote gives "…é and ü, and three
            // double quotes in a row".
            return joined(parts, several ? ", and " : " and ");
        }

        /// <summary>
        /// Joins the items with commas, the last one with <paramref name="last"/>.
        /// </summary>
        /// 
        /// <param name="items">What is joined, in order.</param>
        /// <param name="last">What the last item is joined with.</param>
        private static string joined(List<string> items, string last)
        {
            if (items.Count == 1) return items[0];
            return string.Join(", ", items.GetRange(0, items.Count - 1).ToArray()) + last + items[items.Count - 1];
        }

        /// <summary>
        /// The note shown while the description is edited, where it holds anything a
        /// simulation can't send.
        /// </summary>
        /// 
        /// <param name="text">The description.</param>
        public static string Note(string text)
        {
            int count;
            string problems = unsendable(text, out count);
            return problems == null ? null
                : "A simulation can't send " + problems + ". Change " + (count == 1 ? "it" : "them") + " before you run.";
        }

        /// <summary>
        /// The message shown when a run is started with a description that holds
        /// anything a simulation can't send.
        /// </summary>
        /// 
        /// <param name="text">The description.</param>
        public static string InRun(string text)
        {
            int count;
            string problems = unsendable(text, out count);
            return problems == null ? null
                : "The model description has " + problems + ", which a simulation can't send. Change "
                    + (count == 1 ? "it" : "them") + " in Edit > Model Description, then run again.";
        }

        /// <summary>
        /// How the dialog says how long a description is, against how long it may be.
        /// </summary>
        /// 
        /// <param name="length">The description's length.</param>
        public static string Count(int length)
        {
            return length.ToString("N0", CultureInfo.InvariantCulture) + " of "
                + MaxLength.ToString("N0", CultureInfo.InvariantCulture) + " characters";
        }

        /// <summary>
        /// How a character is shown in a message: itself where it is visible, and
        /// otherwise as its Unicode code point.
        /// </summary>
        /// 
        /// <param name="element">The character, or a surrogate pair.</param>
        /// 
        /// <returns>
        /// The character itself, or "U+" followed by its code point in at least four
        /// hexadecimal digits — for a lone surrogate, the code of that half.
        /// </returns>
        private static string show(string element)
        {
            // A lone surrogate can't be converted to a code point, so its own code is shown.
            if (element.Length == 1 && char.IsSurrogate(element[0]))
                return "U+" + ((int)element[0]).ToString("X4", CultureInfo.InvariantCulture);

            int code = char.ConvertToUtf32(element, 0);
            switch (char.GetUnicodeCategory(element, 0))
            {
                case UnicodeCategory.Control:
                case UnicodeCategory.Format:
                case UnicodeCategory.SpaceSeparator:
                case UnicodeCategory.LineSeparator:
                case UnicodeCategory.ParagraphSeparator:
                case UnicodeCategory.NonSpacingMark:
                case UnicodeCategory.EnclosingMark:
                case UnicodeCategory.Surrogate:
                case UnicodeCategory.PrivateUse:
                case UnicodeCategory.OtherNotAssigned:
                    // Invisible or unassigned characters are shown by code, such as "U+00A0" for a
                    // no-break space.
                    return "U+" + code.ToString("X4", CultureInfo.InvariantCulture);
                default:
                    return element;
            }
        }

        /// <summary>
        /// Whether the text holds <c>\x</c> without two hexadecimal digits after it.
        /// </summary>
        /// 
        /// <param name="text">The text as it stands.</param>
        private static bool hasBadEscape(string text)
        {
            for (int i = 0; i < text.Length; i++)
            {
                if (text[i] != '\\') continue;

                if (i + 1 < text.Length && text[i + 1] == 'x')
                {
                    // Both hex digits must be present within the text; "\x4" at the end is
                    // reported.
                    if (i + 3 >= text.Length || !Uri.IsHexDigit(text[i + 2]) || !Uri.IsHexDigit(text[i + 3]))
                        return true;
                }
                // Skip the escaped character, so a doubled backslash does not start
                // another escape.
                i++;
            }
            return false;
        }
    }
}
