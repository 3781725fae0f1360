using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.Interfaces
{
    /// <summary>
    /// A document holding simulation result data.
    /// </summary>
    public interface IResultsDataComm : IDocumentComm
    {
    }

    /// <summary>
    /// A document holding a view of simulation results.
    /// </summary>
    public interface IResultsViewComm : IDocumentComm
    {
    }
}
