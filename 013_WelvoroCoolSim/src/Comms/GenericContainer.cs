/*
 * Declares a ContainerComm subtype whose only member is an empty constructor.
 */
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Comms
{
    public class GenericContainer : ContainerComm
    {
        public GenericContainer()
        {
        }
    }
}
