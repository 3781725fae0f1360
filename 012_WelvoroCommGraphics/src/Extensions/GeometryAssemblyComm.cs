/*
 * A GeometryComm subtype that adds nothing beyond a parameterless constructor.
 */
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.Comm.Graphics.Extensions
{
    public class GeometryAssemblyComm : GeometryComm
    {
        public GeometryAssemblyComm()
        {
        }
    }

}
