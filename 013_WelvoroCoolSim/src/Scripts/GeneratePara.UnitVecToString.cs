/*
 * Turns a unit vector given as three dynamic components into an axis label such as "+X" or "-Z".
 */
using Welvoro.Comm.Utils;
using System.Windows.Forms;
using Microsoft.Win32;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui;
using Welvoro.Comm;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {

        private static string UnitVecToString(dynamic x, dynamic y, dynamic z)
        {
            // Components are checked in x, y, z order, so the first one equal to 1 or -1 picks the
            // label: (0, 0, -1) gives "-Z", and no match gives null.
            if (x == Py.Int(1)) { return "+X"; }
            if (x == Py.Int(-1)) { return "-X"; }
            if (y == Py.Int(1)) { return "+Y"; }
            if (y == Py.Int(-1)) { return "-Y"; }
            if (z == Py.Int(1)) { return "+Z"; }
            if (z == Py.Int(-1)) { return "-Z"; }
            else { return null; }
        }

    }

}
