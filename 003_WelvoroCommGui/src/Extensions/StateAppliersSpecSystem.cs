using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Singletons;
using System;
using System.Collections.Generic;


namespace Welvoro.Comm.Gui.Extensions
{
    /// <summary>
    /// StateAppliersSpecSystem extends the base SpecSystem by using XMLPath to find and run
    /// IStateApplierContainer classes found in the tree.
    /// </summary>
    public class StateAppliersSpecSystem : SpecSystem, IStateApplierSpecSystem
    {
        /// <summary>
        /// Override the base CanAddObject to return true if the object is an IStateApplierContainer
        /// </summary>
        [LaunchableMethod("Container")]
        public override bool CanAddObject(ICommBase itemComm)
        {
            // State applier containers are always accepted; everything else is left to the base
            // rules.
            if (itemComm is IStateApplierContainer)
            {
                return true;
            }

            return base.CanAddObject(itemComm);
        }

        /// <summary>
        /// Override of the initialize system that defers to the base implementation
        /// </summary>
        [LaunchableMethod("System")]
        public override void InitializeSystem(ICommContext context)
        {
            base.InitializeSystem(context);
        }

        /// <summary>
        /// The IStateApplierSpecSystem interface method sets up the CurrentNode and Target in the context and runs the
        /// state appliers.
        /// </summary>
        [LaunchableMethod("System")]
        public virtual void RunStateApplier(ICommBase target, string applierPath, ICommContext context)
        {
            // Target and CurrentNode are put into the context before the search so the applier
            // path expression can refer to them.
            context.AddObjectItem("Target", target);
            context.AddObjectItem("CurrentNode", this);

            // Search results may hold any comm type; only state applier containers are run, the
            // rest are skipped.
            IEnumerable<ICommBase> comms = SearchManager.Instance.PathSearch(applierPath, context);

            foreach (ICommBase comm in comms)
            {
                if (comm is IStateApplierContainer stateTrigger)
                {
                    // Appliers run in search order, so a later applier can overwrite state set by
                    // an earlier one.
                    stateTrigger.ApplyState(context, target, true);
                }
            }
        }

        /// <summary>
        /// See RunStateApplier(ICommBase, string, ICommContext); uses the current context
        /// </summary>
        public void RunStateApplier(ICommBase spec, string applierPath)
        {
            RunStateApplier(spec, applierPath, CurrentContext);
        }

        /// <summary>
        /// The IStateApplierSpecSystem interface method create the type and calls the RunStateApplier
        /// </summary>
        [LaunchableMethod("System")]
        public virtual ICommBase CreateNewCommAndRunStateApplier(string fullType, string applierPath, ICommContext context)
        {
            // The new comm gets its state from the appliers before it is returned to the caller.
            ICommBase spec = CommFactory.GetComm(fullType);

            RunStateApplier(spec, applierPath, context);

            return spec;
        }

        /// <summary>
        /// See CreateNewCommAndRunStateApplier(string, string, ICommContext); uses the current context
        /// </summary>
        public virtual ICommBase CreateNewCommAndRunStateApplier(string fullType, string applierPath)
        {
            return CreateNewCommAndRunStateApplier(fullType, applierPath, CurrentContext);
        }

        /// <summary>
        /// The IStateApplierSpecSystem interface method create a reference and calls the RunStateApplier
        /// </summary>
        [LaunchableMethod("System")]
        public virtual IDocumentComm CreateNewReferenceAndRunStateApplier(string guid, string applierPath, ICommContext context)
        {
            // Find the guid comm
            IDocumentComm comm = SearchManager.Instance.GetGuidById<IDocumentComm>(guid, context);

            // Duplicate the comm as an inherited instance
            IDocumentComm newComm = (IDocumentComm)comm.DuplicateAsInherited(comm.Type, null, null, true, null, context);

            // Run the state appliers on the duplicate
            RunStateApplier(newComm, applierPath, context);

            // The returned comm is the inherited duplicate, not the comm found by guid, which the
            // appliers leave untouched.
            return newComm;
        }

        /// <summary>
        /// See CreateNewReferenceAndRunStateApplier(string, string, ICommContext); uses the current context
        /// </summary>
        public virtual IDocumentComm CreateNewReferenceAndRunStateApplier(string guid, string applierPath)
        {
            return CreateNewReferenceAndRunStateApplier(guid, applierPath, CurrentContext);
        }
    }
}
