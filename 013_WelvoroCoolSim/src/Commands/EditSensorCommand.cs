/*
 * Opens a SensorEditor for the object at DataPath, but only when the command's Name is exactly
 * "Open Sensor Editor". The object is looked up in the current document and stored in the context
 * under "SelectedSensor" before Load. Unlike EditObjectCommand, this sets no Tag, closes no
 * related dialogs and adds the editor to no dialogs folder.
 */
using System.Windows.Forms.VisualStyles;
using System.ComponentModel;
using System.Windows.Controls;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;
using Welvoro.Comm.Graphics.Interfaces;
using System.IO.Compression;

namespace Welvoro.CoolSim.Commands
{
    public class EditSensorCommand : ModelCommand
    {
        public EditSensorCommand()
        {
            CommandKey = "EditSensor";
            m_dataArgPropertyNames = "TargetPaths";
        }

        override public void Run(ICommBase sender, CommandEventArgs args)
        {
            run(sender, args);
        }

        override protected void run(ICommBase sender, CommandEventArgs args)
        {
            if (Name == "Open Sensor Editor")
            {
                IGeometryComm editObject = args.Context.CurrentDocument.FindObject<IGeometryComm>(this.DataPath, args.Context);
                args.Context.AddDataItem("SelectedSensor", editObject);
                SensorEditor sensorEditor = new SensorEditor(args.Context);
                sensorEditor.Load();
            }
        }
    }
}
