namespace Welvoro.Comm.Gui.Interfaces {
	/// <summary>
	/// Trigger whose child actions run on drops of its spec.
	/// </summary>
	public interface IActionDroppedTrigger : Welvoro.Comm.Commands.ICommandBase {
	}
}
