/*
 * Computes, in feet, an offset for retSup from its translation and half the size difference with
 * crac, picking the axis by retSup's normal.
 */
using System;
using Welvoro.Comm.Utils;


namespace Welvoro.CoolSim.Scripts
{
	public partial class GeneratePara: CompiledScriptEntry
	{
        private static double GetRetSupZOff(dynamic crac, dynamic retSup)
        {
            double res;

            // A normal of exactly ±1 on axis 2 uses axis 1; any other normal uses axis 2.
            if (Math.Abs(retSup["Normal"][2].Value) == 1)
            {
                res = (double)retSup["Transform"]["Translation"][1].GetValueInUnits("ft");
                // Example: translation 2, crac size 6, retSup size 1 gives 2 + 3 - 0.5 = 4.5.
                res = res + 0.5 * (double)crac["Size"][1].GetValueInUnits("ft") - 0.5 * (double)retSup["Size"][1].GetValueInUnits("ft");
            }
            else
            {
                res = (double)retSup["Transform"]["Translation"][2].GetValueInUnits("ft");
                res = res + 0.5 * (double)crac["Size"][2].GetValueInUnits("ft") - 0.5 * (double)retSup["Size"][2].GetValueInUnits("ft");
            }

            return res;
        }

    }
}
