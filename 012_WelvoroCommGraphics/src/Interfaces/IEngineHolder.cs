/*
 * Contract for objects exposing an IGraphicsEngineWithEvents through GraphicsEngine.
 */
using Welvoro.Graphics.Interfaces;

namespace Welvoro.Comm.Graphics.Interfaces
{
    public interface IEngineHolder
    {
        IGraphicsEngineWithEvents GraphicsEngine { get; }
    }
}
