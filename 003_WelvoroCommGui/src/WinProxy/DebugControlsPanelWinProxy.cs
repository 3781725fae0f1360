/*
 * Hosts a ControlAnalyzer as this proxy's WinForms control and keeps it in step with the bound
 * data. initializeControls creates the analyzer filling its parent. Each Refresh runs the base
 * refresh, then takes the first data item for the current context and, when it is an IViewSpec,
 * has the analyzer rebuild from it.
 */
using System.Windows.Forms;
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.UserControls;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class DebugControlsPanelWinProxy : WinFormsProxy
    {
        #region Public Methods ***************************************

        public override bool CanHaveLabel { get { return false; } }

        public override bool HasVisible { get { return true; } }

        public override bool HasEnabled { get { return true; } }

        public override bool HasExpanded { get { return false; } }

        public override bool HasChecked { get { return true; } }

        public override bool HasSelected { get { return false; } }

        public override bool HasTextFont { get { return true; } }

        public override bool HasTextColor { get { return true; } }

        #endregion // Public Methods **********************************

        #region Protected Methods ***************************************

        protected override void initializeControls()
        {
            // m_control must hold a ControlAnalyzer because Refresh casts it back to that type.
            ControlAnalyzer l_gcActivity = new ControlAnalyzer();

            l_gcActivity.Dock = DockStyle.Fill;

            m_control = l_gcActivity;
        }

        #endregion // Protected Methods **********************************

        public override void Refresh()
        {
            base.Refresh();

            List<ICommBase> data = ViewSpec.GetData(ViewSpec.CurrentContext);

            // Empty data, or a first item that is not an IViewSpec, leaves the analyzer showing
            // what it last built; items after the first are never looked at.
            if (data.Count > 0)
            {
                ICommBase l_obj = data[0];

                if (l_obj is IViewSpec)
                {
                    ((ControlAnalyzer)m_control).Rebuild((IViewSpec)l_obj);
                }
            }
        }
    }
}
