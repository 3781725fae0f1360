/*
 * Gives a concrete container, optionally named at construction, with nothing added to
 * ContainerComm.
 */
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Containers
{
    public class SimpleContainerComm : ContainerComm
    {
        public SimpleContainerComm()
        {
        }

        public SimpleContainerComm(string name)
        {
            Name = name;
        }
    }
}
