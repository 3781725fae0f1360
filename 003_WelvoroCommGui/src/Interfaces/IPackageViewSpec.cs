/*
 * Pairs save, open and import GUI specs with the matching save, open and import commands for a
 * package view.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IPackageViewSpec : IViewSpec
	{
		IGuiSpec SaveSpec { get; set; }
		IGuiSpec OpenSpec { get; set; }
		IGuiSpec ImportSpec { get; set; }

		ICommandBase SaveCommand { get; set; }
		ICommandBase OpenCommand { get; set; }
		ICommandBase ImportCommand { get; set; }
	}
}
