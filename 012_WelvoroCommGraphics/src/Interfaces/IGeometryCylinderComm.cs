/*
 * Extends IGeometryComm with a cylinder's radius and height as DoubleComm values and an
 * AxisDirection axis.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.Comm.Graphics.Interfaces
{
    public interface IGeometryCylinderComm : IGeometryComm
    {
        DoubleComm CylinderRadius { get; }
        DoubleComm CylinderHeight { get; }
        AxisDirection CylinderAxis { get; }
    }
}
