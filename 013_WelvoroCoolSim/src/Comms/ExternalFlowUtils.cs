using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// The room's "externalFLow" child. The external-flow values (direction, north offset,
    /// velocity, pressure, temperature and domain size) are atoms of the room itself, so this
    /// object holds nothing of its own; RefreshObject is where the room and the external-flow
    /// dialogs ask it to pick up changed values.
    /// </summary>
    public class ExternalFlowUtils : SimpleContainerComm
    {
        public virtual void RefreshObject(ICommContext context)
        {
        }
    }
}
