/*
 * A DocumentComm marked as IQueryDataContainer, adding no members of its own.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class QueryDataContainer : DocumentComm, IQueryDataContainer
    {
    }
}
