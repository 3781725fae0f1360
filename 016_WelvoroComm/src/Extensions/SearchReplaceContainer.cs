/*
 * A document marked as ITemporaryContainer that adds no state or behavior of its own.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Extensions
{
    public class SearchReplaceContainer : DocumentComm, ITemporaryContainer
    {
        public SearchReplaceContainer()
        {
        
        }
    }
}
