using Welvoro.Comm.Base;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// A group of resources.
    /// </summary>
    public interface IResourceGroupComm : IContainerComm
    {
    }
}
