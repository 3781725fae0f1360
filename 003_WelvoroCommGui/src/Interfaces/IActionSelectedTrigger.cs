namespace Welvoro.Comm.Gui.Interfaces {
	/// <summary>
	/// Trigger whose child actions run on selections of its spec.
	/// </summary>
	public interface IActionSelectedTrigger : Welvoro.Comm.Commands.ICommandBase {
	}
}
