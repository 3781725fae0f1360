using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
	public class RegistrationPageView : ViewBase
	{
		private const int Edge = 24;
		private const int ContentWidth = 320;
		private const int SectionGap = 16;
		private const int CaptionGap = 6;
		private const int LogoWidth = 132;
		private const string PricingUrl = "https://www.sim-vendor.example/pricing/";

		private CoolSim.Forms.Models.SignInCheck m_check;
		// Between Sign In and the answer there is no verdict to show; the button reads it off this, and
		// re-entrancy off Enabled.
		private bool m_busy;
		private Bitmap m_logo;

		public RegistrationPageView(ICommContext context) : base(context)
		{
			InitializeComponent();
		}

		public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
		{
			// Command events may arrive off the UI thread; handle them on it.
			if (InvokeRequired)
			{
				// BeginInvoke posts the call to the UI thread without blocking the sender, and the
				// handler runs again there.
				BeginInvoke(new Action( delegate
				{
					HandleCommandEvent(sender, args);
				} ));
				return;
			}

			// A posted event can arrive after the dialog has been closed and disposed.
			if (IsDisposed)
				return;

			switch (args.CommandName)
			{
				case "UpdateAndShowDialog":
					// ShowDialog blocks until the dialog closes, so the fields and banner are
					// filled in before it opens. ReloadDialog only refreshes a dialog that is
					// already showing.
					show(viewData((Dictionary<string, object>)args.Data));
					ShowDialog();
					break;
				case "ReloadDialog":
					show(viewData((Dictionary<string, object>)args.Data));
					break;
				case "CloseDialog":
					m_busy = false;
					Close();
					break;
			}
		}

		private static CoolSim.Forms.Models.RegistrationPageModel.ViewData viewData(Dictionary<string, object> data)
		{
			// A null dictionary, a missing "ViewData" key and a value of the wrong type all throw
			// the same exception.
			if (data == null || !data.TryGetValue("ViewData", out var raw) ||
				raw is not CoolSim.Forms.Models.RegistrationPageModel.ViewData result)
				throw new Exception("Invalid Input Data");
			return result;
		}

		private void show(CoolSim.Forms.Models.RegistrationPageModel.ViewData viewData)
		{
			// New view data is the answer to a pending Sign In, so the busy state ends here.
			m_busy = false;
			m_check = viewData.Check;
			// Only write a value that actually changed: assigning a TextBox the text it already holds
			// resets its selection.
			if (textBoxCSFKey1.Text != viewData.CSFKey1)
				textBoxCSFKey1.Text = viewData.CSFKey1;
			if (textBoxCSFKey2.Text != viewData.CSFKey2)
				textBoxCSFKey2.Text = viewData.CSFKey2;
			render();
			focusFirstToFix();
		}

		/// <summary>
		/// Renders the current state: progress or a failed check as a banner, the fields enabled or not,
		/// and whether Sign In can be pressed right now.
		/// </summary>
		private void render()
		{
			if (m_busy)
				banner.Set(MessageIcon.Info, true, "Signing in", "Checking your account with the simulation facility.");
			else if (m_check != null && !m_check.Allowed)
				banner.Set(m_check.Problem == CoolSim.Forms.Models.SignInProblem.Connection ? MessageIcon.Warning : MessageIcon.Error,
				           false, m_check.Heading, m_check.Detail);

			banner.Visible = showsBanner();
			textBoxCSFKey1.Enabled = !m_busy;
			textBoxCSFKey2.Enabled = !m_busy;
			updateSignIn();
			layoutContent();
		}

		private bool showsBanner()
		{
			return m_busy || (m_check != null && !m_check.Allowed);
		}

		private void updateSignIn()
		{
			// A user name of only spaces counts as empty. The password is not trimmed, so spaces
			// are part of it.
			buttonSignIn.Enabled = !m_busy && textBoxCSFKey1.Text.Trim() != "" && textBoxCSFKey2.Text != "";
		}

		/// <summary>
		/// Puts the caret where the user has to act: the user name if it is empty, otherwise the
		/// password - selected in full when it has to be retyped.
		/// </summary>
		private void focusFirstToFix()
		{
			// This uses the same trimmed test as updateSignIn, so the caret goes where Sign In is
			// blocked.
			TextBox toFix = textBoxCSFKey1.Text.Trim() == "" ? textBoxCSFKey1 : textBoxCSFKey2;
			ActiveControl = toFix;
			if (m_check != null && m_check.RetypePassword)
				toFix.SelectAll();
			else
				toFix.Select(toFix.TextLength, 0);
		}

		/// <summary>
		/// This converts 96-DPI design units to device pixels. At 144 DPI, for example, Edge 24
		/// becomes 36.
		/// </summary>
		private int px(int logical)
		{
			return DpiUnits.Px(this, logical);
		}

		/// <summary>
		/// Sizes and places every piece against the content width, then sets the client size, so the
		/// window grows to the content instead of clipping it. The logo is scaled to its target width
		/// and shown unstretched.
		/// </summary>
		private void layoutContent()
		{
			int edge = px(Edge);
			int fieldWidth = px(ContentWidth);
			int sectionGap = px(SectionGap);
			int captionGap = px(CaptionGap);
			SuspendLayout();
			int y = edge;

			// m_logo stays unscaled, so every rescale starts from the source bitmap rather than a
			// copy that was already scaled.
			Size logoSize = ImageScale.FitWidth(m_logo, px(LogoWidth));
			// The scaled copy is rebuilt only when its size changes. The old copy is disposed
			// first, because it was created here and would otherwise leak.
			if (logo.Size != logoSize || logo.Image == null)
			{
				logo.Image?.Dispose();
				logo.Image = ImageScale.ToSize(m_logo, logoSize);
			}
			logo.SetBounds(edge, y, logoSize.Width, logoSize.Height);
			logo.Visible = m_logo != null;
			// Without a logo, the heading starts at the top edge.
			y = m_logo != null ? logo.Bottom + px(20) : y;

			heading.SetBounds(edge, y, fieldWidth, heading.PreferredHeight);
			y = heading.Bottom + px(4);
			intro.SetBounds(edge, y, fieldWidth, wrappedHeight(intro, fieldWidth));
			y = intro.Bottom + sectionGap;

			if (showsBanner())
			{
				banner.SetBounds(edge, y, fieldWidth, banner.PreferredHeight(fieldWidth));
				y = banner.Bottom + sectionGap;
			}
			userCaption.SetBounds(edge, y, fieldWidth, userCaption.PreferredHeight);
			y = userCaption.Bottom + captionGap;
			textBoxCSFKey1.SetBounds(edge, y, fieldWidth, textBoxCSFKey1.PreferredHeight);
			y = textBoxCSFKey1.Bottom + px(12);
			passwordCaption.SetBounds(edge, y, fieldWidth, passwordCaption.PreferredHeight);
			y = passwordCaption.Bottom + captionGap;
			textBoxCSFKey2.SetBounds(edge, y, fieldWidth, textBoxCSFKey2.PreferredHeight);
			y = textBoxCSFKey2.Bottom + sectionGap;
			pricing.SetBounds(edge, y, fieldWidth, pricing.PreferredHeight);
			// One more edge above the footer, so the pricing link isn't orphaned against the seam.
			y = pricing.Bottom + edge;

			// The footer's height is added below the last content row, so the footer is never
			// placed over the content.
			Size client = new Size(fieldWidth + 2 * edge, y + footer.Height);
			// Assigning the same client size would still trigger a resize and a layout pass.
			if (ClientSize != client)
				ClientSize = client;
			ResumeLayout(true);
		}

		private static int wrappedHeight(Label label, int width)
		{
			// The height limit is int.MaxValue, so only the width constrains the text and it wraps
			// onto as many lines as it needs. NoPrefix keeps any '&' literal.
			return TextRenderer.MeasureText(label.Text, label.Font, new Size(width, int.MaxValue),
				TextFormatFlags.NoPrefix | TextFormatFlags.TextBoxControl | TextFormatFlags.WordBreak).Height;
		}

		/// <summary>
		/// Shows the busy state and sends the typed credentials up for Authenticate.
		/// </summary>
		private void buttonSignIn_Click(object sender, EventArgs e)
		{
			if (!buttonSignIn.Enabled)
				return;
			m_busy = true;
			render();
			// While busy the fields are disabled and cannot hold the focus.
			ActiveControl = buttonExit;
			CoolSim.Forms.Models.RegistrationPageModel.ViewData authData = new()
			{
				CSFKey1 = textBoxCSFKey1.Text,
				CSFKey2 = textBoxCSFKey2.Text,
			};
			// The model receives only the two typed values, under the key "AuthData".
			Dictionary<string, object> data = new() { { "AuthData", authData } };
			FireViewPropertyChanged(this, CreateCommandEventArgs("Authenticate", data));
		}

		private void field_TextChanged(object sender, EventArgs e)
		{
			updateSignIn();
		}

		private void pricing_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			try
			{
				Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(PricingUrl);
			}
			catch (Exception)
			{
				// If no browser starts, the address is shown so the user can open it by hand.
				DaylightMessageBox.Show("PelneRen couldn't open your web browser.\n" +
					"Go to " + PricingUrl + " to see the plans.", "PelneRen",
					MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		private void buttonExit_Click(object sender, EventArgs e)
		{
			Close();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
					components.Dispose();
				// logo.Image is the scaled copy made in layoutContent. m_logo is the source
				// bitmap, and each is disposed separately.
				logo?.Image?.Dispose();
				m_logo?.Dispose();
			}
			base.Dispose(disposing);
		}

		private Label caption(string text)
		{
			return new Label() { AutoSize = false, Font = DaylightTheme.Strong, Text = text };
		}

		private System.ComponentModel.IContainer components = null;
		// Everything the screen needs, sized and positioned by layoutContent from the content width.
		private PictureBox logo;
		private Label heading;
		private Label intro;
		private StatusBanner banner;
		private Label userCaption;
		private TextBox textBoxCSFKey1;
		private Label passwordCaption;
		private TextBox textBoxCSFKey2;
		private LinkLabel pricing;
		private DialogFooter footer;
		private Button buttonSignIn;
		private Button buttonExit;

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.SuspendLayout();

			// Scale from the 96 DPI baseline to the real screen, with the theme's body font.
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.Font = DaylightTheme.Body;
			this.BackColor = DaylightTheme.Surface;
			this.Text = "Sign in to PelneRen";
			this.Name = "RegistrationPageView";
			// A fixed dialog without maximize or minimize box; it sizes itself to its content.
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.ShowIcon = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;

			// The controls, in reading order: the logo, the heading, the intro, the banner, the two
			// fields with their captions, the pricing link and the footer.
			m_logo = CoolSimMark.Load();
			logo = new PictureBox()
			{
				SizeMode = PictureBoxSizeMode.Normal,
				TabStop = false,
				AccessibleName = "PelneRen",
			};
			heading = new Label()
			{
				AutoSize = false,
				Font = DaylightTheme.Title,
				Text = "Sign in",
			};
			intro = new Label()
			{
				AutoSize = false,
				ForeColor = DaylightTheme.InkSecondary,
				Text = "Use your PelneRen account.",
			};
			banner = new StatusBanner() { Visible = false };
			userCaption = caption("User name");
			textBoxCSFKey1 = new TextBox()
			{
				Name = "textBoxCSFKey1",
				TabIndex = 0,
			};
			textBoxCSFKey1.TextChanged += new System.EventHandler(field_TextChanged);
			passwordCaption = caption("Password");
			textBoxCSFKey2 = new TextBox()
			{
				Name = "textBoxCSFKey2",
				UseSystemPasswordChar = true,
				TabIndex = 1,
			};
			textBoxCSFKey2.TextChanged += new System.EventHandler(field_TextChanged);
			pricing = new LinkLabel()
			{
				AutoSize = false,
				Text = "New to PelneRen? See plans and pricing",
				LinkArea = new LinkArea("New to PelneRen? See plans and pricing".IndexOf("See", StringComparison.Ordinal), "See plans and pricing".Length),
				LinkBehavior = LinkBehavior.HoverUnderline,
				LinkColor = DaylightTheme.Accent,
				ActiveLinkColor = DaylightTheme.AccentHover,
				ForeColor = DaylightTheme.InkSecondary,
				TabIndex = 2,
			};
			pricing.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(pricing_LinkClicked);
			footer = new DialogFooter() { TabIndex = 3 };
			buttonSignIn = new Button()
			{
				Text = "Sign In",
				UseVisualStyleBackColor = false,
				Enabled = false,
			};
			buttonSignIn.Click += new System.EventHandler(buttonSignIn_Click);
			buttonExit = new Button()
			{
				Text = "Exit",
				UseVisualStyleBackColor = false,
			};
			buttonExit.Click += new System.EventHandler(buttonExit_Click);
			// The tab order follows the array: Sign In first, then Exit.
			footer.Add(buttonSignIn);
			footer.Add(buttonExit);
			footer.Arrange(new Button[] { buttonSignIn, buttonExit }, this);
			this.CancelButton = buttonExit;

			this.Controls.AddRange(new System.Windows.Forms.Control[] {
				logo,
				heading,
				intro,
				banner,
				userCaption,
				textBoxCSFKey1,
				passwordCaption,
				textBoxCSFKey2,
				pricing,
				footer,
			});
			// Sized once here at the 96 DPI baseline; layoutContent resizes it after each change of
			// content.
			this.ClientSize = new System.Drawing.Size(368, 420);
			this.ResumeLayout(false);
			layoutContent();
		}
	}
}
