/*
 * Handles the editing of one node. It exposes the original and a clone draw object, takes new
 * positions and key presses, and offers Cancel, Finish, Undo and Redo steps.
 */
using System.Windows.Forms;
using Welvoro.CoolSim.Forms.CanvasCtrl.Utils;

namespace Welvoro.CoolSim.Forms.CanvasCtrl
{
    public interface INodePoint
    {
        IDrawObject GetClone();

        IDrawObject GetOriginal();

        void Cancel();

        void Finish();

        void SetPosition(UnitPoint pos);

        void Undo();

        void Redo();

        void OnKeyDown(ICanvas canvas, KeyEventArgs e);
    }
}
