/*
 * Prints default temperature x-slice parameter lines and supplies two numeric helpers for the
 * generated text. GetPorousCoeff turns a baffle or grill percent open into a loss coefficient.
 * FormatNumber trims a number's text. TemperatureXDefaults writes three slice positions at one
 * quarter, one half and three quarters along x.
 */
using System;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using System.Linq;
using Welvoro.RSFLib;

namespace Welvoro.CoolSim.Scripts {
    public partial class GeneratePara : CompiledScriptEntry {
        
        #pragma warning disable 1634, 1691
        #pragma warning disable 436
        
        
        private static double GetPorousCoeff(dynamic percentOpen) {
            double fractionOpen = percentOpen * 0.01D;
            // Zero percent open makes the squared fraction zero, so it throws rather than dividing
            // by it below.
            if ((Py.Pow(fractionOpen, 2D) == 0)) {
                throw new ParaFileDataError("GeneratePara.py: Invalid baffle/grill percent open");
            }
            else {
                // Example for 50: f=0.5, 0.707*0.5^0.375≈0.545, plus 0.5 gives 1.045, squared
                // 1.092, divided by 0.25 gives 4.370, times 13.1232 gives about 57.3.
                return Py.Div(Py.Pow((0.707D * Py.Pow((1D - fractionOpen), 0.375D)) + (1D - fractionOpen), 2D), Py.Pow(fractionOpen, 2D)) * 13.1232D;
            }
        }
        
        private static string FormatNumber(dynamic num) {
            // "%f" gives six decimals, so 2.5 becomes "2.500000" and then "2.5".
            return Py.Format("%f", num).TrimEnd('0').TrimEnd('.');
        }
        
        /// <summary>
        /// if explicitly a external simulation is create 3 data points of x for interpolation
        /// over the flow domain, otherwise create them from the room size
        /// </summary>
        private void TemperatureXDefaults(dynamic room, ICommContext context) {
            Print("#Default Temperature X Slices");
            Print("CS_temp_x_slices_count = 3");
            Print("CS_temp_x_value = [0]*3");
            if (room.ExternalFlowSimulation.Value == true) {
                double xMin = room.getMinXAxis(context);
                // This holds the span, not the maximum; min 2 and max 10 give 8, so slices print
                // at 4, 6 and 8.
                double xMax = (room.getMaxXAxis(context) - xMin);
                Print(("CS_temp_x_value[0] = " + Py.Str((xMin + (xMax / 4)))));
                Print(("CS_temp_x_value[1] = " + Py.Str((xMin + (xMax / 2)))));
                Print(("CS_temp_x_value[2] = " + Py.Str((xMin + ((xMax * 3) / 4)))));
            }
            else {
                // Slices are measured from zero in feet, so a 20 ft room gives 5, 10 and 15.
                double x = room["Size"][0].GetValueInUnits("ft");
                Print(("CS_temp_x_value[0] = " + Py.Str((x / 4))));
                Print(("CS_temp_x_value[1] = " + Py.Str((x / 2))));
                Print(("CS_temp_x_value[2] = " + Py.Str(((x * 3) / 4))));
            }
        }
        
        #pragma warning restore 436
        #pragma warning restore 1634, 1691
    }
}
