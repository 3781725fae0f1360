using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A list of atom lists of any one kind, such as the rows of a table of strings.
    /// </summary>
    public class ListsAtomListComm<T, U, V> : AtomListList<T, U, V>
        where T : IAtomList<U, V>
        where U : IAtomComm<V>
    {
    }
}
