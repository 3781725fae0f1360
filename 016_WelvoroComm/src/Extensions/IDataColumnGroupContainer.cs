using Welvoro.Comm.Base;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// A group of data columns of a library table.
    /// </summary>
    public interface IDataColumnGroupContainer : IContainerComm
    {
    }
}
