/*
 * Writes one server into the model output as two objects: a hollow hexa block placed relative to
 * its rack, then a recirculating opening. The opening's supply and extract quads lie on opposite
 * faces of the server along the plane of its flow direction, and the opening carries the server's
 * heat load and a mass flow. Start and End calls stay in matched pairs, in the order written.
 */
using System.Windows.Media.Media3D;
using System.Runtime.CompilerServices;
using Microsoft.CSharp.RuntimeBinder;
using System.Windows.Forms;
using Welvoro.Comm.Utils;
using System.Drawing;
using Welvoro.Comm;

namespace Welvoro.CoolSim.Scripts
{   
    using GM = GenerateModel;

    public partial class GenerateModel : CompiledScriptEntry
    {
        

        private void ExportServer(dynamic server, dynamic rack, dynamic rackrow, string name, string group, double tilesPerSqFt, int meshDensity, double density)
        {
            StartObject("block", name, "Rack");
            PrintIndented("block_type hollow");
            StartShape("body_shape", "shape_hexa");
            SetValuesParented(rack, server, "volume_flag {0}");
            PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
            EndShape();
            EndObject();

            StartObject("opening", $"opening_"+name, group);
            StartShape("supply_shape", "shape_quad");
            int plane = GetPlaneFromNormalComm(server["Flow Direction"]);
            // Supply face: the rack and server positions along the plane, plus half the server's
            // size, signed by the rack's flow-direction component. For example, rack 10, server 2,
            // direction +1 and size 3 give 13.5.
            double faceOffset = rack.Transform.Translation[plane].Value + server.Transform.Translation[plane].Value + rack["Flow Direction"][plane].Value * 0.5 * server.Size[plane].Value;
            SetFaceValuesParented(rack, server, plane, faceOffset, "plane {" + Comm.Utils.Py.Str(plane) + "}");
            PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
            EndShape();
            StartShape("extract_shape", "shape_quad");
            int index1 = GetIndex1FromPlane(plane);//Get the normal indices.
            int index2 = GetIndex2FromPlane(plane);
            
            // Grid lengths come from the server's two in-plane sizes, picked by index1 and index2,
            // not from the size along the flow plane.
            PrintIndented("config -grid_enabled 1 -grid_length {" + Comm.Utils.Py.Str(GetRackGridDimension(server.Size[index1], tilesPerSqFt, meshDensity))
                + " " + Comm.Utils.Py.Str(GetRackGridDimension(server.Size[index2], tilesPerSqFt, meshDensity)) + "}");
            // Same sum with the half size subtracted, so the extract quad sits on the opposite
            // face (10.5 in the example above).
            faceOffset = rack.Transform.Translation[plane].Value + server.Transform.Translation[plane].Value - rack["Flow Direction"][plane].Value * 0.5 * server.Size[plane].Value;
            SetFaceValuesParented(rack, server, plane, faceOffset, "plane {" + Comm.Utils.Py.Str(plane) + "}");
            PrintIndented("setunits xoff ft ys ft yd ft zoff ft ye ft xs ft xd ft yoff ft zs ft xe ft zd ft ze ft");
            EndShape();

            PrintIndented("current_genus recirc");
            PrintIndented("heat_type input");
            PrintIndented("heat_input " + Comm.Utils.Py.Str(server["Heat Load"].GetValueInUnits("W")));
            // Flow rate is used as its stored Value, while the heat input above is converted to
            // watts.
            PrintIndented("mass_total " + Comm.Utils.Py.Str(density*server["Flow Rate"].Value));
            EndObject();
        }
    }
}
