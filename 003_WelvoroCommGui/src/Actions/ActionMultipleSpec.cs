/*
 * Matches only a command whose name equals its CommandKey, "ActionMultipleSpec", and activates the
 * first target resolved from TargetPaths when that target is a view spec.
 */
namespace Welvoro.Comm.Gui.Actions {
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;

    public class ActionMultipleSpec : ActionPathPropertyApply {
        public ActionMultipleSpec() {
            CommandKey = "ActionMultipleSpec";
        }

        public override bool IsMatch( CommandEventArgs args ) {
            return args.CommandName == CommandKey;
		}

        /// <summary>
        /// This override does not call base.run, so the property assignments of
        /// ActionPathPropertyApply are not applied.
        /// </summary>
        protected override void run( ICommBase sender, CommandEventArgs args ) {
            ICommBase target = GetTarget( args );
            if ( target is IViewSpec ) {
                ((IViewSpec)target).Activate( args.Context, true );
            }
        }
    }
}
