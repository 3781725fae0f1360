/*
 * Shows a single string value either as a rich HTML view or as a plain text box, chosen from the
 * StringViewSpec's DisplayAsRich flag when controls are built. constructControls creates one of
 * the two controls and stores it in m_control, which Value reads and writes. initializeControls
 * then applies line, masking and docking settings from the spec. Layout stays suspended from
 * construction until DoLayout resumes it with the saved id. Only the text box path reports edits:
 * AttachEvents hooks its TextChanged, which raises the spec's value-changed event while GUI
 * updates are enabled.
 */
using System.Windows.Forms;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class StringWinProxy: WinFormsProxy,
	                             IValue<string>
	{
		#region ========  Control Members

		private      HtmlView          m_browser;
		private      ExtendedTextBox   m_sbox;
		/// <summary>
		/// Guards AttachEvents and DetachEvents so TextChanged is subscribed at most once and
		/// removed only after it was added.
		/// </summary>
		private bool m_isStringAttached = false;

		[System.ComponentModel.Category("DEBUG")]
		[System.ComponentModel.
			Description("Debugging information.")]
		public bool IsStringAttached
		{
			get
			{
				return m_isStringAttached;
			}
		}
		#endregion

		#region ========  Attachable Trait Members

		public override bool HasKeyStrokeEvents
		{
			get
			{
				return false;
			}
		}

		public override bool HasDocking
		{
			get
			{ 
				return true;
			}
		}

		public override bool CanHaveLabel
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasVisible
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasEnabled
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasExpanded
		{
			get
			{ 
				return false;
			}
		}

		public override bool HasChecked
		{
			get
			{ 
				return false;
			}
		}

		public override bool HasSelected
		{
			get
			{ 
				return false;
			}
		}
		public override bool HasTextFont
		{
			get
			{ 
				return true;
			}
		}

		public override bool HasTextColor
		{
			get
			{ 
				return true;
			}
		}
		#endregion

		#region IStringValue Members

		/// <summary>
		/// Uses Text when the control is a TextBox and Html when it is an HtmlView; with no control
		/// or another control type, the getter yields an empty string and the setter does nothing.
		/// </summary>
		public virtual string Value
		{
			get
			{
				if(m_control != null)
				{
					if(m_control is TextBox)
					{
						return ((TextBox) m_control).Text;
					}
					else if(m_control is HtmlView)
					{
						return ((HtmlView) m_control).Html;
					}
				}

				return string.Empty;
			}
			set
			{
				if(m_control != null)
				{
					if(m_control is TextBox)
					{
						((TextBox) m_control).Text = value;
					}
					else if(m_control is HtmlView)
					{
						((HtmlView) m_control).Html = value;
					}
				}
			}
		}

		public virtual object RawValue
		{
			get
			{
				return Value;
			}
			set
			{
				// The cast lets null through but throws InvalidCastException for any non-string
				// object.
				Value = (string) value;
			}
		}

		public virtual string StringValue
		{
			get
			{
				return Value;
			}
			set
			{
				Value = value;
			}
		}
		#endregion

		#region ========  Control Construction

		protected override void constructControls()
		{
			// Runs only while no control exists yet and the spec is a StringViewSpec, so a
			// repeated call keeps the first choice.
			if((m_control == null) && (ViewSpec is StringViewSpec))
			{
				if(((StringViewSpec) ViewSpec).DisplayAsRich)
				{
					if(m_browser == null)
					{
						m_browser = new HtmlView();

						m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_browser);
					}

					// Clearing the other field leaves only one of m_browser and m_sbox set, which
					// DoLayout and GetChildrenArea use to tell which control is live.
					m_control = m_browser;
					m_sbox = null;
				}
				else
				{
					if(m_sbox == null)
					{
						m_sbox = new ExtendedTextBox();

						m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_sbox);

						m_sbox.SizeChanged += 
							m_sbox_SizeChanged;
					}

					// Starts single-line; initializeControls later applies the spec's MultiLine
					// setting.
					m_sbox.Multiline = false;

					m_control = m_sbox;
					m_browser = null;
				}
			}

			base.constructControls();
		}

		private void m_sbox_SizeChanged(object sender, 
		                                System.EventArgs e)
		{
			if(m_sbox != null)
			{
				// A maximum width of zero means no width limit, so this caps only the height at
				// the spec's height; once applied the width is zero, and later size changes skip
				// the reassignment.
				if(m_sbox.MaximumSize.Width != 0)
				{
					m_sbox.MaximumSize = 
						new System.Drawing.Size(
							0, ViewSpec.Height);
				}
			}
		}
		#endregion

		#region ========  Control Attach/Detach

		public override void AttachEvents(ControlProxyMethods attacher)
		{
			base.AttachEvents(attacher);

			if(CanAttach() &&
			  !m_isStringAttached)
			{
				m_isStringAttached = true;
				m_isActive = true;

				if(ViewSpec is StringViewSpec)
				{
					if(!((StringViewSpec) ViewSpec).DisplayAsRich)
					{
						if(m_sbox != null)
						{
							m_sbox.TextChanged += 
								sbox_TextChanged;
						}
					}
				}
			}
		}

		public override void DetachEvents(ControlProxyMethods detacher)
		{
			base.DetachEvents(detacher);

			if(CanDetach() &&
			   m_isStringAttached)
			{
				m_isStringAttached = false;
				m_isActive = false;

				if(ViewSpec is StringViewSpec)
				{
					if(!((StringViewSpec) ViewSpec).DisplayAsRich)
					{
						if(m_sbox != null)
						{
							m_sbox.TextChanged -= 
								sbox_TextChanged;
						}
					}
				}
			}
		}

		protected override void initializeControls()
		{
			if(ViewSpec is StringViewSpec)
			{
				var spec = (StringViewSpec) ViewSpec;

				if(spec.DisplayAsRich)
				{
					if(m_browser != null)
					{
						m_browser.Dock = DockStyle.Fill;
					}
				}
				else
				{
					if(m_sbox != null)
					{
						m_sbox.Multiline         = spec.MultiLine;
						// The password mask applies only to a single-line box: Masked together
						// with MultiLine shows plain text.
						m_sbox.UseSystemPasswordChar = 
							spec.Masked &&
							!spec.MultiLine;

						m_sbox.Dock              = DockStyle.Fill;
					}
				}
			}

			base.initializeControls();
		}

		public override void DoLayout()
		{
			if(m_browser != null)
			{
				ControlUtilities.MonitoredResumeLayout(
					m_browser,
					m_suspendId);
			}
			else if(m_sbox != null)
			{
				ControlUtilities.MonitoredResumeLayout(
					m_sbox,
					m_suspendId);
			}

			base.DoLayout();
		}

		private void sbox_TextChanged(object sender, System.EventArgs e)
		{
			// Edits made while GUI updates are disabled raise no value-changed event; ViewSpec
			// must also implement IValueSpec or the cast throws.
			if(IsGuiUpdatesEnabled())
			{
				((IValueSpec) ViewSpec).FireValueChanged(true);
			}
		}
		#endregion

		#region ========  Miscellaneous Overrides

		public override void Refresh()
		{
			base.Refresh();

			if(ViewSpec is StringViewSpec)
			{
				var spec = (StringViewSpec) ViewSpec;

				// Regex validation applies only to the text box: input is still accepted, but
				// non-matching text is highlighted.
				if(!string.IsNullOrEmpty(spec.ValidatingRegex))
				{
					if(m_control is ExtendedTextBox)
					{
						var ctrl = (ExtendedTextBox) m_control;

						ctrl.RegularExpression  = spec.ValidatingRegex;
						ctrl.ValidationMode     = 
							TextValidationMode.AllowInputButHighlight;
					}
				}
			}
		}

		public override System.Drawing.Rectangle GetChildrenArea()
		{
			System.Drawing.Rectangle
				rect = base.GetChildrenArea();

			// ViewSpec is cast without a check, so this throws if it is not a StringViewSpec. The
			// rich view's client area wins, then the text box's, else the base area.
			if(((StringViewSpec) ViewSpec).DisplayAsRich &&
			   m_browser != null)
			{
				return m_browser.ClientRectangle;
			}

			if(m_sbox != null)
			{
				rect = m_sbox.ClientRectangle;
			}

			return rect;
		}
		#endregion
	}
}
