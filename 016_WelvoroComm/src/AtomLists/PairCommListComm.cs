using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A list of pairs, such as the points of a chart line or the vertices of a polygon.
    /// </summary>
    public class PairCommListComm : AtomListList<PairComm, DoubleComm, double>
    {
        public override PairComm CreateAndAppend()
        {
            PairComm pair = new PairComm();
            Add(pair);
            return pair;
        }
    }
}
