using System;
using System.ComponentModel;
using System.Globalization;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;

using Welvoro.Graphics.Base;

namespace Welvoro.Comm.Graphics.Geometry
{
    /// <summary>
    /// GraphicsColorConverter changes graphics colors to/from strings
    /// for property editing.
    /// </summary>
    internal class GraphicsColorConverter : TypeConverter
    {
        /// <summary>
        /// Return a collection of properties for the given value.
        /// </summary>
        /// <param name="context">Formatting context.</param>
        /// <param name="value">Object that should provide properties.</param>
        /// <param name="filter">Filter to apply on properties.</param>
        /// <returns>A collection of properties for the type converter.</returns>
        public override PropertyDescriptorCollection GetProperties(ITypeDescriptorContext context, Object value, Attribute[] filter)
        {
            // Exposes the value's own properties, so a property grid can expand the color into its
            // members.
            return TypeDescriptor.GetProperties(value, filter);
        }

        /// <summary>
        /// Determine based on context if GetProperties should be called.
        /// </summary>
        /// <param name="context">Formmatting context.</param>
        /// <returns>True if should call GetProperties.</returns>
        public override bool GetPropertiesSupported(ITypeDescriptorContext context)
        {
            // Always true, so editors always call GetProperties.
            return true;
        }

        /// <summary>
        /// Determine if conversion from a type is possible.
        /// </summary>
        /// <param name="context">Formatting context.</param>
        /// <param name="t">Type to convert from.</param>
        /// <returns>True if can convert from the type.</returns>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type t)
        {
            // Strings are accepted in addition to whatever the base converter allows.
            if (t == typeof(string))
                return true;

            return base.CanConvertFrom(context, t);
        }

        /// <summary>
        /// Convert from a string.
        /// </summary>
        /// <param name="context">Formatting context.</param>
        /// <param name="info">Cultural information.</param>
        /// <param name="value">Value to convert from.</param>
        /// <returns>The string itself.</returns>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo info, Object value)
        {
            // A string is returned as it is, not parsed into a color.
            if (value is string)
            {
                try
                {
                    return (string) value;
                }
                catch
                {
                }

                throw new ArgumentException("Can not convert '" + (string) value + "' to color.");
            }

            return base.ConvertFrom(context, info, value);
        }

        /// <summary>
        /// Convert from a color to another type.
        /// </summary>
        /// <param name="context">Formatting context.</param>
        /// <param name="culture">Cultural Information.</param>
        /// <param name="value">Value to convert from.</param>
        /// <param name="destType">Destination type to convert to.</param>
        /// <returns>A conversion of the color into the requested type.</returns>
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, Object value, Type destType)
        {
            // Only Color-to-Color passes through unchanged. All other pairs fall to the base
            // converter.
            if ((destType == typeof(Color)) && (value is Color))
            {
                return value;
            }

            return base.ConvertTo(context, culture, value, destType);
        }
    }
}
