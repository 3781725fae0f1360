using System;
using System.Linq;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Maximum value for the int type.
    /// </summary>
    public class MaximumDoubleValueAttribute : Attribute
    {
        /// <summary>
        /// Starts at double.MaxValue, so an unset maximum places no upper limit.
        /// </summary>
        private double m_doubleMax = double.MaxValue;
        /// <summary>
        /// The minimum value from the attribute.
        /// </summary>
        public double MaxValue
        {
            get { return m_doubleMax; }
        }
        /// <summary>
        /// Valid constructor.
        /// </summary>
        /// <param name="max">The max double value.</param>
        public MaximumDoubleValueAttribute( double max )
        {
            // The maximum is stored as given, with no check against any matching minimum
            // attribute.
            m_doubleMax = max;
        }
    }
}
