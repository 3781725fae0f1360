/*
 * Opens the sensor connection editor for the object at this command's data path. run resolves that
 * path in the current document, stores the result in the context as "SelectedSensor", builds a
 * SensorConnectionEditor from the context and calls Load, then raises the command's event. The
 * data item is added before the editor is constructed with that context.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Commands
{
    public class ShowSensorConnectionsCommand : ModelCommand
    {
        public ShowSensorConnectionsCommand()
        {
            this.CommandKey = "ShowConnections";
            this.m_dataArgPropertyNames = "TargetPaths";
        }

        public override void Run(ICommBase sender, CommandEventArgs args)
        {
            IRootDocumentComm currentDoc = args.Context.CurrentRootDocument;

            ICommBase sensors = args.Context.CurrentDocument.FindObject<ICommBase>(this.DataPath, CurrentContext);

            args.Context.AddDataItem("SelectedSensor", sensors);
              
            SensorConnectionEditor SensorConnectionEditor = new SensorConnectionEditor(args.Context);
            SensorConnectionEditor.Load();

            this.RaiseEvent(sender, args.Context);
        }
    }
}
