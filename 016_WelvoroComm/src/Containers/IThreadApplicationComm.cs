
namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// The application object of a worker thread.
    /// </summary>
    public interface IThreadApplicationComm : IApplicationComm
    {
    }
}
