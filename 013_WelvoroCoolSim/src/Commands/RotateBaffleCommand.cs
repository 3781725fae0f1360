/*
 * Opens the baffle rotation form for the geometry object at the command's DataPath. The object
 * reaches the form through the context under the key SelectedBaffle.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using System.Windows;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Forms;


namespace Welvoro.CoolSim.Commands
{
    public class RotateBaffleCommand : ModelCommand
    {
        public RotateBaffleCommand()
        {
            CommandKey = "RotateBaffle";
            m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            IGeometryComm aBaffle = args.Context.CurrentDocument.FindObject<IGeometryComm>(DataPath, args.Context);
            // The object is stored before the form is created with this context, and it is stored
            // as found, with no Baffle type check.
            args.Context.AddDataItem("SelectedBaffle", aBaffle);

            CoolSim.Forms.BaffleRotation b = new CoolSim.Forms.BaffleRotation(args.Context);
            b.Load();
        }
    }
}
