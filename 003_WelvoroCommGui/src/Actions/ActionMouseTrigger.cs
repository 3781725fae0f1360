/*
 * Runs its command children when a "MouseAction" command carries a "MouseType" entry equal to the
 * configured MouseActionsType. The entry is cast straight to MouseActions, so it has to hold that
 * enum. Unlike the key stroke trigger, Run raises no event and leaves Handled untouched.
 */
namespace Welvoro.Comm.Gui.Actions {
    using System.Collections.Generic;

    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Utils;

    public class ActionMouseTrigger : Welvoro.Comm.Gui.Actions.ActionGuiCommand, IActionMouseTrigger
    {
        [ StateProperty( FieldTypes.StringList )]
        public MouseActions MouseActionsType {
            get {
                return m_mouseType;
            }
            set {
                m_mouseType = value;
            }
        }

        public override bool IsMatch( CommandEventArgs args ) {
            return args.CommandName == "MouseAction" && args.Data is Dictionary<string, object> && args.Data.ContainsKey("MouseType") &&
                   ((MouseActions)args.Data["MouseType"]) == MouseActionsType;
        }

        public override void Run( ICommBase caller, CommandEventArgs args ) {
            foreach( ICommandBase child in GetCommChildren<ICommandBase>( false ) ) {
                child.Run( caller, args );
            }
        }

        /// <summary>
        /// This field is not initialized, so an unconfigured trigger compares against the enum's
        /// default value.
        /// </summary>
        protected MouseActions m_mouseType;
    }
}
