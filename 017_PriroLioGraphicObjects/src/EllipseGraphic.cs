/*
 * Fills and outlines an ellipse inscribed in the object's box, optionally rotated about its
 * top-left corner. Every constructor funnels into the parameterless one and then into SetPosition,
 * Rotation and SetSize. Each overload given a size turns AutoSize off, while position-only ones
 * keep the base default of true. Draw sets the circle flag, which the collection's selection
 * drawing checks to trace an ellipse rather than a rectangle.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace PriroLio.GraphicObjects
{
    [Serializable]
    public class EllipseGraphic : ShapeGraphic
    {
        public EllipseGraphic() { }

        public EllipseGraphic(Point graphicPosition) : this()
        {
            SetPosition(graphicPosition);
        }

        public EllipseGraphic(int posX, int posY) : this(new Point(posX, posY)) { }

        public EllipseGraphic(Point graphicPosition, Size graphicSize)
            : this(graphicPosition)
        {
            SetSize(graphicSize);
            AutoSize = false;
        }

        public EllipseGraphic(int posX, int posY, Size graphicSize)
            : this(new Point(posX, posY), graphicSize)
        {
        }

        public EllipseGraphic(int posX, int posY, int width, int height)
            : this(new Point(posX, posY), new Size(width, height))
        {
        }

        public EllipseGraphic(Point graphicPosition, float Rotation) : this()
        {
            SetPosition(graphicPosition);
            // This goes through the base setter, so a magnitude above 360 throws
            // ArgumentOutOfRangeException during construction.
            this.Rotation = Rotation;
        }

        public EllipseGraphic(int posX, int posY, float Rotation)
            : this(new Point(posX, posY), Rotation)
        {
        }

        public EllipseGraphic(Point graphicPosition, Size graphicSize, float Rotation)
            : this(graphicPosition, Rotation)
        {
            SetSize(graphicSize);
            AutoSize = false;
        }

        public EllipseGraphic(int posX, int posY, Size graphicSize, float Rotation)
            : this(new Point(posX, posY), graphicSize, Rotation)
        {
        }

        public EllipseGraphic(
            int posX, int posY, int width, int height, float Rotation)
            : this(new Point(posX, posY), new Size(width, height), Rotation)
        {
        }

        public override void Draw(Graphics g)
        {
            GraphicsContainer containerMain;
            Matrix myMatrix;
            containerMain = g.BeginContainer();

            myMatrix = g.Transform;

            if (Rotation != 0)
            {
                myMatrix.RotateAt(Rotation, new PointF((float)X, (float)Y),
                    MatrixOrder.Append);
                g.Transform = myMatrix;
            }

            Rectangle r = checked(new Rectangle(
                    (int)Math.Round(X),
                    (int)Math.Round(Y),
                    (int)Math.Round(Width),
                    (int)Math.Round(Height)));

           
            // The fill is drawn first so that the outline drawn next stays on top of it.
            if (Fill)
            {
                g.FillEllipse(new SolidBrush(FillColor),r);
            }

                Pen p = new Pen(LineColor, (float)LineWidth);
                // As in the arc, 360 turns the shape a full circle and only switches the outline
                // to dashes.
                if (Rotation == 360)
                {
                    p.DashStyle = DashStyle.Dash;
                }
                else
                {
                    p.DashStyle = DashStyle.Solid;
                }
            
            
                g.DrawEllipse(p, r);
                g.EndContainer(containerMain);
            // Until the first Draw, the flag keeps the false set by the base constructor, so an
            // ellipse that has not yet been drawn gets a rectangular selection outline.
            circle = true;
        }
    }
}
