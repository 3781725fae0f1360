/*
 * Request containers: an action, paging by start row and page size, a sort field, a library name,
 * and Execute, which runs the request in a context.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// Unknown is 0, so a default request has no action; built-in values run up to GetComms at 16,
    /// and Custom is fixed at 1001.
    /// </summary>
    public enum RequestAction { Unknown, CountAll, CountWhere, Query, QueryGuidsOnly, QueryDBOnly, QueryFieldsOnly, QueryAllPagination, QueryWherePagination, Insert, Update, Delete, TextSearch, Ping, GetLibraryData, GetMajorIds, GetComms, Custom = 1001 }

    public interface IRequestComm : IContainerComm
    {
        RequestAction Action { get; set; }

        int PageStartRow { get; set; }

        int PageSize { get; set; }

        string SortField { get; set; }
        
        string LibraryName { get; set; }

        void Execute(ICommContext context);
    }
}
