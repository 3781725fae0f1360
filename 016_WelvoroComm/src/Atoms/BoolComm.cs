using System;
using System.ComponentModel;

using Welvoro.Comm.Base;

namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A comm object to hold boolean data.
    /// </summary>
    public class BoolComm : AtomComm<bool>
    {
        /// <summary>
        /// The General type of the object.
        /// </summary>
        [Category("BoolComm")]
        [Description("The general type of the object.")]
        public override FieldTypes FieldType
        {
            // The field type is fixed at Boolean regardless of value.
            get { return FieldTypes.Boolean; }
        }
        /// <summary>
        /// Basic construction constructor for FALSE VALUE
        /// </summary>
        public BoolComm()
            : this(false)
        {
        }
        /// <summary>
        /// Valid construction constructor.
        /// </summary>
        /// <param name="val">The value</param>
        public BoolComm( bool val )
        {
            // Marks the atom for database storage before the value is assigned.
            IsDatabaseField = true;
            Value = val;
        }

        /// <summary>
        /// Conversion of a value to string.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <returns>True or False the string.</returns>
        /// <remarks>The STRING to parse is either True, or False in this implementation.</remarks>
        public override string StringFromRaw( bool value )
        {
            // Output is exactly "True" or "False", the only strings RawFromString accepts as
            // round-trippable.
            if ( !value )
                return "False";

            return "True";
        }
        /// <summary>
        /// Conversion of a string to the comm value.
        /// </summary>
        /// <param name="value">The string.</param>
        /// <returns>The base type of boolean value.</returns>
        /// <remarks>You must send True or False as strings accordingly.</remarks>
        public override bool RawFromString( string value )
        {
            // The match is exact and case-sensitive. "true", "1", "TRUE", null and padded strings
            // all give false, never an error.
            if ( value == "True" )
                return true;

            return false;
        }
    }
}
