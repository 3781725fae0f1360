/*
 * Log item document holding four strings: incident data, a stack trace, and the path and data of
 * the object it came from.
 */
using System;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Guids
{
    public interface ILogItemComm : IDocumentComm
    {
        String IncidentData { get; set; }

        String StackTrace { get; set; }

        String OriginatingObjectPath { get; set; }

        String OriginatingObjectData { get; set; }
    }
}
