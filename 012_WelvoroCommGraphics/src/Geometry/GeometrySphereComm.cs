/*
 * Sphere geometry built on the cylinder geometry: it keeps the cylinder's properties and object
 * creation and changes only the graphics type tag.
 */
using System.Drawing;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Utility;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.Comm.Graphics.Geometry
{
	public class GeometrySphereComm : GeometryCylinderComm
	{
	    private SphereObject m_sphere;
		public GeometrySphereComm() : base()
		{
		    // This runs after the cylinder constructor, so it replaces any type that constructor
		    // set.
		    m_graphicsType = GraphicsObjectType.Sphere;
		    m_sphere = new SphereObject();
		}

	    public override void CreateObject(GraphicsObject go)
	    {
	        // Forwards unchanged to the cylinder's object creation.
	        base.CreateObject(go);
	    }
	}
}
