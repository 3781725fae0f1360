/*
 * Model command keyed SelectGraphicsObjects that names ForObjectType as its data argument; its run
 * passes the sender and args.Context straight to RaiseEvent and has no other step.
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
    public class SelectObjectsCommand : ModelCommand
    {
        public SelectObjectsCommand()
        {
            CommandKey = "SelectGraphicsObjects";

            m_dataArgPropertyNames = "ForObjectType";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            RaiseEvent(sender, args.Context);
        }
    }
}
