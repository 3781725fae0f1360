using Welvoro.Comm.Base;
using System.Collections.Generic;
using System.Resources;


namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// Signature for value change notifications: list name, atom index and new value.
    /// </summary>
    public delegate void AtomListValueChanged<U>(string atomListName, int i, U val);

    /// <summary>
    /// A list of atoms with an event when the value is changed
    /// </summary>
    /// <typeparam name="T">Atom type</typeparam>
    /// <typeparam name="U">Atom data type contents</typeparam>
    public abstract class AtomList<T, U> : PropertyContainerComm, IAtomList<T, U>
        where T : IAtomComm<U>
    {
        /// <summary>
        /// The Atoms in the list
        /// </summary>
        public virtual List<T> Atoms
        {
            // Builds a new list of the child atoms on each call, so changes to the returned list
            // do not change the children.
            get { return GetCommChildren<T>(false); }
        }

        /// <summary>
        /// The atoms in the list as generic atom Comm objects
        /// </summary>
        public virtual List<IAtomComm> RawAtoms
        {
            get
            {
                List<IAtomComm> lcAns = new List<IAtomComm>();
                foreach (T l_it in Atoms)
                    lcAns.Add(l_it);
                return lcAns;
            }
        }

        /// <summary>
        /// The values associated with the atoms,  not the atoms in the atom list
        /// </summary>
        public virtual List<object> RawValues
        {
            get
            {
                List<object> lcAns = new List<object>();
                foreach (T l_it in Atoms)
                    lcAns.Add(l_it.RawValue);
                return lcAns;
            }
            set
            {
                List<U> lcAns = new List<U>();
                // Each value must be a U; any other value makes the cast throw.
                foreach (object ob in value)
                    lcAns.Add((U)ob);
                Values = lcAns;
            }
        }

        /// <summary>
        /// The values associated with the atoms,  not the atoms in the atom list
        /// </summary>
        public virtual List<U> Values
        {
            get
            {
                List<U> lcAns = new List<U>();
                foreach (T l_it in Atoms)
                    lcAns.Add(l_it.Value);
                return lcAns;
            }
            set
            {
                List<T> lcList = Atoms;
                // Atoms are set by position. Extra atoms keep their values, and more values than
                // atoms runs past the end of the list.
                for (int lcIndx = 0; lcIndx < value.Count; lcIndx++)
                {
                    T lcAt = lcList[lcIndx];
                    lcAt.Value = value[lcIndx];
                }
            }
        }

        /// <summary>
        /// The range values associated with the atoms
        /// </summary>
        public virtual List<CBPair<U, U>> Ranges
        {
            get
            {
                List<CBPair<U, U>> lcAns = new List<CBPair<U, U>>();
                foreach (T l_it in Atoms)
                    lcAns.Add(new CBPair<U, U>(l_it.RangeMin, l_it.RangeMax));
                return lcAns;
            }
            set
            {
                List<T> lcList = Atoms;
                // Each pair sets the minimum from First and the maximum from Second of the atom at
                // the same position.
                for (int lcIndx = 0; lcIndx < value.Count; lcIndx++)
                {
                    T lcAt = lcList[lcIndx];
                    lcAt.RangeMin = value[lcIndx].First;
                    lcAt = lcList[lcIndx];
                    lcAt.RangeMax = value[lcIndx].Second;
                }
            }
        }

        public event AtomListValueChanged<U> OnAtomListValueChanged;

        /// <summary>
        /// Gets all the child atoms
        /// </summary>
        public virtual List<T> GetAtoms()
        {
            return Atoms;
        }

        /// <summary>
        /// Lists the display values of the atoms
        /// </summary>
        public override string ToString()
        {
            List<string> lcList = new List<string>();
            foreach (T lcIt in GetAtoms())
                lcList.Add(lcIt.DisplayValue);
            // Gives output such as "Name = [1,2,3] is a Type", with the type in the second slot.
            return (string.Format("{0} = [{2}] is a {1}", Name, Type, string.Join(",", lcList.ToArray())));
        }

        public virtual bool IsEmpty()
        {
            return Count == 0;
        }

        public override void SetPropertyOrAtomValue(string name, object value)
        {
            if (!CanUpdateProperty(name))
                return;
            int nameNdx;
            // A plain integer name that is not a child name is taken as an atom index.
            if (!Contains(name) && (name.IndexOf('.') < 0) && int.TryParse(name, out nameNdx))
            {
                // An index equal to Count appends a new atom. In this base class that atom is
                // default(T), so derived classes must override CreateAndAppend.
                T lcAtom = nameNdx != this.Count ? (T)this[nameNdx] : CreateAndAppend();
                // Values that are not already of type U are parsed from their string form.
                if (value is U)
                    lcAtom.Value = (U)value;
                else
                    lcAtom.RawFromString(value.ToString());
            }
            else
                base.SetPropertyOrAtomValue(name, value);
        }

        public virtual T CreateAndAppend()
        {
            return default(T);
        }

        #region Enumerator

        public System.Collections.IEnumerator GetEnumerator()
        {
            // Enumerates the underlying data list directly rather than only the atoms.
            return m_dataList.GetEnumerator();
        }

        #endregion
    }
    //;// Ending class AtomList
}
