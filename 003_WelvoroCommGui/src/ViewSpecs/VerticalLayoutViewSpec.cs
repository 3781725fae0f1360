/*
 * Makes a grid layout into a single-column layout, with NumCols 1, NumRows -1 and fixed columns.
 * It also adds a MaximumLabelWidth state value that starts at -1.
 */
using System.Collections.Concurrent;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using System.ComponentModel;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Extensions;
using System.Windows.Media.Animation;
using System.Windows;
using Welvoro.Comm.Gui.ViewSpecGroups;
using WeifenLuo.WinFormsUI.Docking;
using static System.Net.Mime.MediaTypeNames;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class VerticalLayoutViewSpec : GridLayoutViewSpec
    {
        [StateProperty(FieldTypes.Integer)]
        [Category("VerticalLayoutViewSpec")]
        [Description("")]
        public int MaximumLabelWidth { get { return m_maxLabelWidth; } set { m_maxLabelWidth = value; } }
                
        /// <summary>
        /// Starts at -1 until a width is assigned; this class only stores and returns the value.
        /// </summary>
        protected int m_maxLabelWidth = -1;

        public VerticalLayoutViewSpec()
        {
            m_type = ControlTypes.VerticalLayout;
            NumCols = 1;
            // NumRows -1 together with one fixed column sets up the single column; how -1 rows is
            // laid out is decided by GridLayoutViewSpec.
            NumRows = -1;
            ColumnsAreFixed = true;
        }       
    }
}
