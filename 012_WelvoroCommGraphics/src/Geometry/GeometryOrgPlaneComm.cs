/*
 * Draws a plane and, after the inherited creation step, hides it in the engine when the object is
 * not visible; a visible plane is left as created.
 */
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.Comm.Graphics.Geometry
{
    public class GeometryOrgPlaneComm : GeometryComm
    {

        public GeometryOrgPlaneComm()
            : base()
        {
            m_graphicsType = GraphicsObjectType.Plane;
        }

        public override void CreateObject(GraphicsObject go)
        {
            base.CreateObject(go);
            if (!IsGeometryVisible)
            {
                GraphicsEngine.HideObject(GUID);
            }
        }

    }

}
