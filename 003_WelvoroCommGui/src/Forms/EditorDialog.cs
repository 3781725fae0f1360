using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;


namespace Welvoro.Comm.Gui.Forms
{
    public class EditorDialog : ExtendedForm, IWindowUpdate
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private EditorPanel m_editorPanel;

        public event EditorDialogHelp OnEditorHelp;

        /// <summary>
        /// Set only by CloseByButton. It tells OnFormClosing to let the close through instead of
        /// turning it into Cancel.
        /// </summary>
        bool m_closingByButton;

        /// <summary>
        /// Set by FitToContent so that sizing and placement happen at most once per dialog.
        /// </summary>
        bool m_fitted;

        public EditorDialog()
            : base(false, false)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            // ExtendedForm defaults Opacity to 0 so the window is invisible until
            // it's first shown. Callers configure the panel BEFORE Wait() — and
            // fitting the window from those callbacks uses the form's size and
            // position, which is wrong while it's invisible.
            this.Opacity = 1;

            // keep the last width the user sized this dialog to (in-session only),
            // so dialogs don't creep wider each time they're opened
            if (s_lastWidth > 0)
                this.Width = s_lastWidth;
        }

        /// <summary>
        /// Sizes and positions the dialog once its TabControls hold their final
        /// content: widens the form just enough that no tab-page label is elided,
        /// then grows the dialog's height to fit its tallest page — capped
        /// at 85% of the screen so a big page can never push the buttons off-screen
        /// — and finally places it. Runs only once per dialog.
        ///
        /// Must be called AFTER everything has been added to the tab pages —
        /// the heights are computed from the controls' own preferred sizes.
        /// </summary>
        public void FitToContent()
        {
            // A maximized or minimized form does not report its restored size. m_fitted is left
            // false in that case, so a later call made while Normal still fits the dialog.
            if (m_fitted || this.WindowState != FormWindowState.Normal)
                return;
            m_fitted = true;

            TabControl tabs = this.GetTabArea();
            TabPage selected = tabs?.SelectedTab;
            // Measurements are only taken once the selected page has a window handle. Without one,
            // only placement runs and the size is left as it is.
            if (selected != null && selected.IsHandleCreated)
            {
                fitTabs(tabs);
                fitHeight(tabs, selected);
            }

            // Placement runs whether or not any fitting happened.
            DialogPlacement.Place(this, true);
        }

        // Width: if the tab labels don't all fit within the header strip, widen
        // the form by the shortfall (capped at 90% of the screen).
        private void fitTabs(TabControl tabs)
        {
            // Multiline tabs wrap instead of eliding labels, and with no tabs there is nothing to
            // widen for.
            if (tabs.Multiline || tabs.TabCount == 0)
                return;

            // Eight logical pixels of slack, scaled for DPI; at 150% scaling this becomes 12.
            int needed = DpiUnits.Px(this, 8);
            for (int j = 0; j < tabs.TabCount; j++)
                needed += tabs.GetTabRect(j).Width;

            // Example: three tabs of 120 px plus 8 gives 368 against a client width of 340, so
            // extra is 28 and the form grows by 28 px. The growth is capped at 90% of the working
            // area, which is 1728 on a 1920-wide screen.
            int extra = needed - tabs.ClientSize.Width;
            if (extra > 0)
            {
                this.Width = Math.Min(this.Width + extra,
                    Screen.FromControl(this).WorkingArea.Width * 9 / 10);
                // Lays out now so that the DisplayRectangle read later in fitHeight reflects the
                // new width.
                this.PerformLayout();
            }
        }

        // Height: every page is a separate dock stack in the same DisplayRectangle,
        // so compute each page's required height and grow to the tallest. Pages are
        // dry-run-measured, never mutated — see contentBottom for what stackHeight
        // misses.
        private void fitHeight(TabControl tabs, TabPage selected)
        {
            int width = tabs.DisplayRectangle.Width;
            int tallest = 0;
            foreach (TabPage page in tabs.TabPages)
            {
                // Each page's label column is fitted before its stack is measured.
                EditorLayout.FitLabelColumn(page);
                tallest = Math.Max(tallest, stackHeight(page, width));
            }

            // the selected page's measured content reach, plus a small margin
            int measured = contentBottom(selected, selected) - selected.AutoScrollPosition.Y;
            if (measured > 0)
                tallest = Math.Max(tallest, measured + DpiUnits.Px(this, 12));
            // Nothing was measurable, so the current height is kept.
            if (tallest <= 0)
                return;

            Rectangle screen = Screen.FromControl(this).WorkingArea;
            // The cap is 85% of the working-area height, for example 884 px on a 1040 px area.
            this.Height = EditorGeometry.FittedHeight(
                this.Height, selected.ClientSize.Height, tallest,
                0, this.MinimumSize.Height, screen.Height * 85 / 100);
        }

        // Height a page's Dock=Top stack wants at the given width, from each
        // top-docked or filling child's preferred height plus its vertical margin.
        // This is a dry run: nothing on the page is mutated.
        private static int stackHeight(TabPage page, int width)
        {
            int height = 0;
            foreach (Control child in page.Controls)
            {
                // Top-docked children stack vertically, and the page's own layout fills it
                // (EditorLayout.Normalize). contentBottom measures the selected page alone, so
                // a taller page behind it is measured here. Other docking and anchoring styles
                // are picked up by contentBottom.
                if (child.Dock == DockStyle.Top || child.Dock == DockStyle.Fill)
                    height += child.GetPreferredSize(new Size(width - child.Margin.Horizontal, 0))
                                   .Height + child.Margin.Vertical;
            }
            return height;
        }

        // How far down page's client area its fill content actually reaches.
        // stackHeight above only sees top-docked children; visible children that
        // are docked Fill/Left/Right, or anchored to both top and bottom, are
        // measured here in page coordinates. Recursing into visible children
        // without mutating the page covers panels nested deeper than one level.
        private static int contentBottom(Control parent, TabPage page)
        {
            int bottom = 0;
            foreach (Control child in parent.Controls)
            {
                if (!child.Visible)
                    continue;
                // Children docked Fill, Left or Right, or anchored to both top and bottom, stretch
                // with their parent, so their bottom edge marks how far the content reaches.
                bool fills = child.Dock == DockStyle.Fill
                    || child.Dock == DockStyle.Left
                    || child.Dock == DockStyle.Right
                    || (child.Dock == DockStyle.None
                        && (child.Anchor & (AnchorStyles.Top | AnchorStyles.Bottom))
                        == (AnchorStyles.Top | AnchorStyles.Bottom));
                if (fills)
                {
                    // in page-coordinate space, top edge + height + bottom margin.
                    int topInPage = page.PointToClient(parent.PointToScreen(child.Location)).Y;
                    bottom = Math.Max(bottom, topInPage + child.Height + child.Margin.Bottom);
                }
                // Recursion happens whether or not the child fills, so fill content nested inside
                // top-docked panels is still found.
                bottom = Math.Max(bottom, contentBottom(child, page));
            }
            return bottom;
        }

        public EditorPanel GetEditorPanel()
        {
            return m_editorPanel;
        }

        public TabControl GetTabArea()
        {
            return m_editorPanel.GetTabArea();
        }

        public Panel GetButtonArea()
        {
            return m_editorPanel.GetButtonArea();
        }

        public Label GetNameLabel()
        {
            return m_editorPanel.GetNameLabel();
        }

        public Label GetNameDisplay()
        {
            return m_editorPanel.GetNameDisplay();
        }

        public TextBox GetNameEdit()
        {
            return m_editorPanel.GetNameEdit();
        }

        public void ResetSpacing()
        {
            m_editorPanel.ResetSpacing();
        }

        public void RemoveNameDisplay()
        {
            m_editorPanel.RemoveNameDisplay();
        }

        public void RemoveRemoveButton()
        {
            m_editorPanel.RemoveRemoveButton();
        }

        public void RemoveApplyButton()
        {
            m_editorPanel.RemoveApplyButton();
        }

        public void RemoveResetButton()
        {
            m_editorPanel.RemoveResetButton();
        }

        public void SetName(string name)
        {
            m_editorPanel.SetName(name);
        }

        private void EditorDialog_Load(object sender, System.EventArgs e)
        {
            this.Hide();
        }

        public void CloseByButton()
        {
            // The flag must be set before Close, because OnFormClosing reads it during that call.
            m_closingByButton = true;
            this.Close();
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // A plain close (system X box, Escape, alt-F4) runs the Cancel path —
            // a dialog window has no other sensible close. Closes made through
            // CloseByButton and non-user closes are unaffected.
            if (!m_closingByButton && e.CloseReason == CloseReason.UserClosing)
            {
                e.Cancel = true;
                // PerformCancel is posted with BeginInvoke so that it runs after this closing
                // event has returned, not inside it.
                this.BeginInvoke(new MethodInvoker(m_editorPanel.PerformCancel));
                return;
            }
            base.OnFormClosing(e);
        }

        private void EditorDialog_ResizeEnd(object sender, EventArgs e)
        {
            // remember restored-size resizes (not maximized/minimized states)
            if (this.WindowState == FormWindowState.Normal
                && this.Width >= this.MinimumSize.Width)
                s_lastWidth = this.Width;
        }

        // Width to open new (or reset) dialogs at — last width the user chose,
        // for this session only; 0 before the user has sized one.
        static int s_lastWidth;

        private void EditorDialog_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            // With no subscribers the event field is null.
            if (OnEditorHelp != null)
                OnEditorHelp();
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.m_editorPanel = new Welvoro.Comm.Gui.UserControls.EditorPanel();
            this.SuspendLayout();

            // m_editorPanel
            this.m_editorPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_editorPanel.Name = "m_editorPanel";
            this.m_editorPanel.TabIndex = 0;

            // EditorDialog
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.Font = Welvoro.Comm.Gui.UtilityControls.DaylightTheme.Body;
            this.ClientSize = new System.Drawing.Size(520, 600);
            this.MinimumSize = new System.Drawing.Size(440, 380);
            this.Controls.Add(this.m_editorPanel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowIcon = false;
            this.Name = "EditorDialog";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Edit";
            this.HelpButtonClicked += new CancelEventHandler(this.EditorDialog_HelpButtonClicked);
            this.ResizeEnd += new System.EventHandler(this.EditorDialog_ResizeEnd);
            this.Load += new System.EventHandler(this.EditorDialog_Load);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
