/*
 * Plays a GUI spec when a "RunSpec" command arrives. Targets are found by running the TargetPaths
 * search on each command group of the current session, in group order, instead of through
 * PathComm.
 */
namespace Welvoro.Comm.Gui.Actions {
    using System.Collections.Generic;

    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Gui.Interfaces;
	using Welvoro.Comm.Specs;
	using Welvoro.Comm.Utils;
	using System.Linq;

	public class ActionPlaySpec : ActionPathPropertyApply {
		public override List<ICommBase> GetTargets( CommandEventArgs args ) {
			List<ICommBase> targets = new List<ICommBase>();

			foreach( ICommandGroup group in args.Context.CurrentApplication.Session.Commands.GetCommandGroups() ) {
				targets.AddRange( group.PathSearch( TargetPaths ) );
			}

			return targets;
		}

		/// <summary>
		/// Returns false when the command resolves to no targets.
		/// </summary>
		public override bool IsMatch( CommandEventArgs args ) {
            // Only the first resolved target is compared, and only with this action's first
            // target. GetTarget runs inside the lambda, so it is not called when nothing resolves.
            return args.CommandName == "RunSpec" &&
                   args.ResolveTargets().Take( 1 ).Any( t => t == GetTarget( args ) );
        }

        /// <summary>
        /// Run is overridden directly without calling the base Run. If there is no target, or the
        /// first target is not an IGuiSpec, nothing happens.
        /// </summary>
        public override void Run( ICommBase caller, CommandEventArgs args ) {
			(GetTarget( args ) as IGuiSpec)?.Play( args.Context, true );
		}
    }
}
