/*
 * Declares a search that finds objects by name, optionally recursing, and returns them as an
 * array.
 */
using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
	public interface ISearchComm : ICommBase
	{
		ICommBase[] Find(string name, bool recurse);
	}
}
