using Welvoro.Comm;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A real-valued pair of X and Y, such as a point of a chart line or a polygon vertex.
    /// </summary>
    public class PairComm : DoubleListComm
    {
        public virtual DoubleComm X { get { return (DoubleComm)this["X"]; } }

        public virtual DoubleComm Y { get { return (DoubleComm)this["Y"]; } }

        public PairComm()
            : base()
        {
            this.Add("X", new DoubleComm());
            this.Add("Y", new DoubleComm());
        }

        public PairComm(double x, double y)
            : this()
        {
            X.Value = x;
            Y.Value = y;
        }
    }
}
