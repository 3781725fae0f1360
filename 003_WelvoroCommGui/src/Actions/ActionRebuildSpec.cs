/*
 * Rebuilds the view spec it targets when a command's first resolved target is this action's
 * parent.
 */
namespace Welvoro.Comm.Gui.Actions {
    using System.Collections.Generic;

    using Welvoro.Comm.Gui.Singletons;
    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Utils;
	using Welvoro.Comm.Gui.Interfaces;
	using Welvoro.Comm.Specs;
	using System.Linq;

	public class ActionRebuildSpec : ActionPathPropertyApply {
        public ActionRebuildSpec() {
            CommandKey = "RebuildSpec";
        }

        public override bool IsMatch( CommandEventArgs args) {
			// Matching ignores the command name, and an empty target list does not match.
			return args.ResolveTargets().FirstOrDefault() == this.Parent;
        }

        protected override void run( ICommBase sender, CommandEventArgs args ) {
            ICommContext context = args.Context;
            // The context's current node is set to this action, and every data entry of the
            // command is copied into the context before the rebuild, so RedoAll runs with those
            // entries in place.
            context.CurrentNode = this;

            foreach( string s in args.Data.Keys ) {
                context.AddDataItem( s, args.Data[s] );
			}
			// Only an IViewSpec target is rebuilt. base.run is not called, so
			// ActionPathPropertyApply makes no property assignments here.
			ICommBase target = GetTarget( args );
            if (target is IViewSpec) {
				((IViewSpec)target).RedoAll( context, true );
            }
		}
    }
}
