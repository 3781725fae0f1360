using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// The container of a package's data signatories.
    /// </summary>
    public interface IDataSignatoryContainer : IContainerOfDocuments
    {
    }
}
