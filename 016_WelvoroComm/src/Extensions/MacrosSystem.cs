/*
 * A SpecSystem that also initializes its workflow roots and filters one kind of command event; its
 * remaining overrides only forward to the base class. Initialization runs the base first, then
 * calls Initialize on each IWorkflowRootComm child with the same context.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class MacrosSystem : SpecSystem
    {
        public override void InitializeSystem(ICommContext context)
        {
            base.InitializeSystem(context);
            foreach (IWorkflowRootComm handler
                    in GetCommChildren<IWorkflowRootComm>(false))
                handler.Initialize(context);
        }

        public override void CloseSystem(ICommContext context)
        {
            base.CloseSystem(context);
        }

        /// <summary>
        /// Returns true for any context, so callers see this system as finished unless a subclass
        /// overrides it.
        /// </summary>
        virtual public bool IsDone(ICommContext context)
        {
            return true;
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // A StartWorkflow event carrying a WorkflowId is dropped here. A StartWorkflow without
            // one, or any other command, reaches the base handler.
            if (args.CommandName != "StartWorkflow"
                    || !args.Data.ContainsKey("WorkflowId"))
                base.HandleCommandEvent(sender, args);
        }

        public override void AddEventHandler(IBasicCommandHandler handler)
        {
            base.AddEventHandler(handler);
        }

        public override void RemoveEventHandler(IBasicCommandHandler handler)
        {
            base.RemoveEventHandler(handler);
        }

        public override void AddEventHandlerToCache(IBasicCommandHandler handler)
        {
            base.AddEventHandlerToCache(handler);
        }

        public override void RemoveEventHandlerFromCache(IBasicCommandHandler handler)
        {
            base.RemoveEventHandlerFromCache(handler);
        }

        public override void HandleTargetedEvent(List<string> handlers,
            ICommBase sender, CommandEventArgs args)
        {
            base.HandleTargetedEvent(handlers, sender, args);
        }

        public override void RaiseEvent(ICommBase sender, CommandEventArgs args)
        {
            base.RaiseEvent(sender, args);
        }
    }
}
