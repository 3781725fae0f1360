using System;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

using Comm = Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.ExecutionContainers;

namespace Welvoro.CoolSim.Extensions
{
    /// <summary>
    /// Action System for building a view spec based on the results of previous command runs in a project
    /// </summary>
    public class ViewSpecBuilderActionSystem : ExecutionContainerSystem
    {
        /// <summary>
        /// When set, this builder is skipped both by ViewSpecExecutionContainer.run and by the
        /// nested loop in addContainer, so it only serves as a container root.
        /// </summary>
        bool m_isContainerViewSpec = false;
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsContainerViewSpec
        {
            get { return m_isContainerViewSpec; }
            set { m_isContainerViewSpec = value; }
        }

        /// <summary>
        /// Plays the ActionSystem ExeuctionContainer
        /// </summary>
        /// <param name="comm">The calling comm object</param>
        /// <param name="context">The CommContext for this operation</param>
        public override void Play(ICommBase comm, ICommContext context)
        {
            // Each play runs through a ViewSpecExecutionContainer, which builds the view spec from
            // the run's results.
            this.Play<ViewSpecExecutionContainer>(comm, context);
        }

        /// <summary>
        /// Called when a run is found that needs to be processed
        /// </summary>
        /// <param name="run">The run comm object</param>
        /// <param name="args">The command argument object for the initial run</param>
        protected override void processRun(IRunResultComm run, CommandEventArgs args)
        {
            base.processRun(run, args);
        }
    }
}
