using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A list of strings whose CreateAndAppend adds the new atom before returning it.
    /// </summary>
    public class StringListComm : AtomList<StringComm, string>
    {
        public override StringComm CreateAndAppend()
        {
            StringComm atom = new StringComm();
            Add(atom);
            return atom;
        }
    }
}
