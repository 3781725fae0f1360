using System.Collections;

namespace Welvoro.Comm.Gui.Interfaces {
	/// <summary>
	/// Action that handles a list of data entries, enumerated in order.
	/// </summary>
	public interface IActionHandler : IEnumerable {
	}
}
