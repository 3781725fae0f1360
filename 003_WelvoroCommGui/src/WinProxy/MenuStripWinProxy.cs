/*
 * Wraps a Windows Forms MenuStrip as a proxy element that holds top-level menu entries.
 * constructControls creates the strip. initializeControls names it, labels it, applies the shared
 * menu renderer and, when the main application's root control is a Form, registers it as that
 * form's MainMenuStrip. Add hands each child to the base class and then places any ToolStripItem
 * child, separators included, on the strip.
 */
#region Using Directives

using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;

#endregion // Using Directives

namespace Welvoro.Comm.Gui.WinProxy {
	/// <summary>
	/// Windows Forms <c>MenuStrip</c> encapsulation class.
	/// </summary>
	public class MenuStripWinProxy : WinFormsProxy {

		#region Constructors
		#region Private Data Members

		/// <summary>Cast to a grapahical reference.</summary>
		private MenuStrip m_menuStrip;

		#endregion // Private Data Members
		#region Public Properties

		/// <summary>
		/// The strip reports no location, size or docking, and it cannot take a label.
		/// </summary>
		public override bool HasLocation {
			get { return false; }
		}

		public override bool HasSize {
			get { return false; }
		}

		public override bool HasDocking {
			get { return false; }
		}

		public override bool CanHaveLabel {
			get { return false; }
		}

		public override bool HasVisible {
			get { return true; }
		}

		public override bool HasEnabled {
			get { return true; }
		}

		public override bool HasExpanded {
			get { return false; }
		}

		public override bool HasChecked {
			get { return false; }
		}

		public override bool HasSelected {
			get { return false; }
		}

		public override bool HasTextFont {
			get { return true; }
		}

		public override bool HasTextColor {
			get { return true; }
		}

		#endregion // Public Properties
		#endregion // Constructors
		#region Methods

		/// <summary>
		/// Unlike the menu item proxy, the base class runs here before the strip is created and
		/// assigned to m_control.
		/// </summary>
		protected override void constructControls() {
			base.constructControls();
			m_menuStrip = new MenuStrip();
			m_control = m_menuStrip;
		}

		protected override void initializeControls() {
			this.m_menuStrip.Location = new System.Drawing.Point(0, 0);
			this.m_menuStrip.Name = ViewSpec.Name;
			this.m_menuStrip.TabIndex = 0;
			this.m_menuStrip.Text = ViewSpec.Label;
			UtilityControls.DaylightMenuRenderer.Apply(m_menuStrip);
			ViewSpecs.ApplicationViewSpec apSpec = (Welvoro.Comm.Gui.ViewSpecs.ApplicationViewSpec)ViewSpec.CurrentContext.CurrentMainApplication.AppSpec;
			// Only a Form root gets the strip as its MainMenuStrip; for any other root control
			// this step is skipped.
			if (apSpec.ControlProxy.RawControl is Form)
			{
				((Form)apSpec.ControlProxy.RawControl).MainMenuStrip = this.m_menuStrip;
			}
			
		}

		/// <summary>
		/// Activating the strip performs no action and always reports success.
		/// </summary>
		public override bool ActivateElement() {
			return true;
		}

		/// <summary>
		/// Children whose control is not a ToolStripItem reach only the base Add and are not placed
		/// on the strip.
		/// </summary>
		public override void Add(IControlProxy child)
		{
			base.Add(child);
			if (child.RawControl is ToolStripSeparator)
			{
				ToolStripSeparator menuChild = (ToolStripSeparator)child.RawControl;
				((MenuStrip)RawControl).Items.Add (menuChild);
			}
			else
					if (child.RawControl is ToolStripItem)
                    {
				ToolStripItem menuChild = (ToolStripItem)child.RawControl;
				((MenuStrip)RawControl).Items.Add(menuChild);
			}
		}
		#endregion // Methods
	}
}
