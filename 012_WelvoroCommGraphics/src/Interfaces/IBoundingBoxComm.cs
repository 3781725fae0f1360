/*
 * Container contract exposing a box's minimum and maximum corners as getter-only triplet
 * properties.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Interfaces
{
    public interface IBoundingBoxComm : IContainerComm
    {
        TripletComm MinCorner { get; }
        TripletComm MaxCorner { get; }
    }
}
