/*
 * Provides a helper that rebuilds a parent view spec in the given context, then constructs a new
 * control that the spec manager returns for that spec. The run override does nothing, and IsLazy
 * defaults to true.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using Base;
    using Commands;
    using Containers;
    using Gui.Interfaces;
    using Singletons;
    using ViewSpecs;


    public class ActionAddControl : ActionGuiCommand
    {
        [StateProperty(FieldTypes.Boolean)]
        public bool IsLazy { get; set; } = true;

        protected virtual void addControl(IViewSpec parentSpec, string type, Context.ICommContext context)
        {
            parentSpec.Rebuild(context, true);
            GuiSpecManager.Instance.GetNewControl(parentSpec).ConstructElement();
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
        }
    }
}
