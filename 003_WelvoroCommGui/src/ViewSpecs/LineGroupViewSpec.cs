using System;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// A vertical layout that can draw a border around its children.
    /// </summary>
    public class LineGroupViewSpec : VerticalLayoutViewSpec
    {
        private bool m_showBorder;
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool ShowBorder
        {
            get { return m_showBorder; }
            set { m_showBorder = value; }
        }

        public LineGroupViewSpec()
        {
            m_type = ControlTypes.LineGroup;
            // Rows are stacked vertically, so horizontal scrolling is turned off.
            HideHorizontalScroll = true;
            // The group takes its row's width, as its proxy docks its box and panel to fill;
            // without a dock of its own the spec's None would undo that.
            Dock = AlignmentTypes.DockFill;
        }
    }    
}
