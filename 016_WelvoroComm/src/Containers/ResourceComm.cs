using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// Adds no members beyond ContainerComm.
    /// </summary>
    public class ResourceComm : ContainerComm, IResourceComm 
    {
    }
}
