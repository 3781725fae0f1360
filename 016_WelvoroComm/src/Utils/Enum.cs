using System;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Typed helpers for an enum type T.
    /// </summary>
    public static class Enum<T> where T : struct
    {
        /// <summary>
        /// Parses a member name or number. When throwOnError is false a value that does not parse
        /// gives default(T) instead of an exception.
        /// </summary>
        public static T Parse(string value, bool ignoreCase, bool throwOnError)
        {
            if (!throwOnError)
            {
                T result;
                return Enum.TryParse<T>(value, ignoreCase, out result) ? result : default(T);
            }
            return (T)Enum.Parse(typeof(T), value, ignoreCase);
        }

        public static string ToString(T value)
        {
            return Enum.GetName(typeof(T), value) ?? value.ToString();
        }
    }
}
