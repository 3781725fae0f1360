/*
 * Lists the nine placement choices that IGeometryComm.DoPlacementReadjustment accepts as its
 * insertMtd argument.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    public enum ObjectInsertPlacementAdjustment
    {
        Center,
        UpperLeft,
        CenterLeft,
        BottomLeft,
        UpperMiddle,
        LowerMiddle,
        UpperRight,
        CenterRight,
        LowerRight
    }
}
