/*
 * Adds to a tree view proxy the ability to install and uninstall named data dependency groups.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IMultiColumnTreeProxy : ITreeViewProxy
	{
		void InstallDependencyGroup( string groupName, IDataDependencyComm depends, ICommContext context );
		void UninstallDependencyGroup( string groupName, ICommContext context );
	}
}
