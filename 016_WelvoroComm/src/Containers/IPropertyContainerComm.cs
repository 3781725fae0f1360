using Welvoro.Comm.Base;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// A container whose children stand for its properties.
    /// </summary>
    public interface IPropertyContainerComm : IContainerComm
    {
    }
}
