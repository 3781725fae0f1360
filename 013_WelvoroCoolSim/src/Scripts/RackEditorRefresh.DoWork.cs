using System;
using System.Linq;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

using Welvoro.CoolSim.Scripts;
namespace Welvoro.CoolSim.Scripts {
public partial class RackEditorRefresh: CompiledScriptEntry
{
	/// <summary>
	/// Builds "1,2,3" for count 3; count 0 gives an empty string, negative count throws
	/// ArgumentOutOfRangeException.
	/// </summary>
	static string Numbered(int count)
	{
		return String.Join(",",Enumerable.Range(1,count).Select(Py.Str));
	}

	/// <summary>
	/// Shows the rack row in the editor: its start edge, length and width, rack count and the
	/// size of the rack picked under "Rack Number", the flow type, and the thermal values of
	/// the row or, with individual specification, of the picked rack.
	/// </summary>
	public override void DoWork(ICommContext context)
	{
		dynamic target = context.GetObject("Target");
		IGuiSetupAid aid = target.GetGuiAid();
		dynamic row = aid.GetFrontCopy(context);
		if(!CommFactory.IsOfType(row.GetType(), "RackRow"))
			return;

		dynamic edge = row.GetRackRowStartEdge(context).First;
		EditorAid.Temp(aid, "Start Point X", context).Value = edge.First;
		EditorAid.Temp(aid, "Start Point Y", context).Value = edge.Second;
		EditorAid.Temp(aid, "Start Point Z", context).Value = edge.Third;
		// The row's bounding box is [min x, min y, min z, max x, max y, max z].
		dynamic box = row.GetChildrenBoundingBox(context);
		if(box.Count == 6)
		{
			EditorAid.Temp(aid, "End Point X", context).Value = box[3] - box[0];
			EditorAid.Temp(aid, "End Point Z", context).Value = box[5] - box[2];
		}

		int count = row.Racks.Count;
		EditorAid.Temp(aid, "NumberOfRacks", context).Value = count;
		EditorAid.Temp(aid, "SpaceBetweenRacks", context).Value = row.RackSpace.Value;
		int index = (int)(EditorAid.Temp(aid, "LastRackNum", context).Value ?? 0);
		if(index < 0 || index >= count)
			index = 0;
		dynamic rack = count > 0 ? row.Racks[index] : null;
		if(rack != null)
		{
			EditorAid.Temp(aid, "Local Rack Size X", context).Value = rack.Size.X.Value;
			EditorAid.Temp(aid, "Local Rack Size Y", context).Value = rack.Size.Y.Value;
			EditorAid.Temp(aid, "Local Rack Size Z", context).Value = rack.Size.Z.Value;
			EditorAid.Temp(aid, "FlowDirectionChoice", context).Value = rack.FlowType.ToString();
		}

		bool individual = Py.Truth(row.IndividualRackSpecification.Value);
		dynamic rackNumber = aid.GetCachedViewSpec("Rack Number", context);
		if(rackNumber != null)
		{
			string choices = count > 0 ? "All," + Numbered(count) : "All";
			rackNumber.Choices = choices;
			rackNumber.ChoiceLabels = choices;
			rackNumber.Enabled = individual;
		}
		// Without individual specification every rack carries the row's values.
		bool showRack = individual && rack != null && !Equals(EditorAid.Temp(aid, "Rack Number", context).Value, "All");
		dynamic source = showRack ? rack : row;
		EditorAid.Temp(aid, "Local Heat Load", context).Value = source.HeatLoad.Value;
		EditorAid.Temp(aid, "Local Expected Temperature Rise", context).Value = source.TempRiseExpected.Value;
		EditorAid.Temp(aid, "heat rejected by liquid", context).Value = source.HeatRejectedByLiquid.Value;
		EditorAid.Temp(aid, "Local Flow Rate", context).Value = showRack ? rack.FlowRate.Value : row.FlowRatePerRack.Value;
		EditorAid.Temp(aid, "Local Temperature Rise", context).Value = row.TempRise.Value;
		EditorAid.Temp(aid, "Local Thermal Specification", context).Value = row.ThermalSpecification.ToString();
		EditorAid.Temp(aid, "Flow Direction Short", context).Value = EditorAid.Direction(row.FlowDirection.X.Value, row.FlowDirection.Y.Value, row.FlowDirection.Z.Value);
		EditorAid.Temp(aid, "Rack Direction Short", context).Value = EditorAid.Direction(row.RowDirection.X.Value, row.RowDirection.Y.Value, row.RowDirection.Z.Value);

		EditorSnap.Refresh(aid, row, context);
		EditorAid.RefreshGroups(aid, context, "General", "Geometry", "Thermal Properties", "Cable Cutouts", "Advanced");
	}
} // class RackEditorRefresh
}
