/*
 * Declares the record of one run. Runs link into a tree twice over, as id strings (ParentRunGuid,
 * ChildRunGuids) and as object references (ParentRun, ChildRuns); these are separate properties,
 * so whoever sets them must keep them in agreement.
 */
using System.Collections.Generic;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Containers
{
    public interface IRunResultComm : IGuidComm
    {
        bool ResultSuccessfull { get; set; }

        string ExecCont { get; set; }

        string ForObjectId { get; set; }

        string ParentRunGuid { get; set; }

        string ChildRunGuids { get; set; }

        string ExpressionString { get; set; }

        IRunResultComm ParentRun { get; set; }

        List<IRunResultComm> ChildRuns { get; set; }
    }
}
