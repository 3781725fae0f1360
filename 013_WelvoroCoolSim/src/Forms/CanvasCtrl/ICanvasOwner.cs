/*
 * Lets its implementer be told of a unit position and of a snap point, through one setter each.
 */
using Welvoro.CoolSim.Forms.CanvasCtrl.Utils;

namespace Welvoro.CoolSim.Forms.CanvasCtrl
{
    public interface ICanvasOwner
    {
        void SetPositionInfo(UnitPoint unitpos);

        void SetSnapInfo(ISnapPoint snap);
    }
}
