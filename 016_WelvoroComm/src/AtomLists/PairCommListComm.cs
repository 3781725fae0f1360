using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A list of pairs, such as the points of a chart line or the vertices of a polygon.
    /// </summary>
    public class PairCommListComm : AtomListList<PairComm, DoubleComm, double>
    {
        private string m_formatString;

        /// <summary>
        /// The display format of the X and Y values of every pair, those added later included.
        /// </summary>
        public virtual string FormatString
        {
            get { return m_formatString; }
            set
            {
                m_formatString = value;
                foreach (PairComm pair in List)
                    applyFormat(pair);
            }
        }

        public override void Add(ICommBase itemComm, int insertAt)
        {
            base.Add(itemComm, insertAt);
            if (m_formatString != null && itemComm is PairComm && itemComm.Parent == this)
                applyFormat((PairComm)itemComm);
        }

        private void applyFormat(PairComm pair)
        {
            pair.X.FormatString = m_formatString;
            pair.Y.FormatString = m_formatString;
        }

        public override PairComm CreateAndAppend()
        {
            PairComm pair = new PairComm() { Name = "Vertex " + (Count + 1) };
            Add(pair);
            return pair;
        }
    }
}
