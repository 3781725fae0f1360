using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Comms
    {
    /// <summary>
    /// A single chiller coefficient.
    /// </summary>
    public class ChillerCoefficientsDataItem : PairComm
        {
        /// <summary>
        /// The coefficient value.
        /// </summary>
        public DoubleComm CoefficientsVal
            {
            // The coefficient is held in the pair's X value; Y is not used here.
            get { return X; }
            }

        /// <summary>
        /// Constructor
        /// </summary>
        public ChillerCoefficientsDataItem()
            {
            }
        }
    }
