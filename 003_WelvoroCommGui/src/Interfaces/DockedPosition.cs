using System.Collections.Concurrent;

namespace Welvoro.Comm.Gui.Interfaces {
	/// <summary>
	/// Docking options.
	/// </summary>
	public enum DockedPosition {
		/// <summary>
		/// Specifies docking at the bottom of the window.
		/// </summary>
		DockBottom,
		/// <summary>
		/// Specifies docking to the left of the window.
		/// </summary>
		DockLeft,
		/// <summary>
		/// Specifies docking to the right of the window.
		/// </summary>
		DockRight,
		/// <summary>
		/// Specifies docking to the top of the window.
		/// </summary>
		DockTop,
		/// <summary>
		/// Document state, docked position.
		/// </summary>
		Document,
		/// <summary>
		/// Floating state, undocked position.
		/// </summary>
		Floating,
	}
}
