// PlatformJson - a small JSON parser + builder for the platform calls.
//
// The platform answers in JSON bodies (not the legacy SOAP service's flat
// string reply). No reflection-based serializer is used; a small hand-rolled
// parser is enough. Malformed input never throws out of Parse: it returns null.

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace Welvoro.CoolSimRSFLib
{
    /// <summary>
    /// Parses JSON and exposes the conveniences the platform protocol needs.
    /// Values parse into: Dictionary&lt;string,object&gt; (JSON object),
    /// List&lt;object&gt; (JSON array), string, double (every JSON number),
    /// bool, or null (JSON null, and also the result of a failed Parse).
    /// </summary>
    public static class PlatformJson
    {
        // ---- parsing ----

        /// <summary>Parse a JSON document. Returns null for an empty input
        /// and for malformed input.</summary>
        public static object Parse(string text)
        {
            // Whitespace-only text reaches read, which throws, so it also returns null. A document
            // that is just JSON null returns null as well, the same as a failure.
            if (string.IsNullOrEmpty(text)) return null;
            try
            {
                int i = 0;
                // i is the shared cursor; every helper advances it past what it consumed.
                object value = read(text, ref i);
                skip(text, ref i);
                // Anything but trailing whitespace after the value means the
                // document was not really one JSON value.
                return i == text.Length ? value : null;
            }
            catch (Exception)
            {
                return null;
            }
        }

        // ---- typed access (null = absent or wrong type) ----

        public static Dictionary<string, object> Object(object obj, string key)
        {
            Dictionary<string, object> map = obj as Dictionary<string, object>;
            object value;
            // Null when obj is not an object, the key is missing, or the value is of another type.
            return map != null && map.TryGetValue(key, out value) ? value as Dictionary<string, object> : null;
        }

        public static List<object> Array(object obj, string key)
        {
            Dictionary<string, object> map = obj as Dictionary<string, object>;
            object value;
            return map != null && map.TryGetValue(key, out value) ? value as List<object> : null;
        }

        /// <summary>String value of <paramref name="key"/>; a number renders
        /// via the invariant culture so an id or size the server sends as a
        /// number is still readable.</summary>
        public static string Text(object obj, string key)
        {
            Dictionary<string, object> map = obj as Dictionary<string, object>;
            object value;
            if (map == null || !map.TryGetValue(key, out value)) return null;
            string s = value as string;
            if (s != null) return s;
            // The round-trip form keeps a numeric id exact.
            if (value is double) return ((double)value).ToString("R", CultureInfo.InvariantCulture);
            return null;
        }

        /// <summary>Numeric value of <paramref name="key"/>; a string holding
        /// a number is parsed with the invariant culture.</summary>
        public static double? Number(object obj, string key)
        {
            Dictionary<string, object> map = obj as Dictionary<string, object>;
            object value;
            if (map == null || !map.TryGetValue(key, out value)) return null;
            if (value is double) return (double)value;
            string s = value as string;
            double parsed;
            // For example, "3.5" gives 3.5, while "3,5" fails and gives null.
            if (s != null && double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out parsed)) return parsed;
            return null;
        }

        public static bool? Bool(object obj, string key)
        {
            Dictionary<string, object> map = obj as Dictionary<string, object>;
            object value;
            if (map == null || !map.TryGetValue(key, out value)) return null;
            if (value is bool) return (bool)value;
            // Only a JSON boolean counts.
            return null;
        }

        // ---- building ----

        /// <summary>A JSON string literal: quotes and backslash escaped, every
        /// control character written as a \u escape.</summary>
        public static string Quote(string value)
        {
            // A null value gives "". Characters at 0x20 and above, including non-ASCII, are
            // written as they are.
            StringBuilder sb = new StringBuilder("\"");
            string v = value ?? string.Empty;
            for (int i = 0; i < v.Length; i++)
            {
                char c = v[i];
                switch (c)
                {
                    case '"': sb.Append("\\\""); break;
                    case '\\': sb.Append("\\\\"); break;
                    default:
                        if (c < 0x20) sb.Append("\\u").Append(((int)c).ToString("x4"));
                        else sb.Append(c);
                        break;
                }
            }
            return sb.Append('"').ToString();
        }

        // ---- recursive-descent reader ----

        private static object read(string s, ref int i)
        {
            skip(s, ref i);
            if (i >= s.Length) throw new FormatException("unexpected end of JSON");
            char c = s[i];
            if (c == '{')
            {
                Dictionary<string, object> map = new Dictionary<string, object>();
                i++;
                skip(s, ref i);
                // Indexing s[i] past the end throws, and Parse's catch turns that into null. Every
                // bounds check in the reader relies on that catch.
                if (s[i] == '}') { i++; return map; }
                for (;;)
                {
                    skip(s, ref i);
                    string key = text(s, ref i);
                    skip(s, ref i); expect(s, ref i, ':');
                    // A duplicate key keeps its last value.
                    map[key] = read(s, ref i);
                    skip(s, ref i);
                    if (s[i] == ',') { i++; continue; }
                    expect(s, ref i, '}');
                    return map;
                }
            }
            if (c == '[')
            {
                List<object> list = new List<object>();
                i++;
                skip(s, ref i);
                if (s[i] == ']') { i++; return list; }
                for (;;)
                {
                    list.Add(read(s, ref i));
                    skip(s, ref i);
                    if (s[i] == ',') { i++; continue; }
                    expect(s, ref i, ']');
                    return list;
                }
            }
            if (c == '"') return text(s, ref i);
            if (word(s, ref i, "true")) return true;
            if (word(s, ref i, "false")) return false;
            if (word(s, ref i, "null")) return null;
            int start = i;
            while (i < s.Length && "+-0123456789.eE".IndexOf(s[i]) >= 0) i++;
            return double.Parse(s.Substring(start, i - start), NumberStyles.Float, CultureInfo.InvariantCulture);
        }

        private static string text(string s, ref int i)
        {
            expect(s, ref i, '"');
            StringBuilder sb = new StringBuilder();
            for (;;)
            {
                // An unterminated string runs off the end and throws, which gives null.
                char c = s[i++];
                if (c == '"') return sb.ToString();
                if (c != '\\') { sb.Append(c); continue; }
                char e = s[i++];
                switch (e)
                {
                    case 'n': sb.Append('\n'); break;
                    case 'r': sb.Append('\r'); break;
                    case 't': sb.Append('\t'); break;
                    case 'b': sb.Append('\b'); break;
                    case 'f': sb.Append('\f'); break;
                    case 'u':
                        sb.Append((char)Convert.ToInt32(s.Substring(i, 4), 16));
                        i += 4;
                        break;
                    // This covers \", \\ and \/.
                    default: sb.Append(e); break; // the escaped character itself
                }
            }
        }

        private static bool word(string s, ref int i, string w)
        {
            // Only the letters are compared, not the character after them. Text like "truex" fails
            // later, at the next separator or the trailing check.
            if (string.CompareOrdinal(s, i, w, 0, w.Length) == 0)
            {
                i += w.Length;
                return true;
            }
            return false;
        }

        private static void expect(string s, ref int i, char c)
        {
            if (s[i] != c) throw new FormatException("expected " + c);
            i++;
        }

        /// <summary>
        /// char.IsWhiteSpace accepts more characters than JSON whitespace does.
        /// </summary>
        private static void skip(string s, ref int i)
        {
            while (i < s.Length && char.IsWhiteSpace(s[i])) i++;
        }
    }

    /// <summary>One run from the platform's remote status answer. Nullable
    /// fields mirror JSON nulls.</summary>
    public sealed class PlatformRun
    {
        public int Run;
        public string Label;
        public string Stage;
        public string State;
        public long? Iteration;
        public string Reason;
        public bool ReportReady;
        public string Message;
        public DateTime? StartedAt;
        public DateTime? CompletedAt;
    }
}
