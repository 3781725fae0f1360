/*
 * A panel proxy that allows a label, reports none of the visible, enabled, expanded, checked,
 * selected, font or colour capabilities, and returns false from shouldWarnABoutMisMatchEvents.
 */
using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Extensions;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class CustomWinProxy : PanelWinProxy
	{
		#region Properties

		public override bool CanHaveLabel { get { return true; } }
		public override bool HasVisible { get { return false; } }
		public override bool HasEnabled { get { return false; } }
		public override bool HasExpanded { get { return false; } }
		public override bool HasChecked { get { return false; } }
		public override bool HasSelected { get { return false; } }
		public override bool HasTextFont { get { return false; } }
		public override bool HasTextColor { get { return false; } }

		#endregion
	
		#region UIProxyBase Implementation

		/// <summary>
		/// Returning false switches off the mismatch warning for this proxy.
		/// </summary>
		protected override bool shouldWarnABoutMisMatchEvents()
		{
			return false;
		}
		#endregion
	}
}
