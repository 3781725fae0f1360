using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.CoolSim.Forms.Views
{
    public partial class WelcomeBox : ViewBase
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private PictureBox logo;
        private Label heading;
        private Label version;
        private LinkRow[] rows;
        private LinkLabel website;
        private DialogFooter footer;
        private Button okButton;
        private Bitmap m_logo;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                components?.Dispose();
                logo?.Image?.Dispose();
                m_logo?.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the controls, then flows them down the form.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.SuspendLayout();
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Font = DaylightTheme.Body;
            this.BackColor = DaylightTheme.Surface;
            this.Text = "Welcome to CoolSim";
            this.Name = "WelcomeBox";
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;

            System.Reflection.Assembly assembly = System.Reflection.Assembly.GetExecutingAssembly();
            System.Version version = assembly.GetName().Version;

            string strVersion = "Version " + version;
            string welcome = "Welcome to CoolSim " + version.Major + '.' + version.Minor;

            m_logo = CoolSimMark.Load();
            logo = new PictureBox {
                SizeMode = PictureBoxSizeMode.Normal,
                TabStop = false,
                AccessibleName = "CoolSim",
            };

            heading = new Label {
                AutoSize = false,
                Font = DaylightTheme.Title,
                Text = welcome,
            };

            this.version = new Label {
                AutoSize = false,
                ForeColor = DaylightTheme.InkSecondary,
                Text = strVersion,
            };

            rows = new LinkRow[s_destinations.Length];
            for (int i = 0; i < s_destinations.Length; i++)
            {
                var destination = s_destinations[i];
                rows[i] = new LinkRow {
                    Text = destination.Title,
                    Detail = destination.Detail,
                    TabIndex = i,
                };
                rows[i].Click += (a, b) => open(destination);
            }

            website = new LinkLabel {
                AutoSize = true,
                Text = "product-site.example",
                LinkBehavior = LinkBehavior.HoverUnderline,
                LinkColor = DaylightTheme.Accent,
                ActiveLinkColor = DaylightTheme.AccentHover,
                BackColor = DaylightTheme.Ground,
                TabIndex = 0,
            };
            website.LinkClicked += new LinkLabelLinkClickedEventHandler(website_LinkClicked);

            footer = new DialogFooter { TabIndex = rows.Length };
            footer.SetLeft(website);
            okButton = new Button { Text = "Close", UseVisualStyleBackColor = false };
            okButton.Click += new EventHandler(okButton_Click);
            footer.Add(okButton);
            footer.Arrange(new[] { okButton }, this);
            this.Controls.Add(logo);
            this.Controls.Add(heading);
            this.Controls.Add(this.version);
            this.Controls.AddRange(rows);
            this.Controls.Add(footer);
            this.ClientSize = new System.Drawing.Size(428, 480);
            this.ActiveControl = okButton;
            this.ResumeLayout(false);
            layoutContent();
        }
    }
}
