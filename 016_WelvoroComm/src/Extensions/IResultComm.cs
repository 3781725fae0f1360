/*
 * Result containers that carry a ResultAction.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// Each value is its own bit, so DocumentsReturned | StatusOk gives 1 + 8 = 9; no member is 0,
    /// the default value.
    /// </summary>
    public enum ResultAction { DocumentsReturned = 1, FollowUpRequired = 2, Assignment = 4, StatusOk = 8, StatusFail = 16 }

    public interface IResultComm : IContainerComm
    {
        ResultAction Action { get; set; }
    }
}
