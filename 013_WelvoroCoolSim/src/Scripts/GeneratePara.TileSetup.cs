/*
 * Writes the tile-row part of a generated Python-style script by printing assignment lines. It
 * reads the room from m_room and the tile groups from m_tileContainer. First it declares lists
 * sized to the number of groups. Then, for each active group, it fills one index with the group's
 * slot count, alignment axis and start position. For each selected tile in that group it also
 * writes the name, grid row and column, open area, make and model. Power-assist tiles bound to a
 * rack row are tallied in m_tileAdTileCount.
 */
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using System;
using System.Collections.Generic;
using System.Globalization;



namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : Welvoro.Comm.Utils.CompiledScriptEntry
    {
        #region Tile Generation
        private void TileSetup(Welvoro.Comm.Context.ICommContext context)
        {
            #region Local Variable
            int cs_tilerow_grp_count;
            #endregion Local Variable

            dynamic room = m_room;
            List<TileRow> tileContainer = m_tileContainer;
            Print("#------------------------------------------------------------------------");
            Print("#------------------Tile Setup -------------------------------------------");
            Print("#------------------------------------------------------------------------");

            // Tile size in feet is the step between slots along whichever axis the row runs.
            dynamic tileSize = room["Floor Tile Size"].GetValueInUnits("ft");

            cs_tilerow_grp_count = tileContainer.Count;

            Print("CS_tilerow_grp_count = " + Py.Str(cs_tilerow_grp_count));
            // Reset on every call so the tally covers only this pass; it grows only for
            // power-assist tiles whose rack row is something other than "Select".
            m_tileAdTileCount = 0;
            // With no groups nothing is declared, and the loop below has nothing to visit either.
            if (cs_tilerow_grp_count > 0)
            {
                // Inner lists hold 51 entries and are indexed from 1 by tile_count below, so entry
                // 0 stays 0 and up to 50 selected tiles per group fit.
                Print("CS_tilerow_vent_name = [[0]*51 for i in range(" + Py.Str(cs_tilerow_grp_count) + ",)]");
                Print("CS_tilerow_row = [[0]*51 for i in range(" + Py.Str(cs_tilerow_grp_count) + ",)]");
                Print("CS_tilerow_col = [[0]*51 for i in range(" + Py.Str(cs_tilerow_grp_count) + ",)]");
                Print("CS_tilerow_grp_vent_count = [0]*" + Py.Str(cs_tilerow_grp_count));
                Print("CS_tilerow_align_spec = [0]*" + Py.Str(cs_tilerow_grp_count));
                Print("CS_tilerow_percent_open_area = [[0]*51 for i in range(" + Py.Str(cs_tilerow_grp_count) + ",)]");
                Print("CS_tilerow_make = [[0]*51 for i in range(" + Py.Str(cs_tilerow_grp_count) + ",)]");
                Print("CS_tilerow_model = [[0]*51 for i in range(" + Py.Str(cs_tilerow_grp_count) + ",)]");
                Print("CS_tilerow_thickness_type = [0]*" + Py.Str(cs_tilerow_grp_count));
                Print("CS_tilerow_x = [0]*" + Py.Str(cs_tilerow_grp_count));
                Print("CS_tilerow_z = [0]*" + Py.Str(cs_tilerow_grp_count));
                Print("CS_vent_wd = 2.0");
                Print("CS_vent_br = 2.0");
                Print("CS_tilerow_open_area = [[0]*51 for i in range(" + Py.Str(cs_tilerow_grp_count) + ",)]");
                Print("CS_tilerow_resistance_x = [[0]*51 for i in range(" + Py.Str(cs_tilerow_grp_count) + ",)]");
                Print("CS_tilerow_resistance_y = [[0]*51 for i in range(" + Py.Str(cs_tilerow_grp_count) + ",)]");
                Print("CS_tilerow_resistance_z = [[0]*51 for i in range(" + Py.Str(cs_tilerow_grp_count) + ",)]");
            }
            // Advances only for active groups, so written indices stay dense; groups that are
            // active, inactive, active land at indices 0 and 1.
            int tile_row_no = 0;
            int rackrow_count;
            string row_direction;
            //For tileContainer
            foreach (dynamic tile in tileContainer)
            {
                rackrow_count = 0;
                //Skip inactive tiles
                if (!tile.IsGeometryActive) continue;

                foreach (var rackrow in tile["Tiles"])
                {
                    // For example, two plain tiles, one power-assist tile with rack row "Select"
                    // and one power-assist tile with another rack row give rackrow_count 3 and add
                    // 1 to m_tileAdTileCount.
                    if (!rackrow["Power Assist Tile"].Value)
                    {
                        rackrow_count += 1;
                    }
                    else
                    {
                        if (!Equals(rackrow["Rackrow"].Value, "Select"))
                        {
                            m_tileAdTileCount += 1;
                        }
                        else
                        {
                            rackrow_count += 1;
                        }
                    }
                }

                row_direction = "z";

                dynamic tile_width = 0;
                dynamic tile_depth = tileSize;
                // A first Row Direction component of 1 makes slots advance along x; otherwise they
                // advance along z. The other axis gets a step of 0, so only one coordinate moves.
                if (tile["Row Direction"][0].Value == 1)
                {
                    row_direction = "x";
                    tile_width = tileSize;
                    tile_depth = 0;
                }

                dynamic tileSpacingX = 0;
                dynamic tileSpacingZ = 0;

                // The start is the first tile's lower edge on each axis: its centre minus half its
                // size, so centre 12 and size 2 give 11. An empty group keeps both starts at 0.
                if (tile["Tiles"].Count > 0)
                {
                    var rowTranslation = tile["Tiles"][0]["Transform"]["Translation"][0].GetValueInUnits("ft");
                    tileSpacingX = rowTranslation - 0.5 * tile["Tiles"][0]["Size"][0].GetValueInUnits("ft");

                    var rowTranslationZ = tile["Tiles"][0]["Transform"]["Translation"][2].GetValueInUnits("ft");
                    tileSpacingZ = rowTranslationZ - 0.5 * tile["Tiles"][0]["Size"][2].GetValueInUnits("ft");
                }

                Print("CS_tilerow_grp_vent_count[" + Py.Str(tile_row_no) + "] = " + Py.Str(rackrow_count));
                Print("CS_tilerow_thickness_type[" + Py.Str(tile_row_no) + "] = \"thick\"");
                Print("CS_tilerow_align_spec[" + Py.Str(tile_row_no) + "] = \"" + row_direction + "\"");
                Print("CS_tilerow_x[" + Py.Str(tile_row_no) + "] = " + FormatNumber(tileSpacingX));
                Print("CS_tilerow_z[" + Py.Str(tile_row_no) + "] = " + FormatNumber(tileSpacingZ));

                // vent_count counts every slot, so positions and name suffixes keep gaps for
                // unselected tiles. tile_count counts only selected tiles and is the list index
                // written.
                int vent_count = 1;
                int tile_count = 1;
                //For each selected rack row in tile generate name, position, open area, make and model
                foreach (var rackRow in tile["Tiles"])
                {
                    // Per-tile output is written only for entries whose rack row equals "Select".
                    if (Equals(rackRow["Rackrow"].Value, "Select"))
                    {
                        var tileName = Py.Cat(tile.Name) + "_" + Py.Str(vent_count);
                        // The raw name is the group name plus the slot number. ConvertName then
                        // gets that name, a "Tile Row n" label and the slot number, and its result
                        // is written quoted.
                        tileName = ConvertName(tileName, String.Format(CultureInfo.InvariantCulture, "Tile Row {0}", tile_row_no), vent_count);
                        Print("CS_tilerow_vent_name[" + Py.Str(tile_row_no) + "][" + Py.Str(tile_count) + "] = \"" + Py.Str(tileName) + "\"");
                        // Position is start plus the number of earlier slots times tile size. For
                        // example, start 10, slot 3 and size 2 give 14 along the row axis, while
                        // the other axis stays at its start.
                        Print("CS_tilerow_row[" + Py.Str(tile_row_no) + "][" + Py.Str(tile_count) + "] = \"" + Py.Str(FindRow(tileSpacingZ + (vent_count - 1) * tile_depth, room)) + "\"");
                        // FindRow gets the z coordinate and FindCol the x coordinate, both in feet
                        // and together with the room.
                        Print("CS_tilerow_col[" + Py.Str(tile_row_no) + "][" + Py.Str(tile_count) + "] = \"" + Py.Str(FindCol(tileSpacingX + (vent_count - 1) * tile_width, room)) + "\"");

                        // Open area is written as a formatted number, while make and model are
                        // written as quoted strings.
                        Print("CS_tilerow_open_area[" + Py.Str(tile_row_no) + "][" + Py.Str(tile_count) + "] = " + FormatNumber(rackRow["Percent Open Area"].Value));
                        Print("CS_tilerow_make[" + Py.Str(tile_row_no) + "][" + Py.Str(tile_count) + "] = \"" + Py.Str(rackRow["Make"].Value) + "\"");
                        Print("CS_tilerow_model[" + Py.Str(tile_row_no) + "][" + Py.Str(tile_count) + "] = \"" + Py.Str(rackRow["Model"].Value) + "\"");

                        tile_count++;
                    }
                    vent_count++;
                }
                tile_row_no++;
                Print("#TODO: Handle Adaptivetiles");
            }
            #endregion Tile Generation

        }
    }

}
