namespace Welvoro.Comm.Gui.Interfaces {
	/// <summary>
	/// Trigger whose child actions run on checks of its spec.
	/// </summary>
	public interface IActionCheckedTrigger : Welvoro.Comm.Commands.ICommandBase {
	}
}
