/*
 * A trigger with the command key SimpleContainer, which runs its child commands when a matching
 * command is aimed at its parent.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Commands
{
    public class SimpleCommandContainer:TriggerBase
    {
        public SimpleCommandContainer():base()
        {
            this.CommandKey = "SimpleContainer";
        }
    }
}
