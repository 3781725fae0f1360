/*
 * A string view spec that uses the Search control type and adds a ShowLabel state property, which
 * defaults to true.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class SearchViewSpec : StringViewSpec
    {
        [StateProperty(FieldTypes.Boolean), Category("SearchViewSpec"), Description("")]
        public virtual bool ShowLabel
        {
            get { return m_showLabel; }
            set { m_showLabel = value; }
        }
        /// <summary>
        /// ShowLabel stays true unless saved state or a caller turns it off.
        /// </summary>
        private bool m_showLabel = true;

        public SearchViewSpec()
        {
            m_type = ControlTypes.Search;
        }
    }
}
