/*
 * Sets out the contract for a drawable, editable object: hit tests by point or rectangle, drawing
 * and bounds, mouse and key handling, node editing, snapping, moving by an offset, cloning and a
 * text summary. All positions arrive as UnitPoint values, with the canvas passed in so the object
 * can convert to screen units.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.CoolSim.Forms.CanvasCtrl.Utils;

namespace Welvoro.CoolSim.Forms.CanvasCtrl
{
    /// <summary>
    /// Done is 0 and so the default. OnMouseDown returns one of these three values, telling its
    /// caller whether input for the object carries on.
    /// </summary>
    public enum eDrawObjectMouseDown { Done, DoneRepeat, Continue }

    public interface IDrawObject
    {
        string Id { get; }

        IDrawObject Clone();

        bool PointInObject(ICanvas canvas, UnitPoint point);

        bool ObjectInRectangle(ICanvas canvas, RectangleF rect, bool anyPoint);

        UnitPoint RepeatStartingPoint { get; }

        void Draw(ICanvas canvas, RectangleF unitrect);

        RectangleF GetBoundingRect(ICanvas canvas);

        void OnMouseMove(ICanvas canvas, UnitPoint point);

        eDrawObjectMouseDown OnMouseDown(ICanvas canvas, UnitPoint point, ISnapPoint snappoint);

        void OnMouseUp(ICanvas canvas, UnitPoint point, ISnapPoint snappoint);

        void OnKeyDown(ICanvas canvas, KeyEventArgs e);

        INodePoint NodePoint(ICanvas canvas, UnitPoint point);

        ISnapPoint SnapPoint(ICanvas canvas, UnitPoint point, System.Collections.Generic.List<IDrawObject> otherobj, Type[] runningsnaptypes, Type usersnaptype);

        void Move(UnitPoint offset);

        string GetInfoAsString();
    }
}
