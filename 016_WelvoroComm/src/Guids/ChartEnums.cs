/*
 * Chart options for alignment, fill, line style, marker and chart type.
 */
namespace Welvoro.Comm.Guids
{
    public enum ChartAlignments { LeftOrTop, RightOrBottom, Left, Right, Top, Bottom, Center }

    public enum ChartFillTypes { None, Solid, Brush, GradientByX, GradientByY, GradientByZ, GradientByColorValue }

    public enum ChartLineStyles { Solid, Dash, Dot, DashDot, DashDotDot, Custom }

    /// <summary>
    /// Square, not None, is 0, so a marker left at its default is a square; None is last, at 10.
    /// </summary>
    public enum ChartMarkerTypes { Square, Diamond, Triangle, Circle, XCross, Plus, Star, TriangleDown, HDash, VDash, None }

    public enum ChartTypes { Line, Bar, Pie }
}
