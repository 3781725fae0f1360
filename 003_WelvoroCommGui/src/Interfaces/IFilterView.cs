/*
 * Holds filter options as named groups of named string lists.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IFilterView
	{
		List<CBPair<string, List<CBPair<string, List<string>>>>> Options { get; set; }
	}
}
