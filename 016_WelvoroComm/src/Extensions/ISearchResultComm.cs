using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// One result of a search.
    /// </summary>
    public interface ISearchResultComm : IDocumentComm
    {
    }
}
