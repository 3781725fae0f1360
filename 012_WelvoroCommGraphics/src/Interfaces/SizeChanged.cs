/*
 * Signature for size-change handlers: the changed axis and its previous value.
 */
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.Comm.Graphics.Interfaces
{
    public delegate void SizeChanged(AxisDirection axis, double oldValue);
}
