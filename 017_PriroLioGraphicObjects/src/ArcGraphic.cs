/*
 * Draws a quarter of the ellipse fitted to the object's X/Y/Width/Height box, stroked in FillColor
 * at LineWidth. Draw wraps its work in a graphics container, so the rotation it applies about the
 * top-left corner is undone when the container ends.
 */
using System;
using System.Drawing;

namespace PriroLio.GraphicObjects
{
    [Serializable]
    public class ArcGraphic : ShapeGraphic
    {
        public ArcGraphic() { }

        public ArcGraphic(Color clr,int posx, int posy,int wid,int hgh) : this()
        {
            X = posx;
            Y = posy;
            FillColor = clr;
            Width = wid;
            Height = hgh;
        }

        public override void Draw(Graphics g)
        {
            System.Drawing.Drawing2D.GraphicsContainer containerMain;
            System.Drawing.Drawing2D.Matrix myMatrix;
            containerMain = g.BeginContainer();

            myMatrix = g.Transform;

            if (this.m_Rotation != 0)
            {
                myMatrix.RotateAt(
                    this.m_Rotation, new PointF((float)this.X, (float)this.Y),
                    System.Drawing.Drawing2D.MatrixOrder.Append);
                g.Transform = myMatrix;
            }

            Pen p = new Pen(FillColor, (float)LineWidth);
            // A Rotation of 360 is a full turn and leaves the arc where it was, so its only
            // visible effect is the dashed stroke.
            if (Rotation == 360)
            {
                p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
            }
            else
            {
                p.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            }

            // A start of 0 and a sweep of 90 degrees run clockwise from the box's right midpoint
            // to its bottom midpoint; checked makes a rounded edge outside int range throw
            // OverflowException.
            g.DrawArc(p,
                checked(new Rectangle(
                    (int)Math.Round(this.X),
                    (int)Math.Round(this.Y),
                    (int)Math.Round(this.Width),
                    (int)Math.Round(this.Height))), 0, 90);

            g.EndContainer(containerMain);
             
        }
    }
}
