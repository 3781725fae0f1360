/*
 * Turns a z position in a room into a row label: the position is measured in tiles of the room's
 * floor size, offset by the room's start index, and written as a one-based number or as letters
 * depending on the axis label type.
 */
using System;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.RSFLib;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {
        private static string FindRow(dynamic z, dynamic room)
        {
            double floor_size = GetValueInUnits(room.FloorTileSize, "ft");
            double room_size = GetValueInUnits(room["Size"][2], "ft");
            // r is the room depth trimmed to whole tiles, e.g. size 9 ft with 2 ft tiles gives 8.
            double r = Py.Int(Math.Floor(Py.Div(room_size, floor_size))) * floor_size;

            if (z >= 0)
            {
                AxisLabelType type = room.ZAxisLabelType;
                int nz;
                if (type == AxisLabelType.Integer || type == AxisLabelType.Alphabet)
                {
                    nz = Py.Int(Math.Floor(Py.Div(z, floor_size)));
                }
                else
                {
                    if (r - z > 0)
                    {
                        // Reverse labels count tiles back from r, so 9 ft room, 2 ft tiles, z 3
                        // gives floor(5/2) = 2.
                        nz = Py.Int(Math.Floor(Py.Div(r - z, floor_size)));
                        // A leftover partial tile at the far edge takes an index of its own, so
                        // that example becomes 3.
                        if (r != room_size)
                        {
                            nz++;
                        }
                    }
                    else
                    {
                        nz = 0;
                    }
                }
                nz += room.ZAxisLabelStartIndex;

                if (type == AxisLabelType.Integer || type == AxisLabelType.IntegerReverse)
                {
                    return Py.Str(nz + 1);
                }
                else
                {
                    return GetColLetter(nz + 1);
                }
            }
            else
            {
                // Negative positions get no row.
                return "-";
            }
        }
    }
}
