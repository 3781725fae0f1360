/*
 * A node view spec whose only role is to use the Separator control type.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class SeparatorViewSpec : NodeViewSpec
    {
        public SeparatorViewSpec()
        {
            m_type = ControlTypes.Separator;
        }
    }
}
