/*
 * Lists the states an editor can report, from new through cancelled.
 */
namespace Welvoro.Comm.Gui.Interfaces {
	public enum EditorStatus {
		Unknown,
		New,
		Unchanged,
		CanApply,
		CannotApply,
		Cancelled,
	}
}
