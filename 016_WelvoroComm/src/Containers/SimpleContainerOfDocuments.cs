/*
 * Gives a concrete ContainerOfDocuments with nothing added.
 */
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Containers
{
    public class SimpleContainerOfDocuments : ContainerOfDocuments
    {
        public SimpleContainerOfDocuments()
        {
        }
    }
}
