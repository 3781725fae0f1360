/*
 * Defines the HideGraphicsObjects command with ForObjectType as its data argument name; run does
 * no work itself and only raises the command's event.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public class HideObjectsCommand : ModelCommand
    {
        public HideObjectsCommand()
            : base()
        {
            CommandKey = "HideGraphicsObjects";
            m_dataArgPropertyNames = "ForObjectType";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            RaiseEvent(sender, args.Context);
        }
    }
}
