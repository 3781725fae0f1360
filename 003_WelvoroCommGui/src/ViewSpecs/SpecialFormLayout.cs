/*
 * Lists two form layouts, and a default-initialized value is CancelOk, which is zero.
 */
namespace Welvoro.Comm.Gui.ViewSpecs
{
    public enum SpecialFormLayout
    {
        CancelOk,
        DoneOnly
    }
}
