/*
 * Registered under "DisableLineConnection" with no data arguments. Its run fetches the
 * "GraphicsViewPort" context item and does nothing with the value.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;

namespace Welvoro.CoolSim.Commands
{
    public class DisableLineConnectionCommand : Welvoro.Comm.Commands.ModelCommand
    {
        /// <summary>
        /// The DisableLineConnectionCommand constructor.
        /// </summary>
        public DisableLineConnectionCommand()
        {
            CommandKey = "DisableLineConnection";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            args.Context.GetDataItem("GraphicsViewPort");
        }
    }
}
