/*
 * Links guid objects as parents and children under a group name; parent and child are set by
 * separate calls, and only the lookup takes a context.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    public interface ISideHierarchy : IGuidComm
    {
        void SetSideParent(string group, ISideHierarchy parent);

        void AddSideChild(string group, ISideHierarchy child);

        ISideHierarchy GetSideParent(string group, ICommContext context);
    }
}
