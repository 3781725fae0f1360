/*
 * Gives its implementer a single method for receiving a hint text.
 */
namespace Welvoro.CoolSim.Forms.CanvasCtrl
{
    public interface IEditToolOwner
    {
        void SetHint(string text);
    }
}
