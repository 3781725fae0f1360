/*
 * Declares a transform property container: translation and scale triplets, a rotation axis with
 * its angle, and a method that adds the transform to a GraphicsObject.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Graphics.Base;

namespace Welvoro.Comm.Graphics.Interfaces
{
    public interface ITransformComm : IPropertyContainerComm
    {
        TripletComm Translation { get; }
        TripletComm Scale { get; }

        TripletComm Axis { get; }
        DoubleComm Angle { get; }
        void AddToGraphicsObject(GraphicsObject go);
    }
}
