/*
 * Model command keyed NearlyHideSelectedGraphicsObjects that names DataPath as its data argument;
 * when run, it hands the sender and the context to RaiseEvent.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Graphics.Commands
{
    public class NearelyHideSelectedObjects : ModelCommand
    {
        public NearelyHideSelectedObjects()
        {
            CommandKey = "NearlyHideSelectedGraphicsObjects";
            m_dataArgPropertyNames = "DataPath";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            RaiseEvent(sender, args.Context);
        }
    }
}
