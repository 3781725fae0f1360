/*
 * Model command keyed ShowIndividualObject that names DataPath as its data argument; run does no
 * work of its own beyond passing the sender and args.Context to RaiseEvent.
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
    public class ShowIndividualObjectCommand : ModelCommand
    {
        public ShowIndividualObjectCommand()
        {
            CommandKey = "ShowIndividualObject";
            m_dataArgPropertyNames = "DataPath";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            RaiseEvent(sender, args.Context);
        }
    }
}
