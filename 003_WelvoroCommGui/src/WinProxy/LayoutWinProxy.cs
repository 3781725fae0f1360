/*
 * Base proxy for layout containers. Adding a child registers it through the base class, then
 * places the child's label control and then its own control into the container's Controls, so the
 * label comes first. Mouse events and layout suspension are reported as supported.
 */
using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Extensions;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class LayoutWinProxy : WinFormsProxy
	{
		public override bool CanHaveLabel
		{
			get { return true; }
    }
		public override bool HasVisible
		{
			get { return true; }
    }
		public override bool HasEnabled
		{
			get { return true; }
    }
		public override bool HasExpanded
		{
			get { return false; }
    }
		public override bool HasChecked
		{
			get { return false; }
    }
		public override bool HasSelected
		{
			get { return false; }
    }
		public override bool HasTextFont
		{
			get { return false; }
    }
		public override bool HasTextColor
		{
			get { return false; }
    }
		public override bool HasMouseEvents
		{
			get { return true; }
    }

    public override bool CanSuspendLayoutUpdates { get => true; }

		protected override void constructControls()
		{
      base.constructControls();

		}

		public override void Add(IControlProxy child)
		{
			base.Add(child);

			// Top-level children, and children added while there is no container object, are
			// registered but not placed into any control.
			if (GetContainerObject() != null && !child.IsTopLevelObject())
			{
				Control ctrl = (Control) GetContainerObject();
				// Nested layouts and children that can't have a label get no separate label
				// control here.
				if (!(child is LayoutWinProxy) && child.CanHaveLabel)
				{
					if (child.RawLabel is Control)
					{
						Control childLabel = (Control) child.RawLabel;
						ctrl.Controls.Add(childLabel);
					}
				}
				if (child.GetAddableObject() != null)
				{
					if (child.GetAddableObject() is Control)
					{
						Control childCtrl = (Control) child.GetAddableObject();
						ctrl.Controls.Add(childCtrl);
					}
				}

			}
		}
  }
}
