/*
 * A pair exposing X as PreTempUnit and Y as FlowRate. Duplicate creates a new pair that copies
 * only the two numeric values, leaving units and quantities at a fresh item's defaults.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;

namespace Welvoro.CoolSim.Comms
{
    public class VariableFrequencyDriveDataItem : PairComm
    {
        public DoubleComm PreTempUnit
        {
            get { return X; }
        }

        public DoubleComm FlowRate
        {
            get { return Y; }
        }

        public VariableFrequencyDriveDataItem Duplicate()
        {
            VariableFrequencyDriveDataItem retValue = new VariableFrequencyDriveDataItem();
            retValue.PreTempUnit.Value = PreTempUnit.Value;
            retValue.FlowRate.Value = FlowRate.Value;
            return retValue;
        }
    }
}
