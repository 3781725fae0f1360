using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
	public partial class CracEditorApply : CompiledScriptEntry
	{
		/// <summary>
		/// Writes the editor's values back to the unit: size and centre from the start and end
		/// points, the supply and return openings, the on/off state, the air flow and cooling
		/// methods and the performance rows; then repairs the unit when asked and refreshes the
		/// editor from the edited copy.
		/// </summary>
		public override void DoWork(ICommContext context)
		{
			dynamic target = context.GetObject("Target");
			IGuiSetupAid guiAid = target.GetGuiAid();
			dynamic crac = guiAid.GetFrontCopy(context);
			if (!CommFactory.IsOfType(crac.GetType(), "Crac"))
				return;

			if (Py.Truth(EditorAid.Temp(guiAid, "SkipNextApply", context).Value))
			{
				EditorAid.Temp(guiAid, "SkipNextApply", context).Value = false;
				return;
			}

			EditorSnap.Apply(guiAid, crac, context);

			EditorAid.PlaceFromStartAndSize(guiAid, context);

			// Openings: a changed count rebuilds them with default positions, otherwise each keeps
			// the offsets and sizes typed in.
			int supplies = (int)EditorAid.Temp(guiAid, "NumberOfSupplies", context).Value;
			if (supplies != crac.Supplies.Count)
			{
				crac.AutoUpdateSupplies(supplies, context);
				EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
			}
			else
			{
				for (int i = 0; i < supplies && i < 7; i++)
				{
					double[] p = opening(guiAid, "Supply", i, context);
					if (p[2] > 0 && p[3] > 0)
						crac.SetSupplyPosition(i, p[0], p[1], p[2], p[3], context);
				}
			}
			int returns = (int)EditorAid.Temp(guiAid, "NumberOfReturns", context).Value;
			if (returns != crac.Returns.Count)
			{
				crac.AutoUpdateReturns(returns, context);
				EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
			}
			else
			{
				for (int i = 0; i < returns && i < 5; i++)
				{
					double[] p = opening(guiAid, "Return", i, context);
					if (p[2] > 0 && p[3] > 0)
						crac.SetReturnPosition(i, p[0], p[1], p[2], p[3], context);
				}
			}

			// "CRAC Off" stops fan and coil, "Fan Only" runs the fan alone, "CRAC On" runs the coil,
			// as the unit keeps a running state (Crac PostContruct, RefreshFromLegacy).
			if (Py.Truth(EditorAid.Temp(guiAid, "Local Coil Off", context).Value))
			{
				EditorAid.Data(guiAid, "Fan On", context).Value = false;
				EditorAid.Data(guiAid, "Coil On", context).Value = false;
			}
			else if (Py.Truth(EditorAid.Temp(guiAid, "Local Fan On", context).Value))
			{
				EditorAid.Data(guiAid, "Fan On", context).Value = true;
				EditorAid.Data(guiAid, "Coil On", context).Value = false;
			}
			else if (Py.Truth(EditorAid.Temp(guiAid, "Local Coil On", context).Value))
			{
				EditorAid.Data(guiAid, "Fan On", context).Value = false;
				EditorAid.Data(guiAid, "Coil On", context).Value = true;
			}

			EditorAid.Data(guiAid, "Return", context).Value = EditorAid.Temp(guiAid, "Return Position", context).Value;
			EditorAid.Data(guiAid, "Supply", context).Value = EditorAid.Temp(guiAid, "Supply Position", context).Value;

			int airFlowMethod = Array.IndexOf(CracEditorRefresh.AirFlowMethods, Py.Str(EditorAid.Temp(guiAid, "Air Flow Specification", context).Value));
			if (airFlowMethod >= 0)
				crac.AirFlowSpecificationMethod.Value = airFlowMethod;
			int coolingMethod = Array.IndexOf(CracEditorRefresh.CoolingMethods, Py.Str(EditorAid.Temp(guiAid, "Cooling Method Choice", context).Value));
			if (coolingMethod >= 0)
				EditorAid.Data(guiAid, "Cooling Method", context).Value = coolingMethod;

			int points = (int)EditorAid.Temp(guiAid, "NumberOfPerformanceDataPoints", context).Value;
			int existing = crac.Performance.GetNumDataPoints();
			if (existing > points)
				crac.Performance.TrimPerformanceDataItems(points);
			else if (existing < points)
				crac.Performance.ExpandPerformanceDataItems(points);
			for (int i = 0; i < points && i < 10; i++)
			{
				dynamic item = crac.Performance.GetItem(i);
				item.Data0.Value = EditorAid.Temp(guiAid, "PerformanceReturnTemperature_" + Py.Str(i), context).Value;
				if (item.Data1 != null)
					item.Data1.Value = EditorAid.Temp(guiAid, "PerformanceData_" + Py.Str(i), context).Value;
			}

			if (Py.Truth(EditorAid.Temp(guiAid, "DoRepair", context).Value) || Py.Truth(EditorAid.Temp(guiAid, "DoFullRepair", context).Value))
			{
				// The flags are cleared before the repair runs, and a full refresh follows.
				EditorAid.Temp(guiAid, "DoRepair", context).Value = false;
				EditorAid.Temp(guiAid, "DoFullRepair", context).Value = false;
				crac.Repair(new Dictionary<string, dynamic>(), context);
				EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
			}

			EditorAid.Temp(guiAid, "RefreshAll", context).Value = false;
			guiAid.ScriptRequestsRefresh = false;
			guiAid.ScriptRequestsRefreshFromCopy = true;
		}

		private static double[] opening(IGuiSetupAid guiAid, string kind, int i, ICommContext context)
		{
			return new double[]
			{
				EditorAid.Temp(guiAid, kind + "OffsetX_" + Py.Str(i), context).Value,
				EditorAid.Temp(guiAid, kind + "OffsetZ_" + Py.Str(i), context).Value,
				EditorAid.Temp(guiAid, kind + "DimX_" + Py.Str(i), context).Value,
				EditorAid.Temp(guiAid, kind + "DimZ_" + Py.Str(i), context).Value
			};
		}
	}
}
