/*
 * Computes a room's floor area from its Size, subtracts the footprints of active rectangular and
 * cylindrical child blocks whose Block Location is 2, and divides the remainder by a fixed
 * constant.
 */
using System;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara: Welvoro.Comm.Utils.CompiledScriptEntry
    {
        private static dynamic GetFloorArea(dynamic room, Welvoro.Comm.Context.ICommContext context)
        {
            dynamic roomArea;
            dynamic blockedArea;

            // Only Size components 0 and 2 are multiplied; component 1 does not enter the area.
            roomArea = room["Size"][0].Value * room["Size"][2].Value;

            blockedArea = 0.0;

            // Blocks that are inactive or at another location add nothing.
            foreach(dynamic geometry_child in room.GetGeometryChildren<RectangularBlock>(context))
            {
                if (geometry_child.IsGeometryActive && geometry_child["Block Location"].Value == 2)
                {
                    blockedArea += geometry_child["Size"][0].Value * geometry_child["Size"][2].Value;
                }
            }

            foreach (dynamic geometry_child in room.GetGeometryChildren<CylindricalBlock>(context))
            {
                if (geometry_child.IsGeometryActive && geometry_child["Block Location"].Value == 2)
                {
                    // Each matching cylinder removes a circle of its radius; radius 1 removes
                    // about 3.1416.
                    blockedArea += Math.PI * Welvoro.Comm.Utils.Py.MathPow(geometry_child["Cylinder Radius"].Value, 2);
                }
            }

            // Example: Size 10 by 5 with one matching 2 by 2 block leaves 46 before the division.
            return (roomArea - blockedArea) / 0.09290304;
        }

    }
}
