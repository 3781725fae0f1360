/*
 * Writes the raised-floor tiles as scene objects in three passes over the same row list: a
 * resistance block for each geometry-active tile, then a top-face opening for each, then a
 * bottom-face opening for each. Because the passes run one after another, all resistances come
 * before all top faces, and all top faces before all bottom faces. Each tile is named from its row
 * name plus a 1-based column counter. Every object is wrapped in StartObject/StartShape and closed
 * with EndShape/EndObject in nested order.
 */
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : Welvoro.Comm.Utils.CompiledScriptEntry
    {
        private void Tiles(Welvoro.Comm.Context.ICommContext context)
        {
            double tileBottom = m_tileBottom;
            List<Welvoro.CoolSim.Comms.TileRow> tileRowList = m_tilerows;
            // rowNum is incremented only in the second pass, where it gives a 0-based row index
            // for adaptive tile names.
            int  rowNum = 0;
            foreach (dynamic row in tileRowList)
            {
                // Column advances only for active tiles, so inactive tiles leave no gaps: if the
                // second of three tiles is inactive, the other two are named _1 and _2.
                int Column = 0;
                double rowOpenArea = 0.0;
                // When tiles are not specified individually, the first tile's open area stands for
                // the whole row. Otherwise rowOpenArea stays 0 and the else branch reads each tile's own
                // value.
                if (!row.IndividualTileSpecification.Value)
                {
                    rowOpenArea = row.Tiles[0].PercentOpenArea.Value;
                }
                foreach (dynamic tile in row.Tiles)
                {
                    if (tile.IsGeometryActive)
                    {
                        string top_face_names = Py.Cat(row.Name) + "_" + Py.Str(Column + 1);
                        StartObject("resistance", top_face_names, "Tile");
                        StartShape("body_shape", "shape_hexa");
                        PrintIndented("config -grid_enabled 1 -grid_length {" + Py.Str(m_tileGridDims[0]) + " " + Py.Str(m_tileGridDims[1]) + " " + Py.Str(m_tileGridDims[2]) + "}");
                        string point_string = "setval point1 {";
                        point_string = point_string + Py.Str(HandleNumber(GetPoint1(tile, 0))) + " ";
                        // The block's lower y is the shared tileBottom rather than a per-tile
                        // value, so every resistance block starts at the same height.
                        point_string = point_string + Py.Str(HandleNumber(tileBottom)) + " ";
                        point_string = point_string + Py.Str(HandleNumber(GetPoint1(tile, 2))) + "} point2 {";
                        point_string = point_string + Py.Str(HandleNumber(GetPoint2(tile, 0))) + " ";
                        point_string = point_string + Py.Str(HandleNumber(GetPoint2(tile, 1))) + " ";
                        point_string = point_string + Py.Str(HandleNumber(GetPoint2(tile, 2))) + "} volume_flag {1}";
                        PrintIndented(point_string);
                        PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
                        EndShape();
                        PrintIndented("losstype approach");
                        PrintIndented("vdepend quadratic");
                        PrintIndented("xcoeffq 100");
                        PrintIndented("zcoeffq 100");
                        double ycoeffq = 0.0;
                        // The second test guards the division against a squared fraction that
                        // becomes zero.
                        if ((rowOpenArea != 0) && (Py.Pow(rowOpenArea / 100.0, 2.0) != 0.0))
                        {
                            // With open fraction f the loss coefficient is (0.707*(1-f)^0.375 + 1
                            // - f)^2 / f^2; at 25% open, f = 0.25 gives (0.635 + 0.75)^2 / 0.0625,
                            // about 30.7.
                            ycoeffq = Py.Div(Py.Pow(0.707 * Py.Pow(1.0 - rowOpenArea / 100.0, 0.375) + 1.0 - rowOpenArea / 100.0, 2.0), Py.Pow(rowOpenArea / 100.0, 2.0));
                        }
                        else
                        {
                            // This branch runs for individually specified rows and also for shared
                            // rows whose first tile has zero open area, so a zero per-tile value
                            // stops generation with an error naming that tile.
                            if (tile.PercentOpenArea.Value == 0)
                            {
                                throw new ModelScriptDataError("GenerateModel.py: invalid tile percent open area: " + Py.Cat(tile.Name));
                            }
                            double openAreaSquared = Py.Pow(tile.PercentOpenArea.Value / 100.0, 2.0);
                            // If the squared fraction becomes zero, ycoeffq stays 0.0 and is
                            // written as is.
                            if (openAreaSquared != 0.0)
                            {
                                ycoeffq = Py.Div(Py.Pow(0.707 * Py.Pow(1.0 - tile.PercentOpenArea.Value / 100.0, 0.375) + 1.0 - tile.PercentOpenArea.Value / 100.0, 2.0), openAreaSquared);
                            }
                        }
                        // x and z use a fixed coefficient of 100, while y, the direction through
                        // the tile, uses the coefficient derived from open area.
                        PrintIndented("ycoeffq " + Py.Str(ycoeffq));
                        EndObject();
                        Column = Column + 1;
                    }
                }
            }
            foreach (dynamic row in tileRowList)
            {
                int Column = 0;
                foreach (dynamic tile in row.Tiles)
                {
                    if (tile.IsGeometryActive)
                    {
                        string top_face_names = Py.Cat(row.Name) + "_" + Py.Str(Column + 1);
                        // Adaptive tiles are named from the row index and column, not the row
                        // name, so they do not use ConvertName.
                        if (!tile.AdaptiveTile.Value)
                        {
                            StartObject("opening", "top_face_" + ConvertName(top_face_names), "Tile");
                        }
                        else
                        {
                            StartObject("opening", "adaptivcooltile_" + Py.Str(rowNum) + "_" + Py.Str(Column + 1), "Tile");
                        }
                        StartShape("body_shape", "shape_quad");
                        SetValues(tile, "plane {1}");
                        PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
                        EndShape();
                        // Only top-face openings get no_merge_zones; bottom faces do not.
                        PrintIndented("no_merge_zones 1");
                        EndObject();
                        Column = Column + 1;
                    }
                }
                rowNum = rowNum + 1;
            }
            // The third pass uses the same per-row Column counting, so each bottom face gets the
            // same row_column suffix as its resistance block and top face.
            foreach (dynamic row in tileRowList)
            {
                int Column = 0;
                foreach (dynamic tile in row.Tiles)
                {
                    if (tile.IsGeometryActive)
                    {
                        string bot_face_names = Py.Cat(row.Name) + "_" + Py.Str(Column + 1);
                        StartObject("opening", "bot_face_" + ConvertName(bot_face_names), "Tile");
                        StartShape("body_shape", "shape_quad");
                        // Bottom faces sit at the tile bottom height passed in as tileBottom.
                        SetFaceValues(tile, 1, tileBottom, "plane {1}");
                        PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
                        EndShape();
                        EndObject();
                        Column = Column + 1;
                    }
                }
            }
        }
    }
}
