/*
 * Describes a top-level form: its starting position, size and screen, its title and icon, the
 * screens it must avoid, whether it stays on top, and notifications for window changes and
 * closing.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IFormViewSpec : IViewSpec
	{
		string PropertiesForResults { get; set; }

		/// <summary>
		/// The start values give the window's initial left, top, width and height, and flags choose
		/// maximized, maximized on a second screen or centered placement.
		/// </summary>
		int WindowStartX { get; set; }
		int WindowStartY { get; set; }
		int WindowStartWidth { get; set; }
		int WindowStartHeight { get; set; }
		bool WindowStartMaximized { get; set; }
		bool WindowStartMaximizedInSecondScreen { get; set; }
		bool WindowStartCentered { get; set; }
		bool IsPrimaryScreen { get; set; }

		/// <summary>
		/// The title is read according to TitleParseType, and CurrentTitle holds the title as
		/// shown.
		/// </summary>
		ParseTypes TitleParseType { get; set; }
		string Title { get; set; }
		string TitleIconResourceId { get; set; }
		string CurrentTitle { get; set; }

		string ScreenExclusionList { get; set; }
		bool IsTopMost { get; set; }

		void FireWindowChanged( bool fireEvent );
		void FireWindowClosed( bool fireEvent );
	}
}
