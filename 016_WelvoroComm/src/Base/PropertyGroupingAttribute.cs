using System;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Groups a property towards a certain group. Note this is used for state setting, or grouping packets.
    /// </summary>
    public class PropertyGroupingAttribute : Attribute
    {
        /// <summary>
        /// Read only through Group, so a property's grouping is fixed where the attribute is
        /// applied.
        /// </summary>
        private string m_group;
        /// <summary>
        /// Gets the group for this property. You could alternatively set the "Category"
        /// attribute, which will also be recogonized by reflection methods.
        /// </summary>
        public string Group
        {
            get { return m_group; }
        }
        /// <summary>
        /// Valid constructor.
        /// </summary>
        /// <param name="group">The group string.</param>
        public PropertyGroupingAttribute( string group )
        {
            // The group string is stored as given; null or duplicate names across properties are
            // not checked here.
            m_group = group;
        }
    }
}
