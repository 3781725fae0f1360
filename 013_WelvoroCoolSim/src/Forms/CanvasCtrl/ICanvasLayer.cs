/*
 * Describes a named layer of draw objects that draws itself within a unit rectangle and offers a
 * snap point near a unit position. Enabled can be set, while Visible can only be read.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.CoolSim.Forms.CanvasCtrl.Utils;

namespace Welvoro.CoolSim.Forms.CanvasCtrl
{
    public interface ICanvasLayer
    {
        string Id { get; }

        IEnumerable<IDrawObject> Objects {  get; }

        bool Enabled { get; set; }

        bool Visible { get; }

        void Draw(ICanvas canvas, RectangleF unitrect);

        ISnapPoint SnapPoint(ICanvas canvas, UnitPoint point, List<IDrawObject> otherobj);
    }
}
