using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace PriroLio.GraphicObjects
{
    [Serializable]
    public class RectangleGraphic : ShapeGraphic
    {
        public RectangleGraphic() { }

        /// <summary>
        /// Sets the float position and size via the properties, so fractions of a unit are kept;
        /// the given size stays (AutoSize off).
        /// </summary>
        public RectangleGraphic(double posX, double posY, double width, double height) : this()
        {
            X = posX;
            Y = posY;
            Width = width;
            Height = height;
            AutoSize = false;
        }

        /// <summary>
        /// Draws the rectangle rotated about its top-left corner, filling first so the outline
        /// lies over the fill. As for ellipses, a rotation of exactly 360 gives a dashed outline.
        /// </summary>
        public override void Draw(Graphics g)
        {
            GraphicsContainer containerMain = g.BeginContainer();
            Matrix myMatrix = g.Transform;

            if (Rotation != 0)
            {
                myMatrix.RotateAt(Rotation, new PointF((float)X, (float)Y), MatrixOrder.Append);
                g.Transform = myMatrix;
            }

            RectangleF r = new RectangleF((float)X, (float)Y, (float)Width, (float)Height);

            if (Fill)
            {
                g.FillRectangle(new SolidBrush(FillColor), r);
            }

            Pen p = new Pen(LineColor, (float)LineWidth);
            p.DashStyle = Rotation == 360 ? DashStyle.Dash : DashStyle.Solid;
            g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height);

            g.EndContainer(containerMain);
        }
    }
}
