/*
 * Builds view spec entries for a task from the results of a command run. run resolves the run and
 * the parent view spec from GUID strings in the command data and takes the view spec produced by
 * the run's last command. It names and labels that view spec after the context's CurrentTask, then
 * recurses into a task container, leaves a null command alone, or wraps a copy of the task in an
 * "Activate" trigger. addContainer replays the non-container ViewSpecBuilderActionSystems for each
 * child task; those builders play this same container type, so nested containers recurse through
 * run and addContainer.
 */
using System;
using System.Collections.Generic;

using Welvoro.CoolSimRSFLib;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.DataComms;
using Welvoro.CoolSim.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.CoolSim.ExecutionContainers
{
    /// <summary>
    /// Execution container for building a view spec based on a run
    /// Needed for view specs that sit upon the field task results.
    /// </summary>    
    public class ViewSpecExecutionContainer : ExecutionContainer
    {
        #region methods

        /// <summary>
        /// Processes expression predicated on the current context
        /// </summary>
        /// <param name="context">The CommContext for this operation</param>
        /// <returns>True of processed, False if not</returns>
        protected override bool processExpression(ICommContext context)
        {
            // When an expression is set and a CurrentTask exists, the task becomes the context's
            // current node, so the base evaluation works against the task; otherwise the node is
            // left untouched.
            if (Expression != null && context.GetObject("CurrentTask") != null)
            {
                ICommBase cn = context.GetObject("CurrentTask");
                context.CurrentNode = cn;
            }

            return base.processExpression(context);
        }

        /// <summary>
        /// Executes this execution container
        /// </summary>
        /// <param name="caller">The calling object</param>
        /// <param name="args">The command argument</param>
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            IRunResultComm run = null;
            IViewSpec parent = null;
            // A missing Run key leaves run null, which ends the method at the guard below.
            if (args.Data.ContainsKey("Run"))
                run = PathComm.GetFromGUID<IRunResultComm>((string)args.Data["Run"], args.Context);

            if (args.Data.ContainsKey("ParentRun"))
                PathComm.GetFromGUID<IRunResultComm>((string)args.Data["ParentRun"], args.Context);

            if (args.Data.ContainsKey("ForObjectId"))
                parent = PathComm.GetFromGUID<IViewSpec>((string)args.Data["ForObjectId"], args.Context);

            ViewSpecBuilderActionSystem asys = this.GetCommParent<ViewSpecBuilderActionSystem>();
            // Only a successful run of this very container, under a builder not flagged as
            // container spec, produces a view spec; a missing run produces nothing.
            if (run == null || run.ExecCont != GUID || asys == null || asys.IsContainerViewSpec || !run.ResultSuccessfull)
                return;

            ICommBase viewSpecContainer = args.Context.GetObject("ViewSpecContainer");
            ICommBase taskActions = args.Context.GetObject("TaskActions");
            ICommBase currentTask = args.Context.GetObject("CurrentTask");

            // The last child command of the run supplies the result; a run without child commands
            // produces nothing.
            List<ICommandBase> tasks = run.GetCommChildren<ICommandBase>(false);
            if (tasks.Count <= 0)
                return;

            ICommandBase objTask = tasks[tasks.Count - 1];
            string key = objTask.ResultData;
            // That command's ResultData holds the GUID of the view spec it produced, which is then
            // renamed after the current task.
            IViewSpec objContainer = PathComm.GetFromGUID<IViewSpec>(objTask.ResultData, args.Context);
            objContainer.Name = currentTask.Name;

            // Resolves the object at the current task's DataPath and publishes it and its name to
            // the context as TaskedObject and ObjectName; currentTask must implement ICommandBase
            // for this cast to succeed.
            ICommBase objectToBeTasked = PathComm.FindObject(((ICommandBase)currentTask).DataPath, false, true, args.Context);
            args.Context.AddObjectItem("TaskedObject", objectToBeTasked);
            args.Context.AddDataItem("ObjectName", objectToBeTasked.Name);

            if (currentTask is IActionGuiCommand)
            {
                IActionGuiCommand viewCommand = (IActionGuiCommand)currentTask;
                // GUI commands take their label from the FriendlyLabel field with context
                // variables replaced, and record the GUID of the ViewSpecContainer object as their
                // view spec path.
                objContainer.Label = viewCommand.ParseField("FriendlyLabel", ParseTypes.VariableReplaceOnly, args.Context);
                viewCommand.ViewSpecPath = ((IViewSpec)viewSpecContainer).GUID;
                // Action editors also record the GUID of the parent view spec resolved from
                // ForObjectId.
                if (currentTask is Welvoro.CoolSim.Actions.ActionEditorBase)
                {
                    ((Welvoro.CoolSim.Actions.ActionEditorBase)currentTask).ViewSpecObjectId = parent.GUID;
                }
            }
            else
            {
                objContainer.Label = currentTask.Name;
            }
            
            // For a task container, CurrentTask is re-added to the context before its children are
            // laid out recursively under the ViewSpecContainer.
            if (currentTask is CommandContainer)
            {
                args.Context.AddObjectItem("CurrentTask", currentTask);
                addContainer((CommandContainer)currentTask, (IViewSpec)viewSpecContainer, args.Context);
            }
            else if (currentTask is NullCommand)
            {
                args.Context.AddObjectItem("CurrentTask", currentTask);
            }
            else 
            {
                // Any other task gets a trigger named Activate inside the view spec, and the
                // trigger holds a same-named duplicate of the task rather than the task itself.
                ActionCheckedTrigger tasker = new ActionCheckedTrigger();
                tasker.Name = "Activate";
                objContainer.Add(tasker);
                tasker.Add(currentTask.Duplicate(currentTask.Name));
            }
        }

        protected virtual void addContainer(CommandContainer container, IViewSpec curParent, ICommContext contextOrig)
        {
            if (container.MaxItems == 0)
                return;

            // Every item added below goes into a duplicate of the context, not into contextOrig.
            ICommContext context = contextOrig.Duplicate();
            context.AddObjectItem("CurrentNode", curParent);

            List<ViewSpecBuilderActionSystem> actionSysteims = context.CurrentApplication.GetExecutionContainerSystems<ViewSpecBuilderActionSystem>();

            // Nothing is laid out unless the context carries a ViewSpecRootBuilder and a
            // CurrentRun with at least one entry.
            ViewSpecBuilderActionSystem containerViewSpecRootBuilder = (ViewSpecBuilderActionSystem)context.GetObject("ViewSpecRootBuilder");
            if (containerViewSpecRootBuilder == null)
                return;

            IRunResultComm run = (IRunResultComm)context.GetObject("CurrentRun");
            if (run == null || run.Count <= 0)
                return;

            context.AddObjectItem("ViewSpecRootBuilder", containerViewSpecRootBuilder);

            // Unlike run, which uses the last command, this step takes the view spec GUID from the
            // first command of CurrentRun; if FindObject returns no match, the method stops.
            ICommandBase objTask = (ICommandBase)run[0]; // select the first command in the execution container run
            IViewSpec objContainer = context.CurrentApplication.FindObject<IViewSpec>(objTask.ResultData, context);

            if (objContainer == null)
                return;

            context.AddObjectItem("ViewSpecObjectId", curParent);
            context.AddObjectItem("ViewSpecContainer", objContainer);
            context.AddObjectItem("TaskActions", container);

            // For each direct child task, CurrentTask is set, and the CacheKey data item is
            // swapped for the task's own key while the builders play.
            foreach (ICommandBase task in container.GetCommChildren<ICommandBase>(false))
            {
                context.AddObjectItem("CurrentTask", task);

                string cacheKey = "";
                if (context.HasDataItem("CacheKey"))
                    cacheKey = (string)context.GetDataItem("CacheKey");
                context.AddDataItem("CacheKey", task.GetCacheKey(context));

                // Builders flagged as container view specs are skipped, matching the guard in run.
                foreach (ViewSpecBuilderActionSystem actionSys in actionSysteims)
                {
                    if (!actionSys.IsContainerViewSpec)
                    {
                        actionSys.Play(curParent, context);
                    }
                }

                // Example: with an outer key A and a task key B, the builders see B and A is back
                // afterwards. An empty or absent outer key leaves CacheKey removed.
                context.RemoveDataItem("CacheKey");
                if (!string.IsNullOrEmpty(cacheKey))
                    context.AddDataItem("CacheKey", cacheKey);
            }
        }      
        #endregion
    }
}
