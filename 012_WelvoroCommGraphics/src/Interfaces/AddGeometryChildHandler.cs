/*
 * Delegate type taking one IGeometryComm and returning nothing.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    public delegate void AddGeometryChildHandler(IGeometryComm geom);
}
