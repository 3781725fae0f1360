using Welvoro.Comm.Base;

namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A string object that holds a string to be used as a link to another comm object.
    /// </summary>
    public class CommLink : StringComm
    {
        /// <summary>
        /// The type of the object.
        /// </summary>
        public override FieldTypes FieldType
        {
            // The field type is fixed at String255, matching the 255-character limit set in the
            // constructor.
            get { return FieldTypes.String255; }
        }
        /// <summary>
        /// Default construction constructor.
        /// </summary>
        public CommLink()
        {
            // Links are capped at 255 characters to fit the String255 field type.
            m_maxLength = 255;
        }
    }
}
