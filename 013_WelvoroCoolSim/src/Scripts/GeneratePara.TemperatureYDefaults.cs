/*
 * Prints Python assignments that set two default temperature Y slices for a room, using the room's
 * Y-axis maximum and minimum when external flow simulation is on and fixed values otherwise.
 */
using Welvoro.Comm.Utils;
using IronPython.Runtime;
using System.Windows.Forms;
using Welvoro.Comm.Context;
using Welvoro.RSFLib;
using System.Runtime.Serialization.Formatters.Binary;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {
        private void TemperatureYDefaults(dynamic room, ICommContext context)
        {
            Print("#Default Temperature Y Slices");
            Print("CS_temp_y_slices_count =2");
            // The two-element list is printed first so the indexed assignments below have slots to
            // fill.
            Print("CS_temp_y_value = [0]*2");
            if (room.ExternalFlowSimulation.Value == true)
            {
                // Slot 0 holds the maximum and slot 1 the minimum.
                Print("CS_temp_y_value[0] = " + Py.Str(room.getMaxYAxis(context)));
                Print("CS_temp_y_value[1] = " + Py.Str(room.getMinYAxis(context)));
            }
            else
            {
                Print("CS_temp_y_value[0] = 3");
                Print("CS_temp_y_value[1] = 6");
            }
        }
    }
}
