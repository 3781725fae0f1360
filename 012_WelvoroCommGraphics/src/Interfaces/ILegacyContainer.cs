using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Interfaces
{
    /// <summary>
    /// Container of the data read from a legacy model, kept under a geometry's "Legacy" child.
    /// </summary>
    public interface ILegacyContainer : IContainerComm
    {
    }
}
