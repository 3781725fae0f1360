using System;

namespace Welvoro.Comm.Gui.Interfaces {
	/// <summary>
	/// DockAreas Enumeration
	/// </summary>
	[Serializable]
	[Flags]
	public enum DockableAreas {
		None = 0,
		/// <summary>
		/// Float Option
		/// </summary>
		Float = 1,
		/// <summary>
		/// Left Option
		/// </summary>
		DockLeft = 2,
		/// <summary>
		/// Right Option
		/// </summary>
		DockRight = 4,
		/// <summary>
		/// Top Option
		/// </summary>
		DockTop = 8,
		/// <summary>
		/// Bottom Option
		/// </summary>
		DockBottom = 16,
		/// <summary>
		/// Document Option
		/// </summary>
		Document = 32,

	}
}
