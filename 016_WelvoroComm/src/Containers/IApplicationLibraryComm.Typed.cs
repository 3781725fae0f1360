/*
 * Adds typed access to an application library whose items are IGuidComm: the current items as a
 * list of T, and lookup of one item by its GUID string.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using System.Collections.Generic;

namespace Welvoro.Comm.Containers
{
	public interface IApplicationLibraryComm<T> : IApplicationLibraryComm, IGuidComm, IVersionedComm, IContainerComm, ICommBase, System.ICloneable, System.Collections.Generic.IEnumerable<ICommBase>, System.Collections.IEnumerable, Extensions.IFileConnect where T : IGuidComm
	{
		List<T> GetCurrentItems();

		T FindItem(string guid);
	}
}
