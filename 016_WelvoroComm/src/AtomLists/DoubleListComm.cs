/*
 * Holds a list of DoubleComm atoms; its factory builds each new atom, appends it to this list,
 * then returns it.
 */
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.AtomLists
{
    public class DoubleListComm : AtomList<DoubleComm, double>
    {
        public override DoubleComm CreateAndAppend()
        {
            DoubleComm dll = new DoubleComm();
            Add(dll);
            return dll;
        }
    }
}
