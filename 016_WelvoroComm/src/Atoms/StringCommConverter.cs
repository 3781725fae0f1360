/*
 * Type converter that passes string values through unchanged in both directions and exposes a
 * value's own properties for browsing; conversions involving other types fall back to the base
 * TypeConverter.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using System;

namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// Converts strings to strings and back.
    /// </summary>
    internal class StringCommConverter : System.ComponentModel.TypeConverter
    {
        public override System.ComponentModel.PropertyDescriptorCollection GetProperties(System.ComponentModel.ITypeDescriptorContext context,
            object value, Attribute[] filter)
        {
            // Properties are read from the value itself, filtered by the given attributes;
            // GetPropertiesSupported returns true so callers ask for them.
            return System.ComponentModel.TypeDescriptor.GetProperties(value, filter);
        }
        public override bool GetPropertiesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type t)
        {
            if (t == typeof(string)) return true;
            return base.CanConvertFrom(context, t);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo info,
            object value)
        {
            if (value is string)
            {
                try
                {
                    return value;
                }
                catch { }
                throw new ArgumentException("Can not convert '" + (string)value + "' to string.");
            }

            // Non-string input goes to the base converter, which throws when it cannot convert.
            return base.ConvertFrom(context, info, value);
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture,
            object value, Type destType)
        {
            // Only a string value requested as string is returned as is; every other pair goes to
            // the base converter.
            if (destType == typeof(string) && value is string) return value;
            return base.ConvertTo(context, culture, value, destType);
        }
    }
}
