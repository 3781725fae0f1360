/*
 * A Windows Forms window that shows a ShellCtrl under a menu strip. Its Shell menu has a Clear
 * text item that empties the control's text.
 */
#region

using System;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Gui.UserControls;

#endregion

namespace Welvoro.Comm.Gui.Forms
{
    public class ShellWindow : Form
    {
        private IContainer components = null;
        private ShellCtrl m_shellCtrl;
        private MenuStrip menuStrip1;
        private ToolStripMenuItem shellToolStripMenuItem;
        private ToolStripMenuItem clearTextToolStripMenuItem;

        public ShellWindow()
        {
            InitializeComponent();
        }

        private void clearTextToolStripMenuItem_Click(object sender, EventArgs e)
        {
            m_shellCtrl.ClearText();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Layout is suspended while the controls are set up and resumed at the end. The shell
        /// control is anchored on all four sides, so it grows and shrinks with the window.
        /// </summary>
        private void InitializeComponent()
        {
            m_shellCtrl = new ShellCtrl();
            menuStrip1 = new MenuStrip();
            shellToolStripMenuItem = new ToolStripMenuItem();
            clearTextToolStripMenuItem = new ToolStripMenuItem();
            menuStrip1.SuspendLayout();
            SuspendLayout();
            m_shellCtrl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            m_shellCtrl.Location = new System.Drawing.Point(13, 30);
            m_shellCtrl.Name = "m_shellCtrl";
            m_shellCtrl.Size = new System.Drawing.Size(660, 286);
            m_shellCtrl.TabIndex = 0;
            menuStrip1.Items.AddRange(new ToolStripItem[] {
                                                              shellToolStripMenuItem
                                                          });
            menuStrip1.Location = new System.Drawing.Point(0, 0);
            menuStrip1.Name = "menuStrip1";
            menuStrip1.Size = new System.Drawing.Size(685, 24);
            menuStrip1.TabIndex = 1;
            menuStrip1.Text = "menuStrip1";
            shellToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] {
                                                                                  clearTextToolStripMenuItem
                                                                              });
            shellToolStripMenuItem.Name = "shellToolStripMenuItem";
            shellToolStripMenuItem.Size = new System.Drawing.Size(44, 20);
            shellToolStripMenuItem.Text = "Shell";
            clearTextToolStripMenuItem.Name = "clearTextToolStripMenuItem";
            clearTextToolStripMenuItem.Size = new System.Drawing.Size(152, 22);
            clearTextToolStripMenuItem.Text = "Clear text";
            clearTextToolStripMenuItem.Click += new EventHandler(clearTextToolStripMenuItem_Click);
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(685, 328);
            Controls.Add(m_shellCtrl);
            Controls.Add(menuStrip1);
            MainMenuStrip = menuStrip1;
            Name = "ShellWindow";
            Text = "ShellWindow";
            menuStrip1.ResumeLayout(false);
            menuStrip1.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
