/*
 * Repairs the current root document, cast to CoolSimDoc, and then raises the command's event. This
 * happens only when the current application is a CoolSimApplication; for any other application the
 * command does nothing and raises nothing.
 */
using Welvoro.Comm.Commands;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;


namespace Welvoro.CoolSim.Commands
{
    /// <summary>
    /// This command repairs the CoolSimDoc geometry
    /// </summary>
    public class RepairGeometryCommand : ModelCommand
    {
        public RepairGeometryCommand()
        {
            CommandKey = "RepairGeometry";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            ICommContext ctx = args.Context;
            IApplicationComm cmnApp = ctx.CurrentApplication;
            
            if (cmnApp is CoolSimApplication)
            {
                CommBase aBase = (CommBase)(CoolSimApplication)cmnApp;
                CoolSimDoc aCoolSimDoc = (CoolSimDoc)aBase.CurrentContext.CurrentRootDocument;
                CoolSimPackage aPkg = (CoolSimPackage)aBase.CurrentContext.CurrentPackage;
                // The repair runs before RaiseEvent, so listeners see the repaired document.
                aCoolSimDoc.RepairDocument(ctx);
                RaiseEvent(this, ctx);
            }
        }
    }
}
