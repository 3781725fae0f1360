/*
 * Declares removeControl as an empty virtual hook that takes the parent view spec, for subclasses
 * to fill in; the class has no other members.
 */
namespace Welvoro.Comm.Gui.Actions {
	using Welvoro.Comm.Base;
	using Welvoro.Comm.Commands;
	using Welvoro.Comm.Context;
	using Welvoro.Comm.Containers;
	using Welvoro.Comm.Specs;
	using Welvoro.Comm.Utils;
	using Welvoro.Comm.Gui.Interfaces;
	using Welvoro.Comm.Gui.Singletons;
	using Welvoro.Comm.Gui.ViewSpecs;

	public class ActionRemoveControl : Welvoro.Comm.Gui.Actions.ActionGuiCommand {
		protected virtual void removeControl( IViewSpec parentSpec ) {
		}
	}
}
