/*
 * Holds GUI state as a dictionary of named values inside this assembly.
 */
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Interfaces
{
	internal interface IGuiState
	{
		IDictionary<string, object> State { get; set; }
	}
}
