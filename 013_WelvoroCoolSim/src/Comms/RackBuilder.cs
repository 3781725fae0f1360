using Welvoro.Comm.Graphics.Geometry;
using System.Drawing;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Rendering;
using Welvoro.Comm.Graphics.Rendering.Visuals.Texture;
using Welvoro.Comm.Graphics.Rendering.Transforms;
using System.Windows.Media.Media3D;
using Welvoro.Comm.Graphics.Rendering.Visuals.Base;
using System.Drawing.Imaging;
using Welvoro.Comm.Graphics.Rendering.Meshes;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Shapes;
using static Welvoro.Comm.Graphics.Rendering.Meshes.MeshObject;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// A geometry brick with no members of its own; all behaviour comes from GeometryBrickComm.
    /// </summary>
    public class RackBuilder : GeometryBrickComm
    {

        public RackBuilder() : base()
        {
        }
    }
}
