using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// One item of a data dependency.
    /// </summary>
    public interface IDataDependencyItemComm<T> : IDataDependencyComm<T>
        where T : IDocumentComm
    {
    }
}
