using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Scripts;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
namespace Welvoro.CoolSim.Scripts
{
	public partial class CracEditorRefresh : Welvoro.Comm.Utils.CompiledScriptEntry
	{
		/// <summary>
		/// Parameterless constructor is required because the script is created by its registered
		/// name "CracEditorRefresh" without arguments.
		/// </summary>
		public CracEditorRefresh ( ) : base ( )
		{
		}

		internal static readonly string[] AirFlowMethods = { "Constant", "Fan Curve Data", "Variable Frequency Drive" };
		internal static readonly string[] CoolingMethods = { "Cooling Capacity", "Temperature Drop", "Performance Data", "Supply Temperature" };

		/// <summary>
		/// Shows the unit in the editor: start and end points from its centre and size, each
		/// supply and return opening, the on/off state, the air flow and cooling methods with the
		/// fields and buttons each method uses, and the performance rows.
		/// </summary>
		public override void DoWork(ICommContext context)
		{
			dynamic target = context.GetObject("Target");
			IGuiSetupAid guiAid = target.GetGuiAid();
			dynamic crac = guiAid.GetFrontCopy(context);
			if (!CommFactory.IsOfType(crac.GetType(), "Crac"))
				return;

			string[] axes = { "X", "Y", "Z" };
			for (int i = 0; i < 3; i++)
			{
				double size = crac.Size[i].Value;
				double start = crac.Transform.Translation[i].Value - 0.5 * size;
				EditorAid.Temp(guiAid, "Start Point " + axes[i], context).Value = start;
				// The end point fields are labelled as the unit's dimensions and hold its size.
				EditorAid.Temp(guiAid, "End Point " + axes[i], context).Value = size;
			}

			// Openings are shown as offset and size along the two axes of their face.
			int supplies = crac.Supplies.Count;
			EditorAid.Temp(guiAid, "NumberOfSupplies", context).Value = supplies;
			for (int i = 0; i < supplies && i < 7; i++)
			{
				showOpening(guiAid, "Supply", i, crac.GetSupplyPosition(i, context), context);
			}
			int returns = crac.Returns.Count;
			EditorAid.Temp(guiAid, "NumberOfReturns", context).Value = returns;
			for (int i = 0; i < returns && i < 5; i++)
			{
				showOpening(guiAid, "Return", i, crac.GetReturnPosition(i, context), context);
			}
			dynamic supplyNormal = crac.GetSupplyNormal(context);
			dynamic returnNormal = crac.GetReturnNormal(context);
			EditorAid.Temp(guiAid, "Supply Direction Short", context).Value = EditorAid.Direction(supplyNormal.First, supplyNormal.Second, supplyNormal.Third);
			EditorAid.Temp(guiAid, "Return Direction Short", context).Value = EditorAid.Direction(returnNormal.First, returnNormal.Second, returnNormal.Third);

			// Exactly one of the three status buttons is set: a running unit keeps its coil on (and
			// its fan flag off), fan only keeps the fan flag alone, off has neither.
			bool fanOn = Py.Truth(crac["Fan On"].Value);
			bool coilOn = Py.Truth(crac["Coil On"].Value);
			EditorAid.Temp(guiAid, "Local Coil On", context).Value = coilOn;
			EditorAid.Temp(guiAid, "Local Fan On", context).Value = fanOn && !coilOn;
			EditorAid.Temp(guiAid, "Local Coil Off", context).Value = !fanOn && !coilOn;
			EditorAid.Temp(guiAid, "Return Position", context).Value = crac.Return.Value;
			EditorAid.Temp(guiAid, "Supply Position", context).Value = crac.Supply.Value;
			EditorAid.Temp(guiAid, "Cooling Capacity Copy", context).Value = crac["Cooling Capacity"].Value;
			EditorAid.Temp(guiAid, "Plenum Extension Height", context).Value = crac.CeilingExtensionHeight.Value;

			int airFlowMethod = crac.AirFlowSpecificationMethod.Value;
			if (airFlowMethod >= 0 && airFlowMethod < AirFlowMethods.Length)
				EditorAid.Temp(guiAid, "Air Flow Specification", context).Value = AirFlowMethods[airFlowMethod];
			int coolingMethod = (int)crac["Cooling Method"].Value;
			dynamic coolingChoice = guiAid.GetCachedViewSpec("Cooling Method Choice", context);
			if (coolingChoice != null)
			{
				coolingChoice.Choices = string.Join(",", CoolingMethods);
				coolingChoice.ChoiceLabels = string.Join(",", CoolingMethods);
			}
			if (coolingMethod >= 0 && coolingMethod < CoolingMethods.Length)
				EditorAid.Temp(guiAid, "Cooling Method Choice", context).Value = CoolingMethods[coolingMethod];

			// Alignment can be swapped only on units that do not blow forward.
			EditorAid.Enable(guiAid, "Swap Flows Button", true, context);
			EditorAid.Enable(guiAid, "Swap Alignment Button", crac.Flow != Welvoro.CoolSim.Comms.Crac.FlowType.Frontflow, context);
			EditorAid.Enable(guiAid, "FanCurve Button", airFlowMethod == (int)Welvoro.CoolSim.Comms.AirFlowMethod.FanCurveData, context);
			EditorAid.Enable(guiAid, "VFD Button", airFlowMethod == (int)Welvoro.CoolSim.Comms.AirFlowMethod.VariableFrequencyDrive, context);
			EditorAid.Enable(guiAid, "Flow Rate", airFlowMethod == (int)Welvoro.CoolSim.Comms.AirFlowMethod.Constant, context);
			EditorAid.Enable(guiAid, "Cooling Capacity", coolingMethod == (int)Welvoro.CoolSim.Comms.CracCoolingMethod.CoolingCapacity, context);
			EditorAid.Enable(guiAid, "Temperature Drop", coolingMethod == (int)Welvoro.CoolSim.Comms.CracCoolingMethod.TemperatureDrop, context);
			EditorAid.Enable(guiAid, "Performance Button", coolingMethod == (int)Welvoro.CoolSim.Comms.CracCoolingMethod.PerformanceData, context);
			EditorAid.Enable(guiAid, "Supply Temperature", coolingMethod == (int)Welvoro.CoolSim.Comms.CracCoolingMethod.SupplyTemperature, context);

			int points = crac.Performance.GetNumDataPoints();
			EditorAid.Temp(guiAid, "NumberOfPerformanceDataPoints", context).Value = points;
			for (int i = 0; i < points && i < 10; i++)
			{
				dynamic item = crac.Performance.GetItem(i);
				EditorAid.Temp(guiAid, "PerformanceReturnTemperature_" + Py.Str(i), context).Value = item.Data0.Value;
				if (item.Data1 != null)
					EditorAid.Temp(guiAid, "PerformanceData_" + Py.Str(i), context).Value = item.Data1.Value;
			}

			EditorSnap.Refresh(guiAid, crac, context);
			EditorAid.RefreshGroups(guiAid, context, "General", "Geometry", "Thermal Properties", "Performance", "Advanced");
		}

		private static void showOpening(IGuiSetupAid guiAid, string kind, int i, System.Collections.Generic.List<double> position, ICommContext context)
		{
			// An opening without size or on a slanted face has no position to show.
			if (position.Count < 4)
				return;
			EditorAid.Temp(guiAid, kind + "OffsetX_" + Py.Str(i), context).Value = position[0];
			EditorAid.Temp(guiAid, kind + "OffsetZ_" + Py.Str(i), context).Value = position[1];
			EditorAid.Temp(guiAid, kind + "DimX_" + Py.Str(i), context).Value = position[2];
			EditorAid.Temp(guiAid, kind + "DimZ_" + Py.Str(i), context).Value = position[3];
		}
	}
} //end of root namespace
