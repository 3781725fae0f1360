/*
 * Describes a snap location in unit coordinates, together with its owning draw object and its
 * bounding rectangle, and draws itself on a canvas.
 */
using System.Drawing;
using Welvoro.CoolSim.Forms.CanvasCtrl.Utils;

namespace Welvoro.CoolSim.Forms.CanvasCtrl
{
    public interface ISnapPoint
    {
        IDrawObject Owner { get; }

        UnitPoint SnapPoint { get; }

        RectangleF BoundingRect { get; }

        void Draw(ICanvas canvas);
    }
}
