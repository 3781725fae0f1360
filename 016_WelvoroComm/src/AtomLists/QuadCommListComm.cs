using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A list of real-valued atom lists, such as the rows of a performance table.
    /// </summary>
    public class QuadCommListComm : AtomListList<DoubleListComm, DoubleComm, double>
    {
        public override DoubleListComm CreateAndAppend()
        {
            DoubleListComm row = new DoubleListComm();
            Add(row);
            return row;
        }
    }
}
