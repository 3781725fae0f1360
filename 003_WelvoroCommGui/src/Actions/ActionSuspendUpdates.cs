/*
 * Action keyed "SuspendUpdates" that runs the base command behaviour, then raises its event for
 * the caller with the event context.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Gui.Actions {
    public class ActionSuspendUpdates : ActionGuiCommand {
        public ActionSuspendUpdates() {
            this.CommandKey = "SuspendUpdates";
        }
        protected override void run(ICommBase caller, CommandEventArgs args) {
            base.run(caller, args);
            this.RaiseEvent(caller, args.Context);
        }
    }
}
