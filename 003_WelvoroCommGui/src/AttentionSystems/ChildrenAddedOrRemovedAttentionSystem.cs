namespace Welvoro.Comm.Gui.AttentionSystems
{
    using Extensions;


    /// <summary>
    /// Adds no members; the distinct type alone tells this attention system apart.
    /// </summary>
    public class ChildrenAddedOrRemovedAttentionSystem : ApplicationAttentionSystem
    {
    }
}
