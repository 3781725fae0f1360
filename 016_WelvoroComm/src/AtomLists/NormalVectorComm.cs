using Welvoro.Comm;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A direction given as a triplet of X, Y and Z, such as a flow or row direction.
    /// </summary>
    public class NormalVectorComm : TripletComm
    {
        public NormalVectorComm()
            : base()
        {
        }

        public NormalVectorComm(double x, double y, double z)
            : this()
        {
            X.Value = x;
            Y.Value = y;
            Z.Value = z;
        }
    }
}
