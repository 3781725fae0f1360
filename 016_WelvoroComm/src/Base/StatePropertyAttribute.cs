using System;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Used to decorate properties where the api may want to inquire about them in the general sense.
    /// </summary>
    public class StatePropertyAttribute : Attribute
    {
        /// <summary>
        /// Both values are fixed at construction; the attribute has no setters.
        /// </summary>
        private FieldTypes m_type;
        private StateTypes m_stateType;
        /// <summary>
        /// Gets the type of the atom.
        /// </summary>
        public FieldTypes FieldType
        {
            get { return m_type; }
        }
        /// <summary>
        /// The type of state message intended.
        /// </summary>
        public StateTypes StateType
        {
            get { return m_stateType; }
        }
        /// <summary>
        /// Default construction constructor.
        /// </summary>
        /// <param name="type">The general type being used.</param>
        public StatePropertyAttribute( FieldTypes type )
        {
            m_type = type;
            // With no state type given, the property is treated as storage.
            m_stateType = StateTypes.Storage;
        }
        /// <summary>
        /// Default construction constructor.
        /// </summary>
        /// <param name="type">The general type being used.</param>
        /// <param name="stateType">The type of state packet intended for property.</param>
        public StatePropertyAttribute( FieldTypes type, StateTypes stateType )
        {
            m_type = type;
            m_stateType = stateType;
        }
    }
}
