/*
 * Reports a proxy's status as named string properties and named boolean toggles.
 */
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IControlProxyStatus
	{
		Dictionary<string, string> Properties { get; }
		Dictionary<string, bool> Toggles { get; }
	}
}
