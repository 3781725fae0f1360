/*
 * Declares a tool tip view spec with one boolean state property, ForceUndock, which is false until
 * set; the constructor only sets the control type to ToolTip.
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
    public class ToolTiplViewSpec : NodeViewSpec
    {
        /// <summary>
        /// The StateProperty attribute with FieldTypes.Boolean marks this flag as part of the
        /// spec's boolean state.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool ForceUndock { get { return m_forceUndock; } set { m_forceUndock = value; } }

        private bool m_forceUndock;

        public ToolTiplViewSpec()
        {
            m_type = ControlTypes.ToolTip;
        }
    }
}
