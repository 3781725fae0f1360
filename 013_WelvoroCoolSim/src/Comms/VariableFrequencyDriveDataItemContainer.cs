/*
 * Pair list holding drive data rows, with no members of its own.
 */
using Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Comms
{
    public class VariableFrequencyDriveDataItemContainer : PairCommListComm
    {
    }
}
