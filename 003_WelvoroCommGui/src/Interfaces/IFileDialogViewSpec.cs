/*
 * Describes a file dialog by its filter, file name, folder path and dialog type.
 */
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IFileDialogViewSpec : IViewSpec
	{
		string Filter { get; set; }
		string FileName { get; set; }
		string FolderPath { get; set; }
		FileDialogType DialogType { get; set; }
	}
}
