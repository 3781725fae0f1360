/*
 * Parses a string into enum type TEnum, returning the zero-valued default whenever Enum.TryParse
 * rejects the text.
 */
using System;

namespace Welvoro.Comm.Utils
{
    public static class EnumUtils
    {
        public static TEnum ParseEnum<TEnum>(this string value, TEnum eobj) where TEnum : struct, IConvertible
        {
            TEnum tmpResult;
            if (Enum.TryParse(value, out tmpResult))
                return tmpResult;
            return new TEnum();
        }
    }
}
