namespace Welvoro.Comm.Gui.Actions
{
    using Base;
    using Commands;
    using Context;
    using Gui.Interfaces;


    /// <summary>
    /// This is just an action to be ran when a Check action happens
    /// </summary>
    public class ActionCheckedTrigger : ActionGuiCommand, IActionCheckedTrigger
    {
        /// <summary>
        /// Matches only "Checked" commands that carry a "Checked" data entry.
        /// </summary>
        public override bool IsMatch(CommandEventArgs args)
        {
            if (args.CommandName == "Checked" && args.Data != null && args.Data.ContainsKey("Checked"))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Overrides Run itself, so no base run logic applies; it only forwards to the child
        /// commands.
        /// </summary>
        public override void Run(ICommBase caller, CommandEventArgs args)
        {
            ////handle children
            foreach (ICommandBase child in this.GetCommChildren<ICommandBase>())
            {
                child.Run(caller, args);
            }
        }
    }
}
