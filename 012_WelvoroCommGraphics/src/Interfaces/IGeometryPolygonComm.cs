/*
 * Extends IGeometryComm with an extruded outline: extrusion length and axis, an outline color, and
 * three vertex lists (plain, absolute and normalized) held as PairCommListComm. Five
 * context-taking update methods cover each list, and two of them name the absolute or normalized
 * list as the source for Vertices.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.Comm.Graphics.Interfaces
{
    public interface IGeometryPolygonComm : IGeometryComm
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
