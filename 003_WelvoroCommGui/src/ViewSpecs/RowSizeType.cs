/*
 * Lists three row sizing modes, and an unset value defaults to AutoSize, which is zero.
 */
namespace Welvoro.Comm.Gui.ViewSpecs
{
    public enum RowSizeType
    {
        AutoSize,
        Absolute,
        Percent
    } 
}
