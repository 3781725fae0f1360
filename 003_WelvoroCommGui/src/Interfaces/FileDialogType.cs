namespace Welvoro.Comm.Gui.Interfaces {
	public enum FileDialogType {
		/// <summary>
		/// OpenFile	FileDialogSpec
		/// </summary>
		OpenFile,
		/// <summary>
		/// OpenFolder	FolderBrowserDialogSpec
		/// </summary>
		OpenFolder,
		/// <summary>
		/// SaveFile	SaveFileDialogSpec
		/// </summary>
		SaveFile,
		/// <summary>
		/// CreateFolder	FolderBrowserDialogSpec
		/// </summary>
		CreateFolder,
		/// <summary>
		/// ImportFile	FileDialogSpec
		/// </summary>
		ImportFile,
		/// <summary>
		/// ExportFile	FileDialogSpec, SaveFileDialogSpec
		/// </summary>
		ExportFile,
	}
}
