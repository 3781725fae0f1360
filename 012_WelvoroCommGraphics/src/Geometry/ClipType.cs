namespace Welvoro.Comm.Graphics.Geometry
{
    public enum ClipType
    {
        /// <summary>
        /// These values say how a placed object's box is adjusted against another object: left
        /// alone, clipped on the side that moves it least, or clipped on one named side.
        /// </summary>
        DontClipOrMove,
        KeepSize, // We don't care about clipping with another object, keep our own corners and size.
        ClipAnySide, // We want to clip with the axis that moves us the least.  (find min abs(distance)).
        ClipPlusX,
        ClipPlusY,
        ClipPlusZ,
        ClipMinusX,
        ClipMinusY,
        ClipMinusZ,
        MinYMaxYOnly, // As KeepSize, against the other object's lower and upper Y alone.
        Full, // Each side held inside the other object's box: where they meet, the intersection; where they don't, laid on its nearest face.
    }
}
