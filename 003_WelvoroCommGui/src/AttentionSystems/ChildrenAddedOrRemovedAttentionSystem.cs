/*
 * Adds nothing to ApplicationAttentionSystem; only its distinct type sets it apart.
 */
namespace Welvoro.Comm.Gui.AttentionSystems
{
    using Comm.Extensions;


    public class ChildrenAddedOrRemovedAttentionSystem : ApplicationAttentionSystem
    {
    }
}
