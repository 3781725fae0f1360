/*
 * Declares the flow-layout container spec, a NodeViewSpec whose only change is selecting the
 * Flowlayout control type in its constructor.
 */
using System.Windows.Forms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Specs;

using Welvoro.Comm.Gui.Interfaces;


namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class FlowLayoutViewSpec : NodeViewSpec
    {
        public FlowLayoutViewSpec()
        {
            m_type = ControlTypes.Flowlayout;
        }
    }
}
