/*
 * Marks the current package as touched. When the current application is a CoolSimApplication, run
 * casts the context's current package to CoolSimPackage, calls Touch with the context and raises
 * the command's event. For any other application it raises no event. The cast throws if the
 * current package is of another type.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using Welvoro.Comm.Graphics.Interfaces;

namespace Welvoro.CoolSim.Commands {
public class TouchPackageCommand : ModelCommand
    {
        public TouchPackageCommand()
        {
            CommandKey = "TouchPackage";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
          
            string email = string.Empty;
            string MissingOrEmpty = string.Empty;
            if (args.Context.CurrentApplication is CoolSimApplication)
            {
                CommBase commItem = (CommBase) args.Context.CurrentApplication;
                DocumentComm doc = (DocumentComm)commItem.CurrentContext.CurrentRootDocument;

                var m_Package = (CoolSimPackage)commItem.CurrentContext.CurrentPackage;
                m_Package.Touch(args.Context);
                RaiseEvent(this, args.Context);
            }
        }


    }
}
