using System.Windows;
using System.Windows.Controls;
using Welvoro.Comm;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Forms;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim;
using Welvoro.RSFLib;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Scripts
{
	public partial class TileRowEditorApply : CompiledScriptEntry
	{
		/// <summary>
		/// Writes the editor's values back to the tile row: the tile count, its start corner, and
		/// the local tile values to every tile or, with individual specification, to the picked
		/// tile; then repairs when asked and refreshes the editor from the edited copy.
		/// </summary>
		public override void DoWork(ICommContext context)
		{
			dynamic target = context.GetObject("Target");
			IGuiSetupAid aid = target.GetGuiAid();
			dynamic row = aid.GetFrontCopy(context);
			if (!CommFactory.IsOfType(row.GetType(), "TileRow"))
				return;

			EditorSnap.Apply(aid, row, context);

			int count = (int)EditorAid.Temp(aid, "NumberOfTiles", context).Value;
			while (row.Tiles.Count < count)
				row.AddTile(context);
			while (row.Tiles.Count > count && row.Tiles.Count > 1)
				row.RemoveTile(context);

			List<dynamic> tiles = new List<dynamic>();
			foreach (dynamic tile in row.Tiles)
				tiles.Add(tile);
			if (tiles.Count == 0)
				return;

			bool individual = Py.Truth(row.IndividualTileSpecification.Value);
			int index = PickedTile(aid, tiles.Count, context);
			List<dynamic> edited = individual && index >= 0 ? new List<dynamic> { tiles[index] } : tiles;
			// With individual tiles and All picked the fields show the first tile's values: a value goes
			// to every tile only when its field is the view that changed; each tile keeps the others.
			System.Func<string, bool> typed = path => !individual || index >= 0 || context.GetObject("ViewThatChanged") == aid.GetCachedViewSpec(path, context);
			foreach (dynamic tile in edited)
			{
				if (typed("Local Make")) tile.Make.Value = Py.Str(EditorAid.Temp(aid, "Local Make", context).Value);
				if (typed("Local Model")) tile.Model.Value = Py.Str(EditorAid.Temp(aid, "Local Model", context).Value);
				if (typed("Local Adaptive Tile")) tile.AdaptiveTile.Value = Py.Truth(EditorAid.Temp(aid, "Local Adaptive Tile", context).Value);
				if (typed("Local RackRow")) tile.Rackrow.Value = Py.Str(EditorAid.Temp(aid, "Local RackRow", context).Value);
				if (typed("Local Rack")) tile.RackNo.Value = Py.Str(EditorAid.Temp(aid, "Local Rack", context).Value);
				if (typed("Local Sensor Height")) tile.SensorHeight.Value = Py.Str(EditorAid.Temp(aid, "Local Sensor Height", context).Value);
				if (typed("Local Percent Open Area")) tile.PercentOpenArea.Value = EditorAid.Temp(aid, "Local Percent Open Area", context).Value;
				double sizeX = EditorAid.Temp(aid, "Local Size X", context).Value;
				double sizeZ = EditorAid.Temp(aid, "Local Size Z", context).Value;
				if (sizeX > 0 && typed("Local Size X")) tile.Size.X.Value = sizeX;
				if (sizeZ > 0 && typed("Local Size Z")) tile.Size.Z.Value = sizeZ;
			}
			if (!individual)
				row.PercentOpenAreaPerTile.Value = EditorAid.Temp(aid, "Local Percent Open Area", context).Value;

			// The row moves as a whole so that its lower corner lands on the start point.
			double[] box = Extent(tiles);
			double dx = EditorAid.Temp(aid, "Start Point X", context).Value - box[0];
			double dz = EditorAid.Temp(aid, "Start Point Z", context).Value - box[1];
			if (dx != 0 || dz != 0)
			{
				foreach (dynamic tile in tiles)
				{
					tile.Transform.Translation.X.Value += dx;
					tile.Transform.Translation.Z.Value += dz;
				}
				row.Transform.Translation.X.Value += dx;
				row.Transform.Translation.Z.Value += dz;
			}

			if (Py.Truth(EditorAid.Temp(aid, "DoRepair", context).Value))
			{
				EditorAid.Temp(aid, "DoRepair", context).Value = false;
				row.Repair(new Dictionary<string, dynamic>(), context);
			}
			EditorAid.Temp(aid, "RefreshAll", context).Value = false;
			aid.ScriptRequestsRefresh = false;
			aid.ScriptRequestsRefreshFromCopy = true;
		}

		/// <summary>
		/// The zero-based tile picked under "Tile Number", or -1 for "All".
		/// </summary>
		internal static int PickedTile(IGuiSetupAid aid, int count, ICommContext context)
		{
			int number;
			if (int.TryParse(Py.Str(EditorAid.Temp(aid, "Tile Number", context).Value), out number) && number >= 1 && number <= count)
				return number - 1;
			return -1;
		}

		/// <summary>
		/// The tiles' floor extent: [min x, min z, max x, max z].
		/// </summary>
		internal static double[] Extent(List<dynamic> tiles)
		{
			double[] box = { double.MaxValue, double.MaxValue, double.MinValue, double.MinValue };
			foreach (dynamic tile in tiles)
			{
				double x = tile.Transform.Translation.X.Value, z = tile.Transform.Translation.Z.Value;
				double hx = 0.5 * tile.Size.X.Value, hz = 0.5 * tile.Size.Z.Value;
				box[0] = System.Math.Min(box[0], x - hx);
				box[1] = System.Math.Min(box[1], z - hz);
				box[2] = System.Math.Max(box[2], x + hx);
				box[3] = System.Math.Max(box[3], z + hz);
			}
			return box;
		}
	}
}
