/*
 * Declares the same members as IGeometryPolygonComm: extrusion length and axis, outline color, and
 * plain, absolute and normalized PairCommListComm vertex lists. It also has the five
 * context-taking update methods. The two interfaces are unrelated types, so code written against
 * one cannot accept the other.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.Comm.Graphics.Interfaces
{
    public interface IGeometrySurfaceComm : IGeometryComm
    {
        DoubleComm ExtrusionLength { get; }
        AxisDirection ExtrusionAxis { get; }

        ColorComm OutlineColor { get; }

        PairCommListComm Vertices { get; }
        PairCommListComm AbsoluteVertices { get; }
        PairCommListComm NormalizedVertices { get; }

        void UpdateAbsoluteVertices(ICommContext context);

        void UpdateNormalizedVertices(ICommContext context);

        void UpdateVertices(ICommContext context);

        void UpdateVerticesFromAbsolute(ICommContext context);

        void UpdateVerticesFromNormalized(ICommContext context);
    }
}
