/*
 * Extends the package container contracts with a read-only remote container and a settable
 * ReportOnLoad flag.
 */
using System;

namespace Welvoro.CoolSim.Interfaces
{
    public interface ICoolSimPackage : Welvoro.Comm.Containers.IPackageComm, System.ICloneable, System.Collections.Generic.IEnumerable<Welvoro.Comm.Base.ICommBase>, System.Collections.IEnumerable, Welvoro.Comm.Extensions.IFileConnect
    {
        IRemoteContainer Remote { get; }

        bool ReportOnLoad { get; set; }
    }
}
