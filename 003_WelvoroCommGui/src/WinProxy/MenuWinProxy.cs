#region Using Directives

using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Atoms;

#endregion // Using Directives

namespace Welvoro.Comm.Gui.WinProxy {
	/// <summary>
	/// Windows Forms <c>ContextMenuStrip</c> encapsulation class.
	/// </summary>
	public class MenuWinProxy : WinFormsProxy {

		#region Constructors
		#region Public Properties

		public override bool CanHaveLabel {
			get { return false; }
		}

		public override bool HasDocking {
			get { return true; }
		}

		public override bool HasLocation {
			get { return true; }
		}

		public override bool HasSize {
			get { return false; }
		}

		/// <summary>Indicates whether element has visible.</summary>
		/// <value>Value of read-only hasVisible property.</value>
		public override bool HasVisible {
			get { return true; }
		}

		/// <summary>Indicates whether element has enabled.</summary>
		/// <value>Value of read-only hasEnabled property.</value>
		public override bool HasEnabled {
			get { return true; }
		}

		/// <summary>Indicates whether element has expanded.</summary>
		/// <value>Value of read-only hasExpanded property.</value>
		public override bool HasExpanded {
			get { return true; }
		}

		/// <summary>Indicates whether element has checked.</summary>
		/// <value>Value of read-only hasChecked property.</value>
		public override bool HasChecked {
			get { return true; }
		}

		/// <summary>Indicates whether element has selected.</summary>
		/// <value>Value of read-only hasSelected property.</value>
		public override bool HasSelected {
			get { return true; }
		}

		/// <summary>Indicates whether element has text font.</summary>
		/// <value>Value of read-only hasTextFont property.</value>
		public override bool HasTextFont {
			get { return true; }
		}

		/// <summary>Indicates whether element has text color.</summary>
		/// <value>Value of read-only hasTextColor property.</value>
		public override bool HasTextColor {
			get { return true; }
		}

		#endregion // Public Properties
		#endregion // Constructors
		#region Methods

		/// <summary>
		/// m_control is set before base.constructControls so the base works with the context menu
		/// strip.
		/// </summary>
		protected override void constructControls() {
			ContextMenuStrip mnu = new ContextMenuStrip();

			UtilityControls.DaylightMenuRenderer.Apply(mnu);

			m_control = mnu;

			base.constructControls();
		}

		/// <summary>
		/// Opens the menu at the spec's left and top position, taken as screen coordinates.
		/// </summary>
		public override bool ActivateElement() {
            ((ContextMenuStrip)m_control).Show(new Point(ViewSpec.LeftPosition,ViewSpec.TopPosition));
            return true;
        }

		/// <summary>
		/// Only tool strip items are accepted; any other child is dropped without notice.
		/// </summary>
		public override void Add(IControlProxy child)
		{
			if(child.RawControl is ToolStripItem)
			{
				ToolStripItem wMenuChild = (ToolStripItem)child.RawControl;
				((ContextMenuStrip)RawControl).Items.Add(wMenuChild);
			}
		}
		#endregion // Methods
	}
}
