/*
 * Lists setup data states: uninitialized, unchanged, changed or invalid.
 */
namespace Welvoro.Comm.Gui.Interfaces {
	public enum GuiSetupDataStatus {
		Uninitialized,
		Unchanged,
		Changed,
		Invalid,
	}
}
