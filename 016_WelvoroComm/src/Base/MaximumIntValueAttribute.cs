using System;
using System.Linq;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Maximum value for the int type.
    /// </summary>
    public class MaximumIntValueAttribute : Attribute
    {
        /// <summary>
        /// Starts at int.MaxValue, so an unset maximum places no upper limit.
        /// </summary>
        private int m_intMax = int.MaxValue;
        /// <summary>
        /// The minimum value from the attribute.
        /// </summary>
        public int MaxValue
        {
            get { return m_intMax; }
        }
        /// <summary>
        /// Valid constructor.
        /// </summary>
        /// <param name="max">The max int value.</param>
        public MaximumIntValueAttribute( int max )
        {
            // The maximum is stored as given, with no check against any matching minimum
            // attribute.
            m_intMax = max;
        }
    }
}
