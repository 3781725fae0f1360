namespace Welvoro.Comm.Graphics.Interfaces
{
    /// <summary>
    /// Grid drawn over a box, with its line spacing along X and Z.
    /// </summary>
    public interface IGeometryGridComm : IGeometryComm
    {
    }
}
