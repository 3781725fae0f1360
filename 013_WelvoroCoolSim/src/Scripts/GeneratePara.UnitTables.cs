/*
 * Holds static lookup tables that turn unit abbreviation strings into small integer codes for
 * length, temperature, flow rate, power, pressure and velocity, plus a private exception type that
 * carries only a message.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
	public partial class GeneratePara : CompiledScriptEntry
	{
		/// <summary>
		/// Codes run from zero in declaration order, and the default string comparer is
		/// case-sensitive, so "m" maps to 2 while "M" has no entry.
		/// </summary>
		private static readonly Dictionary<string, int> GrilleCs4ToCs3LengthUnits = new Dictionary<string, int>
		{
			["ft"] = 0,
			["in"] = 1,
			["m"] = 2,
			["cm"] = 3,
			["mm"] = 4
		};

		/// <summary>
		/// Temperature keys are single uppercase letters, so "C" finds 2 but "c" is absent.
		/// </summary>
		private static readonly Dictionary<string, int> GrilleCs4ToCs3TempUnits = new Dictionary<string, int>
		{
			["F"] = 0,
			["K"] = 1,
			["C"] = 2,
			["R"] = 3
		};

		private static readonly Dictionary<string, int> GrilleCs4ToCs3FlowRateUnits = new Dictionary<string, int>
		{
			["cfm"] = 0,
			["m3/s"] = 1
		};

		/// <summary>
		/// Keys with slashes and hyphens must match exactly, e.g. "Btu/h" gives 4.
		/// </summary>
		private static readonly Dictionary<string, int> GrilleCs4ToCs3PowerUnits = new Dictionary<string, int>
		{
			["kW"] = 0,
			["W"] = 1,
			["ft-lbf/s"] = 2,
			["hp"] = 3,
			["Btu/h"] = 4,
			["erg/s"] = 5
		};

		private static readonly Dictionary<string, int> GrilleCs4ToCs3PressureUnits = new Dictionary<string, int>
		{
			["inH2O"] = 0,
			["Pa"] = 1,
			["lbf/ft2"] = 2
		};

		private static readonly Dictionary<string, int> GrilleCs4ToCs3VelocityUnits = new Dictionary<string, int>
		{
			["ft/min"] = 0,
			["m/s"] = 1,
			["ft/s"] = 2
		};

		/// <summary>
		/// Being private and nested, it can be named only from code inside GeneratePara.
		/// </summary>
		private sealed class ParaFileDataError : Exception
		{
			public ParaFileDataError(string message) : base(message)
			{
			}
		}
	}
}
