/*
 * A group spec whose constructor only sets the control type to MenuStrip, so its children are
 * handled the way GroupViewSpec handles them.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;

using Welvoro.Comm.Context;
using Welvoro.Comm.Base;

using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs {
    public class MenuStripViewSpec : GroupViewSpec {
        public MenuStripViewSpec() : base() {
            m_type = Welvoro.Comm.Gui.Interfaces.ControlTypes.MenuStrip;
        }
    }
}
