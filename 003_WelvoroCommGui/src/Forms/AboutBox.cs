using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.Forms
{
    // The About box: the product logo, the product name and version, the copyright and the
    // licence agreement in a read-only box, over a footer with the product website link on the
    // left and "Close" on the right. Product, version, copyright and the agreement text come
    // from the main assembly at run time.
    internal class AboutBox : Form
    {
        // Logical (96 dpi) measures: the page margin, the content column width, the agreement
        // box height and the logo width.
        private const int Edge = 24;
        private const int ContentWidth = 440;
        private const int LicenseHeight = 240;
        private const int LogoWidth = 132;
        /// <summary>
        /// Opened by the footer link; if no browser can start, a message box is shown instead.
        /// </summary>
        private const string SiteUrl = "https://www.productsite.example/";

        private System.ComponentModel.IContainer components = null;
        private PictureBox logoPictureBox;
        private Label labelProductName;
        private Label labelVersion;
        private Label labelCopyright;
        private Label licenseCaption;
        private TextBox textBoxDescription;
        private LinkLabel website;
        private DialogFooter footer;
        private Button okButton;

        private Assembly m_assembly;
        private bool mShowAllowed;
        private Bitmap m_logo;   // the host program's logo, owned by us once applied

        public string AssemblyTitle
        {
            get
            {
                object[] attributes = m_assembly.GetCustomAttributes(typeof(AssemblyTitleAttribute), false);
                if (attributes.Length > 0)
                {
                    AssemblyTitleAttribute titleAttribute = (AssemblyTitleAttribute)attributes[0];
                    if (titleAttribute.Title != "")
                    {
                        return titleAttribute.Title;
                    }
                }
                // Without a non-empty title attribute, the assembly file name stands in for it.
                return System.IO.Path.GetFileNameWithoutExtension(m_assembly.CodeBase);
            }
        }

        public string AssemblyVersion
        {
            get { return m_assembly.GetName().Version.ToString(); }
        }

        public string AssemblyProduct
        {
            get
            {
                object[] attributes = m_assembly.GetCustomAttributes(typeof(AssemblyProductAttribute), false);
                if (attributes.Length == 0) return "";
                return ((AssemblyProductAttribute)attributes[0]).Product;
            }
        }

        public string AssemblyCopyright
        {
            get
            {
                object[] attributes = m_assembly.GetCustomAttributes(typeof(AssemblyCopyrightAttribute), false);
                if (attributes.Length == 0) return "";
                return ((AssemblyCopyrightAttribute)attributes[0]).Copyright;
            }
        }

        public AboutBox()
        {
            InitializeComponent();
            // UpdateTexts must run again after SetMainAssembly, since this first call reads the
            // executing assembly.
            m_assembly = Assembly.GetExecutingAssembly(); // overridden by SetMainAssembly
            UpdateTexts();
        }

        public void SetMainAssembly(Assembly assembly)
        {
            m_assembly = assembly;
        }

        public void UpdateTexts()
        {
            // Prefers the product attribute, then the title, so the caption is never empty while
            // the assembly has a file name.
            Text = "About " + productName();
            Version version = m_assembly.GetName().Version;
            // The product name followed by the assembly's major.minor version.
            labelProductName.Text = string.Format("{0} {1}.{2}", productName(), version.Major, version.Minor);
            labelVersion.Text = "Version " + AssemblyVersion;
            labelCopyright.Text = AssemblyCopyright;
            layoutContent();
        }

        private string productName()
        {
            string product = AssemblyProduct;
            return product != "" ? product : AssemblyTitle;
        }

        /// <summary>
        /// Blocks every attempt to show the form until InitForm has run, including Show and
        /// ShowDialog.
        /// </summary>
        protected override void SetVisibleCore(bool value)
        {
            // Only show once InitForm has allowed it.
            base.SetVisibleCore(value && mShowAllowed);
        }

        public void InitForm()
        {
            mShowAllowed = true;
            UpdateTexts();
        }

        /// <summary>
        /// Keeps its own copy of the image, so the caller may dispose the original; the old copy
        /// and the displayed bitmap are released first.
        /// </summary>
        public void SetLogo(Image img)
        {
            m_logo?.Dispose();
            m_logo = img != null ? new Bitmap(img) : null;
            logoPictureBox.Image?.Dispose();
            // Clearing the image forces layoutContent to rebuild the scaled bitmap even when its
            // size is unchanged.
            logoPictureBox.Image = null; // repainted by layoutContent()
            layoutContent();
        }

        public void SetDescription(string description)
        {
            // Strip a leading byte-order mark from the agreement text.
            textBoxDescription.Text = (description ?? string.Empty).TrimStart('\uFEFF');
            // Empty text hides both the caption and the box, and layoutContent then leaves their
            // space out.
            licenseCaption.Visible = textBoxDescription.TextLength > 0;
            textBoxDescription.Visible = textBoxDescription.TextLength > 0;
            layoutContent();
        }

        protected override void OnLoad(EventArgs e)
        {
            DaylightTheme.Apply(this);
            base.OnLoad(e);
            layoutContent();
            // Placement comes after layout so the final client size is known.
            DialogPlacement.Place(this, false);
            // Removes the default selection so the agreement text does not open fully highlighted.
            textBoxDescription.Select(0, 0);
        }

        // A logical (96-dpi) measure in the form's device units.
        private int px(int logical) { return DpiUnits.Px(this, logical); }

        // The content column top to bottom — logo, the product name and version block, the
        // license agreement (when there's one) — over the footer; the window is that column plus
        // the side margins. The version block moves up when there's no logo.
        private void layoutContent()
        {
            if (footer == null) return; // before the designer has built the children
            int edge = px(Edge), width = px(ContentWidth);
            SuspendLayout();
            int top = edge;
            // Logo: scaled to fit the logo width, at the left page margin.
            Size logoSize = ImageScale.FitWidth(m_logo, px(LogoWidth));
            // The scaled copy is rebuilt only when its size changes or no copy exists, and the
            // previous copy is disposed.
            if (logoPictureBox.Size != logoSize || logoPictureBox.Image == null)
            {
                logoPictureBox.Image?.Dispose();
                logoPictureBox.Image = ImageScale.ToSize(m_logo, logoSize);
            }
            logoPictureBox.SetBounds(edge, top, logoSize.Width, logoSize.Height);
            logoPictureBox.Visible = m_logo != null;
            // Without a logo the product name starts at the top margin.
            top = m_logo != null ? logoPictureBox.Bottom + px(20) : top;

            labelProductName.SetBounds(edge, top, width, labelProductName.PreferredHeight);
            top = labelProductName.Bottom + px(4);
            labelVersion.SetBounds(edge, top, width, labelVersion.PreferredHeight);
            top = labelVersion.Bottom + px(2);
            labelCopyright.SetBounds(edge, top, width, labelCopyright.PreferredHeight);
            top = labelCopyright.Bottom;
            if (textBoxDescription.TextLength > 0)
            {
                top += px(20);
                licenseCaption.SetBounds(edge, top, width, licenseCaption.PreferredHeight);
                top = licenseCaption.Bottom + px(6);
                textBoxDescription.SetBounds(edge, top, width, px(LicenseHeight));
                top = textBoxDescription.Bottom;
            }
            top += edge; // the page margin under the last element, then the footer
            // For example, at 96 dpi with no logo or agreement the width is 440 + 2 × 24 = 488.
            Size want = new Size(width + 2 * edge, top + footer.Height);
            // Assigning only on change avoids a resize and a fresh layout pass when nothing moved.
            if (ClientSize != want) ClientSize = want;
            ResumeLayout(true);
        }

        private void website_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                // The desktop's opener opens the URL in the default browser.
                Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(SiteUrl);
            }
            catch (Exception)
            {
                DaylightMessageBox.Show("PelneRen couldn't open your web browser.\nGo to productsite.example in your browser.",
                                      "PelneRen", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        ///  Run clean up code
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null) components.Dispose();
                // ...and dispose of the image, both the displayed copy and the one it was made from.
                if (logoPictureBox != null && logoPictureBox.Image != null) logoPictureBox.Image.Dispose();
                if (m_logo != null) m_logo.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();

            SuspendLayout();
            // Designed at 96 dpi, scaled by the system DPI
            AutoScaleDimensions = new SizeF(96F, 96F);
            AutoScaleMode = AutoScaleMode.Dpi;
            Font = DaylightTheme.Body;
            BackColor = DaylightTheme.Surface;
            Name = "AboutBox";

            // FormBorderStyle
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;

            // The product logo, set through SetLogo; hidden until one is applied.
            logoPictureBox = new PictureBox()
            {
                SizeMode = PictureBoxSizeMode.Normal,
                TabStop = false,
                Visible = false
            };

            labelProductName = new Label()
            {
                AutoSize = false,
                Font = DaylightTheme.Title
            };
            // Secondary ink for the version and the copyright.
            labelVersion = new Label()
            {
                AutoSize = false,
                ForeColor = DaylightTheme.InkSecondary
            };
            labelCopyright = new Label()
            {
                AutoSize = false,
                ForeColor = DaylightTheme.InkSecondary
            };

            licenseCaption = new Label()
            {
                AutoSize = false,
                Font = DaylightTheme.Strong,
                Text = "License agreement",
                Visible = false
            };
            textBoxDescription = new TextBox()
            {
                Multiline = true,
                ReadOnly = true,
                WordWrap = true,
                ScrollBars = ScrollBars.Vertical,
                BackColor = DaylightTheme.Surface,
                ForeColor = DaylightTheme.Ink,
                TabIndex = 0,
                Visible = false,
                AccessibleName = "License agreement"
            };

            // The product website, as a link — left edge of the footer.
            website = new LinkLabel()
            {
                AutoSize = true,
                Text = "productsite.example",
                LinkBehavior = LinkBehavior.HoverUnderline,
                LinkColor = DaylightTheme.Accent,
                ActiveLinkColor = DaylightTheme.AccentHover,
                BackColor = DaylightTheme.Ground,
                TabIndex = 0
            };
            website.LinkClicked += new LinkLabelLinkClickedEventHandler(website_LinkClicked);

            ///////////////////////////
            // The footer: the site link on its left, "Close" on its right.
            footer = new DialogFooter() { TabIndex = 1 };
            footer.SetLeft(website);
            okButton = new Button()
            {
                Text = "Close",
                DialogResult = DialogResult.Cancel, // closing; no need for separate methods
                UseVisualStyleBackColor = false
            };
            footer.Add(okButton);
            footer.Arrange(new Button[] { okButton }, this);
            ///////////////////////////

            Controls.AddRange(new Control[] {
                logoPictureBox,
                labelProductName, labelVersion, labelCopyright,
                licenseCaption, textBoxDescription,
                footer
                });
            ActiveControl = okButton;
            // Logical (96 dpi) size; layoutContent sizes the window to its content.
            ClientSize = new Size(488, 360);

            // Resume Layout
            ResumeLayout(false);
        }
    }
}
