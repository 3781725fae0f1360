namespace Welvoro.Comm.Base
{
    /// <summary>
    /// How a column is sized: to its content, in pixels, as a percentage of the width, or to fill
    /// what the other columns leave.
    /// </summary>
    public enum ColumnSizeType
    {
        AutoSize,
        Absolute,
        Percent,
        Fill,
    }
}
