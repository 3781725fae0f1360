/*
 * Property container holding seven integer settings, one per physical quantity. Each is stored
 * under its own units key and starts as a freshly created integer atom.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.Comms
{
    public class UnitsModule : PropertyContainerComm
    {
        public UnitsModule()
        {
            Add("Length Units", new IntegerComm());
            Add("Temperature Units", new IntegerComm());
            Add("Pressure Units", new IntegerComm());
            Add("Flowrate Units", new IntegerComm());
            Add("Cooling Capacity Units", new IntegerComm());
            Add("Heat Load Units", new IntegerComm());
            Add("Velocity Units", new IntegerComm());
        }
    }
}
