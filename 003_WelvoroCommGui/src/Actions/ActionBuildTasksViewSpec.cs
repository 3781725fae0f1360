/*
 * Adds a child view spec as its base class does, then runs a task execution container with the
 * data object's full type recorded in the command data. The type choice matches the base class,
 * except that a tree view spec defaults to MenuViewSpec rather than MenuItemViewSpec.
 * getTaskExecutionContainer is virtual and returns null in this class.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using Atoms;
    using Base;
    using Commands;
    using Containers;
    using Context;
    using Gui.Interfaces;
    using Singletons;
    using ViewSpecs;


    public class ActionBuildTasksViewSpec : ActionAddViewSpec
    {
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            var parent = PathComm.FindObject(DataPath, args.Context);
            var viewspec = PathComm.FindObject(ViewSpecPath, args.Context);
            if (viewspec is IViewSpec)
            {
                string typetouse = WantType;
                if (args.Data != null && args.Data.ContainsKey("WantType"))
                {
                    typetouse = (string)args.Data["WantType"];
                }

                if (string.IsNullOrEmpty(typetouse) && viewspec is TreeViewSpec)
                {
                    typetouse = "Welvoro.Comm.Gui.ViewSpecs.MenuViewSpec";
                }

                if (parent != null && parent is IContainerComm)
                {
                    addViewSpec(viewspec as IViewSpec, parent as IContainerComm, typetouse, args.Context);
                }
                else
                {
                    addViewSpec(viewspec as IViewSpec, null, typetouse, args.Context);
                }

                // The container is fetched before the parent check, whether or not it ends up
                // being used.
                var taskExecutionContainer = this.getTaskExecutionContainer(args.Context);
                // Needs args.Data; a null args.Data throws here. Without a data object found at
                // DataPath, no task execution container is run.
                if (parent != null)
                {
                    // Writing ForObjectType replaces any existing entry of that name before the
                    // container receives the arguments.
                    args.Data["ForObjectType"] = parent.FullType;
                    taskExecutionContainer.Run(this, args);
                }
            }
        }

        protected virtual IExecutionContainer getTaskExecutionContainer(ICommContext context)
        {
            return null;
        }
    }
}
