/*
 * Defines a command registered under the key GenerateReport; its constructor sets only CommandKey
 * and no data argument names.
 */
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Graphics.Commands
{
    public class GenerateReportCommand : ModelCommand
    {
        public GenerateReportCommand()
        {
            CommandKey = "GenerateReport";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
        }
    }
}
