/*
 * Returns a width in feet for a dynamic object, chosen by the axis its "Normal" points along, or 0
 * when none matches.
 */
using System;
using Welvoro;
using Welvoro.Comm;
using Welvoro.Comm.Utils;
using System.Windows.Forms;
using Welvoro.RSFLib;

namespace Welvoro.CoolSim.Scripts
{
    public partial class  GeneratePara:Welvoro.Comm.Utils.CompiledScriptEntry
    {
        private static dynamic GetRetSupWidth(dynamic retSup)
        {
            // A component counts only when its absolute value is exactly 1, so a tilted normal
            // such as 0.7 falls through to 0.
            if (Math.Abs(retSup["Normal"][0].Value) == 1)
                return retSup["Size"][2].GetValueInUnits("ft");
            if (Math.Abs(retSup["Normal"][1].Value) == 1)
                return retSup["Size"][2].GetValueInUnits("ft");
            // Only a normal on the third axis reads Size[1]; the first two axes both read Size[2].
            if (Math.Abs(retSup["Normal"][2].Value) == 1)
                return retSup["Size"][1].GetValueInUnits("ft");
            return 0;
        }
    }
}
