/*
 * Lists GUI setup states; a change can also be flagged erroneous.
 */
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Gui.Interfaces {
	public enum GuiSetupStatus {
		Uninitialized,
		Unchanged,
		Changed,
		ChangedError,
	}
}
