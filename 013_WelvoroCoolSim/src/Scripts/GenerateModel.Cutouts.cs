/*
 * Emits two script objects for each active cutout under the document root whose geometry is
 * active: a hexahedral resistance block with quadratic loss coefficients from its percent open
 * area, then a quad opening on its top face. Each StartShape is closed by EndShape before the
 * enclosing EndObject. Sizes are written in feet, using the tile grid and tile bottom held in
 * class fields.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
        private void Cutouts(ICommContext context)
        {
            // The block's lower corner takes its height from the tile bottom rather than from the
            // cutout, so the resistance spans from the tile bottom up to point2's height.
            var base_level = m_tileBottom;
            foreach (dynamic cutout in m_doc.GetActiveChildrenUnderRoot<Cutout>(context))
            {
                if (cutout.IsGeometryActive)
                {
                    StartObject("resistance", cutout.Name, "CABLE");
                    StartShape("body_shape", "shape_hexa");
                    PrintIndented("config -grid_enabled 1 -grid_length {" + Py.Str(m_tileGridDims[0]) + " " + Py.Str(m_tileGridDims[1]) + " " + Py.Str(m_tileGridDims[2]) + "}");
                    var point1 = "setval point1 {";
                    point1 += Py.Str(GetPoint1(cutout, 0)) + " " + Py.Str(base_level) + " " + Py.Str(GetPoint1(cutout, 2));
                    point1 += "} point2 {";
                    point1 += Py.Str(GetPoint2(cutout, 0)) + " " + Py.Str(GetPoint2(cutout, 1)) + " " + Py.Str(GetPoint2(cutout, 2));
                    point1 += "} volume_flag {1}";
                    PrintIndented(point1);
                    PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
                    EndShape();
                    PrintIndented("losstype approach");
                    PrintIndented("vdepend quadratic");
                    // A zero open area would make the loss formula divide by zero, so it is
                    // rejected as a data error.
                    if (cutout.PercentOpenArea.Value == 0)
                    {
                        throw new ModelScriptDataError("GenerateModel.py: invalid cable cutout percent open area:");
                    }
                    double open_area_sq = Py.Pow(cutout.PercentOpenArea.Value / 100.0, 2.0);
                    dynamic K_m;
                    if (open_area_sq != 0)
                    {
                        // With f as the open fraction, K = (0.707(1−f)^0.375 + 1 − f)² / f². For
                        // 50% open, f = 0.5 gives (0.545 + 0.5)² / 0.25 ≈ 4.37.
                        K_m = Py.Div(Py.Pow(0.707 * Py.Pow(1.0 - cutout.PercentOpenArea.Value / 100.0, 0.375) + 1.0 - cutout.PercentOpenArea.Value / 100.0, 2.0), open_area_sq);
                    }
                    else
                    {
                        K_m = 1;
                    }
                    // The x and z coefficients are thirty times the y one, so the 4.37 example
                    // gives about 131.
                    dynamic L_m = (K_m * 30);
                    PrintIndented("xcoeffq " + Py.Str(L_m));
                    PrintIndented("zcoeffq " + Py.Str(L_m));
                    PrintIndented("ycoeffq " + Py.Str(K_m));
                    EndObject();
                    // The opening's name goes through ConvertName and takes a prefix, while the
                    // resistance object uses the raw name.
                    StartObject("opening", "top_face_" + ConvertName(cutout.Name), "CABLE");
                    PrintIndented("no_merge_zones 1");
                    StartShape("body_shape", "shape_quad");
                    SetValues(cutout, "plane {1}");
                    PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
                    EndShape();
                    PrintIndented("no_merge_zones 1");
                    EndObject();
                }
            }
        }
    }
}
