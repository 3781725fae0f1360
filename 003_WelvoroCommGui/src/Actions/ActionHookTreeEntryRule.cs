/*
 * A command action keyed "HookTreeEntryRule" whose doAction step is empty, so the only behavior it
 * adds is in run: run stores the incoming sender and arguments in private fields and then hands
 * control to the base run. The stored pair stays until the next run call overwrites it.
 */
namespace Welvoro.Comm.Gui.Actions {
    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;
    using Welvoro.Comm.Gui.ViewSpecs;

    public class ActionHookTreeEntryRule : Welvoro.Comm.Gui.Actions.ActionHandler {
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args) { }

        public ActionHookTreeEntryRule() {
            CommandKey = "HookTreeEntryRule";
            m_objectVariableName = "";
        }

        protected override void run(Welvoro.Comm.Base.ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args) {
            m_cachedArgs = args;
            m_cachedSender = sender;

            base.run(sender, args);
        }

        /// <summary>
        /// The constructor sets this to an empty string, so it never starts out null.
        /// </summary>
        protected string m_objectVariableName;

        Welvoro.Comm.Commands.CommandEventArgs m_cachedArgs;
        Welvoro.Comm.Base.ICommBase            m_cachedSender;
    }
}
