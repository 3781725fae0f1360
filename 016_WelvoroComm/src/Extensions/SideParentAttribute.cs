/*
 * Attribute holding a single name given at construction and read back through the Name property.
 */
using System;

namespace Welvoro.Comm.Extensions
{
    public class SideParentAttribute: System.Attribute
    {
        private string m_name;

        public string Name
        {
            get { return m_name; }
        }

        public SideParentAttribute(string name)
        {
            m_name = name;
        }
    }
}
