/*
 * Writes the duct section of a generated Python parameter script by printing assignment lines. It
 * first collects the active ducts and diffusers from m_ductContainer into two ordered lists. It
 * then prints the list sizes and fills each index with a converted export name. Each diffuser also
 * gets a porous jump coefficient.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing.Printing;
using Welvoro;
using Welvoro.Comm;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
	public partial class GeneratePara : CompiledScriptEntry
	{
		void DuctSetup(ICommContext context)
		{
			Print("#------------------------------------------------------------------------");
			Print("#------------------Duct Setup -------------------------------------------");
			Print("#------------------------------------------------------------------------");
			var ducts = new List<object>();
			var diffusers = new List<object>();
			// Only active ducts are exported; each contributes itself, then its NewDuct
			// children, and its Diffuser children go to a separate list.
			foreach (dynamic item in m_ductContainer)
			{
				if (item.IsGeometryActive)
				{
					ducts.Add(item);
					var list = item.GetAllGeometryChildren(context);
					foreach (var child in list)
					{
						if ((child.Type == "NewDuct"))
						{
							ducts.Add(child);
						}
						else if ((child.Type == "Diffuser"))
						{
							diffusers.Add(child);
						}
					}
				}
			}
			var num_ducts = ducts.Count;
			var num_diffusers = diffusers.Count;
			// The older CS_duct and CS_diffuser variables are printed unconditionally as empty,
			// whatever the model holds.
			Print("CS_duct_count = 0");
			Print("CS_duct_name = [[0]*0 for i in range(0)]");
			Print("CS_diffuser_count = 0");
			Print("CS_diffuser_name = [[0]*1 for i in range(0)]");
			Print("#-----------");
			Print(("CS_new_duct_count = " + Py.Str(num_ducts)));
			// The Python lists are pre-sized from the counts so the indexed assignments printed
			// below stay in range. For example, three ducts print "[0]*3" and then indices 0 to 2.
			Print(("CS_new_duct_name = [0]*" + Py.Str(num_ducts)));
			Print(("CS_new_duct_diffuser_count = " + Py.Str(num_diffusers)));
			Print(("CS_new_duct_diffuser_name = [0]*" + Py.Str(num_diffusers)));
			Print(("CS_new_duct_diffuser_pjc = [0]*" + Py.Str(num_diffusers)));
			Print("#-----------");
			var ductCounter = 0;
			foreach (dynamic item in ducts)
			{
				// The counter is both the list index and the number passed to ConvertName, so
				// index order follows collection order.
				var str = Py.Str(ductCounter);
				string alias = item.GetExportName(context);
				Print(("CS_new_duct_name[" + str + "] = \"" + ConvertName(alias, "Duct", ductCounter) + "\""));
				ductCounter = (ductCounter + 1);
			}
			var diffuserCounter = 0;
			foreach (dynamic item in diffusers)
			{
				var str = Py.Str(diffuserCounter);
				string alias = item.GetExportName(context);
				Print(("CS_new_duct_diffuser_name[" + str + "] = \"" + ConvertName(alias, "Diffuser", diffuserCounter) + "\""));
				// The open-area percentage is cast to double and turned into a coefficient. Unlike
				// the quoted names, the result is printed as a bare number.
				string porousJumpCoeff = FormatNumber(GetPorousCoeff((double)item.PercentOpenArea.Value));
				Print(("CS_new_duct_diffuser_pjc[" + str + "] = " + porousJumpCoeff));
				diffuserCounter = (diffuserCounter + 1);
			}
			// An empty line ends the section in the output.
			Print("");
		}
	}
}
