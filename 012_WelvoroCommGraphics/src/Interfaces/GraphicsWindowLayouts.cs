/*
 * Seven window arrangements: one window, two windows split horizontally or vertically, or four
 * three-window layouts.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    public enum GraphicsWindowLayouts
    {
        OneWindow,
        TwoWindowsHorizontal,
        TwoWindowsVertical,
        ThreeWindowsHVV,
        ThreeWindowsVVH,
        ThreeWindowsVHH,
        ThreeWindowsHHV
    }
}
