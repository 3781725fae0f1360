using Welvoro.Comm.Base;

namespace Welvoro.CoolSim.Interfaces
{
    /// <summary>
    /// The package's "Remote" container, which holds the generated solver files and the remote
    /// sessions; callers reach its children through the container members.
    /// </summary>
    public interface IRemoteContainer : IContainerComm
    {
    }
}
