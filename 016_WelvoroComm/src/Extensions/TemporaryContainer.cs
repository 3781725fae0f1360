/*
 * A GUID-based container marked as ITemporaryContainer, with no members beyond an empty
 * constructor.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Extensions
{
    public class TemporaryContainer : Containers.GuidComm, ITemporaryContainer
    {
        public TemporaryContainer()
        {
        
        }
    }
}
