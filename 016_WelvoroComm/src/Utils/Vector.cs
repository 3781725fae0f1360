/*
 * Implements ICollection<T> by forwarding every member to a protected List<T>. The constructor
 * creates that list, so subclasses can fill m_data directly. Items keep insertion order and
 * duplicates are allowed; Remove drops only the first equal item.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.Comm.Utils
{
    public abstract class Vector<T> : ICollection<T>
        where T: IComparable<T>
    {
	    /// <summary>
	    /// Assigned in the base constructor, so it exists before any derived constructor body runs.
	    /// </summary>
	    protected List<T> m_data;

	    public bool IsValid
	    {
		    get
		    {
			    return false;
		    }
	    }

        public int Count
        {
            get { return m_data.Count; }
        }

        public bool IsReadOnly
        {
            get { return false; }
        }

	    public Vector()
	    {
            m_data = new List<T>();
	    }

        public void Add(T item)
        {
            m_data.Add(item);
        }

        public void Clear()
        {
            m_data.Clear();
        }

        public bool Contains(T item)
        {
            return m_data.Contains(item);
        }

        public void CopyTo(T[] array, int arrayIndex)
        {
            m_data.CopyTo(array, arrayIndex);
        }

        public bool Remove(T item)
        {
            return m_data.Remove(item);
        }

        public IEnumerator<T> GetEnumerator()
        {
            return m_data.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return m_data.GetEnumerator();
        }
    }
}
