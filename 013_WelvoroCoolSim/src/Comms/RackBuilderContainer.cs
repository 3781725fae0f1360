/*
 * A GeometryContainer subtype with no added members; all behaviour is inherited.
 */
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    public class RackBuilderContainer : GeometryContainer
    {

        public RackBuilderContainer() : base()
        {
        }
    }
}
