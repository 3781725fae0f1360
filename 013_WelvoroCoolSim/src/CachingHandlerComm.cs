using Welvoro.Comm.Base;

namespace Welvoro.CoolSim
{
    /// <summary>
    /// The container a document keeps its local caches in (the document's "LocalCaches").
    /// </summary>
    public class CachingHandlerComm : ContainerComm
    {
        public CachingHandlerComm()
        {
        }
    }
}
