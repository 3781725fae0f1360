/*
 * Writes a blank as a hollow block object whose hexahedral body shape carries a volume flag
 * formatted from the rack and blank, with every listed dimension in feet.
 */
namespace Welvoro.CoolSim.Scripts
{
    using Welvoro.Comm.Utils;

    public partial class GenerateModel : CompiledScriptEntry
    {
        private void ExportBlank(dynamic blank, dynamic rack, dynamic rackrow, string name, string group)
        {
            StartObject("block", name, group);
            PrintIndented("block_type hollow");
            StartShape("body_shape", "shape_hexa");
            SetValuesParented(rack, blank, "volume_flag {0}");
            PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
            // The shape is closed before the object because it was opened inside it.
            EndShape();
            
            this.EndObject();
        }
    }
}
