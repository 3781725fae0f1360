/*
 * Reproduces Python 2 semantics for .NET callers: text conversion with Python spellings, repr
 * quoting, truthiness, float and int parsing, floor division and modulo, pow and rounding special
 * cases, a subset of strftime, and printf-style "%" formatting. Formatting runs through the nested
 * Formatter. Format finds each '%', DoFormatCode reads flags, width, precision and length
 * modifier, takes the next argument, and WriteConversion hands it to AppendInt, AppendFloat or
 * AppendString. These write into one shared StringBuilder. Str(double), Str(float) and
 * Repr(double) build Formatters with "%.12g", "%.6g" and "%.17g". Every numeric conversion reads
 * the thread-static Nfi, whose NumberDecimalDigits AppendFloat overwrites before each float is
 * written.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Numerics;
using System.Collections;

namespace Welvoro.Comm.Utils
{
    // Implements equivalent functionality to Python in .NET.
    public static class Py
    {
        /// <summary>
        /// Raised for bad literals and domain errors. Deriving from ArgumentException means callers
        /// that catch ArgumentException also catch it.
        /// </summary>
        public sealed class ValueError : ArgumentException
        {
            public ValueError(string message) : base(message)
            {
            }
        }

        /// <summary>
        /// Raised by Cat for null operands. Derives from InvalidOperationException, so handlers for
        /// that base type see it too.
        /// </summary>
        public sealed class TypeError : InvalidOperationException
        {
            public TypeError(string message) : base(message)
            {
            }
        }

        /// <summary>
        /// Raised by Str(string) when a character is above 0xFF, with a message in Python's latin-1
        /// codec wording.
        /// </summary>
        public sealed class UnicodeEncodeError : ArgumentException
        {
            public UnicodeEncodeError(string message) : base(message)
            {
            }
        }

        /// <summary>
        /// Raised by Str(string) when a character is in 0x80..0xFF, with a message in Python's
        /// ascii codec wording.
        /// </summary>
        public sealed class UnicodeDecodeError : ArgumentException
        {
            public UnicodeDecodeError(string message) : base(message)
            {
            }
        }

        /// <summary>
        /// One instance per thread, because AppendFloat changes NumberDecimalDigits on every float
        /// conversion and threads must not see each other's setting.
        /// </summary>
        [ThreadStatic]
        private static NumberFormatInfo s_nfi;
        private static NumberFormatInfo Nfi
        {
            get
            {
                // A [ThreadStatic] field initializer would run on only one thread, so the instance
                // is created lazily on first use in each thread.
                if (s_nfi == null)
                {
                    NumberFormatInfo nfi = (NumberFormatInfo)CultureInfo.InvariantCulture.NumberFormat.Clone();
                    // Python spellings for infinities and NaN, so Str(double) and the %g/%f
                    // conversions print "inf", "-inf" and "nan".
                    nfi.PositiveInfinitySymbol = "inf";
                    nfi.NegativeInfinitySymbol = "-inf";
                    nfi.NaNSymbol = "nan";
                    s_nfi = nfi;
                }
                return s_nfi;
            }
        }

        /// <summary>
        /// Strings go through the checking Str(string), which can throw. Every other type,
        /// including null, goes to Text.
        /// </summary>
        public static string Str(object o)
        {
            string s = o as string;
            return s == null ? Text(o) : Str(s);
        }

        /// <summary>
        /// Converts without the encoding checks of Str(string): a string is returned as it is, null
        /// becomes "None", and the listed numeric types use invariant culture.
        /// </summary>
        internal static string Text(object o)
        {
            if (o == null)
                return "None";

            string s = o as string;
            if (s != null)
                return s;

            if (o is double)
                return Str((double)o);

            if (o is float)
                return Str((float)o);

            if (o is bool)
                return Str((bool)o);

            if (o is int)
                return Str((int)o);

            if (o is long)
            {
                long x = (long)o;
                return x.ToString(CultureInfo.InvariantCulture);
            }

            if (o is short)
            {
                short x = (short)o;
                return x.ToString(CultureInfo.InvariantCulture);
            }

            if (o is byte)
            {
                byte x = (byte)o;
                return x.ToString(CultureInfo.InvariantCulture);
            }

            if (o is uint)
            {
                uint x = (uint)o;
                return x.ToString(CultureInfo.InvariantCulture);
            }

            if (o is ulong)
            {
                ulong x = (ulong)o;
                return x.ToString(CultureInfo.InvariantCulture);
            }

            if (o is decimal)
            {
                decimal x = (decimal)o;
                return x.ToString(CultureInfo.InvariantCulture);
            }

            // Types not listed fall back to ToString. A null result becomes an empty string, not
            // "None".
            return o.ToString() ?? string.Empty;
        }

        /// <summary>
        /// Twelve significant digits, with ".0" added to whole values. Str(3.0): AdjustForG picks
        /// 'f' with precision 0, which gives "3", and the trailing-zero flag makes it "3.0".
        /// Str(0.1) gives "0.1".
        /// </summary>
        public static string Str(double x)
        {
            return new Formatter("%.12g", new object[] { x }, true).Format();
        }

        /// <summary>
        /// The float is widened to double first. Six significant digits hide widening noise: 0.1f
        /// becomes 0.10000000149011612, which "%.6g" trims back to "0.1".
        /// </summary>
        public static string Str(float x)
        {
            return new Formatter("%.6g", new object[] { (double)x }, true).Format();
        }

        public static string Str(int x)
        {
            return x.ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Python capitalisation, unlike bool.ToString in .NET.
        /// </summary>
        public static string Str(bool x)
        {
            return x ? "True" : "False";
        }

        /// <summary>
        /// Pure ASCII input is returned unchanged. Otherwise an exception is raised: characters
        /// above 0xFF raise UnicodeEncodeError, and anything else at 0x80 or above raises
        /// UnicodeDecodeError. For "café", 'é' is 0xE9, so the result is a decode error at position
        /// 3.
        /// </summary>
        public static string Str(string x)
        {
            if (x == null)
                return "None";

            // See if x contains anything outside of ASCII.
            bool outsideAscii = false;
            // The whole string is scanned without stopping early. Only characters strictly above
            // 128 set the flag.
            foreach (char ch in x)
                outsideAscii |= (ch > 128);

            // If x doesn't contain anything outside of ASCII then return x.
            if (!outsideAscii)
                return x;

            // Check to see if x can be encoded with Latin-1.
            for (int i = 0; i < x.Length; ++i)
            {
                // The encode check runs over the whole string before the decode check. A character
                // above 0xFF therefore wins even when a Latin-1 character comes before it.
                if (x[i] > 0xFF)
                    throw new UnicodeEncodeError(string.Format("'latin-1' codec can't encode character u'\\u{0:x4}' in position {1}: ordinal not in range(256)", (int)x[i], i));
            }

            // .NET has already decoded x from UTF-8 to UTF-16 so all we need to do is to check to see that everything is valid ASCII.
            for (int i = 0; i < x.Length; ++i)
            {
                // Characters above 0xFF were rejected above, so this reports the first character
                // in 0x80..0xFF.
                if (x[i] >= 0x80)
                    throw new UnicodeDecodeError(string.Format("'ascii' codec can't decode byte 0x{0:x2} in position {1}: ordinal not in range(128)", (int)x[i], i));
            }

            // This point will never be reached.
            return x;
        }

        /// <summary>
        /// Returns the shortest of the two forms that round-trips. If reparsing the "%.17g" text
        /// through Float gives back exactly x, that text is used. Otherwise .NET's "R" format is
        /// the fallback. NaN is handled first because NaN never equals itself, so the comparison
        /// below would always fail for it.
        /// </summary>
        public static string Repr(double x)
        {
            if (double.IsNaN(x))
                return "nan";

            // The trailing-zero flag makes whole values come out as, for example, "2.0".
            string s = new Formatter("%.17g", new object[] { x }, true).Format();
            if (Float(s) == x)
                return s;

            // Fallback output follows .NET's "R" conventions and not Python's.
            return x.ToString("R", CultureInfo.InvariantCulture);
        }

        public static string Repr(string s)
        {
            if (s == null)
                return "None";

            // When both quote kinds occur, the single quote is kept and is backslash-escaped in
            // the loop below.
            char quote = s.IndexOf('\'') >= 0 && s.IndexOf('"') < 0 ? '"' : '\'';
            StringBuilder buffer = new StringBuilder(s.Length + 3);   // A little extra room.
            // Only the prefix is decided here. The break stops at the first qualifying character.
            foreach (char ch in s)
            {
                if (ch >= 127)
                {
                    buffer.Append('u');
                    break;
                }
            }
            buffer.Append(quote);

            foreach (char ch in s)
            {
                // The quote escaped is the one chosen above, so the other quote character passes
                // through unescaped.
                if (ch == quote || ch == '\\')
                    buffer.Append('\\').Append(ch);
                else if (ch == '\t')
                    buffer.Append("\\t");
                else if (ch == '\n')
                    buffer.Append("\\n");
                else if (ch == '\r')
                    buffer.Append("\\r");
                else if (ch < ' ' || (ch >= 127 && ch <= 255))
                    buffer.Append("\\x").Append(((int)ch).ToString("x2", CultureInfo.InvariantCulture));
                else if (ch > 255)
                    buffer.Append("\\u").Append(((int)ch).ToString("x4", CultureInfo.InvariantCulture));
                else
                    buffer.Append(ch);
            }

            return buffer.Append(quote).ToString();
        }

        /// <summary>
        /// Joins item reprs as a Python list literal. An empty sequence gives "[]", and null items
        /// print as None.
        /// </summary>
        public static string Repr(IEnumerable<string> items)
        {
            StringBuilder buffer = new StringBuilder("[");
            bool first = true;

            foreach (string item in items)
            {
                if (!first)
                    buffer.Append(", ");

                buffer.Append(Repr(item));

                first = false;
            }

            return buffer.Append(']').ToString();
        }

        /// <summary>
        /// Python truthiness: null, false, numeric zero, empty strings and empty ICollections are
        /// false. Any other object, including those with unlisted types, is true.
        /// </summary>
        public static bool Truth(object o)
        {
            if (o == null)
                return false;

            if (o is bool)
                return (bool)o;

            if (o is int)
            {
                int x = (int)o;
                return x != 0;
            }

            if (o is long)
            {
                long x = (long)o;
                return x != 0L;
            }

            if (o is double)
            {
                double x = (double)o;
                // NaN is not equal to 0.0, so NaN counts as true, as it does in Python.
                return x != 0.0;
            }

            if (o is float)
            {
                float x = (float)o;
                return x != 0.0F;
            }

            if (o is short)
            {
                short x = (short)o;
                return x != 0;
            }

            if (o is byte)
            {
                byte x = (byte)o;
                return x != 0;
            }

            if (o is uint)
            {
                uint x = (uint)o;
                return x != 0;
            }

            if (o is ulong)
            {
                ulong x = (ulong)o;
                return x != 0;
            }

            if (o is decimal)
            {
                decimal x = (decimal)o;
                return x != 0;
            }

            string s = o as string;
            if (s != null)
                return s.Length > 0;

            // Covers arrays and non-generic collections. A type that implements only the generic
            // ICollection<T> falls through to true.
            ICollection c = o as ICollection;
            if (c != null)
                return c.Count > 0;

            return true;
        }

        /// <summary>
        /// Passes a non-null string through unchanged, so it can wrap concatenation operands that
        /// must not be None.
        /// </summary>
        public static string Cat(string s)
        {
            if (s == null)
                throw new TypeError("cannot concatenate 'str' and 'NoneType' objects");

            return s;
        }

        /// <summary>
        /// char.IsDigit accepts every Unicode decimal digit, not only '0'-'9'. Null and empty
        /// strings give false, as Python's isdigit does on "".
        /// </summary>
        public static bool IsDigit(string s)
        {
            if (string.IsNullOrEmpty(s))
                return false;

            foreach (char ch in s)
            {
                if (!char.IsDigit(ch))
                    return false;
            }

            return true;
        }

        // Performs primitive string formatting using C-style formatting rules as shown
        // here: http://docs.python.org/lib/typesseq-strings.html
        public static string Format(string fmt, params object[] args)
        {
            // Uses no trailing-zero rule, so "%.0f" of 3.0 gives "3", unlike Str.
            return new Formatter(fmt, args, false).Format();
        }

        /// <summary>
        /// Rounds halves away from zero, as Python 2 does: 2.5 gives 3 and -2.5 gives -3. .NET's
        /// default would give banker's rounding.
        /// </summary>
        public static double Round(double x)
        {
            return Math.Round(x, MidpointRounding.AwayFromZero);
        }

        /// <summary>
        /// Exact powers of ten for 0..15 digits. Larger counts use Math.Pow.
        /// </summary>
        private static readonly double[] s_roundPowersOfTen = new double[] { 1.0, 10.0, 100.0, 1000.0, 10000.0, 100000.0, 1e6, 1e7, 1e8, 1e9, 1e10, 1e11, 1e12, 1e13, 1e14, 1e15 };

        /// <summary>
        /// Scales, rounds halves away from zero, then scales back. Round(0.125, 2) gives 12.5, then
        /// 13, then 0.13. With negative digits the value is divided first: Round(1234.5, -2) gives
        /// 12.345, then 12, then 1200. NaN and infinities pass through unchanged.
        /// </summary>
        public static double Round(double x, int digits)
        {
            if (double.IsInfinity(x) || double.IsNaN(x))
                return x;

            double result;
            if (digits >= 0)
            {
                // The table index is the digit count. Counts past the table's end use Math.Pow.
                double powerOfTen = digits < s_roundPowersOfTen.Length ? s_roundPowersOfTen[digits] : Math.Pow(10.0, digits);
                result = Math.Round(x*powerOfTen, MidpointRounding.AwayFromZero)/powerOfTen;
            }
            else
            {
                // Negative digits index the table by magnitude, so -2 selects 100.0.
                double powerOfTen = -digits < s_roundPowersOfTen.Length ? s_roundPowersOfTen[-digits] : Math.Pow(10.0, -digits);
                result = Math.Round(x/powerOfTen, MidpointRounding.AwayFromZero)*powerOfTen;
            }

            // This can happen due to rounding, e.g. Round(+DoubleMax, -308).
            if (double.IsInfinity(result))
                throw new OverflowException("rounded value too large to represent");

            return result;
        }

        /// <summary>
        /// Parses like Python's float(). The infinity and NaN spellings are matched
        /// case-insensitively. A trailing NUL raises ValueError. Other text goes through
        /// invariant-culture double.Parse. Null, empty or malformed text raises ValueError, and
        /// overflow yields a signed infinity.
        /// </summary>
        public static double Float(string text)
        {
            if (text == null)
                throw new ValueError("float() argument must be a string or a number");

            double result;
            // This first match needs the whole text to be one of the spellings, with no
            // surrounding whitespace.
            string temp = text.ToLower();
            switch (temp)
            {
                case "inf": case "+inf": case "infinity": case "+infinity":
                    return double.PositiveInfinity;

                case "-inf": case "-infinity":
                    return double.NegativeInfinity;

                case "nan": case "+nan": case "-nan":
                    return double.NaN;

                default:
                    try
                    {
                        // ValueError is an ArgumentException, so the FormatException handler below
                        // lets it escape unchanged.
                        if (text.Length > 0 && text[text.Length-1] == '\0')
                            throw new ValueError("null byte in float literal");

                        // Deal with nan, inf, -inf, overflow, and underflow.
                        try
                        {
                            // A second match after trimming leading whitespace, so "  -inf" is
                            // recognised. Here only the short "inf" forms are matched, not
                            // "infinity".
                            temp = text.ToLowerInvariant().TrimStart();
                            switch (temp)
                            {
                                case "nan": case "+nan": case "-nan":
                                    return double.NaN;

                                case "inf": case "+inf":
                                    return double.PositiveInfinity;

                                case "-inf":
                                    return double.NegativeInfinity;
                            }

                            // NumberStyles.Float allows leading and trailing whitespace, a sign, a
                            // decimal point and an exponent, but not thousands separators.
                            result = double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture);

                            // Mono and .NET on Linux will parse "-0.0" as 0.0 even when using CultureInfo.InvariantCulture so...
                            if (result == 0.0 && text.TrimStart().StartsWith("-", StringComparison.Ordinal))
                                return -0.0;
                        }
                        catch (OverflowException)
                        {
                            // Reached where double.Parse reports overflow by throwing. The sign of
                            // the text decides which infinity is returned.
                            return text.TrimStart().StartsWith("-", StringComparison.Ordinal) ? double.NegativeInfinity : double.PositiveInfinity;
                        }
                    }
                    catch (FormatException)
                    {
                        // The message quotes the original text, not the lower-cased copy.
                        throw new ValueError("invalid literal for float(): " + text);
                    }
                    // Reached only after a successful parse, so result has been assigned.
                    break;
            }

            return result;
        }

        // Converts in int returning if the resulting conversion overflows (python actually converts to
        // long int and switches to that automatically but dealing with the combination of types is
        // icky in C# and rarely what we want).
        public static int Int(double x)
        {
            // The bounds accept every double whose truncation fits in int. 2147483647.9 gives
            // 2147483647, and -2147483648.9 gives -2147483648.
            if (double.IsNaN(x) || double.IsInfinity(x) || x >= 2147483648.0 || x <= -2147483649.0)
                throw new OverflowException("cannot convert float " + Str(x) + " to integer");

            // The cast truncates toward zero, as Python's int() does on floats.
            return (int)x;
        }

        public static int Int(string text)
        {
            int result;
            // Surrounding whitespace is trimmed and a leading sign is allowed. Decimal points,
            // exponents and separators are rejected. Null fails TryParse and reports an empty
            // literal.
            if (!int.TryParse(text == null ? null : text.Trim(), NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out result))
                throw new ValueError("invalid literal for int() with base 10: '" + text + "'");

            return result;
        }

        /// <summary>
        /// Python floor division rounds toward negative infinity. C# truncates, so the quotient is
        /// lowered by one when the division is inexact and the operand signs differ. For -7 and 2:
        /// C# gives -3 with remainder -1, so the result becomes -4.
        /// </summary>
        public static int FloorDiv(int x, int y)
        {
            if (y == 0)
                throw new DivideByZeroException("integer division or modulo by zero");

            int r = x/y;
            if (x%y != 0 && (x < 0) != (y < 0))
                --r;

            return r;
        }

        /// <summary>
        /// A zero divisor, including -0.0, raises DivideByZeroException instead of returning an
        /// infinity.
        /// </summary>
        public static double FloorDiv(double x, double y)
        {
            if (y == 0)
                throw new DivideByZeroException("float division by zero");

            return Math.Floor(x/y);
        }

        /// <summary>
        /// True division with Python's error on a zero divisor instead of IEEE infinity or NaN.
        /// </summary>
        public static double Div(double x, double y)
        {
            if (y == 0)
                throw new DivideByZeroException("float division by zero");

            return x/y;
        }

        /// <summary>
        /// Integer division takes Python 2 floor semantics, so Div(-7, 2) is -4.
        /// </summary>
        public static int Div(int x, int y)
        {
            return Py.FloorDiv(x, y);
        }

        /// <summary>
        /// The result takes the sign of the divisor, as in Python, and always satisfies FloorDiv(x,
        /// y) * y + Mod(x, y) == x.
        /// </summary>
        public static int Mod(int x, int y)
        {
            if (y == 0)
                throw new DivideByZeroException("integer division or modulo by zero");

            int r = x%y;
            // When the C# remainder's sign differs from the divisor's, one divisor is added. -7
            // mod 3: C# gives -1, which becomes 2. 7 mod -3: C# gives 1, which becomes -2.
            if (r != 0 && (r < 0) != (y < 0))
                r += y;

            return r;
        }

        /// <summary>
        /// Float modulo with a sign correction like the integer version's. -1.5 mod 1.0: C# gives
        /// -0.5, which becomes 0.5. A zero remainder keeps whatever sign C# produced.
        /// </summary>
        public static double Mod(double x, double y)
        {
            if (y == 0)
                throw new DivideByZeroException("float modulo");

            double r = x%y;
            if (r > 0 && y < 0)
                r += y;
            else if (r < 0 && y > 0)
                r += y;

            return r;
        }

        // Unfortunately both math.pow and ** map to this method in CLR (they have a different
        // meaning in python when dealing with special case values, e.g. python's math.pow(0, 0)
        // is 1 but with ** it's an error).
        public static double Pow(double x, double y)
        {
            // Deal with all the special cases, e.g. python math.pow(0.0, 0.0) is 1.0.
            if (x == 1.0 || y == 0.0)
                return 1.0;

            // NaN is checked only after the x == 1.0 and y == 0.0 shortcuts, so Pow(1.0, NaN) and
            // Pow(NaN, 0.0) both give 1.0.
            if (double.IsNaN(x) || double.IsNaN(y))
                return double.NaN;

            // Zero base: an odd integer exponent returns x itself, which keeps the sign of -0.0.
            // Other positive exponents, including +infinity, give +0.0. A -infinity exponent gives
            // +infinity. Any other negative exponent throws.
            if (x == 0.0)
            {
                if (y > 0.0)
                {
                    if (y%2.0 == 1.0)
                        return x;

                    return 0.0;
                }
                else if (double.IsNegativeInfinity(y))
                {
                    return double.PositiveInfinity;
                }
                else
                {
                    throw new DivideByZeroException("0.0 cannot be raised to a negative power");
                }
            }

            // For an infinite exponent the result depends only on |x| against 1. Larger magnitudes
            // go to infinity (or to zero for -infinity), -1 gives 1, and smaller magnitudes give
            // the opposite.
            if (double.IsPositiveInfinity(y))
            {
                if (x > 1.0 || x < -1.0)
                    return double.PositiveInfinity;

                if (x == -1.0)
                    return 1.0;

                return 0.0;
            }

            if (double.IsNegativeInfinity(y))
            {
                if (x > 1.0 || x < -1.0)
                    return 0.0;

                if (x == -1.0)
                    return 1.0;

                return double.PositiveInfinity;
            }

            // For a -infinity base, an odd integer exponent keeps the sign: -infinity for positive
            // y, -0.0 for negative y. Even or non-integer exponents give +infinity or +0.0.
            if (double.IsNegativeInfinity(x))
            {
                if (Math.Abs(y%2.0) == 1.0)     // 0,1 or -0,1
                    return y > 0.0 ? double.NegativeInfinity : -0.0;      // +,- Infinity

                return y > 0.0 ? double.PositiveInfinity : 0.0;   // +,- Infinity
            }

            // A negative finite base with a fractional exponent has no real result, so ValueError
            // is raised here before Math.Pow would return NaN.
            if (x < 0.0 && Math.Floor(y) != y)
                throw new ValueError("negative number cannot be raised to a fractional power");

            // CheckMath turns an overflow from finite inputs into OverflowException. Pow(10.0,
            // 400.0) raises "math range error".
            return CheckMath(x, y, Math.Pow(x, y));
        }

        /// <summary>
        /// The math.pow variant. It differs from Pow mainly for a zero base: a negative or
        /// -infinity exponent raises "math domain error" instead of dividing by zero, and the sign
        /// of zero is not kept.
        /// </summary>
        public static double MathPow(double v, double exp)
        {
            // Deal with deviations from .NET behavior mandated by POSIX.
            if (v == 1.0 || exp == 0.0)
                return 1.0;

            if (double.IsNaN(v) || double.IsNaN(exp))
                return double.NaN;

            // exp == 0.0 has already returned, so here a zero base with exp <= 0 always raises.
            if (v == 0.0)
            {
                if (exp > 0.0)
                    return 0.0;
                else throw new ValueError("math domain error");
            }

            if (double.IsPositiveInfinity(exp))
            {
                if (v > 1.0 || v < -1.0)
                    return double.PositiveInfinity;
                else if (v == -1.0)
                    return 1.0;
                else
                    return 0.0;
            }

            if (double.IsNegativeInfinity(exp))
            {
                if (v > 1.0 || v < -1.0)
                    return 0.0;
                else if (v == -1.0)
                    return 1.0;
                else
                    return double.PositiveInfinity;
            }

            // A negative base with a fractional exponent is not trapped above. Math.Pow returns
            // NaN for it, and CheckMath turns that into "math domain error".
            return CheckMath(v, exp, Math.Pow(v, exp));
        }

        /// <summary>
        /// Repeated multiplication in a checked context, so any intermediate overflow raises
        /// OverflowException. Pow(2, 31) overflows on the last step. A zero exponent gives 1,
        /// including for 0.
        /// </summary>
        public static int Pow(int x, int y)
        {
            if (y < 0)
                throw new ArgumentOutOfRangeException("y", "negative int exponent: use Pow(double, double)");

            int r = 1;
            for (int count = 0; count < y; ++count)
                r = checked(r*x);

            return r;
        }

        /// <summary>
        /// -0.0 is not below 0.0, so it reaches Math.Sqrt and returns -0.0. NaN also passes
        /// through.
        /// </summary>
        public static double Sqrt(double x)
        {
            if (x < 0.0)
                throw new ValueError("math domain error");

            return Math.Sqrt(x);
        }

        /// <summary>
        /// Handles a fixed set of strftime codes with invariant-culture names, so %a, %b and %p
        /// always print English text such as "Mon", "Jan" and "AM". Any other code raises
        /// ValueError. Literal text is copied as it is.
        /// </summary>
        public static string StrFTime(DateTime dt, string format)
        {
            StringBuilder buffer = new StringBuilder();

            for (int i = 0; i < format.Length; ++i)
            {
                char ch = format[i];
                // A '%' at the very end has no code after it and is copied literally by the else
                // branch.
                if (ch == '%' && i+1 < format.Length)
                {
                    char next = format[++i];
                    switch (next)
                    {
                        case 'a':
                            buffer.Append(dt.ToString("ddd", CultureInfo.InvariantCulture));
                            break;

                        case 'A':
                            buffer.Append(dt.ToString("dddd", CultureInfo.InvariantCulture));
                            break;

                        case 'b':
                            buffer.Append(dt.ToString("MMM", CultureInfo.InvariantCulture));
                            break;

                        case 'B':
                            buffer.Append(dt.ToString("MMMM", CultureInfo.InvariantCulture));
                            break;

                        case 'd':
                            buffer.Append(dt.ToString("dd", CultureInfo.InvariantCulture));
                            break;

                        case 'H':
                            buffer.Append(dt.ToString("HH", CultureInfo.InvariantCulture));
                            break;

                        case 'I':
                            buffer.Append(dt.ToString("hh", CultureInfo.InvariantCulture));
                            break;

                        case 'm':
                            buffer.Append(dt.ToString("MM", CultureInfo.InvariantCulture));
                            break;

                        case 'M':
                            buffer.Append(dt.ToString("mm", CultureInfo.InvariantCulture));
                            break;

                        case 'p':
                            buffer.Append(dt.ToString("tt", CultureInfo.InvariantCulture));
                            break;

                        case 'S':
                            buffer.Append(dt.ToString("ss", CultureInfo.InvariantCulture));
                            break;

                        case 'y':
                            buffer.Append(dt.ToString("yy", CultureInfo.InvariantCulture));
                            break;

                        case 'Y':
                            buffer.Append(dt.ToString("yyyy", CultureInfo.InvariantCulture));
                            break;

                        case '%':
                            buffer.Append('%');
                            break;

                        // Codes such as %j, %Z or %w are rejected rather than passed through.
                        default:
                            throw new ValueError("unsupported strftime code %" + next);
                    }
                }
                else
                {
                    buffer.Append(ch);
                }
            }

            return buffer.ToString();
        }

        // ---- Private Members ------------------------------------------------------------------
        private static readonly char[] s_zero = new char[] { '0' };

        /// <summary>
        /// Maps IEEE results to Python math errors. An infinite result from finite inputs raises
        /// OverflowException, and NaN from non-NaN inputs raises ValueError. When an input was
        /// already infinite or NaN, the result is returned unchanged.
        /// </summary>
        private static double CheckMath(double v0, double v1, double result)
        {
            if (double.IsInfinity(result))
            {
                if (!double.IsInfinity(v0) && !double.IsInfinity(v1))
                    throw new OverflowException("math range error");
            }
            else if (double.IsNaN(result))
            {
                if (!double.IsNaN(v0) && !double.IsNaN(v1))
                    throw new ValueError("math domain error");
            }

            return result;
        }

        /// <summary>
        /// Unlike Math.Sign, this separates -0.0 from 0.0. 1/-0.0 is -infinity, so -0.0 gives -1.
        /// NaN fails both comparisons and also gives -1.
        /// </summary>
        private static int Sign(double value)
        {
            if (value == 0)
                return double.IsPositiveInfinity(1/value) ? 1 : -1;
            else if (value > 0)
                return 1;
            else
                return -1;
        }

        /// <summary>
        /// Widens the listed numeric types and bool (true is 1.0) to double. For any other type,
        /// including uint and ulong, it reports false with d set to 0.
        /// </summary>
        private static bool TryToDouble(object o, out double d)
        {
            if (o is double)
            {
                d = (double)o;
                return true;
            }

            if (o is float)
            {
                d = (float)o;
                return true;
            }

            if (o is int)
            {
                d = (int)o;
                return true;
            }

            if (o is long)
            {
                d = (long)o;
                return true;
            }

            if (o is short)
            {
                d = (short)o;
                return true;
            }

            if (o is byte)
            {
                d = (byte)o;
                return true;
            }

            if (o is bool)
            {
                d = (bool)o ? 1.0 : 0.0;
                return true;
            }

            if (o is decimal)
            {
                d = (double)(decimal)o;
                return true;
            }

            d = 0;
            return false;
        }

        /// <summary>
        /// Integral types and bool are taken exactly. Finite doubles and floats are truncated
        /// toward zero by the long cast. NaN, infinities and unlisted types such as decimal report
        /// false.
        /// </summary>
        private static bool TryToInt(object o, out long v)
        {
            if (o is int)
            {
                v = (int)o;
                return true;
            }

            if (o is long)
            {
                v = (long)o;
                return true;
            }

            if (o is short)
            {
                v = (short)o;
                return true;
            }

            if (o is byte)
            {
                v = (byte)o;
                return true;
            }

            if (o is bool)
            {
                v = (bool)o ? 1 : 0;
                return true;
            }

            // The cast result is only meaningful within long's range. AppendInt diverts doubles
            // beyond that range to BigInteger before calling this.
            if (o is double)
            {
                double d = (double)o;
                if (!double.IsNaN(d) && !double.IsInfinity(d))
                {
                    v = (long)d;
                    return true;
                }
            }

            if (o is float)
            {
                float f = (float)o;
                if (!float.IsNaN(f) && !float.IsInfinity(f))
                {
                    v = (long)f;
                    return true;
                }
            }

            v = 0;
            return false;
        }

        // Very simple handling of C-style string formatting as described here: http://docs.python.org/lib/typesseq-strings.html
        private sealed class Formatter
        {
            private const int DefaultPrecision = 6;

            /// <summary>
            /// m_dataIndex starts at 0 and is never reset, so each Formatter consumes its arguments
            /// once. Every caller shown builds a fresh instance per call.
            /// </summary>
            public Formatter(string str, object[] data, bool trailingZeroAfterWholeFloat)
            {
                m_str = str;
                // A null argument array counts as one null argument. Py.Format("%s", null)
                // therefore prints "None" instead of failing the argument count.
                m_data = data ?? new object[1];
                m_trailingZeroAfterWholeFloat = trailingZeroAfterWholeFloat;
            }

            // Function: %[mapping key][conversion flags][field width][.precision][length_modifier]
            // This loosely matches C's rules with the real exception being that strings will ignore
            // flags, field width, and precision (in both C and Python those apply to strings as well, however
            // those are more general string formatting operations and are handled elsewhere).
            public string Format()
            {
                // Position of the '%' found on each pass of the loop.
                int i;

                // Starts from the beginning with a fresh buffer. m_index always points just past
                // the last character consumed.
                m_index = 0;
                m_buf = new StringBuilder(m_str.Length*2);

                // Text between conversions is copied verbatim. DoFormatCode then consumes the
                // conversion and leaves m_index after it.
                while ((i = m_str.IndexOf('%', m_index)) != -1)
                {
                    m_buf.Append(m_str, m_index, i - m_index);
                    m_index = i + 1;

                    DoFormatCode();
                }
                m_buf.Append(m_str, m_index, m_str.Length - m_index);

                // Leftover arguments are an error, as in Python. A format with no '%' and one
                // argument throws here.
                if (m_dataIndex != m_data.Length)
                    throw new ArgumentException("not all arguments converted during string formatting");

                return m_buf.ToString();
            }

            /// <summary>
            /// Handles one conversion starting just after a '%'. Flags, width, precision and length
            /// modifier are read in that fixed order, because each reader leaves m_curCh on the
            /// first character it did not use. "%%" takes no argument.
            /// </summary>
            private void DoFormatCode()
            {
                // A '%' at the very end of the format has no conversion character.
                if (m_index == m_str.Length)
                    throw new ValueError("incomplete format, expected format character at index " + m_index);

                m_curCh = m_str[m_index++];
                if (m_curCh == '%')
                {
                    m_buf.Append('%');
                    return;
                }

                // Options are reset for each conversion, so flags never carry over to the next
                // one.
                m_opts = new Settings();

                ReadConversionFlags();
                ReadMinimumFieldWidth();
                ReadPrecision();
                ReadLengthModifier();

                // Arguments are taken strictly left to right. There is no '*' width or mapping
                // key, so every conversion other than "%%" uses exactly one argument.
                if (m_dataIndex >= m_data.Length)
                    throw new ArgumentException("not enough arguments for format string");

                m_opts.Value = m_data[m_dataIndex++];
                WriteConversion();
            }

            /// <summary>
            /// Reads any number of flag characters in any order. Each recognised flag advances
            /// m_curCh, and the loop stops on the first character that is not a flag.
            /// </summary>
            private void ReadConversionFlags()
            {
                bool read;

                do
                {
                    read = true;

                    switch (m_curCh)
                    {
                        case '#':
                            m_opts.AltForm = true;
                            break;

                        // '-' wins over '0' in either order: it clears ZeroPad here, and a later
                        // '0' is ignored while LeftAdj is set.
                        case '-':
                            m_opts.LeftAdj = true;
                            m_opts.ZeroPad = false;
                            break;

                        case '0':
                            if (!m_opts.LeftAdj)
                                m_opts.ZeroPad = true;
                            break;

                        // '+' wins over ' ' in the same way, so "% +d" and "%+ d" both print a
                        // plus sign.
                        case '+':
                            m_opts.SignChar = true;
                            m_opts.Space = false;
                            break;

                        case ' ':
                            if (!m_opts.SignChar)
                                m_opts.Space = true;
                            break;

                        default:
                            read = false;
                            break;
                    }

                    // Reads past a flag so the next switch pass, or the width reader, sees the
                    // following character.
                    if (read)
                        m_curCh = m_str[m_index++];
                }
                while (read);
            }

            /// <summary>
            /// Reads a run of decimal digits starting at m_curCh and leaves m_curCh on the first
            /// character after them. "%12d" gives 1, then 12, and stops on 'd'. Without a digit it
            /// returns 0, which the callers treat as no width.
            /// </summary>
            private int ReadNumber()
            {
                int value = 0;

                if (char.IsDigit(m_curCh))
                {
                    value = 0;
                    // Digits are taken only while a further character follows, so m_index never
                    // runs past the end of the string.
                    while (char.IsDigit(m_curCh) && m_index < m_str.Length)
                    {
                        value = 10*value + (m_curCh - '0');
                        m_curCh = m_str[m_index++];
                    }
                }

                return value;
            }

            private void ReadMinimumFieldWidth()
            {
                m_opts.FieldWidth = ReadNumber();
            }

            /// <summary>
            /// A '.' with no digits after it gives precision 0, as in C. Without a '.', Precision
            /// is -1, which means unspecified. Callers test for that value.
            /// </summary>
            private void ReadPrecision()
            {
                if (m_curCh == '.')
                {
                    m_curCh = m_str[m_index++];

                    m_opts.Precision = ReadNumber();
                    // Caps the precision; for example "%.200f" raises OverflowException here
                    // before anything is written.
                    if (m_opts.Precision > 116)
                        throw new OverflowException("formatted integer is too long (precision too large?)");
                }
                else
                {
                    m_opts.Precision = -1;
                }
            }

            /// <summary>
            /// h, l and L are accepted for C compatibility and skipped. They do not change how the
            /// argument is converted.
            /// </summary>
            private void ReadLengthModifier()
            {
                switch (m_curCh)
                {
                    case 'h':
                    case 'l':
                    case 'L':
                        m_curCh = m_str[m_index++];
                        break;
                }
            }

            // valid options are: di (e|E|f|F|g|G) s r
            private void WriteConversion()
            {
                switch (m_curCh)
                {
                    case 'd':
                    case 'i':
                    // 'u' is treated as a signed decimal, like 'd' and 'i'.
                    case 'u':
                        AppendInt();
                        break;

                    case 'e':
                    case 'E':
                    case 'f':
                    case 'F':
                    case 'g':
                    case 'G':
                        AppendFloat(m_curCh);
                        break;

                    case 's':
                        // %s uses Text, so non-ASCII strings pass through without the codec checks
                        // that Str(string) performs.
                        AppendString(Text(m_opts.Value));
                        break;

                    case 'r':
                        // %r applies Repr only to doubles and strings. Other values print as they
                        // would with %s.
                        if (m_opts.Value is double)
                            AppendString(Repr((double)m_opts.Value));
                        else if (m_opts.Value is string)
                            AppendString(Repr((string)m_opts.Value));
                        else
                            AppendString(Text(m_opts.Value));
                        break;

                    // Python also can take an 'x' and 'X' operators, however we don't use these
                    // and it's pretty icky to specify the C semantics in C#.

                    default:
                        throw new ValueError(string.Format("unsupported format character '{0}' (0x{1:X}) at index {2}", m_curCh, (int)m_curCh, m_index - 1));
                }
            }

            /// <summary>
            /// Converts the argument to an integer value and picks a padding path. Floats are
            /// truncated toward zero, so "%d" of 3.9 gives "3". Values that are not numeric raise
            /// ArgumentException.
            /// </summary>
            private void AppendInt()
            {
                object val;
                bool fPos;

                if (m_opts.Value is double || m_opts.Value is float)
                {
                    double d;
                    // 9.223372036854776e18 is long's range limit as a double. Finite values at or
                    // beyond it become BigInteger, because the long cast in TryToInt is not
                    // meaningful there.
                    if (TryToDouble(m_opts.Value, out d) && !double.IsInfinity(d) && (d >= 9.223372036854776e18 || d < -9.223372036854776e18))
                    {
                        val = new BigInteger(d);    // we need to convert to int so that AppendNumeric works correctly
                        fPos = d >= 0.0;
                    }
                    else
                    {
                        long i;
                        if (!TryToInt(m_opts.Value, out i))
                            throw new ArgumentException("int argument required");

                        // Results that fit in 32 bits are boxed as int, and others stay long. The
                        // 'D' format prints either one.
                        val = i >= -(1L << 31) && i <= (1L << 31) - 1 ? (object)(int)i : (object)i;
                        fPos = i >= 0;
                    }
                }
                else
                {
                    long i;
                    if (!TryToInt(m_opts.Value, out i))
                        throw new ArgumentException("int argument required");

                    val = i >= -(1L << 31) && i <= (1L << 31) - 1 ? (object)(int)i : (object)i;
                    fPos = i >= 0;
                }

                // A left-adjusted conversion ignores precision. A positive precision otherwise
                // takes over the field width and acts as a minimum digit count.
                if (m_opts.LeftAdj)
                    AppendLeftAdj(val, fPos, 'D');
                else if (m_opts.Precision > 0)
                {
                    // One extra column is reserved for a sign or space. "%.3d" of 7 gives "007".
                    // For -7 the width is 4: .NET gives "-0007", and AppendZeroPad drops one zero
                    // to give "-007".
                    m_opts.FieldWidth = m_opts.Space || m_opts.SignChar || !fPos ? m_opts.Precision + 1 : m_opts.Precision;
                    AppendZeroPad(val, fPos, 'D');
                }
                else if (m_opts.ZeroPad)
                    AppendZeroPad(val, fPos, 'D');
                else
                    AppendNumeric(val, fPos, 'D');
            }

            /// <summary>
            /// Resolves 'g'/'G' into an 'e' or 'f' conversion and rewrites Precision to the number
            /// of fractional digits to print. Trailing zeros are removed, as %g requires. Other
            /// conversion types and non-finite values pass through unchanged.
            /// </summary>
            private char AdjustForG(char type, double v)
            {
                switch (type)
                {
                    case 'G':
                    case 'g':
                        // C takes NaN and inf to mean that the precision is zero.
                        if (double.IsNaN(v) || double.IsInfinity(v))
                            return type;

                        double mag = Math.Abs(v);
                        // Exponent form is used for nonzero magnitudes below 1e-4, or at least 10
                        // to the power of precision. With the default 6, 1234567.0 uses 'e' and
                        // 123456.0 uses 'f'.
                        if ((v != 0.0 && mag < 0.0001) || mag >= Math.Pow(10.0, m_opts.Precision))
                        {
                            // %g precision counts significant digits, and E notation already shows
                            // one digit before the point, so one fewer is requested after it.
                            int exp = m_opts.Precision - 1;
                            string t = mag.ToString("E" + exp, CultureInfo.InvariantCulture);
                            // Trailing zeros are trimmed from the mantissa. For 1e20 at precision
                            // 12, "1.00000000000E+020" becomes "1.", so the precision becomes 0.
                            string mantissa = t.Substring(0, t.IndexOf('E')).TrimEnd(s_zero);
                            // The length minus two ("d.") is the number of mantissa digits after
                            // the point that survive trimming.
                            m_opts.Precision = Math.Max(mantissa.Length - 2, 0);

                            type = type == 'G' ? 'E' : 'e';
                        }
                        else
                        {
                            // The overshoot here is to handle numbers like 99.999999999999992 where our
                            // precision is 15 and F's default precision is 6 (and the same situation
                            // repeats down to 0.0001). Note that we would rather not have the overshoot
                            // because it results in numbers being rounded unnecessarily and also because
                            // it changes the precision of numbers like 0.00010000000000000002 (formatted
                            // with %.15g) from 20 digits after the decimal point down to 4.
                            //
                            // Unfortunately we can't remove the overshoot because formatting
                            // 1.0000000000000001 with %.15g produces 1.00000000000000 in Python and with
                            // the overshoot 1.
                            int precision = m_opts.Precision;
                            // Magnitudes below 0.1 have leading fractional zeros that are not
                            // significant digits, so up to three extra places are added to keep
                            // them.
                            if (mag < 0.001)
                                precision += 3;
                            else if (mag < 0.01)
                                precision += 2;
                            else if (mag < 0.1)
                                precision += 1;

                            // s1 holds the fixed form with its trailing zeros stripped. Its
                            // fractional length decides the final precision below.
                            string s1 = mag.ToString("F" + precision, CultureInfo.InvariantCulture).TrimEnd(s_zero);

                            // However if there were many "significant" digits after the decimal point that were rounded
                            // away, e.g. 4.7800000000000002, then we'd like to use exact formatting.
                            bool shouldUseF = true;
                            // Past 15 places the 'G' rendering is also tried. If it keeps more
                            // characters, it is used and the type stays 'g'/'G' instead of 'f'.
                            if (precision > 15)
                            {
                                string s0 = mag.ToString("G" + precision, CultureInfo.InvariantCulture).TrimEnd(s_zero);
                                if (s0.Length > s1.Length)
                                {
                                    s1 = s0;
                                    shouldUseF = false;
                                }
                            }

                            // Fractional digits that remain after trimming.
                            string temp = s1.Substring(s1.IndexOf('.') + 1);
                            if (mag < 1.0)
                            {
                                m_opts.Precision = temp.Length;
                            }
                            else
                            {
                                // For magnitudes of 1 or more, integer digits count toward the
                                // precision. 3.0 at precision 12 has 1 integer digit and 0
                                // remaining fractional digits, so it prints with precision 0.
                                var numDigits = 1 + (int)Math.Log10(mag);
                                m_opts.Precision = Math.Min(m_opts.Precision - numDigits, temp.Length);
                            }

                            if (shouldUseF)
                                type = type == 'G' ? 'F' : 'f';
                        }
                        break;
                }

                return type;
            }

            /// <summary>
            /// Prints a numeric argument as a float. It settles the precision and resolves %g,
            /// stores the precision in Nfi, and writes through the padding path chosen by the
            /// flags. It then repairs the minus sign of values that round to zero and applies the
            /// '#' decimal point.
            /// </summary>
            private void AppendFloat(char type)
            {
                double v;
                if (!Py.TryToDouble(m_opts.Value, out v))
                    throw new ArgumentException("float argument required");

                bool forceDot = false;
                // An explicit precision is kept, capped at 50. '#' with precision 0 forces a
                // decimal point. '#' with no precision means precision 0 plus a forced point.
                // Otherwise the precision is 6, as in C.
                if (m_opts.Precision != -1)
                {
                    if (m_opts.Precision == 0 && m_opts.AltForm)
                        forceDot = true;

                    if (m_opts.Precision > 50)
                        m_opts.Precision = 50;
                }
                else if (m_opts.AltForm)
                {
                    m_opts.Precision = 0;
                    forceDot = true;
                }
                else
                {
                    m_opts.Precision = DefaultPrecision;
                }

                type = AdjustForG(type, v);
                // The 'f' and 'F' formats used without an explicit precision, by AppendLeftAdj,
                // AppendZeroPadFloat and AppendNumeric's sign path, take their decimal count from
                // NumberDecimalDigits.
                Nfi.NumberDecimalDigits = m_opts.Precision;

                if (m_opts.LeftAdj)
                {
                    AppendLeftAdj(v, Sign(v) >= 0, type);
                }
                else if (m_opts.ZeroPad)
                {
                    AppendZeroPadFloat(v, type);
                }
                else
                {
                    AppendNumeric(v, Sign(v) >= 0, type);
                }

                // Applies when the value is negative and above -1, including -0.0, and the buffer
                // does not start with '-'. FixupFloatMinus then restores the sign if the printed
                // digits are all zero.
                if (Sign(v) < 0 && v > -1 && m_buf[0] != '-')
                    FixupFloatMinus();

                // Runs last, so the point goes after any padding and sign repair.
                if (forceDot)
                    FixupAltFormDot(v);
            }

            /// <summary>
            /// Appends the point that '#' forces on finite values. When a field width was given,
            /// one pad character ('0' or space) after any leading signs is removed to keep the
            /// width. "%#5.0f" of 3 turns "    3." into "   3.".
            /// </summary>
            private void FixupAltFormDot(double v)
            {
                // Python forces the addition of a decimal point but does
                // not append a 0 unless the field width dictates it.
                if (!double.IsInfinity(v) && !double.IsNaN(v))
                    m_buf.Append('.');

                if (m_opts.FieldWidth == 0)
                    return;

                for (int i = 0; i < m_buf.Length; ++i)
                {
                    if (m_buf[i] == ' ' || m_buf[i] == '0')
                    {
                        m_buf.Remove(i, 1);
                        break;
                    }
                    else if (m_buf[i] != '-' && m_buf[i] != '+')
                    {
                        break;
                    }
                }
            }

            /// <summary>
            /// Restores a minus sign on output that shows only zeros, points and spaces. With a
            /// field width, it either prepends '-' and drops one trailing space (left-adjusted
            /// text), or overwrites the last leading space. "   0.0" becomes "  -0.0". Without a
            /// width, '-' is simply prepended.
            /// </summary>
            private void FixupFloatMinus()
            {
                bool zero = true;
                // Any other character, such as a nonzero digit or an existing sign, means the text
                // is not a bare zero and is left unchanged.
                for (int i = 0; i < m_buf.Length; ++i)
                {
                    if (m_buf[i] != '.' && m_buf[i] != '0' && m_buf[i] != ' ')
                    {
                        zero = false;
                        break;
                    }
                }

                if (!zero)
                    return;

                if (m_opts.FieldWidth != 0)
                {
                    // A trailing space means left-adjusted padding, so a space at the end is
                    // traded for the sign at the front.
                    if (m_buf[m_buf.Length-1] == ' ')
                    {
                        m_buf.Insert(0, "-");
                        m_buf.Remove(m_buf.Length-1, 1);
                    }
                    else
                    {
                        // Finds the first non-space character. The sign goes into the pad position
                        // just before it, or over the first character when there is no padding.
                        int i = 0;
                        while (m_buf[i] == ' ')
                            ++i;

                        if (i > 0)
                            --i;

                        m_buf[i] = '-';
                    }
                }
                else
                {
                    m_buf.Insert(0, "-");
                }
            }

            // Note that unlike Python the plus sign appears directly before the first digit and not
            // the sign character and that for floats numbers like +0.0 and -0.0 will never
            // appear.
            private void AppendZeroPad(object val, bool fPos, char format)
            {
                // Zero padding for integers through .NET's "D<width>". A non-negative value with
                // '+' or ' ' puts the sign over the leading zero when there is one, so "%+05d" of
                // 42 turns "00042" into "+0042".
                if (fPos && (m_opts.SignChar || m_opts.Space))
                {
                    string temp = string.Format(Nfi, "{0:" + format.ToString() + m_opts.FieldWidth + "}", val);
                    char ch = m_opts.SignChar ? '+' : ' ';

                    // If there is no leading zero to replace, the sign is prepended and the text
                    // grows by one.
                    if (temp[0] == '0' && temp.Length > 1)
                        temp = ch + temp.Substring(1);
                    else
                        temp = ch + temp;

                    m_buf.Append(temp);
                }
                else
                {
                    // .NET pads negative values with zeros to the width without counting the sign.
                    // "%05d" of -42 gives "-00042", and one zero is dropped below to give "-0042".
                    string temp = string.Format(Nfi, "{0:" + format.ToString() + m_opts.FieldWidth + "}", val);
                    if (temp[0] == '-')
                    {
                        m_buf.Append("-");
                        if (temp[1] != '0')
                            m_buf.Append(temp.Substring(1));
                        else
                            m_buf.Append(temp.Substring(2));
                    }
                    else
                        m_buf.Append(temp);
                }
            }

            // .NET doesn't zero pad floats.
            private void AppendZeroPadFloat(double val, char format)
            {
                // -0.0 compares equal to 0.0, so it takes this branch too.
                if (val >= 0.0)    // Python considers +0.0 and -0.0 as different values, .NET does not
                {
                    // Zeros are inserted in front of the formatted text up to the field width.
                    // "%+07.2f" of 3.14159 gives "3.14", then "0003.14", and the sign step below
                    // makes "+003.14".
                    StringBuilder result = new StringBuilder(val.ToString(format.ToString(), Nfi));
                    if (result.Length < m_opts.FieldWidth)
                        result.Insert(0, new string('0', m_opts.FieldWidth - result.Length));

                    if (m_opts.SignChar || m_opts.Space)
                    {
                        char ch = m_opts.SignChar ? '+' : ' ';
                        // The leading zero is replaced by the sign unless it is the "0" in front
                        // of the point, as in "0.5". In that case the sign is prepended.
                        if (result[0] == '0' && result[1] != '.')
                            result[0] = ch;
                        else
                            result.Insert(0, ch);
                    }

                    m_buf.Append(result);
                }
                else
                {
                    // For negatives, zeros are inserted after the '-'. "%07.2f" of -3.14159 gives
                    // "-3.14", which becomes "-003.14".
                    StringBuilder result = new StringBuilder(val.ToString(format.ToString(), Nfi));
                    if (result.Length < m_opts.FieldWidth)
                        result.Insert(1, new string('0', m_opts.FieldWidth - result.Length));

                    m_buf.Append(result);
                }
            }

            // Note that the plus sign appears directly before the first digit and not
            // the sign character and that for floats numbers like +0.0 and -0.0 will never
            // appear.
            //
            // .NET also doesn't produce the same number of digits for exponents, uses
            // capital E instead of lower case, etc.
            //
            // .NET also removes the trailing '.' in some cases but Python always has the '.'
            //
            // .NET always prefixes exponents with a 0 when using 3 after the E, but Python does this
            // only in certain circumstances, e.g. it does this for %f but not %e. (note that .NET 4.0 introduces
            // the ability to control this).
            private void AppendNumeric(object val, bool fPos, char format)
            {
                // Writes a number right-aligned in the field with spaces. Precision is appended to
                // the .NET format string when one is set. For e/E, the three-digit exponents that
                // .NET produces are trimmed.
                bool isExp = format == 'e' || format == 'E';
                // In the sign path the format carries no precision, so 'f' falls back to
                // NumberDecimalDigits. The sign is added before the width check so that it counts
                // toward the width.
                if (fPos && (m_opts.SignChar || m_opts.Space))
                {
                    string temp = (m_opts.SignChar ? "+" : " ") + string.Format(Nfi, "{0:" + format.ToString() + "}", val);

                    if (temp.Length < m_opts.FieldWidth)
                        m_buf.Append(' ', m_opts.FieldWidth - temp.Length);   // pad on the left to fit in the field

                    m_buf.Append(temp);
                }
                else if (m_opts.Precision == -1)
                {
                    // Reached by integers with no precision. The composite alignment
                    // "{0,width:...}" right-aligns with spaces.
                    m_buf.AppendFormat(Nfi, "{0," + m_opts.FieldWidth + ":" + format.ToString() + "}", val);
                }
                else if (m_opts.Precision < 100)
                {
                    // Right-aligned to the field width with an explicit precision. The exponent is
                    // tidied only for e/E output.
                    string temp = string.Format(Nfi, "{0," + m_opts.FieldWidth + ":" + format.ToString() + m_opts.Precision + "}", val);
                    if (isExp)
                        m_buf.Append(RemoveExponentPaddingZero(temp));
                    else
                        m_buf.Append(temp);
                }
                else
                {
                    // Pads digits with zeros up to the precision and then with spaces up to the
                    // width, without using the composite alignment.
                    StringBuilder temp = new StringBuilder();
                    temp.AppendFormat("{0:" + format.ToString() + "}", val);
                    if (temp.Length < m_opts.Precision)
                        temp.Insert(0, new string('0', m_opts.Precision - temp.Length));

                    if (temp.Length < m_opts.FieldWidth)
                        temp.Insert(0, new string(' ', m_opts.FieldWidth - temp.Length));

                    m_buf.Append(temp.ToString());
                }

                // Only Formatters built with the flag (Str and Repr) add ".0". "%.0f" through
                // Py.Format stays "3".
                if (m_trailingZeroAfterWholeFloat && (format == 'f' || format == 'F'))
                {
                    if (m_opts.Precision == 0)
                        m_buf.Append(".0");
                }
            }

            /// <summary>
            /// Drops the leading zero that .NET adds to a three-digit exponent: "1.5e+020" becomes
            /// "1.5e+20". An exponent whose first digit is not zero, such as e+100, is kept.
            /// </summary>
            private static string RemoveExponentPaddingZero(string val)
            {
                // Checks that the third character from the end is '0' and that it follows either
                // "e+"/"e-" or a bare 'e'.
                if (val[val.Length - 3] == '0' &&
                    ((val[val.Length - 5] == 'e' || val[val.Length - 5] == 'E') &&
                     (val[val.Length - 4] == '+' || val[val.Length - 4] == '-') ||
                     (val[val.Length - 4] == 'e' || val[val.Length - 4] == 'E')))
                {
                    return val.Substring(0, val.Length - 3) + val.Substring(val.Length - 2, 2);
                }
                else
                {
                    return val;
                }
            }

            /// <summary>
            /// Left-adjusted output: the number is formatted with no precision in the format
            /// string, a sign or space is added for non-negative values, and spaces are added on
            /// the right up to the field width.
            /// </summary>
            private void AppendLeftAdj(object val, bool fPos, char type)
            {
                // 'f' output here uses the precision stored in Nfi by AppendFloat. 'D' output has
                // no minimum digit count, so integer precision has no effect.
                string temp = string.Format(Nfi, "{0:" + type.ToString() + "}", val);
                if (fPos)
                {
                    if (m_opts.SignChar)
                        temp = "+" + temp;

                    else if (m_opts.Space)
                        temp = " " + temp;
                }

                m_buf.Append(temp);
                if (temp.Length < m_opts.FieldWidth)
                    m_buf.Append(' ', m_opts.FieldWidth - temp.Length);
            }

            // No conversions are done on the input args.
            private void AppendString(string s)
            {
                // A precision truncates the string, then the width pads it on the left or, with
                // '-', on the right. "%-5.2s" of "hello" gives "he   ".
                if (m_opts.Precision != -1 && s.Length > m_opts.Precision)
                    s = s.Substring(0, m_opts.Precision);

                if (!m_opts.LeftAdj && m_opts.FieldWidth > s.Length)
                    m_buf.Append(' ', m_opts.FieldWidth - s.Length);

                m_buf.Append(s);

                if (m_opts.LeftAdj && m_opts.FieldWidth > s.Length)
                    m_buf.Append(' ', m_opts.FieldWidth - s.Length);
            }

            /// <summary>
            /// Options for one conversion, rebuilt by DoFormatCode each time. Precision -1 means
            /// unspecified, and FieldWidth 0 means no width.
            /// </summary>
            private struct Settings
            {
                public bool AltForm;
                public bool ZeroPad;
                public bool LeftAdj;
                public bool Space;
                public bool SignChar;
                public int FieldWidth;
                /// <summary>
                /// After AppendFloat this holds the final number of fractional digits, which may
                /// differ from what the format asked for.
                /// </summary>
                public int Precision;
                public object Value;
            }

            // State.
            private readonly string m_str;
            /// <summary>
            /// Arguments in the order the conversions consume them.
            /// </summary>
            private readonly object[] m_data;
            /// <summary>
            /// Index of the next argument to consume. At the end of Format it must equal
            /// m_data.Length.
            /// </summary>
            private int m_dataIndex;
            /// <summary>
            /// When true, a float printed as 'f'/'F' with precision 0 gets ".0" appended.
            /// </summary>
            private readonly bool m_trailingZeroAfterWholeFloat;

            // State that cannot be made into locals easily during Format.
            private int m_index;
            /// <summary>
            /// The character under examination. The readers advance it together with m_index.
            /// </summary>
            private char m_curCh;
            /// <summary>
            /// Options of the conversion in progress. It is a struct, so assigning a new Settings
            /// clears every option at once.
            /// </summary>
            private Settings m_opts;
            /// <summary>
            /// Output under construction. FixupFloatMinus and FixupAltFormDot scan and edit it from
            /// its start.
            /// </summary>
            private StringBuilder m_buf;
        }
    }
}
