/*
 * Refreshes the tile row editor from the object being edited. It reads the front copy of the
 * target through its GUI aid and stops unless that copy is a TileRow. Otherwise it writes the tile
 * count, the row's extent, the picked tile's values and the enable states into editor temporaries,
 * using extent and pick logic shared with TileRowEditorApply. Snap and group refreshes run last,
 * after every temporary is written.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Gui;
using System.Security.Cryptography;

namespace Welvoro.CoolSim.Scripts
{
	public partial class TileRowEditorRefresh : CompiledScriptEntry
	{
		public TileRowEditorRefresh()
		{
		}

		/// <summary>
		/// Shows the tile row in the editor: its start corner, length and width, tile count, and
		/// the values of the tile picked under "Tile Number" (the first tile for "All").
		/// </summary>
		public override void DoWork(ICommContext context)
		{
			dynamic target = context.GetObject("Target");
			IGuiSetupAid aid = target.GetGuiAid();
			dynamic row = aid.GetFrontCopy(context);
			if (!CommFactory.IsOfType(row.GetType(), "TileRow"))
				return;

			// Copies the tiles into a list so they can be counted and indexed.
			List<dynamic> tiles = new List<dynamic>();
			foreach (dynamic tile in row.Tiles)
				tiles.Add(tile);
			EditorAid.Temp(aid, "NumberOfTiles", context).Value = tiles.Count;
			if (tiles.Count > 0)
			{
				double[] box = TileRowEditorApply.Extent(tiles);
				EditorAid.Temp(aid, "Start Point X", context).Value = box[0];
				EditorAid.Temp(aid, "Start Point Z", context).Value = box[1];
				// The End Point fields hold sizes, not corners: a box of 2, 5, 10, 6 gives a start
				// of (2, 5) and end values of 8 and 1.
				EditorAid.Temp(aid, "End Point X", context).Value = box[2] - box[0];
				EditorAid.Temp(aid, "End Point Z", context).Value = box[3] - box[1];
			}

			bool individual = Py.Truth(row.IndividualTileSpecification.Value);
			dynamic tileNumber = aid.GetCachedViewSpec("Tile Number", context);
			if (tileNumber != null)
			{
				// Choice values and labels are the same string, and the list can only be picked
				// from when tiles are specified individually.
				string choices = tiles.Count > 0 ? "All," + Numbered(tiles.Count) : "All";
				tileNumber.Choices = choices;
				tileNumber.ChoiceLabels = choices;
				tileNumber.Enabled = individual;
			}
			int index = TileRowEditorApply.PickedTile(aid, tiles.Count, context);
			if (tiles.Count > 0)
			{
				// A negative pick falls back to tile 0.
				dynamic tile = tiles[index < 0 ? 0 : index];
				EditorAid.Temp(aid, "Local Make", context).Value = tile.Make.Value;
				EditorAid.Temp(aid, "Local Model", context).Value = tile.Model.Value;
				EditorAid.Temp(aid, "Local Adaptive Tile", context).Value = tile.AdaptiveTile.Value;
				EditorAid.Temp(aid, "Local RackRow", context).Value = tile.Rackrow.Value;
				EditorAid.Temp(aid, "Local Rack", context).Value = tile.RackNo.Value;
				EditorAid.Temp(aid, "Local Sensor Height", context).Value = tile.SensorHeight.Value;
				EditorAid.Temp(aid, "Local Size X", context).Value = tile.Size.X.Value;
				EditorAid.Temp(aid, "Local Size Z", context).Value = tile.Size.Z.Value;
				// Without individual specification the first tile's open area stands for the row.
				EditorAid.Temp(aid, "Local Percent Open Area", context).Value = tile.PercentOpenArea.Value;
			}
			// A power assist tile names the rack it serves; the rack fields mean nothing otherwise.
			bool adaptive = Py.Truth(EditorAid.Temp(aid, "Local Adaptive Tile", context).Value);
			// With no tiles, this reads whatever value the temporary already held.
			EditorAid.Enable(aid, "Local RackRow", adaptive, context);
			EditorAid.Enable(aid, "Local Rack", adaptive, context);
			EditorAid.Enable(aid, "Local Sensor Height", adaptive, context);
			EditorAid.Temp(aid, "Tile Direction Short", context).Value = EditorAid.Direction(row.RowDirection.X.Value, row.RowDirection.Y.Value, row.RowDirection.Z.Value);

			EditorSnap.Refresh(aid, row, context);
			EditorAid.RefreshGroups(aid, context, "Geometry", "Tile Properties", "Advanced");
		}
	}
}
