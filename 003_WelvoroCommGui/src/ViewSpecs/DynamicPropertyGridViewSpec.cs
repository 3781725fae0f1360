using DynamicTypeDescriptor;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Provides a class to create an Dynamic Property Grid.
    /// </summary>
    public class DynamicPropertyGridViewSpec : NodeViewSpec
    {
        /// <summary>
        /// Defaults to false, so the grid stays within its container unless state sets ForceUndock.
        /// </summary>
        private bool m_forceUndock = false;
        /// <summary>
        /// If true, the DynamicPropertyGridViewSpec is forced to undock from container limits.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool ForceUndock
        {
            get { return m_forceUndock; }
            set { m_forceUndock = value; }
        }
        
        /// <summary>
        /// Provides a constructor.
        /// </summary>
        public DynamicPropertyGridViewSpec()
        {
            // Only the control type is set here; ForceUndock keeps its false default until state
            // assigns it.
            m_type = ControlTypes.DynamicPropertyGrid;
        }
    }
}
