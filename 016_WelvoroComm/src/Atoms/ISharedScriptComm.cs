
namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A script shared between objects.
    /// </summary>
    public interface ISharedScriptComm : IScriptComm
    {
    }
}
