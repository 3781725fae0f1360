using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// A container for data that is not saved.
    /// </summary>
    public interface ITemporaryContainer : IGuidComm
    {
    }
}
