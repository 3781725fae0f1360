using Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Comms
    {
    /// <summary>
    /// List of chiller coefficients data items.
    /// </summary>
    public class ChillerCoefficientsDataItemContainer : PairCommListComm
        {
        /// <summary>
        /// Constructor
        /// </summary>
        public ChillerCoefficientsDataItemContainer()
            {
            }
        }
    }
