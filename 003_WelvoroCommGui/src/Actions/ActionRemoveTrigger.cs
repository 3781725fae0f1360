/*
 * Provides removeTrigger, which rebuilds a parent view spec in that spec's own current context and
 * then has GuiSpecManager create a new control for it.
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

    public class ActionRemoveTrigger : Welvoro.Comm.Gui.Actions.ActionGuiCommand {
        protected virtual void removeTrigger( IViewSpec parentSpec, string type ) {
            ICommContext context = parentSpec.CurrentContext;

            // The spec is rebuilt before the new control is created and ConstructElement is called
            // on it.
            parentSpec.Rebuild( context, true );

            GuiSpecManager.Instance.GetNewControl( parentSpec ).ConstructElement();
        }
    }
}
