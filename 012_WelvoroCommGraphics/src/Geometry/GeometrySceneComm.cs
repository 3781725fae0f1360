/*
 * Scene geometry that carries no primitive graphics type and discards any graphics object handed
 * to CreateObject, so nothing is built for the scene itself.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Utility;
using Welvoro.Graphics.Base;

namespace Welvoro.Comm.Graphics.Geometry
{
    public class GeometrySceneComm : GeometryComm
    {
        /// <summary>
        /// A scene is tagged with no primitive graphics type.
        /// </summary>
        public GeometrySceneComm()
        {
            base.m_graphicsType = GraphicsObjectType.None;
        }

        /// <summary>
        /// The empty body means objects passed in never reach the GeometryComm handling.
        /// </summary>
        public override void CreateObject(GraphicsObject go)
        {
        }
    }
}
