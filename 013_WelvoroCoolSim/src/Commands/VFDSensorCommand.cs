/*
 * Declares the VFDSensor command with TargetPaths as its data-argument property; its run override
 * contains no statements, so executing it does no work and raises no event of its own.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Forms;

namespace Welvoro.CoolSim.Commands
{
    public class VFDSensorCommand : ModelCommand
    {
        public VFDSensorCommand()
        {
            this.CommandKey = "VFDSensor";
            this.m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            
            
        }


    }
}
