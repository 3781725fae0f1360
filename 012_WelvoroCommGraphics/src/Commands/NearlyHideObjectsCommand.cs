/*
 * Model command keyed NearlyHideGraphicsObjects that names ForObjectType as its data argument. Its
 * run override has one step: it passes the sender and args.Context to RaiseEvent.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;

using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.Interfaces;

namespace Welvoro.Comm.Graphics.Commands
{
    public class NearlyHideObjectsCommand : ModelCommand
    {
        public NearlyHideObjectsCommand()
        {
            CommandKey = "NearlyHideGraphicsObjects";
            m_dataArgPropertyNames = "ForObjectType";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            RaiseEvent(sender, args.Context);
        }
    }
}
