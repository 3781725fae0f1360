/*
 * Extends IGeometryComm with a line's two end points as separate X, Y and Z DoubleComm values,
 * plus a line width.
 */
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Graphics.Interfaces
{
    public interface IGeometryLineComm : IGeometryComm
    {
        DoubleComm X1 { get; }
        DoubleComm X2 { get; }

        DoubleComm Y1 { get; }
        DoubleComm Y2 { get; }

        DoubleComm Z1 { get; }
        DoubleComm Z2 { get; }
        DoubleComm LineWidth { get; }
    }
}
