/*
 * Model command keyed ShowAllObjects whose constructor sets no data argument names; running it
 * hands the sender and the context to RaiseEvent and does nothing else.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using System.Drawing;

namespace Welvoro.Comm.Graphics.Commands
{
    public class ShowAllObjectsCommand : ModelCommand
    {
        public ShowAllObjectsCommand()
        {
            CommandKey = "ShowAllObjects";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            RaiseEvent(sender, args.Context);
        }
    }
}
