/*
 * Sends a package, along with a file name string, and gets a package back.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Extensions
{
    public interface IRemoteConnect
    {
        IPackageComm SendPackage(string packageFile, IPackageComm package);
    }
}
