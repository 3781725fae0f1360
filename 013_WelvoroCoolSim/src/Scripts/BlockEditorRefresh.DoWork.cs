/*
 * Fills the block editor's temporary fields from a front copy of the edited block, then sets which
 * groups are shown and which fields are enabled, and refreshes snapping and the General and
 * Advanced groups. Three shape flags, taken once from the block's type, decide both the values
 * written and the visibility and enable state. Blocks that are not IBlock, or are PDU, return
 * before anything is written.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
	public partial class BlockEditorRefresh : CompiledScriptEntry
	{
		public BlockEditorRefresh()
		{
		}

		/// <summary>
		/// Shows the block in the editor: its shape and the choices that go with it, start and
		/// end points from its centre and size, a cylinder's diameter and axis, a polygon's side
		/// count, plane and vertices.
		/// </summary>
		public override void DoWork(ICommContext context)
		{
			dynamic target = context.GetObject("Target");
			IGuiSetupAid aid = target.GetGuiAid();
			dynamic block = aid.GetFrontCopy(context);
			if (!CommFactory.IsOfType(block.GetType(), "IBlock") || CommFactory.IsOfType(block.GetType(), "PDU"))
				return;

			bool cylinder = block is CylindricalBlock;
			bool polygon = block is CoolSimPolygonBlock;
			bool regular = block is RegularPolygonBlock;
			EditorAid.Temp(aid, "BlockShape", context).Value = cylinder ? "Cylindrical" : polygon ? "Polygonal" : "Rectangular";
			// Only an irregular polygon clears Regular, so rectangles and cylinders count as
			// regular, and Irregular is always its opposite.
			EditorAid.Temp(aid, "Regular", context).Value = !polygon || regular;
			EditorAid.Temp(aid, "Irregular", context).Value = polygon && !regular;

			string[] axes = { "X", "Y", "Z" };
			for (int i = 0; i < 3; i++)
			{
				double size = block.Size[i].Value;
				// The block's translation is its centre, so the start is centre minus half the
				// size: centre 2.0 and size 1.0 give 1.5.
				double start = block.Transform.Translation[i].Value - 0.5 * size;
				EditorAid.Temp(aid, "Start Point " + axes[i], context).Value = start;
				// The end point fields are labelled as the block's dimensions and hold its size.
				EditorAid.Temp(aid, "End Point " + axes[i], context).Value = size;
			}

			if (cylinder)
			{
				AxisDirection axis = block.CylinderAxis;
				// The field holds a diameter, so a radius of 0.25 shows as 0.5.
				EditorAid.Temp(aid, "DynamicFloat1", context).Value = 2 * block.CylinderRadius.Value;
				EditorAid.Temp(aid, "Vertical", context).Value = axis == AxisDirection.Y;
				EditorAid.Temp(aid, "Horizontal", context).Value = axis != AxisDirection.Y;
				// A vertical Y axis also writes X-Y, but the Plane field is enabled only for
				// horizontal axes.
				EditorAid.Temp(aid, "Plane", context).Value = axis == AxisDirection.X ? "Y-Z" : "X-Y";
			}
			if (polygon)
			{
				AxisDirection axis = block.ExtrusionAxis;
				// Each extrusion axis maps to the plane across it: X gives Y-Z, Z gives X-Y, and Y
				// gives X-Z.
				EditorAid.Temp(aid, "PolyPlane", context).Value = axis == AxisDirection.X ? "Y-Z" : axis == AxisDirection.Z ? "X-Y" : "X-Z";
				EditorAid.Temp(aid, "NumberOfVerts", context).Value = block.Vertices.Count;
				// The vertex table shows the absolute or the relative vertices, as chosen.
				dynamic shown = Py.Truth(EditorAid.Temp(aid, "Absolute Values", context).Value) ? block.AbsoluteVertices : block.Vertices;
				dynamic table = EditorAid.Temp(aid, "Vertex List Advanced", context);
				// Clearing first stops rows piling up on each refresh; each vertex is then added
				// as a duplicate under its own name.
				table.ClearAll();
				foreach (dynamic vertex in shown)
					table.Add(vertex.Duplicate(vertex.Name));
			}

			visible(aid, "Geometry Preference", cylinder, context);
			visible(aid, "Polygon Type Group", polygon, context);
			visible(aid, "Number Of Sides Group", regular, context);
			EditorAid.Enable(aid, "DynamicFloat1", cylinder, context);
			EditorAid.Enable(aid, "DynamicFloat2", false, context);
			EditorAid.Enable(aid, "Plane", cylinder && axisIsHorizontal(block), context);
			EditorAid.Enable(aid, "Vertex List Advanced", polygon && !regular, context);

			EditorSnap.Refresh(aid, block, context);
			EditorAid.RefreshGroups(aid, context, "General", "Advanced");
		}

		private static bool axisIsHorizontal(dynamic block)
		{
			return block.CylinderAxis != AxisDirection.Y;
		}

		private static void visible(IGuiSetupAid aid, string name, bool shown, ICommContext context)
		{
			dynamic group = aid.GetContainerViewSpec(name, context);
			// A container that is not found is skipped rather than raising an error.
			if (group != null)
				group.Visible = shown;
		}
	}
}
