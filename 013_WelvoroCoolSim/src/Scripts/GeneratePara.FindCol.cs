/*
 * Turns a horizontal offset x in a room into a column label by counting floor tiles, measured in
 * feet, from the left for Integer and Alphabet labels and from the right end of the whole-tile
 * span otherwise; negative x gives "-".
 */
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
            double tileSize = GetValueInUnits(room.FloorTileSize, "ft");
            double roomWidth = GetValueInUnits(room["Size"][0], "ft");
            // wholeTilesWidth is the width covered by whole tiles only; e.g. 10 ft tiles in a 25 ft
            // room give 20.
            double wholeTilesWidth = Py.Int(Math.Floor(Py.Div(roomWidth, tileSize))) * tileSize;
            if (x >= 0)
            {
                AxisLabelType labelType = room.XAxisLabelType;
                int col;
                if (labelType == AxisLabelType.Integer || labelType == AxisLabelType.Alphabet)
                {
                    col = Py.Int(Math.Floor(Py.Div(x, tileSize)));
                }
                else if (wholeTilesWidth - x > 0)
                {
                    // With 10 ft tiles in a 25 ft room and x = 5, (20 - 5) / 10 floors to 1, and
                    // the partial 5 ft strip raises it to 2.
                    col = Py.Int(Math.Floor(Py.Div(wholeTilesWidth - x, tileSize)));
                    if (wholeTilesWidth != roomWidth)
                    {
                        col++;
                    }
                }
                else
                {
                    // An offset at or past the whole-tile span lands in the first column from the
                    // right.
                    col = 0;
                }
                col += room.XAxisLabelStartIndex;
                if (labelType == AxisLabelType.Integer || labelType == AxisLabelType.IntegerReverse)
                {
                    // Labels are one-based, so col 0 becomes "1".
                    return Py.Str(col + 1);
                }
                return GetColLetter(col + 1);
            }
            return "-";
        }
    }
}
