/*
 * Declares an internal class with only an empty constructor; it derives from no command base and
 * sets no command key.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Forms;
using System.Windows.Forms;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Commands
{
    class EditVelocityIOCommand
    {
        public EditVelocityIOCommand()
        {
        }
    }
}
