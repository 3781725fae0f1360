/*
 * Lists target UI platforms for controls; WinForms equals WindowsForms.
 */
namespace Welvoro.Comm.Gui.Interfaces {
	public enum ControlTargets {
		WindowsForms,
		WindowsPresentationFoundation,
		ASPNet,
		WindowsLite,
		ASPNetLite,
		Custom,
		WinForms = WindowsForms
	}
}
