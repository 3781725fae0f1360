/*
 * Draws a point as a cylinder subclass and recreates its engine object on each creation, deleting
 * any object held under its GUID first.
 */
using Welvoro.Graphics.Base;

namespace Welvoro.Comm.Graphics.Geometry
{
    public class GeometryPointComm : GeometryCylinderComm
    {
        public GeometryPointComm():base()
        {
            m_graphicsType = GraphicsObjectType.Point;
        }

        public override void CreateObject(GraphicsObject go)
        {
            GraphicsEngine.Delete(GUID);
            GraphicsEngine.CreateObject(GUID, go);
        }

    }
}
