/*
 * Wraps a menu entry as a ToolStripMenuItem for the proxy framework and ties its state and clicks
 * to the item's view spec. constructControls builds the item, styles it unless it sits under a
 * toolbar, and hooks the owning drop-down so AvailableWhen and CheckedWhen are re-evaluated each
 * time the menu opens. Dynamic specs get a drop-down that is rebuilt from the current context on
 * every opening. initializeControls then sets the image, display style and shortcut text. A click,
 * once AttachEvents has run, goes through ActivateElement, which reports the item as checked at a
 * screen point next to it.
 */
#region Using Directives

using Welvoro.Comm.Base;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.ViewSpecs;

#endregion // Using Directives

namespace Welvoro.Comm.Gui.WinProxy {
	/// <summary>
	/// Windows Forms <c>MenuItem</c> or <c>ToolStripMenuItem</c> encapsulation class.
	/// </summary>
	public class MenuItemWinProxy : WinFormsProxy {


		#region Constructors
		#region Private Data Members

		/// <summary>Cast to a grapahical reference.</summary>
		private ToolStripMenuItem m_toolMenuItem;
		/// <summary>Flag to indicate if MenuItem events are attached.</summary>
		private bool m_isMenuItemAttached;
		/// <summary>
		/// Re-entrancy guard for ActivateElement: while FireChecked runs, a nested activation
		/// returns true without firing again.
		/// </summary>
		private bool m_activating = false;

		#endregion // Private Data Members
		#region Public Properties

		/// <summary>Debugging information.</summary>
		[Category("DEBUG"),
			Description("Debugging information.")]
		public bool IsMenuItemAttached {
			get { return m_isMenuItemAttached; }
		}

		/// <summary>
		/// HasChecked is always true here, so a MenuItem or ToolStripMenuItem control supplies the
		/// value; any other control falls back to the base value. The setter stores the base value
		/// first and then mirrors it onto the control.
		/// </summary>
		public override bool Checked {
			get {
				bool rtn = base.Checked;
				if (HasChecked && RawControl is MenuItem !=false)
				{
					rtn = ((MenuItem)RawControl).Checked;
				}
				else if (HasChecked && RawControl is ToolStripMenuItem != false)
				{
					rtn = ((ToolStripMenuItem)RawControl).Checked;
				}
				return rtn;
			}

			set {
				base.Checked = value;
				if (HasChecked && RawControl is MenuItem !=false)
				{
					((MenuItem)RawControl).Checked = value;
				}
				else if (HasChecked && RawControl is ToolStripMenuItem != false)
				{
					((ToolStripMenuItem)RawControl).Checked = value;
				}
			}
		}

