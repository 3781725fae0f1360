/*
 * Adds a constructor that appends x, y and z, in that order, to the list the base constructor
 * created.
 */
using System;

namespace Welvoro.Comm.Utils
{
    public class TripleVector<T> : Vector<T>
        where T:IComparable<T>
    {
        public TripleVector()
        {
        }

        public TripleVector(T x, T y, T z)
            : base()
        {
            m_data.Add(x);
            m_data.Add(y);
            m_data.Add(z);
        }
    }
}
