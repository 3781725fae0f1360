namespace Welvoro.Comm.Gui.UserControls
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;
    using Welvoro.Comm.Gui.UtilityControls;

    public class EditorPanel : UserControl
    {
        private const int ButtonHeight  = 28;
        private const int ButtonMinWidth = 76;

        private static readonly Color RejectedName = Color.FromArgb(253, 236, 234); // destructive pale

        private System.Timers.Timer m_delayTimer;

        private bool m_renamePressed;
        private bool m_renaming;
        private bool m_closedByButton;
        private bool m_waitingForNameOK;
        private bool m_noApplyIsSet;
        private bool m_noEditLabelIsSet;
        private bool m_noResetIsSet;
        private bool m_nameRemoved;

        #region Events

        public event EditorDialogApply OnEditorApply;
        public event EditorDialogCancel OnEditorCancel;
        public event EditorDialogOK OnEditorOK;
        public event EditorDialogOKButton OnEditorOKButton;
        public event EditorDialogRemove OnEditorRemove;
        public event EditorDialogExport OnEditorExport;
        public event EditorDialogReset OnEditorReset;
        public event EditorNameChange OnEditorNameChange;
        public event EditorSynchronizeChange OnEditorSynchronizeChange;
        public event EditorUseAsDefaultChange OnEditorUseAsDefaultChange;

        #endregion
        #region Component designer generated code

        private System.ComponentModel.IContainer components;

        private ToolTip        m_tips;

        private TableLayoutPanel m_header;
        private Panel            m_nameHost;
        private Panel            m_body;
        private TableLayoutPanel m_footer;
        private FlowLayoutPanel  m_btnArea;
        private FlowLayoutPanel  m_dialogBtns;

        private Label      m_editLabel;
        private TabControl m_tabs;
        private Label      m_nameLbl;
        private Button     m_okBtn, m_cancelBtn, m_applyBtn;
        private Button     m_addToLib, m_resetBtn, m_editNameBtn;
        private TextBox    m_objectNameTxt;
        private CheckBox   m_syncChk, m_defaultChk;
        private Button     m_renameCancelBtn;
        private Button     m_exportBtn;

        public TabControl GetTabArea() { return m_tabs; }

        // A caller that hands in its own TabControl reparents that one; our
        // placeholder (built in InitializeComponent as a host for the designer)
        // is retired. One path, no branch on whether the caller supplied one.
        public void SetTabArea(TabControl tabs)
        {
            if (m_tabs != null && m_tabs.Parent != null) m_tabs.Parent.Controls.Remove(m_tabs);
            m_tabs = tabs;
            m_tabs.Dock = DockStyle.Fill;
            m_body.Controls.Add(m_tabs);
        }

        public Panel        GetButtonArea()    { return m_btnArea;         }
        public Button       GetOkButton()      { return m_okBtn;           }
        public Button       GetCancelButton()  { return m_cancelBtn;       }
        public Button       GetExportButton()  { return m_exportBtn;       }
        public Button       GetApplyButton()   { return m_applyBtn;        }
        public Label        GetNameLabel()     { return m_editLabel;       }
        public Label        GetNameDisplay()   { return m_nameLbl;         }
        public TextBox      GetNameEdit()      { return m_objectNameTxt;   }
        public CheckBox     GetSyncCheckBox()  { return m_syncChk;         }
        public CheckBox     GetDefaultCheckBox() { return m_defaultChk;    }

        public void ResetSpacing()
        {
            if (!m_noApplyIsSet && !m_dialogBtns.Controls.Contains(m_applyBtn))
                m_noApplyIsSet = true;
            if (!m_noEditLabelIsSet && m_nameRemoved)
            {
                m_syncChk.Visible = false;
                m_noEditLabelIsSet = true;
            }
            if (!m_noResetIsSet && !m_btnArea.Controls.Contains(m_resetBtn)
                                && !m_btnArea.Controls.Contains(m_addToLib))
            {
                m_syncChk.Visible = false;
                m_noResetIsSet = true;
            }
        }

        public void AcceptedNameChange(bool accepted)
        {
            if (m_waitingForNameOK)
            {
                m_waitingForNameOK = false;
                if (accepted)
                {
                    m_nameLbl.Text = m_objectNameTxt.Text;
                    resetEditName();
                    m_delayTimer.Enabled = true;
                    m_editNameBtn.Enabled = false;
                    m_renamePressed = false;
                    return;
                }
            }
            finalizeEditName(true);
            m_objectNameTxt.Text = m_nameLbl.Text;
        }

        public void RemoveNameDisplay()
        {
            m_nameRemoved = true;
            m_header.Visible = false;
        }

        public void RemoveRemoveButton()   { m_btnArea.Controls.Remove(m_addToLib);  }
        public void RemoveApplyButton()    { m_dialogBtns.Controls.Remove(m_applyBtn);}
        public void RemoveResetButton()    { m_btnArea.Controls.Remove(m_resetBtn);   }
        public void RemoveExportButton()   { m_btnArea.Controls.Remove(m_exportBtn);  }

        public void SetName(string name)
        {
            m_nameLbl.Text        = name;
            m_objectNameTxt.Text  = name;
            m_editNameBtn.Text    = "Rename";
            m_objectNameTxt.Enabled = false;
            m_objectNameTxt.Visible = false;
            m_nameLbl.Visible       = true;
            m_renameCancelBtn.Enabled = false;
            m_renameCancelBtn.Visible = false;
            m_renaming = false;
            DaylightTheme.SetPrimary(m_editNameBtn, false);

            if (Parent is Forms.EditorDialog dlg && !string.IsNullOrEmpty(name))
                dlg.Text = name;
        }

        public void PerformCancel() { m_cancelBtn_Click(m_cancelBtn, EventArgs.Empty); }

        protected override bool ProcessDialogKey(Keys keyData)
        {
            if (keyData == Keys.Escape)
            {
                if (m_renaming)
                {
                    finalizeEditName(true);
                    return true;
                }
                if (Parent is Forms.EditorDialog)
                {
                    PerformCancel();
                    return true;
                }
            }
            else if (keyData == (Keys.Control | Keys.Enter))
            {
                if (m_okBtn.Parent != null && m_okBtn.Enabled && !m_renaming)
                {
                    m_okBtn_Click(m_okBtn, EventArgs.Empty);
                    return true;
                }
            }
            else if (keyData == Keys.Enter)
            {
                if (m_renaming && m_objectNameTxt.Focused)
                {
                    if (m_editNameBtn.Enabled)
                        m_editNameBtn_Click(m_editNameBtn, EventArgs.Empty);
                    return true;
                }
            }
            return base.ProcessDialogKey(keyData);
        }

        #endregion
        #region Event handlers

        private void m_applyBtn_Click(object sender, EventArgs e)
        {
            if (OnEditorApply != null) OnEditorApply();
        }

        private void m_exportBtn_Click(object sender, EventArgs e)
        {
            if (OnEditorExport != null) OnEditorExport();
        }

        private void m_cancelBtn_Click(object sender, EventArgs e)
        {
            finalizeEditName(true);
            m_closedByButton = true;
            ((Form)Parent).Opacity = 0;
            ((Form)Parent).Hide();
            if (Parent is Forms.DockableForm) ((Forms.DockableForm)Parent).DockHandler.IsHidden = true;
            if (OnEditorCancel != null) OnEditorCancel();
            if      (Parent is Forms.EditorDialog)   ((Forms.EditorDialog)Parent).CloseByButton();
            else if (Parent is Forms.DockableForm)   ((Forms.DockableForm)Parent).DockHandler.Close();
        }

        private void m_okBtn_Click(object sender, EventArgs e)
        {
            if (m_objectNameTxt.Text == "Post Processing" && OnEditorOKButton != null) OnEditorOKButton();
            finalizeEditName(true);
            m_closedByButton = true;
            if (Parent is Forms.DockableForm) ((Forms.DockableForm)Parent).DockHandler.IsHidden = true;
            if (OnEditorOK != null)
            {
                if (Parent is Forms.EditorDialog) ((Forms.EditorDialog)Parent).ShowInTaskbar = false;
                ((Form)Parent).Opacity = 0;
                OnEditorOK();
            }
            if      (Parent is Forms.EditorDialog) ((Forms.EditorDialog)Parent).CloseByButton();
            else if (Parent is Forms.DockableForm) ((Forms.DockableForm)Parent).DockHandler.Close();
        }

        private void m_addToLib_Click(object sender, EventArgs e)
        {
            if (OnEditorRemove != null) OnEditorRemove();
        }

        private void m_resetBtn_Click(object sender, EventArgs e)
        {
            finalizeEditName(true);
            if (OnEditorReset != null) OnEditorReset();
        }

        #endregion
        #region Rename behaviour

        private void m_editNameBtn_Click(object sender, EventArgs e)
        {
            if (m_renamePressed) return;

            m_delayTimer.Enabled = true;
            m_editNameBtn.Enabled = false;
            m_renamePressed = true;

            if (!m_renaming)
            {
                m_renaming = true;
                m_objectNameTxt.Enabled = true;
                m_objectNameTxt.Visible = true;
                m_nameLbl.Visible       = false;
                m_renameCancelBtn.Visible = true;
                m_renameCancelBtn.Enabled = true;
                m_editNameBtn.Text = "Accept";
                DaylightTheme.SetPrimary(m_editNameBtn, true);
                m_tabs.Enabled = false;
                m_objectNameTxt.Focus();
                m_objectNameTxt.SelectAll();
            }
            else
            {
                finalizeEditName(false);
            }
        }

        private void resetEditName()
        {
            m_renaming = false;
            m_objectNameTxt.Enabled = false;
            m_objectNameTxt.Visible = false;
            m_nameLbl.Visible       = true;
            m_objectNameTxt.BackColor = DaylightTheme.Surface;
            m_editNameBtn.Text = "Rename";
            DaylightTheme.SetPrimary(m_editNameBtn, false);
            m_tabs.Enabled = true;
            m_renameCancelBtn.Enabled = false;
            m_renameCancelBtn.Visible = false;
            m_waitingForNameOK = false;
            m_objectNameTxt.Text = m_nameLbl.Text;
        }

        private void finalizeEditName(bool cancel)
        {
            if (!cancel)
            {
                if (!m_waitingForNameOK && OnEditorNameChange != null)
                {
                    m_waitingForNameOK = true;
                    OnEditorNameChange();
                }
                else
                {
                    m_objectNameTxt.BackColor = RejectedName;
                    m_objectNameTxt.Focus();
                }
            }
            else
            {
                resetEditName();
            }
        }

        private void m_delayTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            m_delayTimer.Enabled = false;
            m_renamePressed = false;
            this.Invoke(new DelayOverHandler(DelayOver));
        }

        public void DelayOver() { m_editNameBtn.Enabled = true; }

        #endregion
        #region Checkbox behaviour

        private void m_syncChk_CheckedChanged(object sender, EventArgs e)
        {
            m_cancelBtn.Text = m_syncChk.Checked ? "Close" : "Cancel";
            m_tips.SetToolTip(m_cancelBtn, m_syncChk.Checked
                ? "Close (Esc). Keep synchronized is on, so your changes are already in the model."
                : "Cancel (Esc)");

            if (m_syncChk.Checked)
                m_applyBtn.Enabled = false;
            if (OnEditorSynchronizeChange != null)
                OnEditorSynchronizeChange();
            if (!m_syncChk.Checked)
                m_applyBtn.Enabled = true;
        }

        private void m_defaultChk_CheckedChanged(object sender, EventArgs e)
        {
            if (OnEditorUseAsDefaultChange != null)
                OnEditorUseAsDefaultChange();
        }

        private void m_renameCancelBtn_Click(object sender, EventArgs e)
        {
            finalizeEditName(true);
        }

        #endregion
        // ---------------------------------------------------------------
        // Layout / paint
        // ---------------------------------------------------------------

        /// <summary>
        /// Vertically centres the rename textbox in its host, leaving 8 px
        /// free at the right.
        /// </summary>
        private void m_nameHost_Layout(object sender, LayoutEventArgs e)
        {
            Rectangle cr = m_nameHost.ClientRectangle;
            m_objectNameTxt.SetBounds(cr.Left,
                                      cr.Top + (cr.Height - m_objectNameTxt.Height) / 2,
                                      Math.Max(0, cr.Width - 8),
                                      m_objectNameTxt.Height);
        }

        private void m_footer_Paint(object sender, PaintEventArgs e)
        {
            using (Pen p = new Pen(DaylightTheme.Hairline))
                e.Graphics.DrawLine(p, 0, 0, m_footer.Width, 0);
        }

        private void m_header_Paint(object sender, PaintEventArgs e)
        {
            using (Pen p = new Pen(DaylightTheme.Hairline))
                e.Graphics.DrawLine(p, 0, m_header.Height - 1, m_header.Width, m_header.Height - 1);
        }

        // ---------------------------------------------------------------
        // Factories
        // ---------------------------------------------------------------

        private Button newButton(string name, string text, EventHandler click)
        {
            Button b = new Button
            {
                Name     = name,
                Text     = text,
                AutoSize = true,
                AutoSizeMode = AutoSizeMode.GrowOnly,
                MinimumSize = new Size(ButtonMinWidth, ButtonHeight),
                Size        = new Size(ButtonMinWidth, ButtonHeight),
                Margin   = new Padding(0, 0, 8, 0),
                UseVisualStyleBackColor = true
            };
            b.Click += click;
            DaylightTheme.StyleButton(b, false);
            return b;
        }

        // ---------------------------------------------------------------
        // Constructor / disposal
        // ---------------------------------------------------------------

        public EditorPanel()
        {
            InitializeComponent();
            m_delayTimer = new System.Timers.Timer(200d);
            m_delayTimer.Elapsed += new System.Timers.ElapsedEventHandler(m_delayTimer_Elapsed);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();

            m_tips = new ToolTip(this.components);
            DaylightToolTip.Style(m_tips);

            Font sans = DaylightTheme.Body;

            this.SuspendLayout();
            this.AutoScaleMode = AutoScaleMode.None;
            this.Font = sans;
            this.BackColor = DaylightTheme.Surface;
            this.ForeColor = DaylightTheme.Ink;
            this.Name = "EditorPanel";
            this.Size = new Size(520, 600);

            // --- header -------------------------------------------------
            m_editLabel = new Label
            {
                Name = "m_editLabel",
                Text = "Edit:",
                AutoSize = true
            };

            m_nameLbl = new Label
            {
                Name = "m_nameLbl",
                Text = "Object 1",
                Dock = DockStyle.Fill,
                AutoSize = false,
                AutoEllipsis = true,
                UseMnemonic = false,
                TextAlign = ContentAlignment.MiddleLeft,
                Font = DaylightTheme.Title,
                ForeColor = DaylightTheme.Ink
            };

            m_objectNameTxt = new TextBox
            {
                Name = "m_objectNameTxt",
                Font = DaylightTheme.Title,
                BorderStyle = BorderStyle.FixedSingle,
                BackColor = DaylightTheme.Surface,
                ForeColor = DaylightTheme.Ink,
                Enabled = false,
                Visible = false
            };

            // The textbox is taller than the label it replaces, so the two
            // cannot share a centred vertical strip. Both live in a host that
            // centres the single-line box and fills on the label instead.
            m_nameHost = new Panel
            {
                Name = "m_nameHost",
                Dock = DockStyle.Fill,
                Margin = new Padding(0)
            };
            m_nameHost.Controls.Add(m_objectNameTxt);
            m_nameHost.Controls.Add(m_nameLbl);
            m_nameHost.Layout += new LayoutEventHandler(m_nameHost_Layout);

            m_syncChk = new CheckBox
            {
                Name = "m_syncChk",
                Text = "Keep synchronized",
                AutoSize = true,
                Anchor = AnchorStyles.Left,
                Margin = new Padding(0, 0, 12, 0),
                UseVisualStyleBackColor = true
            };
            m_syncChk.CheckedChanged += new EventHandler(m_syncChk_CheckedChanged);
            m_tips.SetToolTip(m_syncChk, "Apply each change to the model as you make it");

            m_editNameBtn = newButton("m_editNameBtn", "Rename", null);
            m_editNameBtn.Anchor = AnchorStyles.Left;
            m_editNameBtn.Click += new EventHandler(m_editNameBtn_Click);
            m_tips.SetToolTip(m_editNameBtn, "Rename this object");

            m_renameCancelBtn = newButton("m_renameCancelBtn", "Cancel", null);
            m_renameCancelBtn.Anchor = AnchorStyles.Left;
            m_renameCancelBtn.Margin = new Padding(0);
            m_renameCancelBtn.Enabled = false;
            m_renameCancelBtn.Visible = false;
            m_renameCancelBtn.Click += new EventHandler(m_renameCancelBtn_Click);
            m_tips.SetToolTip(m_renameCancelBtn, "Keep the current name (Esc)");

            m_header = new TableLayoutPanel
            {
                Name = "m_header",
                Dock = DockStyle.Top,
                Height = 56,
                Padding = new Padding(16, 12, 16, 12),
                ColumnCount = 4,
                RowCount = 1,
                BackColor = DaylightTheme.Surface
            };
            m_header.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));
            m_header.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            m_header.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            m_header.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            m_header.RowStyles.Add(new RowStyle(SizeType.Percent, 100f));

            m_header.Controls.Add(m_nameHost, 0, 0);
            m_header.Controls.Add(m_syncChk, 1, 0);
            m_header.Controls.Add(m_editNameBtn, 2, 0);
            m_header.Controls.Add(m_renameCancelBtn, 3, 0);
            m_header.Paint += new PaintEventHandler(m_header_Paint);

            // --- body ---------------------------------------------------
            m_tabs = new TabControl
            {
                Name = "m_tabs",
                Dock = DockStyle.Fill,
                Multiline = true
            };

            m_body = new Panel
            {
                Name = "m_body",
                Dock = DockStyle.Fill,
                Padding = new Padding(12, 8, 12, 12),
                BackColor = DaylightTheme.Surface
            };
            m_body.Controls.Add(m_tabs);

            // --- footer -------------------------------------------------
            m_exportBtn = newButton("m_exportBtn", "Export…", new EventHandler(m_exportBtn_Click));
            m_tips.SetToolTip(m_exportBtn, "Save this object to a file");

            m_resetBtn  = newButton("m_resetBtn",  "Reset",  new EventHandler(m_resetBtn_Click));

            m_addToLib  = newButton("m_addToLib",  "Remove", new EventHandler(m_addToLib_Click));
            m_addToLib.Visible = false;   // may be removed entirely by RemoveRemoveButton

            m_defaultChk = new CheckBox
            {
                Name = "m_defaultChk",
                Text = "Use as default",
                AutoSize = true,
                Enabled = false,
                Visible = false,
                Margin = new Padding(4, 6, 8, 0),
                UseVisualStyleBackColor = false
            };
            m_defaultChk.CheckedChanged += new EventHandler(m_defaultChk_CheckedChanged);

            m_btnArea = new FlowLayoutPanel
            {
                Name = "m_btnArea",
                Dock = DockStyle.Fill,
                FlowDirection = FlowDirection.LeftToRight,
                WrapContents = false,
                Margin = new Padding(0),
                BackColor = DaylightTheme.Ground
            };
            m_btnArea.Controls.Add(m_exportBtn);
            m_btnArea.Controls.Add(m_resetBtn);
            m_btnArea.Controls.Add(m_addToLib);
            m_btnArea.Controls.Add(m_defaultChk);

            m_okBtn = newButton("m_okBtn", "OK", new EventHandler(m_okBtn_Click));
            DaylightTheme.SetPrimary(m_okBtn, true);
            m_tips.SetToolTip(m_okBtn, "OK (Ctrl+Enter)");

            m_cancelBtn = newButton("m_cancelBtn", "Cancel", new EventHandler(m_cancelBtn_Click));
            m_cancelBtn.DialogResult = DialogResult.Cancel;
            m_tips.SetToolTip(m_cancelBtn, "Cancel (Esc)");

            m_applyBtn = newButton("m_applyBtn", "Apply", new EventHandler(m_applyBtn_Click));
            m_applyBtn.Margin = new Padding(0);

            m_dialogBtns = new FlowLayoutPanel
            {
                Name = "m_dialogBtns",
                AutoSize = true,
                AutoSizeMode = AutoSizeMode.GrowAndShrink,
                FlowDirection = FlowDirection.LeftToRight,
                WrapContents = false,
                Anchor = AnchorStyles.Right,
                Margin = new Padding(12, 0, 0, 0),
                BackColor = DaylightTheme.Ground
            };
            m_dialogBtns.Controls.Add(m_okBtn);
            m_dialogBtns.Controls.Add(m_cancelBtn);
            m_dialogBtns.Controls.Add(m_applyBtn);

            m_footer = new TableLayoutPanel
            {
                Name = "m_footer",
                Dock = DockStyle.Bottom,
                Height = 53,
                Padding = new Padding(16, 12, 16, 12),
                ColumnCount = 2,
                RowCount = 1,
                BackColor = DaylightTheme.Ground
            };
            m_footer.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));
            m_footer.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            m_footer.RowStyles.Add(new RowStyle(SizeType.Percent, 100f));
            m_footer.Controls.Add(m_btnArea,    0, 0);
            m_footer.Controls.Add(m_dialogBtns, 1, 0);
            m_footer.Paint += new PaintEventHandler(m_footer_Paint);

            this.Controls.Add(m_body);
            this.Controls.Add(m_footer);
            this.Controls.Add(m_header);
            this.ResumeLayout(false);
        }

    }
}
