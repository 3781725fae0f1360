/*
 * Computes an offset in feet along one axis: the return supply's translation plus half the crac's
 * size minus half its own size.
 */
using System;
using Welvoro.RSFLib;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui;
using Microsoft.CSharp.RuntimeBinder;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara:CompiledScriptEntry
    {



	    #region Extra Methods
	    private static double GetRetSupXOff(dynamic crac, dynamic retSup)
        {
            double value;
		    double invalue;
		    double outvalue;


		    // A first normal component of ±1 takes index 1 for all three values; otherwise index
		    // 0.
		    if (Math.Abs(retSup["Normal"][0].Value) == 1)
		    {
			    value = retSup["Transform"]["Translation"][1].GetValueInUnits("ft");
			    invalue = retSup["Size"][1].GetValueInUnits("ft");
			    outvalue = crac["Size"][1].GetValueInUnits("ft");
		    }
		    else
		    {
			    invalue = retSup["Size"][0].GetValueInUnits("ft");
			    value = retSup["Transform"]["Translation"][0].GetValueInUnits("ft");
			    outvalue = crac["Size"][0].GetValueInUnits("ft");
		    }

		    // With translation 2, crac size 6 and return size 2, this gives 2 + 3 − 1 = 4.
		    return value + (outvalue * 0.5) - (invalue * 0.5);

        }
        #endregion
    }
}
