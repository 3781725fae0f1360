/*
 * Writes a cable cutout setup section as Python-style assignment lines through Print. It prints
 * the number of cutouts in the cable container. When there are any, it preallocates each
 * CS_cutout_ list at that length and fills one index per cutout whose geometry is active.
 * Positions and sizes are read in feet, and the row and column are found from FindRow and FindCol
 * against the room.
 */
namespace Welvoro.CoolSim.Scripts
{
    using System.Collections.Generic;
    using Welvoro.CoolSim.Comms;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Utils;

    public partial class GeneratePara : CompiledScriptEntry
    {
        private void CableCutoutSetup(ICommContext context)
        {
            dynamic room = m_room;
            List<Cutout> cutouts = m_cableContainer;
            Print("#------------------------------------------------------------------------");
            Print("#------------------Cable Cutout Setup -------------------------------------------");
            Print("#------------------------------------------------------------------------");
            // The count and the list lengths include cutouts whose geometry is inactive.
            int count = cutouts.Count;
            Print("CS_cutout_count = " + Py.Str(count));
            int i = 0;
            if (count > 0)
            {
                Print("CS_cutout_name = [0]*" + Py.Str(count));
                Print("CS_cutout_row = [0]*" + Py.Str(count));
                Print("CS_cutout_col = [0]*" + Py.Str(count));
                Print("CS_cutout_wd = [0]*" + Py.Str(count));
                Print("CS_cutout_br = [0]*" + Py.Str(count));
                Print("CS_cutout_x = [0]*" + Py.Str(count));
                Print("CS_cutout_z = [0]*" + Py.Str(count));
                Print("CS_cutout_open_area = [0]*" + Py.Str(count));
                Print("CS_cutout_resistance_x = [0]*" + Py.Str(count));
                Print("CS_cutout_resistance_y = [0]*" + Py.Str(count));
                Print("CS_cutout_resistance_z = [0]*" + Py.Str(count));
                i = 0;
                // Only active cutouts advance i, so skipped cutouts leave no gaps and the trailing
                // slots keep the preallocated 0.
                foreach (dynamic cutout in cutouts)
                {
                    if (!cutout.IsGeometryActive)
                    {
                        continue;
                    }
                    // x and z are the lower corner of the cutout, taken as the centre minus half
                    // the size; for example, a translation of 10 ft and a width of 4 ft give x = 8
                    // ft.
                    double x = (double)(cutout["Transform"]["Translation"][0].GetValueInUnits("ft") - 0.5 * cutout["Size"][0].GetValueInUnits("ft"));
                    double z = (double)(cutout["Transform"]["Translation"][2].GetValueInUnits("ft") - 0.5 * cutout["Size"][2].GetValueInUnits("ft"));
                    double width = (double)cutout["Size"][0].GetValueInUnits("ft");
                    double breadth = (double)cutout["Size"][2].GetValueInUnits("ft");
                    double openArea = (double)cutout["Percent Open Area"].Value;
                    Print("CS_cutout_name[" + Py.Str(i) + "] = \"" + ConvertName(cutout.Name, "Cutout", i) + "\"");
                    // The row is located from z and the column from x, and both are written as
                    // quoted strings, unlike the numeric entries below.
                    Print("CS_cutout_row[" + Py.Str(i) + "] = \"" + Py.Str(FindRow(z, room)) + "\"");
                    Print("CS_cutout_col[" + Py.Str(i) + "] = \"" + Py.Str(FindCol(x, room)) + "\"");
                    Print("CS_cutout_wd[" + Py.Str(i) + "] = " + FormatNumber(width));
                    Print("CS_cutout_br[" + Py.Str(i) + "] = " + FormatNumber(breadth));
                    Print("CS_cutout_x[" + Py.Str(i) + "] = " + FormatNumber(x));
                    Print("CS_cutout_z[" + Py.Str(i) + "] = " + FormatNumber(z));
                    Print("CS_cutout_open_area[" + Py.Str(i) + "] = " + FormatNumber(openArea));
                    i++;
                }
            }
        }
    }
}
