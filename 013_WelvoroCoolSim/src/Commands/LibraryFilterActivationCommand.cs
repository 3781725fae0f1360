using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Commands
{
    public class LibraryFilterActivationCommand : ModelCommand
    {
        public LibraryFilterActivationCommand() : base()
        {

        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // args.Data must hold string values under "DataPath" and "FileName", otherwise the
            // cast or lookup throws.
            string DataPath = (string)args.Data["DataPath"];
            string FileName = (string)args.Data["FileName"];

            // Listeners are notified with the current context.
            this.RaiseEvent(this, args.Context);
        }
    }
}
