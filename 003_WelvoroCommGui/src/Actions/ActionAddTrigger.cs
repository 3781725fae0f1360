/*
 * Provides a helper that rebuilds a parent view spec in that spec's own current context, then
 * constructs a new control that the spec manager returns for it.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using Atoms;
    using Base;
    using Commands;
    using Containers;
    using Gui.Interfaces;
    using Singletons;
    using ViewSpecs;


    public class ActionAddTrigger : ActionGuiCommand
    {
        protected virtual void addTrigger(IViewSpec parentSpec, string type)
        {
            var context = parentSpec.CurrentContext;
            parentSpec.Rebuild(context, true);
            GuiSpecManager.Instance.GetNewControl(parentSpec).ConstructElement();
        }
    }
}
