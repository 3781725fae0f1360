/*
 * Matches "DoubleClicked" command events whose data holds a "Selected" key and, when run, passes
 * the same caller and arguments to each ICommandBase child in turn.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Gui.Triggers
{
    public class ActionDoubleClickedTrigger : ActionGuiCommand, IActionDoubleClickedTrigger
    {
        public override bool IsMatch(CommandEventArgs args)
        {
            // Data is tested for null first, so ContainsKey is never called on a null dictionary.
            if (args.CommandName == "DoubleClicked" && args.Data != null && 
                args.Data.ContainsKey("Selected"))
            {
                return true;
            }
            return false;
        }

        public override void Run(ICommBase caller, CommandEventArgs args)
        {
            foreach (var cmd in GetCommChildren<ICommandBase>(false))
            {
                cmd.Run(caller, args);
            }
        }
    }
}
