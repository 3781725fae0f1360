using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace PriroLio.GraphicObjects
{
    /// <summary>
    /// A straight line from (X, Y) to (X + Width, Y + Height). Width or Height is 0 for the
    /// horizontal and vertical lines that DrawSelectedObject outlines as a band.
    /// </summary>
    [Serializable]
    public class LineGraphic : ShapeGraphic
    {
        public LineGraphic()
        {
            line = true;
        }

        public LineGraphic(double x1, double y1, double x2, double y2, double lineWidth, Color lineColor) : this()
        {
            X = x1;
            Y = y1;
            Width = x2 - x1;
            Height = y2 - y1;
            AutoSize = false;
            LineWidth = lineWidth;
            LineColor = lineColor;
        }

        public override void Draw(Graphics g)
        {
            GraphicsContainer containerMain = g.BeginContainer();
            Matrix myMatrix = g.Transform;

            if (Rotation != 0)
            {
                myMatrix.RotateAt(Rotation, new PointF((float)X, (float)Y), MatrixOrder.Append);
                g.Transform = myMatrix;
            }

            Pen p = new Pen(LineColor, (float)LineWidth);
            p.DashStyle = Rotation == 360 ? DashStyle.Dash : DashStyle.Solid;
            g.DrawLine(p, (float)X, (float)Y, (float)(X + Width), (float)(Y + Height));

            g.EndContainer(containerMain);
        }
    }
}
