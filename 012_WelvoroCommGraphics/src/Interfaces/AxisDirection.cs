/*
 * Six axis directions: positive X, Y, Z and their negatives.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    public enum AxisDirection
    {
        X,
        Y,
        Z,
        NegativeX,
        NegativeY,
        NegativeZ
    }
}
