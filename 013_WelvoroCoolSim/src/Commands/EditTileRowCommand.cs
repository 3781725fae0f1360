/*
 * Registers a command under the key "EditTileRow" with "TargetPaths" as its data argument names;
 * its run override has an empty body, so invoking it changes nothing.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Commands
{
    class EditTileRowCommand : ModelCommand
    {
        public EditTileRowCommand()
        {
            CommandKey = "EditTileRow";
            m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {

        }
    }
}
