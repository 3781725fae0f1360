/*
 * Keyed "ResumeUpdates", this action runs the base behavior and then raises its event.
 */
namespace Welvoro.Comm.Gui.Actions {
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;
    using Welvoro.Comm.Gui.ViewSpecs;

    public class ActionResumeUpdates : Welvoro.Comm.Gui.Actions.ActionGuiCommand {
        public ActionResumeUpdates() {
            CommandKey = "ResumeUpdates";
        }


        protected override void run(Welvoro.Comm.Base.ICommBase caller, Welvoro.Comm.Commands.CommandEventArgs args) {
            base.run(caller, args);
            // The event is raised with caller as its source instead of this action, and only after
            // base.run returns.
            RaiseEvent(caller, args.Context);
        }
	}
}
