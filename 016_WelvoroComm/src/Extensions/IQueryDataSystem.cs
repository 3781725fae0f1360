/*
 * Spec system for query data: it returns item info lists by string key, takes query containers,
 * and invalidates queries by path, each call within a context.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public interface IQueryDataSystem : ISpecSystem
    {
        List<IObjectItemInfo> GetItems(string key, ICommContext context);

        void AddQueryContainer(IQueryDataContainer queryCont, ICommContext context);

        void InvalidateQuery(string path, ICommContext context);
    }
}
