using System;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// A packet of generic field information regarding an object.
    /// </summary>
    public struct FieldInfoPacket
    {
        /// <summary>
        /// Valid construction constructor.
        /// </summary>
        /// <param name="fieldName">The name of the field in the root object.</param>
        /// <param name="properName">A proper name of the field in the root object to be reported to a user.</param>
        /// <param name="fieldType">The field type.</param>
        /// <param name="value">The field value.</param>
        /// <param name="valueAsString">The string form of the value.</param>
        /// <param name="quantity">A Units quantity specifier to be given to Unit system for the value.</param>
        /// <param name="isatom">If true, field is atom.</param>
        /// <param name="version">The version of the data.</param>
        public FieldInfoPacket( string fieldName, string properName, FieldTypes fieldType, object value, string valueAsString, string quantity, bool isatom, int version )
        {
            FieldName = fieldName;
            ProperName = properName;
            // The short name is derived once, from the proper name as passed; later changes to
            // ProperName do not refresh ProperNameShort.
            ProperNameShort = Utils.StringUtilities.GetFinalProperShortName( ProperName );
            FieldType = fieldType;
            // Caution The value should be the RawValue not the Value.
            Value = value;
            ValueAsString = valueAsString;
            Quantity = quantity;
            IsAtom = isatom;
            Version = version;
        }
        /// <summary>
        /// String conversion method to parse both the name of the field and its value as string.
        /// </summary>
        /// <returns>String form of FieldName=ValueAsString</returns>
        public override string ToString()
        {
            // The result reads FieldName<Type>=ValueAsString, with the field type name between
            // angle brackets ahead of the equals sign.
            return FieldName + "<" + Utils.Enum<FieldTypes>.ToString(FieldType) + ">=" + ValueAsString;
        }
        /// <summary>
        /// The field name in the root object.
        /// </summary>
        public string FieldName;
        /// <summary>
        /// The proper name of the field in the root object.
        /// </summary>
        public string ProperName;
        /// <summary>
        /// The proper short name of the field in the root object.
        /// </summary>
        public string ProperNameShort;
        /// <summary>
        /// The General type of the field in the root object.
        /// </summary>
        public FieldTypes FieldType;
        /// <summary>
        /// The atom value.
        /// </summary>
        public object Value;
        /// <summary>
        /// The atom value in string form.
        /// </summary>
        public string ValueAsString;
        /// <summary>
        /// The preferred quantity given to the units system for value.
        /// </summary>
        public string Quantity;
        /// <summary>
        /// If true, field is atom.
        /// </summary>
        public bool IsAtom;
        /// <summary>
        /// The version of the data.
        /// </summary>
        public int Version;
    }
}
