using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSimRSFLib;
using System;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {
        private static string FindCol(dynamic x, dynamic room)
        {
            double val = GetValueInUnits(room.FloorTileSize, "ft");
            double val2 = GetValueInUnits(room["Size"][0], "ft");
            // num is the width covered by whole tiles only; e.g. 10 ft tiles in a 25 ft room give
            // 20.
            double num = Py.Int(Math.Floor(Py.Div(val2, val))) * val;
            if (x >= 0)
            {
                AxisLabelType labelType = room.XAxisLabelType;
                int num2;
                if (labelType == AxisLabelType.Integer || labelType == AxisLabelType.Alphabet)
                {
                    num2 = Py.Int(Math.Floor(Py.Div(x, val)));
                }
                else if (num - x > 0)
                {
                    // Reversed types count tiles from the far edge of whole tiles; when a partial
                    // tile remains, it takes index 0 and everything shifts up by one.
                    num2 = Py.Int(Math.Floor(Py.Div(num - x, val)));
                    if (num != val2)
                    {
                        num2++;
                    }
                }
                else
                {
                    // Positions at or beyond the last whole tile map to index 0 before the start
                    // offset.
                    num2 = 0;
                }
                num2 = (int)(num2 += room.XAxisLabelStartIndex);
                if (labelType == AxisLabelType.Integer || labelType == AxisLabelType.IntegerReverse)
                {
                    // Labels are one-based, so index 0 shows as "1" or the first letter.
                    return Py.Str(num2 + 1);
                }
                return GetColLetter(num2 + 1);
            }
            return "-";
        }
    }
}
