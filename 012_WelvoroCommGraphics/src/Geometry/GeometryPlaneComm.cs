/*
 * Draws a plane that keeps a list of attached object GUIDs and binds itself to the context's
 * current root document when it is built. After the inherited creation step, it explicitly hides
 * or shows the plane according to visibility. It then updates the engine object with the same
 * graphics object.
 */
using System;
using System.Collections.Generic;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.Comm.Graphics.Geometry
{
    public class GeometryPlaneComm : GeometryComm
    {

        public StringListComm AttachedObjectsGUID
        {
            get { return (StringListComm)this["Connected Objects Guid List"]; }
            set { this["Connected Objects Guid List"] = value; }
        }

        public GeometryPlaneComm(ICommContext context)
            : base()
        {
            // The context's current root document must be an IGeometryDocument for this cast to
            // succeed.
            m_rootDocument = (Graphics.Interfaces.IGeometryDocument)context.CurrentRootDocument;
            m_graphicsType = GraphicsObjectType.Plane;
            Add("Connected Objects Guid List", new StringListComm());
        }

        public override void CreateObject(GraphicsObject go)
        {
            base.CreateObject(go);
            if (!IsGeometryVisible)
            {
                GraphicsEngine.HideObject(GUID);
            }
            else
            {
                GraphicsEngine.ShowObject(this.GUID);
            }

            GraphicsEngine.Update(GUID, go);
        }

    }

}
