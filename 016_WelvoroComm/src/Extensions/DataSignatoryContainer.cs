/*
 * Container of documents typed as IDataSignatoryContainer, with no members of its own.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public class DataSignatoryContainer : ContainerOfDocuments, IDataSignatoryContainer
    {
    }
}
