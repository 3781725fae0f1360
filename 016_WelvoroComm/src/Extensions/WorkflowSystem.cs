/*
 * Runs a set of workflow roots held as children. Initialization readies each root, Play starts
 * every root that is ready or one root by GUID, and Cancel marks a root inactive. Closing cancels
 * each still-active root after the base system closes, and IsDone reports whether any root still
 * has a current node. Command events named StartWorkflow and CancelWorkflow that carry a
 * WorkflowId are routed to Play and Cancel instead of the base handler.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public class WorkflowSystem : SpecSystem, IWorkflowSystem
    {
        #region public methods
        #region Initialize Methods and Active properties
        public override void InitializeSystem(ICommContext context)
        {
            base.InitializeSystem(context);
            foreach (IWorkflowRootComm dataSystem in GetCommChildren<IWorkflowRootComm>())
            {
                dataSystem.Initialize(context);
            }
        }
        #endregion
        public override void Play(ICommContext context)
        {
            foreach (IWorkflowRootComm child in GetCommChildren<IWorkflowRootComm>())
            {
                if (child.IsReadyToPlay)
                {
                    // Starts the child through the GUID lookup, the same path an external start by
                    // id takes.
                    Play(child.GUID, context);
                }
            }
        }
        [LaunchableMethod("Workflow")]
        public virtual void Play(string id, ICommContext context)
        {

            // Lookup and play use CurrentContext, not the context argument; an unknown GUID or a
            // node that is not a workflow root is ignored.
            IGuidComm comm = GuidComm.GetComm(id, CurrentContext);
            if (comm is IWorkflowRootComm)
            {
                ((IWorkflowRootComm)comm).Play(CurrentContext);
            }
        }
        [LaunchableMethod("Workflow")]
        public virtual void Cancel(string id, ICommContext context)
        {
            IGuidComm comm = GuidComm.GetComm(id, CurrentContext);
            if (comm is IWorkflowRootComm)
            {
                ((IWorkflowRootComm)comm).IsActive = false;
            }
        }
        public override void CloseSystem(ICommContext context)
        {
            base.CloseSystem(context);
            foreach (IWorkflowRootComm child in GetCommChildren<IWorkflowRootComm>())
            {
                if (child.IsActive)
                {
                    Cancel(child.GUID, context);
                }
            }
        }
        /// <summary>
        /// True when no root has a current node, including when there are no roots.
        /// </summary>
        public virtual bool IsDone(ICommContext context)
        {

            foreach (IWorkflowRootComm child in GetCommChildren<IWorkflowRootComm>())
            {
                if(child.CurrentNode != null)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Only adds the LaunchableMethod attribute; handling is the base's.
        /// </summary>
        [LaunchableMethod("Event")]
        public override void AddEventHandler(IBasicCommandHandler handler)
        {
            base.AddEventHandler(handler);
        }
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // The id must be a string or the cast throws InvalidCastException; after starting or
            // cancelling, the return keeps the event from the base handler.
            if (args.CommandName == "StartWorkflow" && args.Data.ContainsKey("WorkflowId"))
            {
                Play((string)args.Data["WorkflowId"], args.Context);
                return;
            }
            else if (args.CommandName == "CancelWorkflow" && args.Data.ContainsKey("WorkflowId"))
            {
                Cancel((string)args.Data["WorkflowId"], args.Context);
                return;
            }
            base.HandleCommandEvent(sender, args);
        }
        #endregion
    }
}
