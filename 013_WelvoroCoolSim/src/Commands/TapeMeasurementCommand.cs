/*
 * Starts the tape-measurement tool. run resolves the object at this command's data path, puts it
 * in the context under "Object", opens SmartMeasure with that context and raises the command's
 * event. The data item is stored first, so SmartMeasure.Open receives it with the context.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Commands
{
    public class TapeMeasurementCommand : ModelCommand
    {
        public TapeMeasurementCommand()
        {
            this.CommandKey = "ActivateTapeMeasurement";
            this.m_dataArgPropertyNames = "TargetPaths";
        }

        public override void Run(ICommBase sender, CommandEventArgs args)
        {
            IRootDocumentComm currentDoc = args.Context.CurrentRootDocument;

           
            ICommBase measString = args.Context.CurrentDocument.FindObject<ICommBase>(this.DataPath, CurrentContext);

            args.Context.AddDataItem("Object", measString);

            SmartMeasure.Open(args.Context);

         
            this.RaiseEvent(sender, args.Context);
        }
    }

}
