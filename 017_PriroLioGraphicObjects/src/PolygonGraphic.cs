using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace PriroLio.GraphicObjects
{
    /// <summary>
    /// A closed polygon through pts. The pen's colour and width become LineColor and LineWidth,
    /// since a Pen cannot be saved with the design. X and Y stay as they are; the shape is
    /// placed, hit-tested and moved by its points.
    /// </summary>
    [Serializable]
    public class PolygonGraphic : ShapeGraphic
    {
        public PolygonGraphic()
        {
            polygon = true;
        }

        public PolygonGraphic(Pen outline, PointF[] points) : this()
        {
            LineColor = outline.Color;
            LineWidth = outline.Width;
            pts = points;
        }

        public override void Draw(Graphics g)
        {
            if (pts == null || pts.Length < 2)
            {
                return;
            }

            if (Fill)
            {
                g.FillPolygon(new SolidBrush(FillColor), pts);
            }

            Pen p = new Pen(LineColor, (float)LineWidth);
            p.DashStyle = Rotation == 360 ? DashStyle.Dash : DashStyle.Solid;
            g.DrawPolygon(p, pts);
        }
    }
}