		/// <summary>Indicates whether element CAN have a label.</summary>
		/// <value>Value of read-only canHaveLabel property.</value>
		public override bool CanHaveLabel {
			get { return true; }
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
			get { return false; }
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
		/// Every branch builds a ToolStripMenuItem and stores it both as m_toolMenuItem and as the
		/// generic m_control before base.constructControls runs, so the later steps and overrides
		/// can rely on m_toolMenuItem.
		/// </summary>
		protected override void constructControls() {
			MenuViewSpec parenet;
			parenet = ViewSpec.GetCommParent<MenuViewSpec>();

		

			ToolBarViewSpec parent;
			parent = ViewSpec.GetCommParent<ToolBarViewSpec>();

			//Response for toolbar menus
			if (parent != null)
			{
				MenuItemViewSpec itemSpec = (MenuItemViewSpec)ViewSpec;
				m_toolMenuItem = new ToolStripMenuItem();
				m_control = m_toolMenuItem;
			}
			else if (parenet != null )
			{
				m_toolMenuItem = new ToolStripMenuItem();
				m_control = m_toolMenuItem;
			}
			else
			{
				m_toolMenuItem = new ToolStripMenuItem();
				m_control = m_toolMenuItem;
			}
			//apply default styling if this should be a top separated menu
			if (ViewSpec.GetCommParent<ToolBarViewSpec>() == null)
			{
				// Items under a toolbar keep the toolbar's look. The flag is true only when the
				// direct parent spec is a MenuStripViewSpec, which marks a top-level menu entry.
				UtilityControls.DaylightMenuRenderer.StyleItem(m_toolMenuItem, ViewSpec.Parent is MenuStripViewSpec);
			}

			if (((MenuItemViewSpec)ViewSpec).AvailableWhen != null || ((MenuItemViewSpec)ViewSpec).CheckedWhen != null)
			{
				ToolStripDropDown watched = null;
				// The Opening handler sits on the owning drop-down, not on the item. When the
				// owner changes, the old subscription is dropped first so a moved item stops
				// reacting to its former menu. 'watched' lives in the closure to remember that
				// owner.
				m_toolMenuItem.OwnerChanged +=
						delegate(object a, EventArgs b)
						{
							if ((watched != null))
							{
								watched.Opening -= updateAvailable;
							}
							watched = m_toolMenuItem.Owner as ToolStripDropDown;
							if ((watched != null))
							{
								watched.Opening += updateAvailable;
							}
						};
			}

			IDynamicMenuItem dynamicItem = ViewSpec as IDynamicMenuItem;
			if (dynamicItem != null)
			{
						// The placeholder gives the item a drop-down to open, so DropDownOpening
						// fires. fillDynamic clears it before adding the real entries.
						m_toolMenuItem.DropDownItems.Add(new ToolStripMenuItem(" "));
						m_toolMenuItem.DropDownOpening += 
							delegate(object a, EventArgs b){
								fillDynamic(dynamicItem);
					};
			}

			base.constructControls();
		}

		/// <summary>
		/// Runs as the menu opens, so Enabled and Checked reflect the current context at display
		/// time. Either predicate may be null, and that property is then left unchanged.
		/// </summary>
		private void updateAvailable(object sender, System.ComponentModel.CancelEventArgs e)
		{
			MenuItemViewSpec itemSpec = (MenuItemViewSpec)ViewSpec;
			if (itemSpec.AvailableWhen != null)
			{
				m_toolMenuItem.Enabled = itemSpec.AvailableWhen(ViewSpec.CurrentContext);
			}
			if (itemSpec.CheckedWhen != null)
			{
				m_toolMenuItem.Checked = itemSpec.CheckedWhen(ViewSpec.CurrentContext);
			}
		}

		/// <summary>
		/// Rebuilds the drop-down from scratch on each opening. The context is read once, and every
		/// click handler passes that same context to Choose along with its own entry.
		/// </summary>
		private void fillDynamic(IDynamicMenuItem dynamicItem)
		{
			ICommContext context = ViewSpec.CurrentContext;
			this.m_toolMenuItem.DropDownItems.Clear();
			this.m_toolMenuItem.DropDown.ShowItemToolTips = true;
			UtilityControls.DaylightToolTip.Attach(m_toolMenuItem.DropDown);
			foreach (DynamicMenuEntry entry in dynamicItem.GetEntries(context))
			{
				ToolStripMenuItem item = new ToolStripMenuItem(entry.Label);
				item.ShortcutKeyDisplayString = entry.Hint;
				item.ToolTipText = entry.ToolTip;
				item.Enabled = entry.Enabled;
				UtilityControls.DaylightMenuRenderer.StyleItem(item, false);
				// A per-iteration copy, so each click handler chooses its own entry.
				DynamicMenuEntry chosen = entry;
				item.Click += 
					delegate(object a, EventArgs b)
					{
						dynamicItem.Choose(chosen,context);
					};
				this.m_toolMenuItem.DropDownItems.Add(item);
			}
		}

		protected override void initializeControls() {
			//Setup the spec image, if available
			MenuItemViewSpec myVSpec;
			myVSpec = (MenuItemViewSpec)ViewSpec;
			// An image needs both HasImage and a non-empty ResourceId. It shows with text when a
			// label exists and alone when it does not; anything else is text only.
			if (myVSpec.HasImage && !string.IsNullOrEmpty(myVSpec.ResourceId))
			{
				if (!string.IsNullOrEmpty(myVSpec.Label))
				{
					m_toolMenuItem.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
				}
				else
				{
					m_toolMenuItem.DisplayStyle = ToolStripItemDisplayStyle.Image;
				}

				var app = ViewSpec.CurrentContext.CurrentApplication;
				m_toolMenuItem.Image = app.GetResourceAsImage(myVSpec.ResourceId);
			}else
			{
				m_toolMenuItem.DisplayStyle = ToolStripItemDisplayStyle.Text;
			}
			// An empty ShortcutText leaves the item's existing shortcut display string untouched.
			if(!string.IsNullOrEmpty(myVSpec.ShortcutText))
			{
				this.m_toolMenuItem.ShortcutKeyDisplayString = myVSpec.ShortcutText;
			}
			base.initializeControls();

		}

		public override void AttachEvents(ControlProxyMethods attacher) {
			base.AttachEvents(attacher);

			// m_isMenuItemAttached keeps Click from being subscribed twice across repeated attach
			// calls, and DetachEvents clears it only when it actually unsubscribes.
			if (CanAttach() && (!m_isMenuItemAttached)) {
				m_isActive = true;
				m_isMenuItemAttached = true;
				m_toolMenuItem.Click += new EventHandler(
					this.menuItem_Click);
			}
		}

		public override void DetachEvents(ControlProxyMethods detacher) {
			base.DetachEvents(detacher);

			if (CanDetach() && (m_isMenuItemAttached)) {
				m_isActive = false;
				m_isMenuItemAttached = false;
				m_toolMenuItem.Click -= new EventHandler(
					this.menuItem_Click);
			}
		}

		/// <summary>
		/// Child controls of any other type are not added to this item.
		/// </summary>
		public override void Add(IControlProxy child)
		{
			if(child.RawControl is MenuItem )
			{
				MenuItem wMenuChild = (MenuItem)child.RawControl;
				((MenuItem)RawControl).MenuItems.Add(wMenuChild);
			}
			else if(child.RawControl is ToolStripMenuItem)
			{
				ToolStripMenuItem wMenuChild = (ToolStripMenuItem)child.RawControl;
				((ToolStripMenuItem)RawControl).DropDownItems.Add(wMenuChild);
			}
			else if (child.RawControl is ToolStripSeparator)
			{
				ToolStripSeparator wMenuChild = (ToolStripSeparator)child.RawControl;
				((ToolStripMenuItem)RawControl).DropDownItems.Add(wMenuChild);
			}
		}

		public override void UpdateValues() {
			// Items with no data path skip the base value update entirely.
			if (string.IsNullOrEmpty(ViewSpec.DataPath)) return;
			base.UpdateValues();
		}

		public CBPair<int, int> GetLocation(bool updateLocal) {
			return (new CBPair<int, int>(0, 0));
		}

		public override void Refresh() {
			base.Refresh();
		}

		/// <summary>
		/// The point is the owner's top-left corner offset by the item's width and height. For
		/// example, an owner at (100,50) and an item 120 wide and 22 high give (220,72). The method
		/// returns true even when the guard skips the work.
		/// </summary>
		public override bool ActivateElement() 
		{
			if (!m_activating)
			{
				m_activating = true;
				Point l = ((ToolStripMenuItem)RawControl).Owner.Location;
				Rectangle b = ((ToolStripMenuItem)RawControl).Bounds;
				Point at = new Point(l.X + b.Width, l.Y + b.Height);
				this.ViewSpec.FireChecked(at, true);
				m_activating = false;
			}

			return true;
		}

		private void menuItem_Click(object sender, EventArgs e)
		{
			ActivateElement();
		}

		#endregion // Methods
	}
}
