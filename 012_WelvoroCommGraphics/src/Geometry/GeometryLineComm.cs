/*
 * Describes a straight line by two endpoints, a width and an axis, with the coordinates and width
 * kept as named DoubleComm children. updateEngine reads them into a LineObject, adds the display
 * offset to the transform's translation, copies the scale, and hands the result to CreateObject.
 * getClassDefaultPropertyNames extends the inherited list with the line's own entries.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Graphics.Geometry
{
    public class GeometryLineComm : GeometryComm, IGeometryLineComm
    {
        /// <summary>
        /// Held as a plain field rather than as a named child, unlike the coordinates and the
        /// width.
        /// </summary>
        AxisDirection m_axisDirection;

        public virtual DoubleComm X1
        {
            get { return (DoubleComm)this["X1"]; }
        }

        public virtual DoubleComm X2
        {
            get { return (DoubleComm)this["X2"]; }
        }

        public virtual DoubleComm Y1
        {
            get { return (DoubleComm)this["Y1"]; }
        }

        public virtual DoubleComm Y2
        {
            get { return (DoubleComm)this["Y2"]; }
        }

        public virtual DoubleComm Z1
        {
            get { return (DoubleComm)this["Z1"]; }
        }

        public virtual DoubleComm Z2
        {
            get { return (DoubleComm)this["Z2"]; }
        }

        public virtual DoubleComm LineWidth
        {
            get { return (DoubleComm)this["LineWidth"]; }
        }


        public virtual AxisDirection LineAxis
        {
            get { return m_axisDirection; }
            set { m_axisDirection = value; }
        }


        public GeometryLineComm()
            : base()
        {
            m_graphicsType = GraphicsObjectType.Line;

            // The six coordinates start with whatever a new DoubleComm holds; only the width has
            // an explicit default.
            Add("X1", new DoubleComm());
            Add("Y1", new DoubleComm());
            Add("Z1", new DoubleComm());
            Add("X2", new DoubleComm());
            Add("Y2", new DoubleComm());
            Add("Z2", new DoubleComm());
            // The width child is named through its Name property and starts at 1.0.
            Add(new DoubleComm() { Name = "LineWidth", Value = 1.0 });
        }

        public override void Repair(ICommContext context)
        {
            base.Repair(context);
        }

        public void DrawLine()
        {
        }

        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            // The display offset is added per axis to the stored translation. For a translation X
            // of 2 and an offset First of 3, the line is placed at X 5.
            CBTriple<double> tr = getDisplayOffset(context);
            Welvoro.Graphics.Base.LineObject line = new Welvoro.Graphics.Base.LineObject();
            line.Name = Name;
            line.Color.Set(Color.R.Value, Color.G.Value, Color.B.Value);
            // The endpoints are copied unchanged; only the translation carries the display offset.
            line.StartPoint.X = Convert.ToDouble(X1);
            line.StartPoint.Y = Convert.ToDouble(Y1);
            line.StartPoint.Z = Convert.ToDouble(Z1);
            line.EndPoint.X = Convert.ToDouble(X2);
            line.EndPoint.Y = Convert.ToDouble(Y2);
            line.EndPoint.Z = Convert.ToDouble(Z2);
            line.LineWidth = Convert.ToDouble(LineWidth);
            line.Translation.Set(Transform.Translation.X.Value + tr.First, Transform.Translation.Y.Value + tr.Second, Transform.Translation.Z.Value + tr.Third);
            line.Scale.Set(Transform.Scale.X.Value, Transform.Scale.Y.Value, Transform.Scale.Z.Value);
            // The stored LineAxis is mapped to the graphics axis type through
            // GetGraphicsAxisDirection.
            line.Axis = GetGraphicsAxisDirection(LineAxis);
            line.TextFaces = AlignFaces.Left | AlignFaces.Top;
            // CreateObject is called on every engine update, so the line object is rebuilt each
            // time.
            CreateObject(line);
        }

        protected override List<string> getClassDefaultPropertyNames()
        {
            List<string> names = base.getClassDefaultPropertyNames();
            // These two entries are appended after the inherited names, in this order.
            names.Add("Line Width");
            names.Add("LineAxis");
            return names;
        }

        protected virtual void updateSize(ICommContext context)
        {
        }
    }
}
