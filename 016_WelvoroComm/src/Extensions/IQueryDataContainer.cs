using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// A container of query data.
    /// </summary>
    public interface IQueryDataContainer : IDocumentComm
    {
    }
}
