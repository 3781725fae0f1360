/*
 * JsonWriter appends JSON text to one StringBuilder as the caller opens and closes objects and
 * arrays. Each member goes through Key, which writes the separating comma when the flag shows a
 * finished sibling before it, and Done sets that flag once a value is complete. Nesting is not
 * tracked, so every opening call needs its matching End or EndArray. JsonReader parses recursively
 * with one index passed by ref, and its getters fall back to null, a default or false instead of
 * throwing.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace Welvoro.Graphics.Web
{
    /// <summary>
    /// Writes the JSON batches sent to the page, one call at a time: objects and arrays are
    /// opened and closed explicitly and the commas between members are placed here.
    /// </summary>
    internal sealed class JsonWriter
    {
        private readonly StringBuilder sb;
        /// <summary>
        /// Set by Done after each complete value and cleared by Key. Example: Begin, Prop("a", 1),
        /// Prop("b", 2), End writes {"a":1,"b":2}, because the second Prop finds the flag set by
        /// the first.
        /// </summary>
        private bool comma;

        public JsonWriter(int capacity)
        {
            sb = new StringBuilder(capacity);
        }

        /// <summary>Comma if a member came before, then the name when there is one.</summary>
        private JsonWriter Key(string name)
        {
            if (comma)
                sb.Append(',');
            // Cleared before the member is written, so if this member opens an object or array,
            // its first inner member starts without a comma.
            comma = false;
            if (name != null)
            {
                Text(name);
                sb.Append(':');
            }
            return this;
        }

        private JsonWriter Done()
        {
            comma = true;
            return this;
        }

        /// <summary>An unnamed object: the top level, or an element of an array.</summary>
        public JsonWriter Begin()
        {
            Key(null).sb.Append('{');
            return this;
        }

        public JsonWriter BeginObject(string name)
        {
            Key(name).sb.Append('{');
            return this;
        }

        public JsonWriter End()
        {
            // No Key call here, since a closing bracket never takes a comma; Done then lets the
            // next sibling of this object get one.
            sb.Append('}');
            return Done();
        }

        /// <summary>A named array, or an unnamed one inside an array when name is null.</summary>
        public JsonWriter BeginArray(string name)
        {
            Key(name).sb.Append('[');
            return this;
        }

        public JsonWriter EndArray()
        {
            sb.Append(']');
            return Done();
        }

        public JsonWriter Prop(string name, string value)
        {
            Key(name);
            // A null string is written as the JSON literal null, not as an empty string.
            if (value == null)
                sb.Append("null");
            else
                Text(value);
            return Done();
        }

        public JsonWriter Prop(string name, int value)
        {
            // Invariant culture keeps the digits free of locale-specific characters.
            Key(name).sb.Append(value.ToString(CultureInfo.InvariantCulture));
            return Done();
        }

        public JsonWriter Prop(string name, double value)
        {
            Key(name).Number(value);
            return Done();
        }

        public JsonWriter Prop(string name, bool value)
        {
            Key(name).sb.Append(value ? "true" : "false");
            return Done();
        }

        public JsonWriter Null(string name)
        {
            Key(name).sb.Append("null");
            return Done();
        }

        public JsonWriter Value(double value)
        {
            Key(null).Number(value);
            return Done();
        }

        public JsonWriter Value(string value)
        {
            return Prop(null, value);
        }

        public JsonWriter Floats(string name, float[] values)
        {
            // The elements are written straight to the builder and not through Key, so the commas
            // here are placed by index.
            Key(name).sb.Append('[');
            for (int i = 0; i < values.Length; i++)
            {
                if (i > 0)
                    sb.Append(',');
                // NaN and infinities become null, as in Number. Other values use the "R" format,
                // whose text parses back to the same float.
                if (float.IsNaN(values[i]) || float.IsInfinity(values[i]))
                    sb.Append("null");
                else
                    sb.Append(values[i].ToString("R", CultureInfo.InvariantCulture));
            }
            sb.Append(']');
            return Done();
        }

        public JsonWriter Ints(string name, int[] values)
        {
            Key(name).sb.Append('[');
            for (int i = 0; i < values.Length; i++)
            {
                if (i > 0)
                    sb.Append(',');
                sb.Append(values[i].ToString(CultureInfo.InvariantCulture));
            }
            sb.Append(']');
            return Done();
        }

        /// <summary>A 4x4 matrix as its 16 numbers, column-major.</summary>
        public JsonWriter Matrix(string name, double[] m)
        {
            Key(name).sb.Append('[');
            for (int i = 0; i < m.Length; i++)
            {
                if (i > 0)
                    sb.Append(',');
                Number(m[i]);
            }
            sb.Append(']');
            return Done();
        }

        /// <summary>JSON has no NaN or infinity; they are written as null.</summary>
        private void Number(double v)
        {
            // Finite values use "R", so a reader gets back the same double, always with '.' as the
            // decimal point.
            if (double.IsNaN(v) || double.IsInfinity(v))
                sb.Append("null");
            else
                sb.Append(v.ToString("R", CultureInfo.InvariantCulture));
        }

        private void Text(string s)
        {
            sb.Append('"');
            foreach (char c in s)
            {
                switch (c)
                {
                    case '"': sb.Append("\\\""); break;
                    case '\\': sb.Append("\\\\"); break;
                    case '\n': sb.Append("\\n"); break;
                    case '\r': sb.Append("\\r"); break;
                    case '\t': sb.Append("\\t"); break;
                    default:
                        if (c < 0x20 || c == '\u2028' || c == '\u2029')
                            sb.Append("\\u").Append(((int)c).ToString("x4"));
                        else
                            sb.Append(c);
                        break;
                }
            }
            sb.Append('"');
        }

        public override string ToString() => sb.ToString();
    }

    /// <summary>
    /// Reads the messages the page posts. Objects become dictionaries, arrays lists, numbers
    /// doubles; bad input throws <see cref="FormatException"/>.
    /// </summary>
    internal static class JsonReader
    {
        /// <summary>
        /// The whole input must be one object, with only whitespace after it. Null is read as an
        /// empty string, which makes Next throw. Example: for "{}x" Read stops at i = 2 while the
        /// length is 3, so the check below throws.
        /// </summary>
        public static Dictionary<string, object> Object(string json)
        {
            int i = 0;
            json = json ?? string.Empty;
            // The as cast turns an array, string or number at the top level into null, which the
            // check below rejects.
            var m = Read(json, ref i) as Dictionary<string, object>;
            Space(json, ref i);
            if (m == null || i != json.Length)
                throw new FormatException("A JSON object was expected.");
            return m;
        }

        public static string Str(Dictionary<string, object> m, string key)
        {
            // A missing key and a value of another type (number, list, null) both give null.
            return m.TryGetValue(key, out object v) ? v as string : null;
        }

        public static double Num(Dictionary<string, object> m, string key, double fallback = 0)
        {
            // Read turns every number into a double, so only a missing key or a non-number value,
            // such as the string "3", yields the fallback.
            return m.TryGetValue(key, out object v) && v is double d ? d : fallback;
        }

        public static bool Bool(Dictionary<string, object> m, string key)
        {
            // True only for a literal true; a missing key, the string "true" or a number all give
            // false.
            return m.TryGetValue(key, out object v) && v is bool b && b;
        }

        /// <summary>An array of numbers, or null when the key is missing or holds anything else.</summary>
        public static double[] Nums(Dictionary<string, object> m, string key)
        {
            if (!m.TryGetValue(key, out object v) || !(v is List<object> list))
                return null;
            var r = new double[list.Count];
            for (int i = 0; i < r.Length; i++)
            {
                // A single non-number element, such as null, makes the whole result null instead
                // of a partial array.
                if (!(list[i] is double d))
                    return null;
                r[i] = d;
            }
            return r;
        }

        private static void Space(string s, ref int i)
        {
            while (i < s.Length && char.IsWhiteSpace(s[i]))
                i++;
        }

        /// <summary>
        /// Skips whitespace and returns the next character without consuming it; it throws at the
        /// end of input.
        /// </summary>
        private static char Next(string s, ref int i)
        {
            Space(s, ref i);
            if (i >= s.Length)
                throw new FormatException("Unexpected end of JSON.");
            return s[i];
        }

        private static void Expect(string s, ref int i, char c)
        {
            if (Next(s, ref i) != c)
                throw new FormatException("'" + c + "' expected at " + i + ".");
            i++;
        }

        private static object Read(string s, ref int i)
        {
            char c = Next(s, ref i);
            switch (c)
            {
                case '{':
                {
                    i++;
                    // Keys are ordinal. A repeated name overwrites the earlier value, because
                    // assignment is used instead of Add.
                    var o = new Dictionary<string, object>(StringComparer.Ordinal);
                    if (Next(s, ref i) == '}')
                    {
                        i++;
                        return o;
                    }
                    while (true)
                    {
                        // Names must be quoted strings, so a bare word, or a trailing comma before
                        // '}', fails here.
                        if (Next(s, ref i) != '"')
                            throw new FormatException("Name expected at " + i + ".");
                        string name = ReadString(s, ref i);
                        Expect(s, ref i, ':');
                        o[name] = Read(s, ref i);
                        // The separator is consumed before it is checked, so the position in the
                        // error message points just past the offending character.
                        char e = Next(s, ref i);
                        i++;
                        if (e == '}')
                            return o;
                        if (e != ',')
                            throw new FormatException("',' or '}' expected at " + i + ".");
                    }
                }
                case '[':
                {
                    i++;
                    var a = new List<object>();
                    if (Next(s, ref i) == ']')
                    {
                        i++;
                        return a;
                    }
                    while (true)
                    {
                        a.Add(Read(s, ref i));
                        char e = Next(s, ref i);
                        i++;
                        if (e == ']')
                            return a;
                        if (e != ',')
                            throw new FormatException("',' or ']' expected at " + i + ".");
                    }
                }
                case '"':
                    return ReadString(s, ref i);
                // The first letter picks the literal and Word checks the rest, so "nil" fails
                // instead of reading as null.
                case 't':
                    Word(s, ref i, "true");
                    return true;
                case 'f':
                    Word(s, ref i, "false");
                    return false;
                case 'n':
                    Word(s, ref i, "null");
                    return null;
                default:
                {
                    int start = i;
                    // A number is the longest run of these characters, parsed as a double, so "3"
                    // becomes 3.0 and "1e3" becomes 1000. Any other character leaves the run
                    // empty, TryParse fails, and the "Value expected" error is thrown.
                    while (i < s.Length && "+-0123456789.eE".IndexOf(s[i]) >= 0)
                        i++;
                    if (!double.TryParse(s.Substring(start, i - start), NumberStyles.Float, CultureInfo.InvariantCulture, out double d))
                        throw new FormatException("Value expected at " + start + ".");
                    return d;
                }
            }
        }

        private static void Word(string s, ref int i, string word)
        {
            if (string.CompareOrdinal(s, i, word, 0, word.Length) != 0)
                throw new FormatException(word + " expected at " + i + ".");
            i += word.Length;
        }

        private static string ReadString(string s, ref int i)
        {
            // Called with i on the opening quote; returns with i just past the closing quote.
            i++; // the opening quote
            var sb = new StringBuilder();
            while (true)
            {
                if (i >= s.Length)
                    throw new FormatException("Unterminated string.");
                char c = s[i++];
                if (c == '"')
                    return sb.ToString();
                if (c != '\\')
                {
                    sb.Append(c);
                    continue;
                }
                if (i >= s.Length)
                    throw new FormatException("Unterminated string.");
                char e = s[i++];
                switch (e)
                {
                    case 'n': sb.Append('\n'); break;
                    case 'r': sb.Append('\r'); break;
                    case 't': sb.Append('\t'); break;
                    case 'b': sb.Append('\b'); break;
                    case 'f': sb.Append('\f'); break;
                    case 'u':
                        // Exactly four hex digits are read. A character outside the BMP arrives as
                        // two escapes, whose halves are appended in turn and so form the surrogate
                        // pair.
                        if (i + 4 > s.Length || !int.TryParse(s.Substring(i, 4), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out int u))
                            throw new FormatException("Bad \\u escape at " + i + ".");
                        sb.Append((char)u);
                        i += 4;
                        break;
                    // Any other escaped character stands for itself, which covers \", \\ and \/.
                    default: sb.Append(e); break;
                }
            }
        }
    }
}
