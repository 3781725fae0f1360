using System;
using System.Collections.Generic;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.Extensions
{ 
	//--------------------------------------------------------------------------------
	// A set of systemic and style data members are common to all elements
	//--------------------------------------------------------------------------------
	
	public class WinFormsProxy : ControlProxy
	{
		//************************************************************************
		// Constructors/Destructors
		//************************************************************************

		public WinFormsProxy() : base()
		{
			// Layout updates start enabled. enableGuiUpdates sets this flag on the first call that
			// disables updates and clears it when updates are enabled again.
			m_isLocSuspended = false;
		}
		//************************************************************************
		// Properties
		//************************************************************************

		[CategoryAttribute("DEBUG"),
		DescriptionAttribute("Debugging information.")]
		public override List<ControlUtilities.LayoutMonitorData> SuspensionInfo
		{
			get
			{
				// One entry is collected per object in GetUpdateOrder that is a WinForms Control.
				// ToolStripItems and other objects are skipped, so the list can be shorter than
				// the update order, and an empty order gives an empty list.
				List<ControlUtilities.LayoutMonitorData> results = new System.Collections.Generic.List<ControlUtilities.LayoutMonitorData>();
				foreach (object parentControl in GetUpdateOrder())
				{
					if (parentControl is System.Windows.Forms.Control)
						results.Add(ControlUtilities.MonitoredTopStatus((System.Windows.Forms.Control) parentControl));
				}
				return results;
			}
		}
		[CategoryAttribute("DEBUG"),
		DescriptionAttribute("Debugging information.")]
		public override bool GuiUpdatesEnabled
		{
			get
			{
				// Reports false only between a disabling call to enableGuiUpdates and the next
				// enabling one. While m_suppressUpdates is set, the flag cannot change.
				return !m_isLocSuspended;
			}
		}
		//************************************************************************
		[CategoryAttribute("DEBUG"),
		DescriptionAttribute("Debugging information.")]
		public override Size ChildrenMaxSize
		{
			// Written by redoScrollableArea. Until that runs, this is the default Size of (0,0).
			get { return m_childrenAreaSize; }
		}
		//************************************************************************
		//************************************************************************

		protected System.Drawing.Point m_mouseStart = new System.Drawing.Point();
		//************************************************************************

		protected System.Drawing.Point m_mouseEnd = new System.Drawing.Point();
		//************************************************************************

		protected bool m_holdingDown = false;
		//************************************************************************

		protected bool m_hasMoved = false;
		/// <summary>
		/// When set, setAutoSize writes AutoSize = false whatever value the caller asked for. A
		/// grow-and-shrink request still changes AutoSizeMode.
		/// </summary>
		protected bool m_forceAutoSizeOff = false;
		/// <summary>
		/// When set, enableGuiUpdates returns at once. Neither the base call nor the
		/// m_isLocSuspended change happens.
		/// </summary>
		protected bool m_suppressUpdates = false;
		/// <summary>
		/// Static, so every instance of this proxy shares one set of key names currently held down.
		/// It is keyed by KeyCode.ToString(): control_KeyDown adds a key only when the view spec is
		/// not busy, while control_KeyUp removes it even when busy.
		/// </summary>
		private static Dictionary<string, bool> m_downs = new Dictionary<string, bool>();
		/// <summary>
		/// The most recent KeyDown arguments. parseEventData copies their keys into the data of a
		/// following key press. The field is only overwritten, never cleared.
		/// </summary>
		private System.Windows.Forms.KeyEventArgs m_keyDown;
		/// <summary>
		/// Guards AttachEvents and DetachEvents so handlers are added once per attach and removed
		/// only while attached. Without it, a second AttachEvents would subscribe every handler
		/// twice.
		/// </summary>
		bool m_isWinFormAttached = false;
		public bool IsWinFormAttached
		{
			get { return this.m_isWinFormAttached; }
		}

		//************************************************************************
		// Properties

		//************************************************************************

		public override string Label
		{
			get
			{
				// CanHaveLabel is false in this class, so the base label is returned unless a
				// subclass enables labels. A Control label object wins over a ToolStripItem
				// stylable object.
				string label = base.Label;
				if (this.CanHaveLabel && this.GetLabelObject() is System.Windows.Forms.Control)
					label = ((System.Windows.Forms.Control)this.GetLabelObject()).Text;
				else if (this.CanHaveLabel && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					label = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Text;
				return label;
			}
			set
			{
				// The change flag is sampled before the base setter runs. If it was false, it is
				// set back to false after mirroring, so a write that only reaches the control
				// leaves no pending change.
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.Label = value;
				if (this.CanHaveLabel && this.GetLabelObject() is System.Windows.Forms.Control)
				{
					((System.Windows.Forms.Control)this.GetLabelObject()).Text = value;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.CanHaveLabel && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Text = value;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				// m_hasSetLabel is forced on only for a null label. Any other value leaves the
				// flag as the base setter left it.
				if (value == null)
					this.m_hasSetLabel = true;
			}
		}
		
		//************************************************************************

		public override bool Visible
		{
			get 
			{
				bool visible = base.Visible;
				// The two checks are separate ifs, but an object cannot be both a Control and a
				// ToolStripItem, so at most one overrides the base value.
				if (this.HasVisible && this.GetStylableObject() is System.Windows.Forms.Control)
					visible = ((System.Windows.Forms.Control)this.GetStylableObject()).Visible;
				if (this.HasVisible && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					visible = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Visible;

				return visible;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.Visible = value;
				if (this.HasVisible && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					((System.Windows.Forms.Control)this.GetStylableObject()).Visible = value;
					// A grouping control of this table type gets the same visibility, so the
					// grouping table is shown or hidden together with the control.
					if (this.RawGroupingControl is InternalVerticalLayoutDynamicTable)
					{
						((InternalVerticalLayoutDynamicTable)this.RawGroupingControl).Visible = value;
					}
					this.m_hasSetVisible = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasVisible && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Visible = value;
					this.m_hasSetVisible = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************
		
		public override bool Enabled
		{
			get
			{
				// HasEnabled is true here, so the getter reports the control's own Enabled rather
				// than the base value whenever the stylable object is a Control or ToolStripItem.
				bool enabled = base.Enabled;
				if (this.HasEnabled && this.GetStylableObject() is System.Windows.Forms.Control)
					enabled = ((Control)this.GetStylableObject()).Enabled;
				else if (this.HasEnabled && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					enabled = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Enabled;
				return enabled;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.Enabled = value;
				if (this.HasEnabled && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					((Control)this.GetStylableObject()).Enabled = value;
					this.m_hasSetEnabled = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				if (this.HasEnabled && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Enabled = value;
					this.m_hasSetEnabled = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override System.Drawing.Color TextColor
		{
			get
			{
				// HasTextColor is false in this class, so the getter returns the base colour and
				// the setter writes nothing to the control or to m_hasSetTextColor unless a
				// subclass turns the capability on.
				System.Drawing.Color textColor = base.TextColor;
				if (this.HasTextColor && this.GetStylableObject() is System.Windows.Forms.Control)
					textColor = ((Control)this.GetStylableObject()).ForeColor;
				else if (this.HasTextColor && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					textColor = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).ForeColor;
				return textColor;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.TextColor = value;
				if (this.HasTextColor && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					((Control)this.GetStylableObject()).ForeColor = value;
					this.m_hasSetTextColor = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasTextColor && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).ForeColor = value;
					this.m_hasSetTextColor = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override System.Drawing.Color BackColor
		{
			get
			{
				System.Drawing.Color backColord = base.BackColor;
				// HasBackColor is false in this class, so both branches are skipped and only the
				// base value is read or written unless a subclass overrides the capability.
				if (this.HasBackColor && this.GetStylableObject() is System.Windows.Forms.Control)
					backColord = ((Control)this.GetStylableObject()).BackColor;
				else if (this.HasBackColor && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					backColord = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).BackColor;
				return backColord;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.BackColor = value;
				if (this.HasBackColor && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					((Control)this.GetStylableObject()).BackColor = value;
					this.m_hasSetBackColor = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasBackColor && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).BackColor = value;
					this.m_hasSetBackColor = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override string TextFont
		{
			get
			{
				string textFont = base.TextFont;
				// The font is reported as Font.ToString(), the font's display string, not a value
				// the setter parses back. HasTextFont is false here, so by default only
				// base.TextFont is used.
				if (this.HasTextFont && this.GetStylableObject() is System.Windows.Forms.Control)
					textFont = ((Control)this.GetStylableObject()).Font.ToString();
				else if (this.HasTextFont && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					textFont = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Font.ToString();
				return textFont;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.TextFont = value;
				if (this.HasTextFont && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					this.m_hasSetTextFont = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = true;
				}
				else if (this.HasTextFont && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					this.m_hasSetTextFont = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int LeftMargin
		{
			get
			{
				int left = base.LeftMargin;
				// Margins are read from the live control, so layout changes made by WinForms show
				// up here even if the proxy never set them.
				if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.Control)
					left = ((Control)this.GetStylableObject()).Margin.Left;
				else if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					left = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin.Left;
				return left;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.LeftMargin = value;
				if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					// -1 means leave this side of the margin unchanged while still marking it as
					// set. Padding is a struct, so it is rebuilt whole from the other three
					// current sides: a margin of (3,3,3,3) with LeftMargin = 10 becomes
					// (10,3,3,3).
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((Control)this.GetStylableObject()).Margin;
						((Control)this.GetStylableObject()).Margin = new System.Windows.Forms.Padding(value, p.Top, p.Right, p.Bottom);
					}
					this.m_hasSetMarginLeft = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin;
						((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin = new System.Windows.Forms.Padding(value, p.Top, p.Right, p.Bottom);
					}
					this.m_hasSetMarginLeft = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int RightMargin
		{
			get
			{
				int right = base.RightMargin;
				// Reads the control's right margin. As with the other margin getters, a stylable
				// object that is neither Control nor ToolStripItem gives the base value.
				if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.Control)
					right = ((Control)this.GetStylableObject()).Margin.Right;
				else if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					right = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin.Right;
				return right;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.RightMargin = value;
				if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					// For a right margin of 7 on a margin of (3,3,3,3), only the third component
					// changes, giving (3,3,7,3). -1 keeps the current value.
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((Control)this.GetStylableObject()).Margin;
						((Control)this.GetStylableObject()).Margin = new System.Windows.Forms.Padding(p.Left, p.Top, value, p.Bottom);
					}
					this.m_hasSetMarginRight = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin;
						((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin = new System.Windows.Forms.Padding(p.Left, p.Top, value, p.Bottom);
					}
					this.m_hasSetMarginRight = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int TopMargin
		{
			get
			{
				int top = base.TopMargin;
				if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.Control)
					top = ((Control)this.GetStylableObject()).Margin.Top;
				else if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					top = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin.Top;
				return top;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.TopMargin = value;
				if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					// Top margin uses the same -1 convention: (3,3,3,3) with TopMargin = 0 becomes
					// (3,0,3,3). Zero is a real value, not the skip marker.
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((Control)this.GetStylableObject()).Margin;
						((Control)this.GetStylableObject()).Margin = new System.Windows.Forms.Padding(p.Left, value, p.Right, p.Bottom);
					}
					this.m_hasSetMarginTop = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin;
						((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin = new System.Windows.Forms.Padding(p.Left, value, p.Right, p.Bottom);
					}
					this.m_hasSetMarginTop = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int BottomMargin
		{
			get
			{
				int bottom = base.BottomMargin;
				if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.Control)
					bottom = ((Control)this.GetStylableObject()).Margin.Bottom;
				else if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					bottom = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin.Bottom;
				return bottom;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.BottomMargin = value;
				if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					// BottomMargin = 12 on (3,3,3,3) gives (3,3,3,12). The has-set flag and
					// change-flag restore follow after both branches.
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((Control)this.GetStylableObject()).Margin;
						((Control)this.GetStylableObject()).Margin = new System.Windows.Forms.Padding(p.Left, p.Top, p.Right, value);
					}
					this.m_hasSetMarginBottom = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasMargins && this.GetStylableObject() is System.Windows.Forms.ToolStripItem && value != -1)
				{
					System.Windows.Forms.Padding p = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin;
					((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Margin = new System.Windows.Forms.Padding(p.Left, p.Top, p.Right, value);
				}
				this.m_hasSetMarginBottom = true;
				if (hasAnyChanges == false)
					this.m_hasAnyChanges = false;
			}
		}
		//************************************************************************

		public override int LeftPadding
		{
			get
			{
				int left = base.LeftPadding;
				// Padding is the inner spacing of the control, read from Padding rather than
				// Margin. HasPadding is true in this class.
				if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.Control)
					left = ((Control)this.GetStylableObject()).Padding.Left;
				else if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					left = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding.Left;
				return left;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.LeftPadding = value;
				if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					// Same rebuild as the margins: padding (2,2,2,2) with LeftPadding = 6 becomes
					// (6,2,2,2), and -1 leaves it as it is.
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((Control)this.GetStylableObject()).Padding;
						((Control)this.GetStylableObject()).Padding = new System.Windows.Forms.Padding(value, p.Top, p.Right, p.Bottom);
					}
					this.m_hasSetPaddingLeft = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding;
						((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding = new System.Windows.Forms.Padding(value, p.Top, p.Right, p.Bottom);
					}
					this.m_hasSetPaddingLeft = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int RightPadding
		{
			get
			{
				int right = base.RightPadding;
				if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.Control)
					right = ((Control)this.GetStylableObject()).Padding.Right;
				else if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					right = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding.Right;
				return right;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.RightPadding = value;
				if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					// RightPadding = 4 on (2,2,2,2) gives (2,2,4,2). The flag m_hasSetPaddingRight
					// is set even when -1 skipped the write.
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((Control)this.GetStylableObject()).Padding;
						((Control)this.GetStylableObject()).Padding = new System.Windows.Forms.Padding(p.Left, p.Top, value, p.Bottom);
					}
					this.m_hasSetPaddingRight = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding;
						((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding = new System.Windows.Forms.Padding(p.Left, p.Top, value, p.Bottom);
					}
					this.m_hasSetPaddingRight = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int TopPadding
		{
			get
			{
				int top = base.TopPadding;
				if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.Control)
					top = ((Control)this.GetStylableObject()).Padding.Top;
				else if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					top = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding.Top;
				return top;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.TopPadding = value;
				if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					// TopPadding = 0 gives (2,0,2,2). Only -1 is treated as "no change".
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((Control)this.GetStylableObject()).Padding;
						((Control)this.GetStylableObject()).Padding = new System.Windows.Forms.Padding(p.Left, value, p.Right, p.Bottom);
					}
					this.m_hasSetPaddingTop = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding;
						((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding = new System.Windows.Forms.Padding(p.Left, value, p.Right, p.Bottom);
					}
					this.m_hasSetPaddingTop = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int BottomPadding
		{
			get
			{
				int bottom = base.BottomPadding;
				if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.Control)
					bottom = ((Control)this.GetStylableObject()).Padding.Bottom;
				else if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					bottom = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding.Bottom;
				return bottom;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.BottomPadding = value;
				if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.Control)
				{
					// BottomPadding = 9 on (2,2,2,2) gives (2,2,2,9).
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((Control)this.GetStylableObject()).Padding;
						((Control)this.GetStylableObject()).Padding = new System.Windows.Forms.Padding(p.Left, p.Top, p.Right, value);
					}
					this.m_hasSetPaddingBottom = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
				else if (this.HasPadding && this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
				{
					if (value != -1)
					{
						System.Windows.Forms.Padding p = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding;
						((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Padding = new System.Windows.Forms.Padding(p.Left, p.Top, p.Right, value);
					}
					this.m_hasSetPaddingBottom = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int LeftPosition
		{
			get
			{
				int left = base.LeftPosition;
				// The left position is read from any Control regardless of HasLocation.
				// ToolStripItems keep the base value because the strip places them itself.
				if (this.GetStylableObject() is System.Windows.Forms.Control)
					left = ((System.Windows.Forms.Control)this.GetStylableObject()).Left;
				return left;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.LeftPosition = value;
				if (this.GetStylableObject() is System.Windows.Forms.Control)
				{
					// Negative values do not move the control but still count as set. The move
					// goes through the virtual setLeftPosition so subclasses can position a
					// different object.
					if (value >= 0)
					{
						Control control = (Control) this.GetStylableObject();
						setLeftPosition(control, value);
					}
					this.m_hasSetLeftPosition = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int TopPosition
		{
			get
			{
				int top = base.TopPosition;
				if (this.HasLocation && this.GetStylableObject() is System.Windows.Forms.Control)
					 top = ((System.Windows.Forms.Control)this.GetStylableObject()).Top;
				return top;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.TopPosition = value;
				if (this.GetStylableObject() is System.Windows.Forms.Control)
				{
					// Only non-negative positions are applied. A value of -1 marks the position as
					// set without moving the control.
					if (value >= 0)
					{
						Control control = (Control) this.GetStylableObject();
						setTopPosition(control, value);
						control.Top = value;
					}
					this.m_hasSetTopPosition = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int Width
		{
			get
			{
				int width = base.Width;
				// The getter reports the real width of the control or item, so it can differ from
				// the last value written when auto-size or docking resized it.
				if (this.GetStylableObject() is System.Windows.Forms.Control)
					width = ((System.Windows.Forms.Control)this.GetStylableObject()).Width;
				else if (this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					width = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Width;
				
				return width;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.Width = value;
				// setWidth decides whether the write took effect. Its result becomes
				// m_hasSetWidth, so a write refused because the parent is not ready leaves the
				// flag false.
				if (this.HasSize && this.GetStylableObject() != null)
				{
					this.m_hasSetWidth = setWidth(this.GetStylableObject(), value);
					// The change flag is restored only when the write succeeded. A refused write
					// keeps whatever flag the base setter left.
					if (hasAnyChanges == false && this.m_hasSetWidth)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int MinimumWidth
		{
			get
			{
				int width = base.MinimumWidth;
				// Read from MinimumSize.Width. ToolStripItems have no minimum size here and report
				// the base value.
				if (this.GetStylableObject() is System.Windows.Forms.Control)
					width = ((Control)this.GetStylableObject()).MinimumSize.Width;
				return width;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.MinimumWidth = value;
				if (this.HasSize && this.GetStylableObject() != null)
				{
					// setMinimumWidth reports success for any Control with a sized parent,
					// including a skipped -1 write, so the flag can be true while MinimumSize is
					// unchanged.
					this.m_hasSetMinimumWidth = setMinimumWidth(this.GetStylableObject(), value);
					if (hasAnyChanges == false && this.m_hasSetMinimumWidth)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int MaximumWidth
		{
			get
			{
				int width = base.MaximumWidth;
				// A maximum of 0 in WinForms means no limit, so 0 here means the width is
				// unbounded.
				if (this.GetStylableObject() is System.Windows.Forms.Control)
					width = ((Control)this.GetStylableObject()).MaximumSize.Width;
				return width;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.MaximumWidth = value;
				if (this.HasSize && this.GetStylableObject() != null)
				{
					this.m_hasSetMaximumWidth = setMaximumWidth(this.GetStylableObject(), value);
					if (hasAnyChanges == false && this.m_hasSetMaximumWidth)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int Height
		{
			get
			{
				int height = base.Height;
				// Like Width, the getter reports the actual height of the control or item.
				if (this.GetStylableObject() is System.Windows.Forms.Control)
					height = ((System.Windows.Forms.Control)this.GetStylableObject()).Height;
				else if (this.GetStylableObject() is System.Windows.Forms.ToolStripItem)
					height = ((System.Windows.Forms.ToolStripItem)this.GetStylableObject()).Height;

				return height;
			}

			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.Height = value;
				if (this.HasSize && this.GetStylableObject() != null)
				{
					// The success of setHeight is stored through the HasSetHeight property, and
					// the change flag restore then checks m_hasSetHeight.
					this.HasSetHeight = setHeight(this.GetStylableObject(), value);
					if (hasAnyChanges == false && this.m_hasSetHeight)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int MinimumHeight
		{
			get
			{
				int height = base.MinimumHeight;
				// Read from MinimumSize.Height, with the same Control-only rule as MinimumWidth.
				if (this.GetStylableObject() is System.Windows.Forms.Control)
					height = ((Control)this.GetStylableObject()).MinimumSize.Height;
				return height;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.MinimumHeight = value;
				if (this.HasSize && this.GetStylableObject() != null)
				{
					this.m_hasSetMinimumHeight = setMinimumHeight(this.GetStylableObject(), value);
					if (hasAnyChanges == false && this.m_hasSetMinimumHeight)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override int MaximumHeight
		{
			get
			{
				int height = base.MaximumHeight;
				// As with MaximumWidth, a result of 0 means the height has no maximum.
				if (this.GetStylableObject() is System.Windows.Forms.Control)
					height = ((Control)this.GetStylableObject()).MaximumSize.Height;
				return height;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.MaximumHeight = value;
				if (this.HasSize && this.GetStylableObject() != null)
				{
					// setMaximumHeight does not wait for the parent to be ready to update, unlike
					// setHeight.
					this.m_hasSetMaximumHeight = setMaximumHeight(this.GetStylableObject(), value);
					if (hasAnyChanges == false && this.m_hasSetMaximumHeight)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override AlignmentTypes Alignment
		{
			get
			{
				AlignmentTypes result;
				// getCommAlignment in this class always succeeds with CenterMiddle, so
				// base.Alignment is returned only if a subclass override reports failure.
				if (!getCommAlignment(GetStylableObject(), out result))
					return base.Alignment;
				else return result;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.Alignment = value;
				// The has-set flag is recorded only when setAlignment found a way to apply the
				// value to this kind of control.
				if (this.HasAlignment && setAlignment(this.GetStylableObject(), value))
				{
					this.m_hasSetAlignment = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override AlignmentTypes Dock
		{
			get
			{
				AlignmentTypes result;
				// Maps the control's DockStyle back to an alignment. DockStyle.None, and objects
				// that are not Control or ToolStripItem, give base.Dock instead.
				if (!getCommDocking(this.GetStylableObject(), out result))
					return base.Dock;
				else return result;	
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.Dock = value;
				// setControlDocking takes the style from ViewSpec.Dock. The flag is set only when
				// it recognised that value and the object was a Control or ToolStripItem.
				if (this.HasDocking && setControlDocking(this.GetStylableObject(), value))
				{
					this.m_hasSetDocking = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override ScrollTypes ScrollType
		{
			get
			{
				ScrollTypes scroll = base.ScrollType;
				// Returns the stored m_scrollType rather than reading any scrollbar state from the
				// control.
				return m_scrollType;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.ScrollType = value;
				// The flag is recorded on the first write, or when the new value differs from the
				// stored m_scrollType.
				if (!this.m_hasSetScrollType || this.m_scrollType != value)
				{
					this.m_hasSetScrollType = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************
		public override int SelectedIndex
		{
			get
			{
				// The index comes from the stored field. HasSelected is false here, so the setter
				// never marks it as set unless a subclass enables selection.
				return m_selectedIndex;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.SelectedIndex = value;

				if (HasSelected)
				{
					this.m_hasSetSelectedIndex = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************
		public override string SelectedId
		{
			get
			{
				// As with SelectedIndex, only the stored field is returned, and nothing is
				// mirrored onto a WinForms control.
				return m_selectedId;
			}
			set
			{
				bool hasAnyChanges = this.m_hasAnyChanges;
				base.SelectedId = value;

				if (HasSelected)
				{
					this.m_hasSetSelectedId = true;
					if (hasAnyChanges == false)
						this.m_hasAnyChanges = false;
				}
			}
		}
		//************************************************************************

		public override bool HasKeyStrokeEvents
		{
			// False here, so AttachEvents hooks no key handlers and none of the key-stroke code
			// runs unless a subclass returns true.
			get { return false; }
		}
		//************************************************************************

		public override bool CanHaveLabel
		{
			get
			{
				// False here, which disables label reading and writing in Label, label
				// construction in constructControls, and the label update in Reset.
				return false;
			}
		}
		//************************************************************************

		public override bool HasAlignment
		{
			get
			{
				// True here, so the Alignment setter always calls setAlignment.
				return true;
			}
		}

		public override bool HasDocking
		{
			get
			{
				// True here, so the Dock setter always calls setControlDocking.
				return true;
			}
		}
		//************************************************************************

		public override bool HasVisible
		{
			get
			{
				// True here, so visibility is mirrored onto the control, and onto an
				// InternalVerticalLayoutDynamicTable grouping control.
				return true;
			}
		}
		//************************************************************************

		public override bool HasEnabled
		{
			get
			{
				return true;
			}
		}
		//************************************************************************

		public override bool HasExpanded
		{
			get
			{
				// Expanded, checked and selected state are not supported by this base WinForms
				// proxy. Subclasses with such controls override these capabilities.
				return false;
			}
		}
		//************************************************************************

		public override bool HasChecked
		{
			get
			{
				return false;
			}
		}
		//************************************************************************

		public override bool HasSelected
		{
			get
			{
				return false;
			}
		}
		//************************************************************************

		public override bool HasTextFont
		{
			get
			{
				// False here, so TextFont is not read from the control by default.
				return false;
			}
		}
		//************************************************************************

		public override bool HasTextColor
		{
			get
			{
				return false;
			}
		}
		//************************************************************************

		public override bool HasBackColor
		{
			get
			{
				return false;
			}
		}
		//************************************************************************

		public override bool HasMargins
		{
			get
			{
				// Margins and padding are supported for both Controls and ToolStripItems.
				return true;
			}
		}
		//************************************************************************

		public override bool HasPadding
		{
			get
			{
				return true;
			}
		}
		//************************************************************************

		public override bool HasSize
		{
			get
			{
				// True here, so every size setter delegates to the set* helpers. Those helpers
				// also check the parent's HasSize.
				return true;
			}
		}
		//************************************************************************

		public override bool HasLocation
		{
			get
			{
				return true;
			}
		}
		//************************************************************************

		public override bool HasMouseEvents
		{
			get
			{
				// False here, so AttachEvents hooks no mouse button or wheel handlers, and
				// control_MouseDown/Up/Wheel/DoubleClick are reached only in subclasses that
				// return true.
				return false;
			}
		}
		//************************************************************************

		public override bool HasMouseMoveEvents
		{
			get
			{
				// False here, so enter, hover, leave and move handlers stay unhooked by default.
				return false;
			}
		}
		//************************************************************************

		public override bool CanInitiateDragAndDrop
		{
			get
			{
				// Drag start is attached only when this returns true and ViewSpec.DragEnabled is
				// set. Both conditions are false by default.
				return false;
			}
		}
		//************************************************************************

		public override bool CanHandleDragAndDrop
		{
			get
			{
				// Drop handling needs both this and ViewSpec.DropEnabled.
				return false;
			}
		}
		//************************************************************************

		public override bool CanSuspendLayoutUpdates
		{
			get
			{
				// This proxy does not offer layout suspension through this capability. Suspension
				// is tracked by m_isLocSuspended through enableGuiUpdates.
				return false;
			}
		}
		//************************************************************************

		public override bool HasScroll
		{
			get
			{
				// True, so updateScrollAreaSize may size the parent's scroll area for this
				// element.
				return true;
			}
		}
		//************************************************************************

		public override bool HasAutoSize
		{
			get
			{
				return true;
			}
		}
		//************************************************************************

		//************************************************************************
		// Methods

		//************************************************************************

		public override void InitializeControls()
		{
			// The base initialisation runs first, then the virtual hook for subclasses, which is
			// empty here.
			base.InitializeControls();
			initializeControls();
		}

		protected override void enableGuiUpdates(bool enable)
		{
			// Suppression skips both the base call and the local flag, so nested calls made while
			// suppressed leave m_isLocSuspended as it was.
			if (m_suppressUpdates)
				return;
			base.enableGuiUpdates(enable);
			// Re-enabling clears the suspension and returns. Layout is not redone here, so callers
			// that need it call DoLayout afterwards.
			if (enable && this.m_isLocSuspended)
			{
				this.m_isLocSuspended = false;
				foreach (object ctl in GetUpdateOrder())
				{
					if (!(ctl is System.Windows.Forms.Control) && !(ctl is System.Windows.Forms.ToolStripPanel))
						continue;
				}
				return;
			}
			// An enable while not suspended, or a second disable while already suspended, does
			// nothing locally. Only the first disable sets the flag, so disables do not nest in
			// this field.
			if (enable || this.m_isLocSuspended)
				return;
			m_isLocSuspended = true;
			foreach (object ctl in GetUpdateOrder())
			{
				if (!(ctl is System.Windows.Forms.Control) && !(ctl is System.Windows.Forms.ToolStripPanel))
					continue;
			}
		}

		//************************************************************************

		public override void DoLayout()
		{
			base.DoLayout();
			// With SetAutoSizeAtLayout, auto-size is switched on with grow-and-shrink for the
			// addable object, and for the container when it is a different object.
			if (ViewSpec != null && ViewSpec.SetAutoSizeAtLayout)
			{
				object addable = this.GetAddableObject();
				if (addable != null)
				{
					setAutoSize(addable, true, true);
					object container = this.GetContainerObject();
					// When container and addable are the same object, it is not set twice.
					if (container != null && container != addable)
						setAutoSize(container, true, true);
				}
			}
			// Auto-size layout and scroll-area sizing run only when no enable-GUI entries are
			// pending and updates are not suspended. Otherwise they wait for a later DoLayout.
			if (m_enableGuiStack.Count == 0 && !m_isLocSuspended)
			{
				performAutosizingLayout();
				updateScrollAreaSize();
			}
		}

		//************************************************************************

		protected override void doLayout()
		{
		}

		public override void PostLayout()
		{
			base.PostLayout();
		}

		//************************************************************************

		public override void UpdateDebug()
		{
			base.UpdateDebug();
			// ViewSpec and its CurrentContext are dereferenced without a check. Inspection colours
			// are updated only when the application runs in debug GUI layout mode.
			IApplicationComm application = ViewSpec.CurrentContext.CurrentApplication;
			if (application != null && application.IsRunningDebugGUILayoutMode(ViewSpec.CurrentContext))
			{
				updateInspectionColors(this.GetUpdateOrder());
			}
		}

		//************************************************************************

		protected virtual void updateInspectionColors(List<object> controls)
		{
		}
		//************************************************************************

		public override void ConstructElement()
		{
			base.ConstructElement();
		}
		protected virtual Image changeImage(Color c,Image img)
		{
			// Works on a copy, so the source image is left untouched. Every pixel whose red
			// channel is above 100 is replaced by c: (150,20,20) becomes c, while (90,255,255) is
			// kept. GetPixel/SetPixel cost one call per pixel, so large images are slow.
			Bitmap b = new Bitmap(img);
			for (int i = 0; i < b.Width; i++)
			{
				for (int j = 0; j < b.Height; j++)
				{
					if (b.GetPixel(i, j).R > 100)
					{
						b.SetPixel(i, j, c);
					}
				}
			}
			return b;
		}
		protected override void constructControls()
		{
			base.constructControls();
			// A label is built only when the parent's container object is a Control, the parent
			// accepts label objects, and this proxy can have a label. CanHaveLabel is false here.
			var parent = this.Parent;
			if (parent != null)
			{
				object containerObject = parent.GetContainerObject();
				if (containerObject is Control)
				{
					Control parentControl = (Control)parent.GetContainerObject();
					bool parentCanAddLabel = parent.GetCanAddLabelObject();
					bool canHaveLabel = this.CanHaveLabel;
					if (parentCanAddLabel && canHaveLabel)
						this.constructLabel();
				}
			}
		}
		/// <summary>
		/// Constructs the label
		/// </summary>
		protected override void constructLabel()
		{
			base.constructLabel();
			// The label object comes from a virtual factory, so subclasses can supply a different
			// label type.
			m_label = getNewLabel();
		}
		protected virtual object getNewLabel()
		{
			// A boolean view spec gets a single space instead of its label text, so the label is
			// present but shows nothing. The label fills its cell.
			return new WinFormDynamicLabel
			{
				Text = (this.ViewSpec is BooleanViewSpec ? " " : ViewSpec.Label),
				Dock = System.Windows.Forms.DockStyle.Fill,
				Visible = true
			};
		}

		//************************************************************************

		public override void PrepareToBeDestroyed()
		{
			// Layout is suspended on the control, container and label before base teardown, so no
			// layout pass runs on them while they are being dismantled.
			if (m_control is Control)
				((Control)m_control).SuspendLayout();
			if (m_container is Control)
				((Control)m_container).SuspendLayout();
			if (m_label is Control)
				((Control)m_label).SuspendLayout();

			base.PrepareToBeDestroyed();
		}
		//************************************************************************

		public override void AttachEvents(ControlProxyMethods attacher)
		{
			base.AttachEvents(attacher);
			// The base attach always runs. The WinForms handlers are added only when CanAttach
			// allows it and they are not already attached.
			if (CanAttach() && !m_isWinFormAttached)
			{
				m_isWinFormAttached = true;
				m_isActive = true;
				// Handlers go on the event-firing object, which may differ from the stylable
				// object the properties write to.
				object control = GetEventFiringObject();

				if (control is System.Windows.Forms.Control)
				{
					System.Windows.Forms.Control winControl = (System.Windows.Forms.Control)control;
					if (this.HasMouseEvents)
					{
						// New delegates are created here, and DetachEvents removes them with new
						// delegates too. That works because delegates compare equal by target and
						// method.
						winControl.MouseDown += new System.Windows.Forms.MouseEventHandler(control_MouseDown);
						winControl.MouseUp += new System.Windows.Forms.MouseEventHandler(control_MouseUp);
						winControl.MouseWheel += new System.Windows.Forms.MouseEventHandler(control_MouseWheel);
						winControl.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(control_MouseDoubleClick);
					}
					if (this.HasMouseMoveEvents)
					{
						winControl.MouseEnter += new EventHandler(control_MouseEnter);
						winControl.MouseHover += new EventHandler(control_MouseHover);
						winControl.MouseLeave += new EventHandler(control_MouseLeave);
						winControl.MouseMove += new System.Windows.Forms.MouseEventHandler(control_MouseMove);
					}
					if (this.HasKeyStrokeEvents)
					{
						winControl.KeyDown += new System.Windows.Forms.KeyEventHandler(control_KeyDown);
						winControl.KeyUp += new System.Windows.Forms.KeyEventHandler(control_KeyUp);
						winControl.KeyPress += new System.Windows.Forms.KeyPressEventHandler(control_KeyPress);
					}
					if (this.CanInitiateDragAndDrop && this.ViewSpec.DragEnabled)
					{
						// Drag start is a second MouseDown subscriber, separate from
						// control_MouseDown, so a press can both fire mouse actions and start a
						// drag.
						winControl.MouseDown += new System.Windows.Forms.MouseEventHandler(control_StartDrag);
					}
					if (this.CanHandleDragAndDrop && this.ViewSpec.DropEnabled)
					{
						winControl.DragDrop += new System.Windows.Forms.DragEventHandler(control_DragDrop);
						winControl.DragOver += new System.Windows.Forms.DragEventHandler(control_DragOver);
					}
				}
				// ToolStripItems get only the drag-start handler. Mouse, key and drop events are
				// hooked only on Controls.
				if (control is System.Windows.Forms.ToolStripItem)
				{
					System.Windows.Forms.ToolStripItem toolStripItem = (System.Windows.Forms.ToolStripItem)control;
					if (this.CanInitiateDragAndDrop && this.ViewSpec.DragEnabled)
					{
						toolStripItem.MouseDown += new System.Windows.Forms.MouseEventHandler(control_StartDrag);
					}
				}
			}
		}

		private void control_SizeChanged(object sender, EventArgs e)
		{
		}

		public override void DoIntermediateUpdates()
		{
		}
		//************************************************************************

		public override void DetachEvents(ControlProxyMethods detacher)
		{
			base.DetachEvents(detacher);
			// Detaching repeats the capability checks used at attach time. If a capability or
			// ViewSpec flag changed in between, the matching handler is not removed, or the
			// removal has no effect.
			if (CanDetach() && m_isWinFormAttached)
			{
				m_isWinFormAttached = false;
				m_isActive = false;
				object control = GetEventFiringObject();

				if (control is System.Windows.Forms.Control)
				{
					System.Windows.Forms.Control winControl = (System.Windows.Forms.Control)control;
					if (this.HasMouseEvents)
					{
						winControl.MouseDown -= new System.Windows.Forms.MouseEventHandler(control_MouseDown);
						winControl.MouseUp -= new System.Windows.Forms.MouseEventHandler(control_MouseUp);
						winControl.MouseWheel -= new System.Windows.Forms.MouseEventHandler(control_MouseWheel);
						winControl.MouseDoubleClick -= new System.Windows.Forms.MouseEventHandler(control_MouseDoubleClick);
					}
					if (this.HasMouseMoveEvents)
					{
						winControl.MouseEnter -= new EventHandler(control_MouseEnter);
						winControl.MouseHover -= new EventHandler(control_MouseHover);
						winControl.MouseLeave -= new EventHandler(control_MouseLeave);
						winControl.MouseMove -= new System.Windows.Forms.MouseEventHandler(control_MouseMove);
					}
					if (this.HasKeyStrokeEvents)
					{
						winControl.KeyDown -= new System.Windows.Forms.KeyEventHandler(control_KeyDown);
						winControl.KeyUp -= new System.Windows.Forms.KeyEventHandler(control_KeyUp);
						winControl.KeyPress -= new System.Windows.Forms.KeyPressEventHandler(control_KeyPress);
					}
					if (this.CanInitiateDragAndDrop && this.ViewSpec.DragEnabled)
					{
						winControl.MouseDown -= new System.Windows.Forms.MouseEventHandler(control_StartDrag);
					}
					if (this.CanHandleDragAndDrop && this.ViewSpec.DropEnabled)
					{
						winControl.DragDrop -= new System.Windows.Forms.DragEventHandler(control_DragDrop);
						winControl.DragOver -= new System.Windows.Forms.DragEventHandler(control_DragOver);
					}
				}
				if (control is System.Windows.Forms.ToolStripItem)
				{
					System.Windows.Forms.ToolStripItem toolStripItem = (System.Windows.Forms.ToolStripItem)control;
					if (this.CanInitiateDragAndDrop && this.ViewSpec.DragEnabled)
					{
						toolStripItem.MouseDown -= new System.Windows.Forms.MouseEventHandler(control_StartDrag);
					}
				}
			}
		}

		//************************************************************************

		protected virtual void initializeControls()
		{
		}

		//************************************************************************

		public override Size GetPreferredSize()
		{
			// Starts from the base size. For a Control inside a parent, the width can only shrink
			// and the height only grow: base (200,30) against a preferred (150,40) gives (150,40).
			Size hresult = base.GetPreferredSize();
			object stylable = this.GetSizableObject();
			if (stylable is Control)
			{
				Control control = (Control) stylable;
				if (control.Parent != null)
				{
					// Preferred size is measured against the parent's display rectangle, so it
					// follows the space actually available.
					hresult.Width = Math.Min(control.GetPreferredSize(control.Parent.DisplayRectangle.Size).Width, hresult.Width);
					hresult.Height = Math.Max(control.GetPreferredSize(control.Parent.DisplayRectangle.Size).Height, hresult.Height);
				}
				else
					hresult = control.PreferredSize;
			}
			return hresult;
		}
		//************************************************************************

		protected virtual void control_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// Move is the only effect offered for acceptable data. Anything else gets None, which
			// shows the no-drop cursor and leaves e.Effect for the drop.
			if (isDragDataOk(sender, e))
				e.Effect = DragDropEffects.Move;
			else e.Effect = System.Windows.Forms.DragDropEffects.None;
		}

		/// <summary>
		/// The format a drag is judged by: a string as a string wherever its formats list it
		/// (Mono's drag lists "Text" first); other data by the first format it offers natively. An
		/// empty format list makes the index throw.
		/// </summary>
		private static string dragFormat(System.Windows.Forms.IDataObject data)
		{
			return data.GetDataPresent(typeof(string)) ? typeof(string).FullName : data.GetFormats(false)[0];
		}

		protected virtual bool isDragDataOk(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// While the view spec is busy, nothing is accepted.
			if (ViewSpec.IsBusy) return false;
			System.Windows.Forms.IDataObject data = e.Data;
			string format = dragFormat(data);
			if (format == typeof(string).FullName)
			{
				// The data being dragged is a list of keys
				string keys = (string)data.GetData(format);
				// A string drag is accepted only when it starts with the key-list prefix that
				// onDragDrop strips.
				if (keys.StartsWith("ListBoxDrop_Key=GUID:"))
				{
					return true;
				}
				return false;
			}
			else
			{

				// Any other format name is resolved to a comm type, and the drag is accepted when
				// that type counts as an IViewSpec.
				Type droppedType = CommFactory.GetCommType(format);
				if (!CommFactory.IsOfType(droppedType, "IViewSpec")) return false;
				return true;
			}
		}

		protected virtual void control_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// The drop re-runs the same test, so data refused during DragOver is not handled even
			// if a drop arrives.
			if (isDragDataOk(sender, e))
				onDragDrop(sender, e);
		}

		protected virtual void onDragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// Busy state is checked again because it may have changed between DragOver and the
			// drop.
			if (ViewSpec.IsBusy) return;
			System.Windows.Forms.IDataObject data = e.Data;
			string format = dragFormat(data);
			if (format == typeof(string).FullName)
			{
				// The data being dragged is a list of keys
				string keys = (string)data.GetData(format);
				if (keys.StartsWith("ListBoxDrop_Key=GUID:"))
				{
					// The prefix "ListBoxDrop_Key=GUID:" is 21 characters long, so Substring(21)
					// leaves only the key list. "ListBoxDrop_Key=GUID:a,b" passes "a,b" to
					// SplitByComma.
					List<string> guids = StringUtilities.SplitByComma(keys.Substring(21));
					((Control)GetStylableObject()).Focus();
					// DragEventArgs carries screen coordinates, so they are converted to the
					// stylable control's client coordinates before being fired.
					Point dropPoint = ((Control)GetStylableObject()).PointToClient(new Point(e.X, e.Y));
					ViewSpec.FireGuidsDropped(guids, ViewSpec, dropPoint, true);
				}
			}
			else
			{
				CommFactory.GetCommType(format);
				IViewSpec specViewSpec = (IViewSpec)e.Data.GetData(format);
				// A dropped view spec is fired only when the effect is Copy or Move. DragOver sets
				// Move for accepted data, so refused data never reaches this point.
				if (e.Effect == DragDropEffects.Copy || e.Effect == DragDropEffects.Move)
				{
					((Control)GetStylableObject()).Focus();
					Point dropPoint = ((Control)GetStylableObject()).PointToClient(new Point(e.X, e.Y));
					ViewSpec.FireDropped(specViewSpec, dropPoint, true);
				}
			}
		}

		//************************************************************************

		public override void Add(IControlProxy child)
		{
			base.Add(child);
		}
		public override bool ActivateElement()
		{
			// Activation always reports success, whatever the hook does.
			activateElement();
			return true;
		}

		public override void DestroyElement()
		{
			// Events are detached first, so no handler fires during teardown.
			DetachEvents(ControlProxyMethods.DestroyElement);
			// For a linker view spec, the downlink obtained from the parent spec is destroyed
			// instead, and none of this proxy's own controls are removed.
			if(ViewSpec is ILinkerViewSpec)
				((ILinkerViewSpec) ViewSpec.Parent).GetDownlink(ViewSpec.CurrentContext).DestroyElement();
			else
			{
				base.DestroyElement();
				// Each Control in the update order is removed from its WinForms parent. The
				// parent's layout is suspended around the removal, so it lays out once on
				// ResumeLayout.
				foreach (object o in GetUpdateOrder())
				{
					if (o is System.Windows.Forms.Control)
					{
						Control c = (System.Windows.Forms.Control) o;
						c.SuspendLayout();
						if (c.Parent != null)
						{
							System.Windows.Forms.Control parent = c.Parent;
							parent.SuspendLayout();
							parent.Controls.Remove(c);
							parent.ResumeLayout();
						}
					}
				}
				m_controlGrouping = null;
				// All control references are cleared, so later calls to GetStylableObject and
				// similar see null.
				m_control = m_container = m_label = null;
			}
		}

		public override void UpdateValues()
		{
			// Nothing is repainted while updates are suspended.
			if (m_isLocSuspended) return;
			foreach (object control in GetUpdateOrder())
			{
				// Control.Update repaints pending invalid regions at once. ToolStripItems have no
				// Update, so they are invalidated and repaint on the next paint pass.
				if (control is Control)
				{
					((Control) control).Update();
				} 
				else if (control is ToolStripItem)
				{
					((ToolStripItem) control).Invalidate();
				}
			}
		}

		public override void Refresh()
		{
			base.Refresh();
			foreach (object control in GetUpdateOrder())
			{
				if (control is Control)
				{
					// Untagged controls get a debug tag naming their role and spec. Tags already
					// present are never overwritten.
					if (((Control) control).Tag == null)
					{
						bool isContainer = control == m_container;
						bool isControl = control == m_control;
						string specName = "<Unknown>";
						if (ViewSpec != null)
						{
							specName = ViewSpec.Name;
						}
						// For m_control of a spec named Name1, the tag is " : Name1-m_control-".
						// For m_container, it is " : Name1--m_container".
						string conVal = isContainer ? "m_container" : "";
						string ctrVal = isControl ? "m_control" : "";
						((Control)control).Tag = isControl ?
							 String.Format(" : {2}-{1}-{0}", conVal, ctrVal, specName) :
							 String.Format(" : {2}-{1}-{0}", conVal, ctrVal, specName);
					}
					// The tag is still assigned while suspended; only the repaint is skipped.
					if (m_isLocSuspended == false)
						((Control) control).Update();
				}
				else if (control is ToolStripItem)
				{
					((ToolStripItem) control).Invalidate();
					// ToolStripItem tags use a different layout: m_control of Name1 gets "True,
					// False, Name1".
					if (((ToolStripItem)control).Tag == null)
					{
						bool isContainer = control == m_container;
						bool isControl = control == m_control;
						string specName = "<Unknown>";
						if (ViewSpec != null)
						{
							specName = ViewSpec.Name;
						}
						((ToolStripItem)control).Tag = String.Format("{0}, {1}, {2}", isControl, isContainer, specName);
					}
				}
			}
			// The scroll area is resized after every refresh, whether or not updates are
			// suspended.
			updateScrollAreaSize();
		}
		//************************************************************************

		public override void Reset()
		{
			base.Reset();
			// The label object is cast to Label. Its text is rewritten only when the spec has a
			// non-empty label that differs from the displayed text.
			if (CanHaveLabel && GetLabelObject() != null
				&& !String.IsNullOrEmpty(ViewSpec.Label) &&
					((Label)GetLabelObject()).Text != ViewSpec.Label)
				((Label)GetLabelObject()).Text = ViewSpec.Label;
		}
		//************************************************************************

		protected virtual Dictionary<string, object> parseEventData(System.EventArgs e)
		{
			// Builds the data dictionary that every handler passes to ViewSpec. Plain EventArgs,
			// such as enter, hover and leave, give an empty dictionary.
			Dictionary<string, object> results = new System.Collections.Generic.Dictionary<string, object>();
			if (e is System.Windows.Forms.MouseEventArgs)
			{
				System.Windows.Forms.MouseEventArgs me = (System.Windows.Forms.MouseEventArgs)e;
				results["X"] = me.X;
				results["Y"] = me.Y;
				results["Location"] = me.Location;
				// Point.IsEmpty is true only for (0,0), so StartLocation is left out before any
				// press and also after a press exactly at the control's origin.
				if (m_mouseStart.IsEmpty == false)
					results["StartLocation"] = m_mouseStart;
				results["Delta"] = me.Delta;
				if (GetStylableObject() is System.Windows.Forms.Control)
				{
					// Screen coordinates are added only when the stylable object is a Control,
					// since PointToScreen needs a window.
					System.Drawing.Point p = ((System.Windows.Forms.Control)GetStylableObject()).PointToScreen(me.Location);
					results["ScreenX"] = p.X;
					results["ScreenY"] = p.Y;
				}
				// Modifiers come from the global keyboard state at handling time, not from the
				// event. Keys not held are left out rather than stored as false.
				if ((System.Windows.Forms.Control.ModifierKeys & System.Windows.Forms.Keys.Control) == System.Windows.Forms.Keys.Control)
					results["CtrlPressed"] = true;
				if ((System.Windows.Forms.Control.ModifierKeys & System.Windows.Forms.Keys.Alt) == System.Windows.Forms.Keys.Alt)
					results["AltPressed"] = true;
				if ((System.Windows.Forms.Control.ModifierKeys & System.Windows.Forms.Keys.Shift) == System.Windows.Forms.Keys.Shift)
					results["ShiftPressed"] = true;
				results["WasMoving"] = m_hasMoved;
			}
			else if (e is System.Windows.Forms.KeyPressEventArgs)
			{
				// KeyChar holds the translated character, so Shift+a gives 'A'.
				System.Windows.Forms.KeyPressEventArgs ke = (System.Windows.Forms.KeyPressEventArgs)e;
				results["KeyChar"] = ke.KeyChar;
				// A key press carries the key held down and its modifiers, so that it matches only
				// the key stroke triggers of its own key.
				if (m_keyDown != null)
					foreach (var key in parseEventData(m_keyDown))
						results[key.Key] = key.Value;
			}
			else if (e is System.Windows.Forms.KeyEventArgs)
			{
				// For Ctrl+S, KeyControl is true, KeyCode is S, and KeyData is S combined with
				// Control.
				System.Windows.Forms.KeyEventArgs ke = (System.Windows.Forms.KeyEventArgs)e;
				results["KeyShift"] = ke.Shift;
				results["KeyAlt"] = ke.Alt;
				results["KeyControl"] = ke.Control;
				results["KeyCode"] = ke.KeyCode;
				results["KeyData"] = ke.KeyData;
				results["KeyValue"] = ke.KeyValue;
			}
			return results;
		}

		protected virtual void control_StartDrag(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// No drag starts while the view spec is busy.
			if (ViewSpec.IsBusy == true)
				return;
			Dictionary<string, object> results = parseEventData(e);
			// The press position is taken from the parsed data and fired as the drag start point,
			// in client coordinates.
			System.Drawing.Point p = new Point((int)results["X"], (int)results["Y"]);
			ViewSpec.FireDragStarted(p, true);
			// DoDragDrop blocks until the drag finishes. Under Mono the drop reaches its target as an
			// X message that can come after DoDragDrop returns: asking the pointer's place waits on
			// the X server, so the drop is in hand and handled before FireDragEnded.
			if (GetStylableObject() is Control)
				((Control)m_control).DoDragDrop(ViewSpec, DragDropEffects.Move);
			else if (GetStylableObject() is ToolStripItem)
			{
				// Mono's ToolStripItem.DoDragDrop does nothing, so the item's tool strip drags it,
				// its overflow menu closed first (left open, Mono lays the strip's items out anew
				// wrongly when the drop refreshes the window).
				ToolStrip strip = ((ToolStripItem)GetStylableObject()).Owner;
				strip.OverflowButton.HideDropDown();
				strip.DoDragDrop(ViewSpec, DragDropEffects.Move);
			}
			_ = System.Windows.Forms.Cursor.Position;
			Application.DoEvents();
			// Drag end fires whether or not a drop was accepted.
			ViewSpec.FireDragEnded(true);
		}
		protected virtual void control_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (ViewSpec.IsBusy == true)
				return;
			Dictionary<string, object> results = parseEventData(e);
			Control control = (Control)m_control;
			// The press location becomes the reference point: control_MouseMove compares against
			// it, and parseEventData reports it as StartLocation.
			m_mouseStart = (Point)results["Location"];
			results["StartLocation"] = m_mouseStart;
			m_holdingDown = true;
			// Only the five named buttons fire an action. A press reported as MouseButtons.None or
			// a combination fires nothing, but still records the start point.
			switch (e.Button)
			{
				case System.Windows.Forms.MouseButtons.Left:
					ViewSpec.FireMouseAction(Interfaces.MouseActions.LeftDown, results, true);
					break;
				case System.Windows.Forms.MouseButtons.Right:
					ViewSpec.FireMouseAction(Interfaces.MouseActions.RightDown, results, true);
					break;
				case System.Windows.Forms.MouseButtons.Middle:
					ViewSpec.FireMouseAction(Interfaces.MouseActions.MiddleDown, results, true);
					break;
				case System.Windows.Forms.MouseButtons.XButton1:
					ViewSpec.FireMouseAction(Interfaces.MouseActions.X1Down, results, true);
					break;
				case System.Windows.Forms.MouseButtons.XButton2:
					ViewSpec.FireMouseAction(Interfaces.MouseActions.X2Down, results, true);
					break;
			}
		}

		protected virtual void control_MouseEnter(object sender, System.EventArgs e)
		{
			if (ViewSpec.IsBusy == true)
				return;
			// Enter carries no mouse position, so the dictionary sent is empty.
			Dictionary<string, object> results = parseEventData(e);
			ViewSpec.FireMouseAction(Interfaces.MouseActions.Enter, results, true);
		}
		protected virtual void control_MouseHover(object sender, System.EventArgs e)
		{
			if (ViewSpec.IsBusy == true)
				return;
			// Hover, like enter and leave, fires with an empty dictionary.
			Dictionary<string, object> results = parseEventData(e);
			ViewSpec.FireMouseAction(Interfaces.MouseActions.Hover, results, true);
		}
		protected virtual void control_MouseLeave(object sender, System.EventArgs e)
		{
			if (ViewSpec.IsBusy == true)
				return;
			Dictionary<string, object> results = parseEventData(e);
			ViewSpec.FireMouseAction(Interfaces.MouseActions.Leave, results, true);
		}

		protected virtual void control_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (ViewSpec.IsBusy == true)
				return;
			Dictionary<string, object> results = parseEventData(e);
			// StartLocation is always added here, even before any press, when it is (0,0).
			results["StartLocation"] = m_mouseStart;
			Point p = (Point)results["Location"];
			// A press at (10,10) followed by a move to (12,10) with the button held fires MoveDown
			// and sets m_hasMoved. Without a hold, Move fires instead. Moving back to exactly the
			// press point fires nothing.
			if (m_mouseStart != p)
			{
				if (m_holdingDown == true)
				{
					ViewSpec.FireMouseAction(Interfaces.MouseActions.MoveDown, results, true);
					m_hasMoved = true;
				}
				else
				{
					ViewSpec.FireMouseAction(Interfaces.MouseActions.Move, results, true);
				}
			}
		}
		protected virtual void control_MouseWheel(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (ViewSpec.IsBusy == true)
				return;
			Dictionary<string, object> results = parseEventData(e);
			// Negative deltas fire WheelDown, and zero or positive deltas fire WheelUp: -120 gives
			// WheelDown.
			if ((int)results["Delta"] < 0)
				ViewSpec.FireMouseAction(Interfaces.MouseActions.WheelDown, results, true);
			else
				ViewSpec.FireMouseAction(Interfaces.MouseActions.WheelUp, results, true);
		}
		protected virtual void control_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (ViewSpec.IsBusy == true)
				return;
			Dictionary<string, object> results = parseEventData(e);
			// The release point is stored before the flags are reset.
			m_mouseEnd = (Point)results["Location"];
			// The hold and moved flags are cleared before the release is fired; WasMoving keeps
			// whether this press was dragged, so a drag's release does not look like a click.
			m_holdingDown = false;
			results["WasMoving"] = m_hasMoved;
			m_hasMoved = false;
			switch (e.Button)
			{
				case System.Windows.Forms.MouseButtons.Left:
					ViewSpec.FireMouseAction(Interfaces.MouseActions.LeftRelease, results, true);
					break;
				case System.Windows.Forms.MouseButtons.Right:
					ViewSpec.FireMouseAction(Interfaces.MouseActions.RightRelease, results, true);
					break;
				case System.Windows.Forms.MouseButtons.Middle:
					ViewSpec.FireMouseAction(Interfaces.MouseActions.MiddleRelease, results, true);
					break;
				case System.Windows.Forms.MouseButtons.XButton1:
					ViewSpec.FireMouseAction(Interfaces.MouseActions.X1Release, results, true);
					break;
				case System.Windows.Forms.MouseButtons.XButton2:
					ViewSpec.FireMouseAction(Interfaces.MouseActions.X2Release, results, true);
					break;
			}
		}

		protected virtual void control_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if (ViewSpec.IsBusy == true)
				return;
			// Marking the key press handled keeps the control from inserting the character itself,
			// so the view spec decides what the key does.
			e.Handled = true;
			Dictionary<string, object> results = parseEventData(e);
			ViewSpec.FireKeyStrokeAction(Interfaces.KeyStrokeActions.KeyPressed, results, true);
		}

		protected virtual void control_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// The released key is removed from the shared set before the busy check, so it does
			// not stay listed as held.
			if (m_downs.ContainsKey(e.KeyCode.ToString()))
			{
				m_downs.Remove(e.KeyCode.ToString());
			}
			if (ViewSpec.IsBusy == true)
				return;
			e.Handled = true;
			Dictionary<string, object> results = parseEventData(e);
			ViewSpec.FireKeyStrokeAction(Interfaces.KeyStrokeActions.KeyUp, results, true);
			// KeyAllUp follows KeyUp when no modifier is part of the released key's data.
			// Releasing A alone fires both; releasing A with Shift held fires only KeyUp.
			if (results.ContainsKey("KeyShift") && (bool)results["KeyShift"] == false
				&& results.ContainsKey("KeyAlt") && (bool)results["KeyAlt"] == false
				&& results.ContainsKey("KeyControl") && (bool)results["KeyControl"] == false)
			{
				ViewSpec.FireKeyStrokeAction(Interfaces.KeyStrokeActions.KeyAllUp, results, true);
			}
		}

		protected virtual void control_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (ViewSpec.IsBusy == true)
				return;
			// A repeating key is added to the shared set only once.
			if (m_downs.ContainsKey(e.KeyCode.ToString()) == false)
			{
				m_downs[e.KeyCode.ToString()] = true;
			}
			e.Handled = true;
			// Kept so that a following KeyPress can carry this key's code and modifiers.
			m_keyDown = e;
			Dictionary<string, object> results = parseEventData(e);
			ViewSpec.FireKeyStrokeAction(Interfaces.KeyStrokeActions.KeyDown, results, true);
		}

		protected virtual void control_MouseDoubleClick(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (ViewSpec.IsBusy == true)
				return;
			Dictionary<string, object> results = parseEventData(e);
			// Both overloads fire: first without data, then with the parsed mouse data.
			ViewSpec.FireDoubleClicked(true);
			ViewSpec.FireDoubleClicked(results, true);
		}

		public override void AddedToParent(IControlProxy parent)
		{
			base.AddedToParent(parent);
		}

		protected virtual void setLeftPosition(object control, int left)
		{
			if (control is Control)
				((Control)control).Left = left;
		}
		protected virtual void setTopPosition(object control, int top)
		{
			if (control is Control)
				((Control)control).Top = top;
		}

		protected virtual bool performAutosizingLayout()
		{
			return true;
		}
		protected virtual bool setHeight(object control, int height)
		{
			bool result = false;
			// Height is applied only once the parent has a size and is ready to update. Earlier
			// calls return false so the flag stays unset.
			if (this.HasSize && this.Parent != null && this.Parent.HasSize && this.Parent.IsReadyToUpdate())
			{
				if (control is Control)
				{
					Control toSet = (Control)control;
					// -1 leaves the height unchanged but still reports success.
					if (height != -1)
						toSet.Height = height;
					result = true;
				}
				else
					if (control is System.Windows.Forms.ToolStripItem)
					{
						System.Windows.Forms.ToolStripItem toSet = (System.Windows.Forms.ToolStripItem)control;
						// Unless the renderer keeps the item's size, the item takes the preferred
						// height for its current width and the requested height, so the result can
						// differ from the height asked for.
						if (!DaylightToolbarRenderer.KeepsSize(toSet))
						{
							toSet.Height = toSet.GetPreferredSize(new Size(toSet.Width, height)).Height;
						}
						result = true;
					}
			}
			return result;
		}
		protected virtual bool setMaximumHeight(object control, int height)
		{
			bool result = false;
			if (this.HasSize && this.Parent != null && this.Parent.HasSize)
			{
				if (control is Control)
				{
					Control toSet = (Control)control;
					// Any negative value is skipped. 0 is written and, in WinForms, removes the
					// height limit.
					if (height > -1)
						toSet.MaximumSize = new Size(
							toSet.MaximumSize.Width,
							height);
					result = true;
				}
			}
			return result;
		}
		protected virtual bool setMinimumHeight(object control, int height)
		{
			bool result = false;
			if (this.HasSize && this.Parent != null && this.Parent.HasSize)
			{
				if (control is Control)
				{
					Control toSet = (Control)control;
					// A minimum height of 25 on MinimumSize (40,0) gives (40,25), keeping the
					// width.
					if (height > -1)
						toSet.MinimumSize = new Size(toSet.MinimumSize.Width, height);
					result = true;
				}
			}
			return result;
		}
		protected virtual bool isAutoSize(object control, bool doASet, bool autosize)
		{
			// Returns the AutoSize of the first type in the chain that matches. Types not listed
			// report false.
			bool result = false;
			if (control is UserControl)
			{
				result = ((UserControl)control).AutoSize;

			}
			else
				if (control is System.Windows.Forms.ToolStripItem)
				{
					result = ((System.Windows.Forms.ToolStripItem)control).AutoSize;
				}
				else
					if (control is TableLayoutPanel)
					{
						result = ((TableLayoutPanel)control).AutoSize;
					}
					else
						if (control is FlowLayoutPanel)
						{
							result = ((FlowLayoutPanel)control).AutoSize;
						}
						else
							if (control is Panel)
							{
								result = ((Panel)control).AutoSize;
							}
							else
								if (control is GroupBox)
								{
									result = ((GroupBox)control).AutoSize;
								}
								else
									if (control is CheckBox)
									{
										result = ((CheckBox)control).AutoSize;
									}
									else
										if (control is DomainUpDown)
										{
											result = ((DomainUpDown)control).AutoSize;
										}
										else
											if (control is System.Windows.Forms.Label)
											{
												result = ((System.Windows.Forms.Label)control).AutoSize;
											}
											else
												if (control is LinkLabel)
												{
													result = ((LinkLabel)control).AutoSize;
												}
												else
													if (control is System.Windows.Forms.TextBoxBase)
													{
														result = ((System.Windows.Forms.TextBoxBase)control).AutoSize;
													}
													else
														if (control is RadioButton)
														{
															result = ((RadioButton)control).AutoSize;
														}
														else
															if (control is System.Windows.Forms.TrackBar)
															{
																result = ((TrackBar)control).AutoSize;
															}
															else
																if (control is System.Windows.Forms.ButtonBase)
																{
																	result = ((System.Windows.Forms.ButtonBase)control).AutoSize;
																}
																else
																	if (control is CheckedListBox)
																	{
																		result = ((CheckedListBox)control).AutoSize;
																	}
			// The value is read before doASet writes, so the result is the setting that was in
			// place before this call.
			if (doASet)
				setAutoSize(control, autosize);
			return result;
		}

		protected virtual bool isAutoShrinkGrow(object control)
		{
			// Only containers with AutoSizeMode are checked. The result is true just for
			// GrowAndShrink, and other types give false.
			bool result = false;
			if (control is UserControl)
			{
				result = ((UserControl)control).AutoSizeMode == System.Windows.Forms.AutoSizeMode.GrowAndShrink;

			}
			else
				if (control is TableLayoutPanel)
				{
					result = ((TableLayoutPanel)control).AutoSizeMode == System.Windows.Forms.AutoSizeMode.GrowAndShrink;
				}
				else
					if (control is FlowLayoutPanel)
					{
						result = ((FlowLayoutPanel)control).AutoSizeMode == System.Windows.Forms.AutoSizeMode.GrowAndShrink;
					}
					else
						if (control is Panel)
						{
							result = ((Panel)control).AutoSizeMode == System.Windows.Forms.AutoSizeMode.GrowAndShrink;
						}
						else
							if (control is GroupBox)
							{
								result = ((GroupBox)control).AutoSizeMode == System.Windows.Forms.AutoSizeMode.GrowAndShrink;
							}
			return result;
		}

		protected virtual void setAutoSize(object control, bool auto)
		{
			// The two-argument form asks for grow-and-shrink only when turning auto-size off: (c,
			// true) leaves the mode as it is, while (c, false) sets AutoSize false and the mode
			// GrowAndShrink.
			setAutoSize(control, auto, !auto);
		}
		protected virtual void setAutoSize(object control, bool auto, bool growAndShrink)
		{
			// The forced-off switch overrides auto but not growAndShrink, so the mode can still
			// change.
			if (m_forceAutoSizeOff)
				auto = false;
			// Only the listed types are touched. Any other object is silently ignored.
			if (control is UserControl)
			{
				((UserControl)control).AutoSize = auto;
				if (growAndShrink)
					((UserControl)control).AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			}
			else
				if (control is System.Windows.Forms.ToolStripItem)
				{
					((System.Windows.Forms.ToolStripItem)control).AutoSize = auto;
				}
				else
					if (control is TableLayoutPanel)
					{
						((TableLayoutPanel)control).AutoSize = auto;
						if (growAndShrink)
							((TableLayoutPanel)control).AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
					}
					else
						if (control is FlowLayoutPanel)
						{
							((FlowLayoutPanel)control).AutoSize = auto;
							if (growAndShrink)
								((FlowLayoutPanel)control).AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
						}
						else
							if (control is Panel)
							{
								((Panel)control).AutoSize = auto;
								if (growAndShrink)
									((Panel)control).AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
							}
							else
								if (control is GroupBox)
								{
									((GroupBox)control).AutoSize = auto;
									if (growAndShrink)
										((GroupBox)control).AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
								}
								else
									if (control is CheckBox)
									{
										((CheckBox)control).AutoSize = auto;
									}
									else
										if (control is DomainUpDown)
										{
											((DomainUpDown)control).AutoSize = auto;
										}
										else
											if (control is Label)
											{
												((Label)control).AutoSize = auto;
											}
											else
												if (control is LinkLabel)
												{
													((LinkLabel)control).AutoSize = auto;
												}
												else
													if (control is TextBoxBase)
													{
														((TextBoxBase)control).AutoSize = auto;
													}
													else
														if (control is RadioButton)
														{
															((RadioButton)control).AutoSize = auto;
														}
														else
															if (control is TrackBar)
															{
																((TrackBar)control).AutoSize = auto;
															}
															else
																if (control is System.Windows.Forms.ButtonBase)
																{
																	((System.Windows.Forms.ButtonBase)control).AutoSize = auto;
																}
																else
																	if (control is CheckedListBox)
																	{
																		((CheckedListBox)control).AutoSize = auto;
																	}
		}
		protected virtual void setBackgroundImage(object control, Image img, System.Windows.Forms.ImageLayout layout)
		{
			// Listed types are matched first, then any other Control through the base property.
			// Objects that are neither Control nor ToolStripItem are ignored.
			if (control is UserControl)
			{
				((UserControl)control).BackgroundImage = img;
				((UserControl)control).BackgroundImageLayout = layout;
			}
			else
				if (control is System.Windows.Forms.ToolStripItem)
				{
					((System.Windows.Forms.ToolStripItem)control).BackgroundImage = img;
					((System.Windows.Forms.ToolStripItem)control).BackgroundImageLayout = layout;
				}
				else
					if (control is TableLayoutPanel)
					{
						((TableLayoutPanel)control).BackgroundImage = img;
						((TableLayoutPanel)control).BackgroundImageLayout = layout;
					}
					else
						if (control is FlowLayoutPanel)
						{
							((FlowLayoutPanel)control).BackgroundImage = img;
							((FlowLayoutPanel)control).BackgroundImageLayout = layout;
						}
						else
							if (control is Panel)
							{
								((Panel)control).BackgroundImage = img;
								((Panel)control).BackgroundImageLayout = layout;
							}
							else
								if (control is GroupBox)
								{
									((GroupBox)control).BackgroundImage = img;
									((GroupBox)control).BackgroundImageLayout = layout;
								}
								else
									if (control is CheckBox)
									{
										((CheckBox)control).BackgroundImage = img;
										((CheckBox)control).BackgroundImageLayout = layout;
									}
									else
										if (control is DomainUpDown)
										{
											((DomainUpDown)control).BackgroundImage = img;
											((DomainUpDown)control).BackgroundImageLayout = layout;
										}
										else
											if (control is Label)
											{
												((Label)control).BackgroundImage = img;
												((Label)control).BackgroundImageLayout = layout;
											}
											else
												if (control is LinkLabel)
												{
													((LinkLabel)control).BackgroundImage = img;
													((LinkLabel)control).BackgroundImageLayout = layout;
												}
												else
													if (control is TextBoxBase)
													{
														((TextBoxBase)control).BackgroundImage = img;
														((TextBoxBase)control).BackgroundImageLayout = layout;
													}
													else
														if (control is RadioButton)
														{
															((RadioButton)control).BackgroundImage = img;
															((RadioButton)control).BackgroundImageLayout = layout;
														}
														else
															if (control is TrackBar)
															{
																((TrackBar)control).BackgroundImage = img;
																((TrackBar)control).BackgroundImageLayout = layout;
															}
															else
																if (control is System.Windows.Forms.ButtonBase)
																{
																	((System.Windows.Forms.ButtonBase)control).BackgroundImage = img;
																	((System.Windows.Forms.ButtonBase)control).BackgroundImageLayout = layout;
																}

																else
																	if (control is CheckedListBox)
																	{
																		((CheckedListBox)control).BackgroundImage = img;
																		((CheckedListBox)control).BackgroundImageLayout = layout;
																	}
																	else if (control is Control)
																	{
																		((Control)control).BackgroundImage = img;
																		((Control)control).BackgroundImageLayout = layout;
																	}
		}

		protected virtual bool isScrolling(object control)
		{
			// True only for ScrollableControls that have AutoScroll on.
			return control is ScrollableControl && ((ScrollableControl)control).AutoScroll;
		}

		protected virtual Color getBackColor(object control)
		{
			// Any other object, including null, reports White.
			if (control is Control)
			{
				return ((Control)control).BackColor;
			}
			else if (control is System.Windows.Forms.ToolStripItem)
			{
				return ((System.Windows.Forms.ToolStripItem)control).BackColor;
			}
			else return Color.White;
		}

		protected virtual bool setWidth(object control, int width)
		{
			bool result = false;
			// The same readiness rule as setHeight: the parent must have a size and be ready to
			// update.
			if (this.HasSize && this.Parent != null && this.Parent.HasSize && this.Parent.IsReadyToUpdate())
			{
				if (control is System.Windows.Forms.Control)
				{
					System.Windows.Forms.Control toSet = (System.Windows.Forms.Control)control;

					// The write is skipped for -1 or when the width already matches, and success
					// is still reported.
					if (width != -1 && toSet.Width != width)
					{

						if (isAutoSize(control, false, false) == true)
						{
							toSet.Width = width;
						}
						else toSet.Width = width;
					}
					result = true;
				}
				else
					if (control is System.Windows.Forms.ToolStripItem)
					{
						System.Windows.Forms.ToolStripItem toSet = (System.Windows.Forms.ToolStripItem)control;
						// An item on a drop-down takes the width its menu lays out for every row.
						if (!DaylightToolbarRenderer.KeepsSize(toSet) && !toSet.IsOnDropDown)
						{
							// The item takes the preferred width for the requested width and its
							// current height.
							toSet.Width = toSet.GetPreferredSize(new Size(width, toSet.Height)).Width;
						}
						result = true;
					}
			}
			return result;
		}
		protected virtual bool setMaximumWidth(object control, int width)
		{
			bool result = false;
			// A Control with a sized parent reports success even when a negative width skipped the
			// write.
			if (this.HasSize && this.Parent != null && this.Parent.HasSize)
			{
				if (control is Control)
				{
					Control toSet = (Control)control;
					// MaximumWidth = 300 on MaximumSize (0,200) gives (300,200). 0 removes the
					// width limit.
					if (width > -1)
						toSet.MaximumSize = new Size(width, toSet.MaximumSize.Height);
					result = true;
				}
			}
			return result;
		}
		protected virtual bool setMinimumWidth(object control, int width)
		{
			bool result = false;
			if (this.HasSize && this.Parent != null && this.Parent.HasSize)
			{
				if (control is Control)
				{
					Control toSet = (Control)control;
					// MinimumWidth = 50 on (0,25) gives (50,25).
					if (width > -1)
						toSet.MinimumSize = new Size(width, toSet.MinimumSize.Height);
					result = true;
				}
			}
			return result;
		}

		/// <summary>
		/// Use this function to align labels
		/// </summary>
		protected virtual bool setAlignment(object control, AlignmentTypes align)
		{
			bool result = false;

			// None succeeds without touching the control. Alignments not listed leave the result
			// false, so nothing is marked as set.
			switch (align)
			{
				case AlignmentTypes.None:
					{
						result = true;
					}
					break;
				case AlignmentTypes.CenterMiddle:
					{
						// CenterMiddle applies only to Labels and buttons. A ToolStripItem gives
						// false.
						if (control is System.Windows.Forms.Label)
						{
							((System.Windows.Forms.Label)control).TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
							result = true;
						}
						else
						{
							if (control is System.Windows.Forms.ButtonBase)
							{
								((System.Windows.Forms.ButtonBase)control).TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
								result = true;
							}
						}
					}
					break;
				case AlignmentTypes.LeftMiddle:
					{
						if (control is System.Windows.Forms.Label)
						{
							((System.Windows.Forms.Label)control).TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
							result = true;
						}
						else
							if (control is System.Windows.Forms.ButtonBase)
							{
								((System.Windows.Forms.ButtonBase)control).TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
								result = true;
							}
							else if (control is System.Windows.Forms.ToolStripItem)
							{
								((System.Windows.Forms.ToolStripItem)control).Alignment = System.Windows.Forms.ToolStripItemAlignment.Left;
								result = true;
							}
					}
					break;
				case AlignmentTypes.RightMiddle:
					{
						if (control is System.Windows.Forms.Label)
						{
							((System.Windows.Forms.Label)control).TextAlign = System.Drawing.ContentAlignment.MiddleRight;
							result = true;
						}
						else
						{
							if (control is System.Windows.Forms.ButtonBase)
							{
								((System.Windows.Forms.ButtonBase)control).TextAlign = System.Drawing.ContentAlignment.MiddleRight;
								result = true;
							}
							else if (control is System.Windows.Forms.ToolStripItem)
							{
								((System.Windows.Forms.ToolStripItem)control).Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
								result = true;
							}
						}
					}
					break;
			}
			return result;
		}
		protected virtual bool getCommAlignment(object control, out AlignmentTypes align)
		{
			// Always succeeds with CenterMiddle, whatever the control is, so the Alignment getter
			// does not read the control here.
			align = AlignmentTypes.CenterMiddle;
			return true;
		}
		protected virtual bool getControlAlignment(object control, out System.Drawing.ContentAlignment align)
		{
			// Like getCommAlignment, this always reports MiddleCenter without reading the control.
			align = System.Drawing.ContentAlignment.MiddleCenter;
			return true;
		}

		protected virtual bool getCommDocking(object control, out AlignmentTypes align)
		{
			bool result = false;
			align = AlignmentTypes.Default;
			DockStyle ds;
			if (getControlDocking(control, out ds))
			{
				// Each DockStyle maps to the matching Dock* alignment. DockStyle.None is not
				// listed, so it returns false with Default, and the caller falls back to
				// base.Dock.
				switch (ds)
				{
					case DockStyle.Left:
						align = AlignmentTypes.DockLeft; 
						result = true; break;
					case DockStyle.Right:
						align = AlignmentTypes.DockRight; 
						result = true; break;
					case DockStyle.Fill:
						align = AlignmentTypes.DockFill; 
						result = true; break;
					case DockStyle.Top:
						align = AlignmentTypes.DockTop; 
						result = true; break;
					case DockStyle.Bottom:
						align = AlignmentTypes.DockBottom; 
						result = true; break;

				}
			}
			return result;
		}

		protected virtual bool getControlDocking(object control, out DockStyle style)
		{
			bool result = false;
			// Controls and ToolStripItems report their own Dock. Other objects give None and
			// false.
			if (control is System.Windows.Forms.Control)
			{
				style = ((System.Windows.Forms.Control)control).Dock;
				result = true;
			}
			else if (control is System.Windows.Forms.ToolStripItem)
			{
				style = ((System.Windows.Forms.ToolStripItem)control).Dock;
				result = true;
			}
			else style = DockStyle.None;
			return result;
		}

		protected virtual bool setControlDocking(object control, AlignmentTypes align)
		{
			bool result = false;
			DockStyle style = System.Windows.Forms.DockStyle.None;
			AnchorStyles astyle = AnchorStyles.None;
			// The style comes from ViewSpec.Dock. Values not listed leave result false, so nothing
			// is written and the caller sees failure.
			switch (ViewSpec.Dock)
			{
				case AlignmentTypes.None:
					result = true;
					break;
				case AlignmentTypes.AnchorFill:
					style = System.Windows.Forms.DockStyle.None;
					// AnchorFill does not dock. It anchors all four sides, so the control
					// stretches with its parent.
					astyle = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
					result = true;
					break;
				case AlignmentTypes.AnchorLeftTopRight:
					style = System.Windows.Forms.DockStyle.None;
					astyle = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
					result = true;
					break;
				case AlignmentTypes.DockFill:
					style = System.Windows.Forms.DockStyle.Fill;
					result = true;
					break;
				case AlignmentTypes.DockLeft:
					style = System.Windows.Forms.DockStyle.Left;
					result = true;
					break;
				case AlignmentTypes.DockRight:
					style = System.Windows.Forms.DockStyle.Right;
					result = true;
					break;
				case AlignmentTypes.DockTop:
					style = System.Windows.Forms.DockStyle.Top;
					result = true;
					break;
				case AlignmentTypes.DockBottom:
					style = System.Windows.Forms.DockStyle.Bottom;
					result = true;
					break;
				case AlignmentTypes.Default:
					style = System.Windows.Forms.DockStyle.None;
					result = true;
					break;
			}
			if (result)
			{
				if (control is System.Windows.Forms.Control)
				{
					((System.Windows.Forms.Control)control).Dock = style;
					// An anchor is applied only when no dock style is set and an anchor was
					// chosen. Dock values keep the control's existing Anchor.
					if(style == DockStyle.None && astyle != AnchorStyles.None)
						((Control) control).Anchor = astyle;
					// AnchorFill fills the parent from where it is put, also one put into a parent already laid out.
					if (ViewSpec.Dock == AlignmentTypes.AnchorFill && ((Control)control).Parent != null)
						((Control)control).Bounds = ((Control)control).Parent.DisplayRectangle;
					return true;
				}
				else if (control is System.Windows.Forms.ToolStripItem)
				{
					((System.Windows.Forms.ToolStripItem)control).Dock = style;
					if ((style == DockStyle.None) && (astyle != AnchorStyles.None))
						((ToolStripItem)control).Anchor = astyle;
					return true;
				}
			}
			return false;
		}

		public override void MinimalReset()
		{
			base.MinimalReset();
		}


		//************************************************************************

		public override Size GetScrollableSize()
		{
			// The scrollable size is the farthest right and bottom edge of visible child-spec
			// controls inside the scrollable object.
			return getChildrenMaxSize(GetScrollableObject());
		}

		protected virtual void redoScrollableArea(IControlProxy parent,
			ScrollableControl control, object addable)
		{
			// Padding below 20 is raised to 20 on each side the parent may scroll: right unless
			// the parent scrolls only horizontally, bottom unless it scrolls only vertically.
			// RightPadding 5 becomes 20.
			if (ViewSpec.RightPadding <= 20 && parent.ViewSpec.ScrollType != ScrollTypes.Horizontal)
				ViewSpec.RightPadding = 20;
			if (ViewSpec.BottomPadding <= 20 && parent.ViewSpec.ScrollType != ScrollTypes.Vertical)
				ViewSpec.BottomPadding = 20;
			Size max = getChildrenMaxSize(addable);
			int width = max.Width;
			int height = max.Height;
			Size accSize = new Size(0, 0);
			// Unless scrolling is horizontal-only, the width can come from the spec. With Height
			// 100 and Width -1, the width becomes 0; with Height -5 and Width -1, it becomes
			// max.Width; with Height 0, max.Width is kept.
			if (ViewSpec.ScrollType != ScrollTypes.Horizontal)
			{
				if (ViewSpec.Height > 0)
					width = ViewSpec.Width > -1 ? ViewSpec.Width : 0;
				else if (ViewSpec.Height < 0)
					width = ViewSpec.Width > -1 ? ViewSpec.Width : (ViewSpec.Width == -1) ? max.Width : 0;
			}
			if (ViewSpec.ScrollType != ScrollTypes.Vertical)
			{
				// Unless scrolling is vertical-only, the height can come from the spec. With Width
				// 250 and Height -1, the height becomes accSize.Height, which is 0.
				if (ViewSpec.Width > 0)
					height = ViewSpec.Height > -1 ? ViewSpec.Height : accSize.Height;
				else if (ViewSpec.Width < 0)
					height = ViewSpec.Height > -1 ? ViewSpec.Height : (ViewSpec.Height == -1) ? max.Height : 0;
			}
			// With max (300,200), a vertical scroll type, Width 250 and Height -1, the width
			// becomes 250 and the height stays 200, so AutoScrollMinSize is (250,200). If neither
			// dimension is positive, the old minimum stays.
			if (width > 0 || height > 0)
			{
				control.AutoScrollMinSize =
				new Size(Math.Max(0, width), Math.Max(0, height));
			}
			// The measured children size is stored even when AutoScrollMinSize was left unchanged,
			// and ChildrenMaxSize reports it.
			m_childrenAreaSize = max;
		}
		protected virtual void updateScrollAreaSize()
		{
			if (Parent != null)
			{
				IControlProxy parent = this.Parent;
				// Sizing needs a parent that scrolls, whose scrollable object is a
				// ScrollableControl, and a view spec that is not the editor layout root.
				if (HasScroll && parent.ViewSpec.ScrollType != ScrollTypes.None &&
					parent.GetScrollableObject() is ScrollableControl
					 && !(EditorLayout.IsRoot(ViewSpec)))
				{
					// The parent's scroll area is measured from this proxy's container object.
					redoScrollableArea(parent, (ScrollableControl)parent.GetScrollableObject(), GetContainerObject());
				}
			}
		}

		//Gets the maximum dimensions of the visible children that belong to child view specs
		protected override Size getChildrenMaxSize(object parent)
		{
			// First maps every Control in each child proxy's update order to its spec, skipping
			// null-proxy specs and specs without a proxy. A control shared by two specs keeps the
			// later one.
			Size hresult = new Size(0, 0);
			if (parent is Control)
			{
				Dictionary<System.Windows.Forms.Control, IViewSpec> ctlVsDict = new Dictionary<Control, IViewSpec>();
				foreach(IViewSpec spec in this.ViewSpec.GetCommChildren<IViewSpec>(false))
				{
					if (spec is NullProxyViewSpec)
						continue;
					if (spec.ControlProxy == null)
						continue;
					foreach (object child in spec.ControlProxy.GetUpdateOrder())
					{
						if (child is Control)
							ctlVsDict[(Control)child] = spec;
					}
				}
				
				
				// Only direct WinForms children of parent that belong to a child spec are
				// measured. Other controls, such as scrollbars or foreign controls, do not widen
				// the extent.
				foreach (System.Windows.Forms.Control child in ((Control)parent).Controls)
				{
					if (!ctlVsDict.ContainsKey(child))
						continue;
					if (!ctlVsDict[child].Visible)	//we're after the actual size, ie when it's visible
						continue;
					LocationOnClient(child);
					// The extent is the farthest right and bottom edge relative to parent: a child
					// at (10,20) sized 100x30 reaches (110,50).
					if (child.Location.Y + child.Height > hresult.Height)
						hresult.Height = (child.Location.Y + child.Height);
					if (child.Location.X + child.Width > hresult.Width)
						hresult.Width = (child.Location.X + child.Width);
				}
			}
			return hresult;
		}
		protected virtual Point LocationOnClient(System.Windows.Forms.Control c)
		{
			// Adds up Location along the parent chain, stopping at the top-level control without
			// adding its own location. A control at (5,5) in a panel at (10,10) on a form gives
			// (15,15).
			Point p = new Point(0, 0);
			while (c.Parent != null)
			{
				p.Offset(c.Location);
				c = c.Parent;
			}
			return p;
		}
	}
}
