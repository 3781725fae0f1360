/*
 * Shared base type for servers and server blanks; adds nothing to the geometry brick.
 */
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    public class ServerBase : GeometryBrickComm
    {
        public ServerBase()
        {
        }
    }
}
