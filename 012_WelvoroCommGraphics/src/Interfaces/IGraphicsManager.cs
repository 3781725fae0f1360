/*
 * Holds a graphics window's layout, docked state and toolbar visibility setting.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    public interface IGraphicsManager
    {
        GraphicsWindowLayouts Layout { get; set; }

        bool IsDocked { get; set; }

        bool ShowToolbar { get; set; }
    }
}
