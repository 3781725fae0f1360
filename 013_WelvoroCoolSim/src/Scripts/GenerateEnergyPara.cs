/*
 * Decides whether this compiled script runs, and supplies name and number formatting helpers.
 * CanRun accepts only an "Activate" rule action whose target is a CoolSimPackage or is named "Send
 * To RSF", printing its trace only on rejection.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using System.Windows.Forms;
using System.Runtime.CompilerServices;

using Welvoro.Comm;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Scripts
{
	[CompiledScript("GenerateEnergyPara")]
	public partial class GenerateEnergyPara : CompiledScriptEntry
	{

		private static string ConvertName(string inputName, string inputType, int inputNum)
		{
			// Empty names fail here with the type and child number in the message.
			if (inputName.Length == 0)
			{
				throw new InvalidOperationException(string.Format(CultureInfo.InvariantCulture, "GenerateEnergyPara.py: Empty name of type: {0}, child number {1}", inputType, inputNum));
			}

			return Welvoro.CoolSim.Forms.Models.RackLayout.SolverName(inputName);
		}

		private static string FormatNumber(object num)
		{
			// Six decimals, then trailing zeros and the point are stripped: 2.5 gives "2.500000"
			// then "2.5", and 3 gives "3".
			return Py.Format("%f", new object[] { num }).TrimEnd('0').TrimEnd('.');
		}

		public override bool CanRun(ICommContext context)
		{
			bool bNotForMe = false;
			var output = new List<string>();
			dynamic action = context.GetDataItem("RuleAction");
			output.Add("# Action = " + action);
			if (action != "Activate")
			{
				bNotForMe = true;
				output.Add("--- NOT FOR ME - I ONLY WANT Activate ---");
			}

			object target = context.GetObject("Target");
			output.Add("# " + Py.Str(target));
			// Name is read dynamically only for non-package targets, after the action matched.
			if (!bNotForMe && !(target is CoolSimPackage) && ((dynamic)target).Name != "Send To RSF")
			{
				bNotForMe = true;
				output.Add("--- NOT FOR ME - I ONLY WANT 'Send To RSF' ---");
			}

			if (bNotForMe)
			{
				Print(Py.Repr(output));
			}

			return !bNotForMe;
		}
	}
}
