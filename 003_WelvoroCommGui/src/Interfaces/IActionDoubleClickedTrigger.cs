namespace Welvoro.Comm.Gui.Interfaces {
	/// <summary>
	/// Trigger whose child actions run on double clicks of its spec.
	/// </summary>
	public interface IActionDoubleClickedTrigger : Welvoro.Comm.Commands.ICommandBase {
	}
}
