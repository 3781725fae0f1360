/*
 * Opens the sensor connection editor for one object. run resolves DataPath in the current document
 * using the command's CurrentContext and stores the result in args.Context under "SelectedCRAC",
 * even when nothing was found. It then constructs a SensorConnectionEditor on that context, calls
 * Load, and afterwards raises the command's event.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Utility;

namespace Welvoro.CoolSim.Commands
{
    public class AttachDetachSensorsCommand : Welvoro.Comm.Commands.ModelCommand
    {
        /// <summary>
        /// The AttachDetachSensorsCommand constructor.
        /// </summary>
        public AttachDetachSensorsCommand()
        {
            CommandKey = "AttachDetachSensors";
            m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(Welvoro.Comm.Base.ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
        {
            Welvoro.Comm.Base.ICommBase rootDoc = args.Context.CurrentRootDocument;
            var tempObj = args.Context.CurrentDocument.FindObject<Welvoro.Comm.Base.ICommBase>(this.DataPath, this.CurrentContext);
            // The key here is "SelectedCRAC", not the "Object" key that the other form commands
            // use for their target.
            args.Context.AddDataItem("SelectedCRAC", tempObj);
            var ff = new Welvoro.CoolSim.Forms.SensorConnectionEditor(args.Context);
            ff.Load();
            // Listeners hear the event only after Load has returned.
            this.RaiseEvent(sender, args.Context);
        }
    }
}
