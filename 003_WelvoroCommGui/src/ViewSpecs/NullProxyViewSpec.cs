/*
 * Marks a node spec as having no control by setting its control type to NoControl.
 */
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class NullProxyViewSpec : NodeViewSpec
    {
        public NullProxyViewSpec()
        {
            m_type = ControlTypes.NoControl;
        }
    }
}
