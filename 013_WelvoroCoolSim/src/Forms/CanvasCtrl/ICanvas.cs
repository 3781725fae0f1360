/*
 * Abstracts a drawing surface that works in unit coordinates. The ToScreen and ToUnit pairs
 * convert between UnitPoint values and screen pixels. Drawing goes through CreatePen, DrawLine and
 * DrawRect, and Invalidate requests a repaint.
 */
using System.Drawing;
using Welvoro.CoolSim.Forms.CanvasCtrl.Utils;

namespace Welvoro.CoolSim.Forms.CanvasCtrl
{
    public interface ICanvas
    {
        IDrawObject CurrentObject { get; }

        Rectangle ClientRectangle { get; }

        System.Drawing.Graphics Graphics { get; }

        UnitPoint ScreenTopLeftToUnitPoint();

        UnitPoint ScreenBottomRightToUnitPoint();

        PointF ToScreen(UnitPoint unitpoint);

        float ToScreen(double unitvalue);

        double ToUnit(float screenvalue);

        UnitPoint ToUnit(PointF screenpoint);

        void Invalidate();

        Pen CreatePen(Color color, float unitWidth);

        void DrawLine(ICanvas canvas, Pen pen, UnitPoint p1, UnitPoint p2);

        void DrawRect(ICanvas canvas, Pen pen, double width, double height);
    }
}
