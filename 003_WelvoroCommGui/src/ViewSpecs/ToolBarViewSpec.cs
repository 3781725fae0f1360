/*
 * Sets up a tool bar spec docked to the top, with no margins, padding of 2 on every side and
 * position 0,0. It also keeps a small-size state flag.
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
using System.ComponentModel;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Extensions;
using static System.Net.Mime.MediaTypeNames;
using Welvoro.Comm.Gui.ViewSpecGroups;


namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class ToolBarViewSpec : NodeViewSpec
    {        
        [Description("If true, this object is selected.")]
        [Category("DocumentComm")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsSmallSize
        {
            get { return m_isSmallSize; }
            set
            {
                m_isSmallSize = value;
            }
        }

        /// <summary>
        /// Defaults to true, so a tool bar is small unless IsSmallSize is set to false.
        /// </summary>
        private bool m_isSmallSize = true;

        public ToolBarViewSpec()
        {
            m_type = ControlTypes.Toolbar;
            Dock = AlignmentTypes.DockTop;
            // The chained assignment sets all four margins to 0; the next line does the same for
            // padding with 2.
            TopMargin = BottomMargin = RightMargin = LeftMargin = 0;
            TopPadding = BottomPadding = RightPadding = LeftPadding = 2;
            TopPosition = LeftPosition = 0;
        }
    }
}
