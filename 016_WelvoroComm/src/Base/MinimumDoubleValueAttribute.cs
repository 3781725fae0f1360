using System;
using System.Linq;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Minimum value for the int type.
    /// </summary>
    public class MinimumDoubleValueAttribute : Attribute
    {
        /// <summary>
        /// Starts at double.MinValue, the most negative double, so an unset minimum places no lower
        /// limit.
        /// </summary>
        private double m_intMin = double.MinValue;
        /// <summary>
        /// The minimum value from the attribute.
        /// </summary>
        public double MinValue
        {
            get { return m_intMin; }
        }
        /// <summary>
        /// Valid constructor.
        /// </summary>
        /// <param name="min">The min double value.</param>
        public MinimumDoubleValueAttribute( double min )
        {
            // The minimum is stored as given, with no check against any matching maximum
            // attribute.
            m_intMin = min;
        }
    }
}
