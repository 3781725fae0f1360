/*
 * Makes a node view spec a single tab by setting its control type to Tab in the constructor, and
 * adds no state or behaviour of its own beyond NodeViewSpec.
 */
using System.Collections.Concurrent;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Extensions;
using static System.Net.Mime.MediaTypeNames;
using Welvoro.Comm.Gui.ViewSpecGroups;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class TabViewSpec : NodeViewSpec
    {
        public TabViewSpec()
        {
            m_type = ControlTypes.Tab;
        }
    }
}
