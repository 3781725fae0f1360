namespace Welvoro.Comm.Gui.Interfaces {
	/// <summary>
	/// Pin State, when a SpecialForm is Docked, this specifies how the dock method is pinned.
	/// </summary>
	public enum DockedPinnedState {
		/// <summary>
		/// NoDock, docked is false.
		/// </summary>
		NoPin,
		/// <summary>
		/// Pinned, docked Enabled, PinnnedState Pinned.
		/// </summary>
		Pinned,
		/// <summary>
		/// UnPinnedMinimized, docked Enabled, PinnedState UnpinnedMinimized.
		/// </summary>
		UnPinnedMinimized,
		/// <summary>
		/// UnPinned, docked Enabled, PinnedState UnPinned.
		/// </summary>
		UnPinned,
	}
}
