using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Graphics.Geometry
{
    /// <summary>
    /// Base class for a collection of geometry.
    /// </summary>
    public class GeometryCollectionComm : GeometryBrickComm 
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public GeometryCollectionComm()
        {
            // Collections start translucent so the geometry they contain stays visible through
            // them.
            Color.A.Value = 0.25;
        }

        protected bool m_isCreatingGeometry;
        [Category("GeometryCollectionComm")]
        [Description(".")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsCreatingGeometry { get { return m_isCreatingGeometry; } set { m_isCreatingGeometry = value; } }
        /// <summary>
        /// Called to draw the object, but only while the collection is creating its geometry.
        /// </summary>
        public override void CreateObject(GraphicsObject go)
        {
            // Outside geometry creation this override draws nothing, so updates run at other times
            // put nothing on screen.
            if (m_isCreatingGeometry)
                base.CreateObject(go);
        }
    }
}
