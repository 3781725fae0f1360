/*
 * Defines a model command keyed InitializeEngine; its run override is empty and performs no work
 * of its own when invoked.
 */
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public class InitEngineCommand : ModelCommand
    {
        public InitEngineCommand()
        {
            CommandKey = "InitializeEngine";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            
        }
    }
}
