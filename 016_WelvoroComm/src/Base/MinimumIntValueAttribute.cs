using System;
using System.Linq;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Minimum value for the int type.
    /// </summary>
    public class MinimumIntValueAttribute : Attribute
    {
        /// <summary>
        /// Starts at int.MinValue, so an unset minimum places no lower limit.
        /// </summary>
        private int m_intMin = int.MinValue;
        /// <summary>
        /// The minimum value from the attribute.
        /// </summary>
        public int MinValue
        {
            get { return m_intMin; }
        }
        /// <summary>
        /// Valid constructor.
        /// </summary>
        /// <param name="min">The min int value.</param>
        public MinimumIntValueAttribute( int min )
        {
            // The minimum is stored as given, with no check against any matching maximum
            // attribute.
            m_intMin = min;
        }
    }
}
