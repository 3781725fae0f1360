/*
 * Returns a length in feet chosen by which axis the normal vector lies along, or integer zero if
 * none.
 */
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;
using Welvoro.RSFLib;
using Microsoft.VisualBasic;
using System;
using System.Drawing;
using System.IO.Compression;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Scripts
{
	public partial class GeneratePara : CompiledScriptEntry
	{
		private static object GetRetSupLength(dynamic retSup)
		{
			// Exact magnitude 1 is required; an x normal reads Size[1], and a y or z normal reads
			// Size[0].
			if (Math.Abs(retSup["Normal"][0].Value) == 1)
			{
				return retSup["Size"][1].GetValueInUnits("ft");
			}
			if (Math.Abs(retSup["Normal"][1].Value) == 1)
			{
				return retSup["Size"][0].GetValueInUnits("ft");
			}
			if (Math.Abs(retSup["Normal"][2].Value) == 1)
			{
				return retSup["Size"][0].GetValueInUnits("ft");
			}
			return 0;
		}
	}
}
