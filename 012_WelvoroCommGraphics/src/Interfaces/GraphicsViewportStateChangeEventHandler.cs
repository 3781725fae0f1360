/*
 * Delegate type with no parameters and no return value.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    public delegate void GraphicsViewportStateChangeEventHandler();
}
