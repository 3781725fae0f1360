/*
 * Lists two context menu placement modes: dynamic or static position.
 */
namespace Welvoro.Comm.Gui.Interfaces {
	public enum ContextMenuType {
		DynamicPosition,
		StaticPosition,
	}
}
