/*
 * A node view spec whose control type is set to ObjectItemInfoPanel.
 */
namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class ObjectItemViewSpec : NodeViewSpec
    {
        public ObjectItemViewSpec()
        {
            this.m_type = Gui.Interfaces.ControlTypes.ObjectItemInfoPanel;
        }
    }
}
