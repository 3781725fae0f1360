/*
 * Describes a grid brick whose X and Z spacings are stored as named DoubleComm children and whose
 * fill flag is a plain state field. GetGraphicsObject turns these into a GridObject for the
 * engine, and CreateObject puts a graphics object into the engine under this object's GUID.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Base;
using System.Drawing;
using System.ComponentModel;

namespace Welvoro.Comm.Graphics.Geometry
{
    public class GeometryGridComm : GeometryBrickComm, IGeometryGridComm
    {

        bool m_isFilled;

        [StateProperty(Base.FieldTypes.Boolean), Category("GeometryGridComm"), Description("If true, fill.")]
        public virtual bool IsFilled
        {
            get { return m_isFilled; }
            set { m_isFilled = value; }
        }

        public virtual DoubleComm XSpacing
        {
            get { return (DoubleComm)this["XSpacing"]; }
        }

        public virtual DoubleComm ZSpacing
        {
            get { return (DoubleComm)this["ZSpacing"]; }
        }

        public GeometryGridComm()
            : base()
        {
            Add("XSpacing", new DoubleComm());
            Add("ZSpacing", new DoubleComm());
            // Grids start filled unless the state sets IsFilled to false.
            m_isFilled = true;
        }

        public GraphicsObject GetGraphicsObject()
        {
            GridObject sourceGrid = new GridObject();
            // The spacings and the line colour channels are narrowed from double to float for the
            // grid object.
            sourceGrid.SpacingX = (float)XSpacing.Value;
            sourceGrid.SpacingZ = (float)ZSpacing.Value;
            sourceGrid.Filled = IsFilled;
            sourceGrid.LineColor = new Welvoro.Graphics.Base.Color((float)LineColor.R.Value, (float)LineColor.G.Value, (float)LineColor.B.Value, (float)LineColor.A.Value);
            return sourceGrid;
        }

        public override void CreateObject(GraphicsObject go)
        {
            // Any engine object already held under this GUID is deleted first, so the new object
            // is not created alongside an older one with the same GUID.
            GraphicsEngine.Delete(GUID);
            GraphicsEngine.CreateObject(GUID, go);
        }


    }
}
