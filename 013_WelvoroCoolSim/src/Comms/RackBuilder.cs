/*
 * A geometry brick type that adds no members, so all its behaviour comes from GeometryBrickComm.
 */
using Welvoro.Comm.Graphics.Geometry;
using System.Drawing;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using System.Windows.Media.Media3D;
using System.Drawing.Imaging;
using Welvoro.Comm.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms
{
    public class RackBuilder : GeometryBrickComm
    {

        /// <summary>
        /// Only runs the base constructor; nothing else is set up here.
        /// </summary>
        public RackBuilder() : base()
        {
        }
    }
}
