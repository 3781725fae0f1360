/*
 * Writes one "resistance" object for each grille under the document root whose geometry is active,
 * holding a quad body shape and the grille's flow settings, with lines emitted in the order these
 * calls are made.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Scripts;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
        private void Grilles( ICommContext context)
        {
            foreach (dynamic grill in m_doc.GetActiveChildrenUnderRoot<Welvoro.CoolSim.Comms.Grill>(context))
            {
                // Grilles with inactive geometry are skipped entirely and leave no block in the
                // output.
                if (grill.IsGeometryActive)
                {
                    StartObject("resistance", grill.Name, "GRILL");
                    PrintIndented("no_merge_zones 1");

                    StartShape("body_shape", "shape_quad");
                    SetValues(grill, "plane {1}");                   
                    PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
                    EndShape();

                    PrintIndented("vdepend quadratic");
                    PrintIndented("current_stype quad");
                    // Dividing by 100d turns the percentage into a floating-point fraction, so 40
                    // percent open area becomes 0.4.
                    PrintIndented("xratio " + Welvoro.Comm.Utils.Py.Str(grill.PercentOpenArea.Value / 100d));


                    EndObject();
                }
            }

        }
    }
}
