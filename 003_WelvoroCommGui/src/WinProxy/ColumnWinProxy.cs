/*
 * Proxy for a column layout that overrides child adding and control initialization with empty
 * methods, so it places no children and skips the base initialization. Every other behavior comes
 * from LayoutWinProxy.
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

using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;

using Guids = Welvoro.Comm.Guids;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class ColumnWinProxy : LayoutWinProxy
    {
        #region Attributes

        #endregion

        #region Proxy

        #region Proxy Properties

        public override bool CanHaveLabel { get { return true; } }
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return false; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        #endregion
        #region Proxy Methods

        /// <summary>
        /// Empty, so base.initializeControls is not run for this proxy.
        /// </summary>
        protected override void initializeControls()
        {
        }

        #region Structure

        /// <summary>
        /// Children handed to this proxy are not recorded or attached to any control.
        /// </summary>
        public override void Add(IControlProxy child)
        {
        }

 
        #endregion


        #endregion

        #endregion


    }

}
