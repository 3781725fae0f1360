/*
 * Describes a dockable document view: its docked and pinned state, the areas it may dock into,
 * where it sits when undocked, tab placement and edge lengths, and notifications for docking and
 * selection.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IDockableDocumentViewSpec : IViewSpec
	{
		DockedPosition DockedState { get; set; }
		DockableAreas AvailableAreas { get; set; }
		/// <summary>
		/// The undocked left, top, width and height are stored as separate properties alongside the
		/// docked state.
		/// </summary>
		int UndockedLeftPosition { get; set; }
		int UndockedTopPosition { get; set; }
		int UndockedWidth { get; set; }
		int UndockedHeight { get; set; }
		string UndockedScreenId { get; set; } //Pipe delimited list of screen tests "||" suffix for OR, "&&" suffix for AND (default)
		DockedPinnedState PinnedState { get; set; }
		bool ShowTabsOnBottom { get; set; }
		/// <summary>
		/// Both the docked length and the auto-hide strip length are measured from the docking
		/// edge.
		/// </summary>
		int DockedLengthFromEdge { get; set; }
		int AutoHideStripLengthFromEdge { get; set; }

		void FireDockDocument( bool fireEvent );
		void FireSelectDockedDocument( bool fireEvent );
	}
}
