/*
 * Runs another command found through TargetPaths when it is triggered by "RunCommand" or by any
 * name listed in TriggerCommands.
 */
namespace Welvoro.Comm.Gui.Actions {
    using System;

    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;

    public class ActionRunCommand : ActionPathPropertyApply {
        public ActionRunCommand() {
            CommandKey = "RunCommand";
        }

        public override bool IsMatch( CommandEventArgs args ) {
            // For example, a TriggerCommands value of "Save,Export" lets an "Export" command
            // match, as well as "RunCommand".
            return args.CommandName == CommandKey ||
				   StringUtilities.SplitByComma (TriggerCommands).Contains( args.CommandName );
        }

        protected override void run( ICommBase sender, CommandEventArgs args ) {
            ICommBase target = GetTarget( args );

            // A target that is not a command is ignored. For a command target, the action's
            // ProgressPercent is copied onto the command before it runs with the same sender and
            // arguments, and base.run is not called.
            if( target is ICommandBase) {
				ICommandBase command = (ICommandBase)target;
				command.ProgressPercent = ProgressPercent;

				command.Run( sender, args );
            }
        }
    }
}
