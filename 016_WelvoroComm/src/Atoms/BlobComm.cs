using System;

using Welvoro.Comm.Base;

namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A comm object to hold blob data.
    /// </summary>
    public class BlobComm : AtomComm<byte[]>
    {
        /// <summary>
        /// The type of the object.
        /// </summary>
        public override FieldTypes FieldType
        {
            // The field type is fixed at Blob regardless of content.
            get { return FieldTypes.Blob; }
        }
        /// <summary>
        /// Transforms a value to its string form.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <returns>Not implemented.</returns>
        /// <remarks>
        /// Not implemented for blob type.
        /// </remarks>
        public override string StringFromRaw( byte[] value )
        {
            // Blob values have no string form. Any path that converts atoms through strings throws
            // for this type.
            throw new NotImplementedException();
        }
        /// <summary>
        /// Converts raw data from string form.
        /// </summary>
        /// <param name="value">The string representing the value.</param>
        /// <returns>Not implemented.</returns>
        /// <remarks>
        /// Not implemented for blob data type.
        /// </remarks>
        public override byte[] RawFromString( string value )
        {
            // Throws for every input, so a blob cannot be loaded from its string form.
            throw new NotImplementedException();
        }
    }
}
