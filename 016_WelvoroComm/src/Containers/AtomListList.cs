using System.Collections.Generic;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// A list of atom lists of one kind, such as a list of points.
    /// </summary>
    /// <typeparam name="T">Atom list type</typeparam>
    /// <typeparam name="U">Atom type of the atom lists</typeparam>
    /// <typeparam name="V">Atom data type contents</typeparam>
    public abstract class AtomListList<T, U, V> : PropertyContainerComm, IAtomListList<T, U, V>
        where T : IAtomList<U, V>
        where U : IAtomComm<V>
    {
        /// <summary>
        /// The child atom lists as generic atom lists.
        /// </summary>
        public virtual List<IAtomList> RawList
        {
            get
            {
                List<IAtomList> lcAns = new List<IAtomList>();
                foreach (T l_it in List)
                    lcAns.Add(l_it);
                return lcAns;
            }
        }

        /// <summary>
        /// The child atom lists; setting it replaces all children with the given lists.
        /// </summary>
        public virtual List<T> List
        {
            get { return GetCommChildren<T>(false); }
            set
            {
                Clear<T>();
                if (value == null)
                    return;
                foreach (T item in value)
                    Add(item);
            }
        }

        /// <summary>
        /// In this base class the new atom list is default(T); derived classes override it.
        /// </summary>
        public virtual T CreateAndAppend()
        {
            return default(T);
        }

        public override void SetPropertyOrAtomValue(string name, object value)
        {
            int index;
            // An index equal to Count appends a new list first, as AtomList does for its atoms: a
            // polygon's defaults set "Vertices.0.0", "Vertices.0.1", "Vertices.1.0" on no vertices.
            if (CanUpdateProperty(name) && !Contains(name) && name.IndexOf('.') > 0 && int.TryParse(name.Split('.')[0], out index) && index == Count)
                CreateAndAppend();
            base.SetPropertyOrAtomValue(name, value);
        }

        public System.Collections.IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
    }
}
