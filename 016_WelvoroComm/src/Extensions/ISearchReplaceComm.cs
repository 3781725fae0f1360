using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// A search and replace request.
    /// </summary>
    public interface ISearchReplaceComm : IDocumentComm
    {
    }
}
