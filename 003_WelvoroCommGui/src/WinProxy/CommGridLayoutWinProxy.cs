/*
 * Lays out child proxies as rows of a CommGridLayout that fills its parent. Each child adds one
 * row, holding its label when it has one and its control, and the child is reset after it is
 * placed.
 */
using System.Drawing.Design;
using System.Windows.Forms;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;
using Guids = Welvoro.Comm.Guids;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class CommGridLayoutWinProxy : Extensions.WinFormsProxy
    {
        private CommGridLayout m_commGridLayout;

        #region Proxy

        #region Proxy Properties

        public override bool CanHaveLabel { get { return false; } }
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return false; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        #endregion 
        #region Proxy Methods

        protected override void constructControls()
        {
            m_commGridLayout = new CommGridLayout();
            m_control = m_commGridLayout;

            base.constructControls();
        }

        protected override void initializeControls()
        {
            m_commGridLayout.Dock = DockStyle.Fill;
            // The name is "GridLayout: " followed by the spec name, e.g. "GridLayout: Settings".
            m_commGridLayout.Name = "GridLayout: " + ViewSpec.Name;
            base.initializeControls();
        }

        public override void Add(IControlProxy child)
        {
            base.Add(child);

            Control label = null;
            Control control = null;

            CommGridLayout grid = (CommGridLayout)m_control;
            // A label is used only when the child allows labels and its raw label is a Control.
            // Otherwise the row's label cell is given null.
            if(child.CanHaveLabel && grid != null && child.RawLabel != null && child.RawLabel is Control)
            {
                label = (Control)child.RawLabel;
            }
            if (grid != null && child.RawControl != null && child.RawControl is Control)
            {
                control = (Control)child.RawControl;
            }

            // Every row gets an absolute height of 22, even when the label or control is null.
            grid.AddRow(label, control, SizeType.Absolute, 22.0f);

            if (label != null)
            {
                // The label's top margin is 6 while the other sides are 3, which moves its text
                // down inside the fixed-height row.
                label.Margin = new Padding(3,6,3,3);
            }

            // Reset runs only after the child's controls are in the grid.
            child.Reset();
        }
        #endregion
        #endregion

    }
}
