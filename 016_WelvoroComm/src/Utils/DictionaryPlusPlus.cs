/*
 * Stores values under list keys in two ways at once. One is an insertion-ordered list of (copied
 * key, value) pairs with a reverse map from value to position; the other is a direct map from key
 * list to value. A position cursor reads and moves through the ordered list via Current. Add fills
 * all three structures, and both the list constructor and the indexer's setter for a new key go
 * through it.
 */
using Welvoro.Comm.Base;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.Comm.Utils
{
    public class DictionaryPlusPlus<T, V>
    {
        private SerializableList<CBPair<SerializableList<T>, V>> m_originalUnsorted;
        private Dictionary<V, int> m_originalUnsortedRev;
        /// <summary>
        /// List&lt;T&gt; compares by reference as a dictionary key, so lookups need the same list
        /// instance that was given to Add, not an equal copy.
        /// </summary>
        private Dictionary<List<T>, V> m_directObject;
        private List<V> m_sorted;
        private Dictionary<List<T>, List<T>> m_atLevel;
        private bool m_isSorted;
        private int m_curPos;

        /// <summary>
        /// Assignments are ignored; the property always returns the internal list.
        /// </summary>
        public SerializableList<CBPair<SerializableList<T>, V>> RawData
        {
            get { return m_originalUnsorted; }
            set { }
        }

        public int CurrentPos { get { return m_curPos; } set { m_curPos = value; } }
        public bool IsSorted { get { return m_isSorted; } set { m_isSorted = value; } }
        public bool IsSortAsc { 
            get { return m_isSortAsc; } 
            set {m_isSortAsc = value; }
        }

        /// <summary>
        /// Replacing an existing key changes only the direct map; the ordered list and Current
        /// still hold the value given to Add.
        /// </summary>
        public virtual V this[List<T> index]
        {
            get
            {
                return m_directObject[index];
            }
            set
            {
                if (m_directObject.ContainsKey(index))
                {
                    m_directObject[index] = value;
                }
                else
                {
                    Add(index, value);
                }
            }
        }

        /// <summary>
        /// Returns default(V) while the cursor is outside the list, including at the initial -1.
        /// Setting a value moves the cursor to that value's last added position; an unknown value
        /// leaves the cursor unchanged.
        /// </summary>
        public V Current
        {
            get
            {
                if (CurrentPos < 0 || CurrentPos >= m_originalUnsorted.Count)
                    return default(V);

                return m_originalUnsorted[CurrentPos].Second;
            }
            set
            {
                if (m_originalUnsortedRev.ContainsKey(value))
                {
                    CurrentPos = m_originalUnsortedRev[value];
                }
            }
        }

        private bool m_isSortAsc = true;

        public DictionaryPlusPlus()
        {
            m_curPos = -1;
            m_sorted = new List<V>();
            m_originalUnsorted = new SerializableList<CBPair<SerializableList<T>, V>>();
            m_originalUnsortedRev = new Dictionary<V, int>();
            m_directObject = new Dictionary<List<T>, V>();
        }

        public DictionaryPlusPlus(List<CBPair<List<T>, V>> input)
            : this()
        {
            foreach (CBPair<List<T>, V> item in input)
            {
                Add(item.First, item.Second);
            }
        }

        /// <summary>
        /// Returns the new entry's position. A value added twice points the reverse map at its
        /// latest position, and a null reference-type value makes the reverse map throw.
        /// </summary>
        public int Add(List<T> key, V item)
        {
            // The key is copied into a SerializableList for the ordered list, while the caller's
            // original list becomes the direct-lookup key.
            var entry = new CBPair<SerializableList<T>, V>(new SerializableList<T>(key), item);
            m_originalUnsorted.Add(entry);
            int pos = m_originalUnsorted.Count - 1;
            m_originalUnsortedRev[entry.Second] = pos;
            m_directObject[key] = entry.Second;
            return pos;
        }

        public List<V> GetPrevious(int count, int start)
        {
            var result = new List<V>();

            return result;
        }
        private List<V> GetPrevious(int count)
        {
            return GetPrevious(count, CurrentPos);
        }

        private List<V> GetNext(int count, int start)
        {
            var result = new List<V>();

            return result;
        }

        private List<V> GetNext(int count)
        {
            return GetNext(count, CurrentPos);
        }
    }
}
