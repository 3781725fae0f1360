using System.Windows.Forms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Exec;
using Welvoro.Comm.IO;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Fabrics;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Compress;
using Welvoro.Comm.Specs;

using Welvoro.Comm.Gui.Interfaces;

using Ai.Control;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Layout node that selects the flow layout control type and adds no behaviour of its own.
    /// </summary>
    public class FlowLayoutViewSpec : NodeViewSpec
    {
        public FlowLayoutViewSpec()
        {
            m_type = ControlTypes.Flowlayout;
        }
    }
}
