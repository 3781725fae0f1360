/*
 * Matches only commands named "BuildViewSpecs". Its run override is empty, so a matched command
 * does nothing in this class.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using Base;
    using Commands;
    using Context;
    using Extensions;
    using Gui.Interfaces;
    using Singletons;
    using ViewSpecs;


    public class ActionBuildViewSpecs : ActionGuiCommand
    {
        public ActionBuildViewSpecs()
        {
            CommandKey = "BuildViewSpecs";
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            return args.CommandName == CommandKey;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
        }
    }
}
