using System;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Assigns a basic default units quantity to a double.
    /// </summary>
    public class QuantityAttribute : Attribute
    {
        /// <summary>
        /// Quantity names the kind of measure, and m_units names the preferred units within that
        /// quantity.
        /// </summary>
        private string m_quantity;
        private string m_units;
        /// <summary>
        /// Gets the basic quantity of the attribute.
        /// </summary>
        public string Quantity
        {
            get { return m_quantity; }
        }
        /// <summary>
        /// Gets the basic default units for the quantity.
        /// </summary>
        public string DefaultUnits
        {
            get { return m_units; }
        }
        /// <summary>
        /// Valid constructor.
        /// </summary>
        /// <param name="quantity">The basic default quantity (registered with MSL.UnitsControl )</param>
        /// <param name="units">The preferred units of that quantity</param>
        public QuantityAttribute( string quantity, string units )
        {
            // Neither string is checked here against the units system; an unknown quantity or
            // units name is stored as given.
            m_quantity = quantity;
            m_units = units;
        }
    }
}
