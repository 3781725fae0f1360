/*
 * Applies a grill editor's edits: it takes the front copy from the target's GUI aid and stops
 * unless that copy is a Grill. After snapping, it fills in negative sizes and end points, picks
 * the grille plane from the location, and derives the size from start and end points unless "Use
 * Size" is set. It then zeroes the axis normal to the plane and centres the translation on the
 * start point plus half the size. Temporary flags on the aid trigger a one-shot repair and a
 * refresh from the copy.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
	public partial class GrillEditorApply : CompiledScriptEntry
	{
		public override void DoWork(ICommContext context)
		{
			dynamic target = context.GetObject("Target");
			IGuiSetupAid editorAid = target.GetGuiAid();
			dynamic data = editorAid.GetFrontCopy(context);

			if (!CommFactory.IsOfType(data.GetType(), "Grill"))
			  return;

			EditorSnap.Apply(editorAid, data, context);

			var sizeX = EditorAid.Data(editorAid, "Size.X", context);
			var sizeY = EditorAid.Data(editorAid, "Size.Y", context);
			var sizeZ = EditorAid.Data(editorAid, "Size.Z", context);			
			var transformX = EditorAid.Data(editorAid, "Transform.Translation.X", context);
			var transformY = EditorAid.Data(editorAid, "Transform.Translation.Y", context);
			var transformZ = EditorAid.Data(editorAid, "Transform.Translation.Z", context);

			// A negative X or Z size falls back to the front copy's current size; Y is not
			// checked.
			if (sizeX.Value < 0)
			{
				sizeX.Value = data.Size.X.Value;
			}
			
			if (sizeZ.Value < 0)
			{
				sizeZ.Value = data.Size.Z.Value;
			}
			
			var startX = EditorAid.Temp(editorAid, "Start Point X", context);
			var startY = EditorAid.Temp(editorAid, "Start Point Y", context);
			var startZ = EditorAid.Temp(editorAid, "Start Point Z", context);
			
			var endX = EditorAid.Temp(editorAid, "End Point X", context);
			var endY = EditorAid.Temp(editorAid, "End Point Y", context);
			var endZ = EditorAid.Temp(editorAid, "End Point Z", context);

			// A negative end point defaults to start plus current size, e.g. start X 2 with size X
			// 3 gives end X 5.
			if (endX.Value < 0)
			{
				endX.Value = (startX.Value + data.Size.X.Value);
			}
			if (endZ.Value < 0)
			{
				endZ.Value = (startZ.Value + data.Size.Z.Value);
			}

			// Custom keeps whatever plane the data already holds; the other listed locations
			// choose the plane containing that wall or the ceiling.
			if (data.GrilleLocation != GrilleLocationType.Custom)
			{
				if (data.GrilleLocation == GrilleLocationType.Ceiling)
				{
					data.GrillePlane = GrillePlaneType.XZ;
				}
				else if (data.GrilleLocation == GrilleLocationType.PosXWall || data.GrilleLocation == GrilleLocationType.NegXWall)
				{
					data.GrillePlane = GrillePlaneType.YZ;
				}
				else if (data.GrilleLocation == GrilleLocationType.PosZWall || data.GrilleLocation == GrilleLocationType.NegZWall)
				{
					data.GrillePlane = GrillePlaneType.XY;
				}
			}

			// Size becomes end minus start on each axis, in the end point's units, e.g. start X 1
			// and end X 4 give size X 3.
			if (!(bool)EditorAid.Temp(editorAid, "Use Size", context).Value)
			{
				sizeX.PreferredUnits = endX.PreferredUnits;
				sizeZ.PreferredUnits = endZ.PreferredUnits;
				sizeY.PreferredUnits = endY.PreferredUnits;
				
				sizeX.Value = endX.Value - startX.Value;
				sizeZ.Value = endZ.Value - startZ.Value;
				sizeY.Value = endY.Value - startY.Value;
			}			

			// Zeroing the plane's normal axis makes the grill flat before its centre is computed.
			if (data.GrillePlane == GrillePlaneType.YZ)
			{
				sizeX.Value = 0;
			}
			else if (data.GrillePlane == GrillePlaneType.XZ)
			{
				sizeY.Value = 0;
			}
			else if (data.GrillePlane == GrillePlaneType.XY)
			{
				sizeZ.Value = 0;
			}

			// Translation is the box centre, e.g. start X 1 with size X 3 gives 2.5; on the zeroed
			// axis it equals the start.
			transformX.Value = sizeX.Value * 0.5 + startX.Value;
			transformY.Value = sizeY.Value * 0.5 + startY.Value;
			transformZ.Value = sizeZ.Value * 0.5 + startZ.Value;			
						
			if (EditorAid.Temp(editorAid, "GrilleLocationHasChanged", context).Value)
			{
				EditorAid.Temp(editorAid, "GrilleLocationHasChanged", context).Value = false;
			}

			if (data.GrillePlane == GrillePlaneType.YZ)
			{
				sizeX.Value = 0;
			}			
			else if (data.GrillePlane == GrillePlaneType.XZ)
			{
				sizeY.Value = 0;
			}
			else if (data.GrillePlane == GrillePlaneType.XY)
			{
				sizeZ.Value = 0;
			}

			// The flag is cleared before repairing so the repair runs once; setting RefreshAll
			// makes the next block run in this same call.
			if (EditorAid.Temp(editorAid, "DoRepair", context).Value)
			{
				EditorAid.Temp(editorAid, "DoRepair", context).Value = false;
				data.Repair(new Dictionary<string, dynamic>(), context);
				EditorAid.Temp(editorAid, "RefreshAll", context).Value = true;
			}

			if (EditorAid.Temp(editorAid, "RefreshAll", context).Value)
			{
				EditorAid.Temp(editorAid, "RefreshAll", context).Value = false; //Refresh Your GUI
				editorAid.ScriptRequestsRefresh = false;
				editorAid.ScriptRequestsRefreshFromCopy = true;
			}
		}
	}
}
