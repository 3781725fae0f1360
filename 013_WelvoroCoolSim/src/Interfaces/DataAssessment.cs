/*
 * Defines the states of a remote session and an interface that exposes that state on top of the
 * shared document and container contracts. Members run from NotStarted at 0 to Downloaded at 6.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;

namespace Welvoro.CoolSim.Interfaces
{
	public enum RemoteStatus
	{
        NotStarted,
        Started,
        FailedUpload,
        UploadedNotStarted,
        FailedDuringRun,
        ReadyForDownload,
        Downloaded
	}

    public interface IRemoteSession : Welvoro.Comm.Containers.IDocumentComm, System.ICloneable, System.Collections.Generic.IEnumerable<Welvoro.Comm.Base.ICommBase>, System.Collections.IEnumerable, Welvoro.Comm.Containers.IGuidComm, Welvoro.Comm.Containers.IVersionedComm, Welvoro.Comm.Base.IContainerComm, Welvoro.Comm.Base.ICommBase, Welvoro.Comm.Extensions.IFileConnect
    {
        /// <summary>
        /// Read-only through this interface, so any change to it comes from the implementing type.
        /// </summary>
        RemoteStatus SessionStatus { get; }
    }
}
