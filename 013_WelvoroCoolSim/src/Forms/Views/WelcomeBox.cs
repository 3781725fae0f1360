namespace Welvoro.CoolSim.Forms.Views
{
    using System;
    using DpiUnits = Welvoro.Comm.Gui.DpiUnits;
    using Welvoro.Comm.Gui.UtilityControls;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Windows.Forms;

	using Welvoro.Comm.Commands;
	using Welvoro.Comm.Context;
	using Welvoro.CoolSim.Forms.Controllers;

    public partial class WelcomeBox : ViewBase
    {
        #region Layout

        // Logical measures at 96 dpi, converted to device pixels when laid out.
        const int Edge = 24;
        /// <summary>
        /// With Edge 24 and ContentWidth 380, the client area is 428 logical pixels wide.
        /// </summary>
        const int ContentWidth = 380;
        const int SectionGap = 20;
        const int RowGap = 8;
        const int LogoWidth = 132;

        /// <summary>
        /// The product website.
        /// </summary>
        const string SiteUrl = "https://product-site.example/";
        /// <summary>The support mail address.</summary>
        const string SupportAddress = "support@product-site.example";

        #endregion

        /// <summary>
        /// Where to go, and what to say if the machine cannot take the user
        /// there.
        /// </summary>
        sealed class Destination
        {
            public string Title;
            public string Detail;
            public string Target;
            public string Fallback;
        }

        /// <summary>
        /// Row order on screen and row TabIndex follow this array's order.
        /// </summary>
        static readonly Destination[] s_destinations = new Destination[]
        {
            new Destination { Title = "Watch the CoolSim Quickstart",
                              Detail = "A video introduction for new users.",
                              Target = "https://product-site.example/training-material/coolsim-quickstart/",
                              Fallback = "Go to product-site.example/training-material/coolsim-quickstart to watch it." },
            new Destination { Title = "Browse the training videos",
                              Detail = "Room layout, CRACs, racks, post-processing, troubleshooting a failed mesh and more.",
                              Target = "https://product-site.example/training-material/",
                              Fallback = "Go to product-site.example/training-material to see the training videos." },
            new Destination { Title = "Read the news and release notes",
                              Detail = "Product releases and announcements.",
                              Target = "https://product-site.example/news/",
                              Fallback = "Go to product-site.example/news to read the release notes." },
            new Destination { Title = "Email support",
                              Detail = SupportAddress,
                              Target = "mailto:" + SupportAddress,
                              Fallback = "Write to " + SupportAddress + " from your mail program." },
        };

        public WelcomeBox(ICommContext context) :
            base(context)
        {
            InitializeComponent();
        }

        #region Command events

        /// <summary>
        /// Handles command events related to the Welcome Box and updates the form as needed
        /// </summary>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    updateAndShowDialog(args.Data);
                    break;
            }
        }

        #endregion Command events

        #region Helper functions

        /// <summary>
        /// Shows the Welcome Box
        /// </summary>
        /// <param name="data">The command data</param>
        private void updateAndShowDialog(Dictionary<string, object> data)
        {
            this.ShowDialog();
        }

        /// <summary>
        /// Converts a logical 96-dpi measure to device pixels for this form.
        /// </summary>
        private int px(int logical)
        {
            // Example: at 144 dpi, an Edge of 24 becomes 36 device pixels.
            return DpiUnits.Px(this, logical);
        }

        /// <summary>
        /// Flows the content down the form and sizes the form to it.
        /// </summary>
        private void layoutContent()
        {
            // The top margin reuses the edge value, so the content starts 24 logical pixels down.
            int left = px(Edge);
            int width = px(ContentWidth);

            SuspendLayout();

            int y = left;

            var logoSize = ImageScale.FitWidth(m_logo, px(LogoWidth));
            // The scaled logo is rebuilt only when its size changes, and the previous image is
            // disposed so repeated layouts do not leak bitmaps.
            if (logo.Size != logoSize || logo.Image == null)
            {
                logo.Image?.Dispose();
                logo.Image = ImageScale.ToSize(m_logo, logoSize);
            }
            logo.SetBounds(left, y, logoSize.Width, logoSize.Height);
            logo.Visible = m_logo != null;
            // With no logo, the heading moves up to the top margin.
            y = m_logo != null ? logo.Bottom + px(SectionGap) : y;

            heading.SetBounds(left, y, width, heading.PreferredHeight);
            y = heading.Bottom + px(4);
            version.SetBounds(left, y, width, version.PreferredHeight);
            y = version.Bottom + px(SectionGap);

            foreach (var row in rows)
            {
                row.SetBounds(left, y, width, row.PreferredHeightFor(width));
                y = row.Bottom + px(RowGap);
            }
            // The gap after the last row is replaced by the edge margin below the rows.
            y += left - px(RowGap);

            // Example at 96 dpi: the width is 380 + 2 * 24 = 428, and the height is the flowed
            // content plus the footer.
            var size = new System.Drawing.Size(width + 2 * left, y + footer.Height);
            if (ClientSize != size) ClientSize = size;
            ResumeLayout(true);
        }

        /// <summary>
        /// Opens the destination's target with the shell. Failing to start it is
        /// reported with the destination's fallback text.
        /// </summary>
        private static void open(Destination destination)
        {
            try
            {
                // Target is handed to the desktop's opener, so the default browser or mail program opens it.
                Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(destination.Target);
            }
            catch (Exception)
            {
                // Any failure to start, such as no mail program being registered, is shown as a
                // warning that includes the fallback text.
                DaylightMessageBox.Show("CoolSim couldn't open " +
                                 (destination.Target.StartsWith("mailto:", System.StringComparison.Ordinal)
                                      ? "your mail program" : "your web browser") + ".\n" + destination.Fallback,
                                 "CoolSim",
                                 MessageBoxButtons.OK,
                                 MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Opens the product website.
        /// </summary>
        private void website_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            // Title and Detail stay null because open reads only Target and Fallback.
            open(new Destination { Target = SiteUrl, Fallback = "Go to product-site.example in your browser." });
        }

        private void okButton_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }
        #endregion Helper functions
    }
}
