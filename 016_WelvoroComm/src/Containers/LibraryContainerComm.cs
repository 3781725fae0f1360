/*
 * Restricts this container to items that implement ILibraryComm; any other item is refused by
 * CanAddObject.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
    public class LibraryContainerComm : ContainerComm
    {
        public LibraryContainerComm()
        {
        }
       
        [LaunchableMethod("Container")]
        public override bool CanAddObject(ICommBase itemComm)
        {
            return itemComm is ILibraryComm;
        }
    }
}
