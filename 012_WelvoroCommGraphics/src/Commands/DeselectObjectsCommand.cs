/*
 * Defines the DeselectGraphicsObjects command, which takes ForObjectType as its data argument; its
 * run only raises the command's event with the sender and context.
 */
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public class DeselectObjectsCommand : ModelCommand
    {
        public DeselectObjectsCommand()
        {
            CommandKey = "DeselectGraphicsObjects";
            m_dataArgPropertyNames = "ForObjectType";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            RaiseEvent(sender, args.Context);
        }
    }
}
