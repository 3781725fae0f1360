/*
 * Contract for commands triggered by a given kind of mouse action.
 */
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.Interfaces {
	public interface IActionMouseTrigger : Welvoro.Comm.Commands.ICommandBase {
		MouseActions MouseActionsType { get; set; }
	}
}
