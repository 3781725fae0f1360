/*
 * Builds a WinForms panel that shows the application's debug log or event log as text, with the
 * log's file path beneath it and radio buttons plus a Refresh button along the bottom.
 * constructControls creates the child controls inside the panel supplied by the base class.
 * initializeControls arranges them in a three-by-three table and sets them up through
 * initializeComponents, and DoLayout later switches on auto-sizing. RefreshLogView reads the text
 * and path from the current application for its session's current context, picking the event log
 * when that radio button is checked and the debug log otherwise. Refresh separately hands the
 * first data item to a property control if the base class created one.
 */
using System;
using System.Windows.Forms;

using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.UserControls;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class DebugLogPanelWinProxy : PanelWinProxy
    {
        #region Public Properties ***************************************

        public override bool CanHaveLabel { get { return false; } }

        public override bool HasVisible { get { return true; } }

        public override bool HasEnabled { get { return true; } }

        public override bool HasExpanded { get { return false; } }

        public override bool HasChecked { get { return true; } }

        public override bool HasSelected { get { return false; } }

        public override bool HasTextFont { get { return true; } }

        public override bool HasTextColor { get { return true; } }

        #endregion // Public Properties **********************************

        #region Protected Methods ***************************************
        protected override void constructControls()
        {
            base.constructControls();

            // base.constructControls has to run first because it creates m_container, which is
            // cast to Panel here; a container of any other type throws InvalidCastException.
            m_logpanel = (Panel)this.m_container;
            // Controls are only created here; their placement and settings come in
            // initializeControls, which needs every one of these fields to be non-null.
            m_baseTable = new TableLayoutPanel();
            m_logTableRadio = new RadioButton();
            m_logTxtRadio = new RadioButton();
            m_showDebugLog = new RadioButton();
            m_showEventLogRadio = new RadioButton();            
            m_logPathText = new TextBox();
            m_refreshLogBtn = new Button();
            m_logTextBox = new RichTextBox();
            m_groupBox2 = new GroupBox();
            m_groupBox3 = new GroupBox();
            m_group1 = new FlowLayoutPanel();
            m_group2 = new FlowLayoutPanel();
        }
        
        protected override void initializeControls()
        {
            // Auto-sizing stays off while the table is filled and is switched on in DoLayout after
            // the base layout pass.
            this.m_logpanel.AutoSize = false;
            this.m_baseTable.AutoSize = false;

            this.m_logpanel.Dock = DockStyle.Fill;
            this.m_logpanel.AutoScroll = false;
            this.m_logpanel.Controls.Add(m_baseTable);

            this.m_baseTable.Dock = DockStyle.Fill;
            this.m_baseTable.RowCount = 3;
            this.m_baseTable.ColumnCount = 3;
            
            // The absolute column is allotted first and the percentages share what is left: a
            // table 580 px wide gives 80 px to the third column and splits the other 500 as 300
            // and 200. Rows work the same way: 20 px for the path, 30 px for the controls, and the
            // rest for the log text.
            ColumnStyle l_column1 = new ColumnStyle(SizeType.Percent, 60);
            ColumnStyle l_column2 = new ColumnStyle(SizeType.Percent, 40);
            ColumnStyle l_column3 = new ColumnStyle(SizeType.Absolute, 80);
            RowStyle l_row1 = new RowStyle(SizeType.Percent,100);
            RowStyle l_row2 = new RowStyle(SizeType.Absolute, 20);
            RowStyle l_row3 = new RowStyle(SizeType.Absolute, 30);

            // Add the column styles and row styles that determine layout after it's been created.
            m_baseTable.ColumnStyles.Add(l_column1);
            m_baseTable.ColumnStyles.Add(l_column2);
            m_baseTable.ColumnStyles.Add(l_column3);
            m_baseTable.RowStyles.Add(l_row1);
            m_baseTable.RowStyles.Add(l_row2);
            m_baseTable.RowStyles.Add(l_row3);

            // Cells are given as column then row: the log box on top, the path field in the
            // middle, and both radio groups and the Refresh button in the bottom row.
            this.m_baseTable.Controls.Add(m_logTextBox, 0, 0);
            this.m_baseTable.Controls.Add(m_logPathText,0,1);
            this.m_baseTable.Controls.Add(m_groupBox2, 0,2);
            this.m_baseTable.Controls.Add(m_groupBox3, 1,2);
            this.m_baseTable.Controls.Add(m_refreshLogBtn, 2,2);

            // Spanning all three columns lets the log box and path field use the full width
            // instead of only the 60 percent column.
            this.m_baseTable.SetColumnSpan(m_logTextBox,3);
            this.m_baseTable.SetColumnSpan(m_logPathText,3);

            m_groupBox2.Controls.Add(m_group1);
            m_groupBox3.Controls.Add(m_group2);

            // The two log-choice radios share m_group1 and the two format radios share m_group2,
            // so WinForms makes each pair mutually exclusive within its own container.
            m_group1.Controls.Add(m_showDebugLog);
            m_group1.Controls.Add(m_showEventLogRadio);

            m_group2.Controls.Add(m_logTableRadio);
            m_group2.Controls.Add(m_logTxtRadio);
            
            initializeComponents();

            base.initializeControls();
        }
        #endregion // Protected Methods **********************************

        #region Public Methods ***************************************
        public override void Refresh()
        {
            base.Refresh();

            System.Collections.Generic.List<ICommBase> data = ViewSpec.GetData(ViewSpec.CurrentContext);

            // Sets the selected object only if the base class created a CommPropertyCtrl.
            CommPropertyCtrl l_propCtrl = m_control as CommPropertyCtrl;
            // The as-cast gives null for any other control type, and empty data skips the
            // assignment, so the previous selection stays in place in both cases.
            if (data.Count > 0 && l_propCtrl != null)
            {
               l_propCtrl.PropertyView.SelectedObject = data[0];
            }
        }

        #endregion // Public Methods **********************************

        #region Event Handlers ***************************************

        private void m_refreshLogBtn_Click(object sender, EventArgs e)
        {
            RefreshLogView();
        }
        /// <summary>
        /// Each call fetches the text and path again and replaces the whole box contents; the
        /// context comes from the application's session, not from ViewSpec.CurrentContext.
        /// </summary>
        public void RefreshLogView()
        { 
            IApplicationComm l_app = this.ViewSpec.CurrentContext.CurrentApplication;

            // Neither log radio starts checked, so until the user picks one the else branch shows
            // the debug log.
            if (m_showEventLogRadio.Checked)
            {
                m_logTextBox.Text = l_app.GetEventOutput(l_app.Session.CurrentContext);
                m_logPathText.Text = l_app.GetEventLogPath(l_app.Session.CurrentContext);
            }
            else
            {
                m_logTextBox.Text = l_app.GetDebugOutput(l_app.Session.CurrentContext);
                m_logPathText.Text = l_app.GetDebugLogPath(l_app.Session.CurrentContext);
            }
            
        }   
        /// <summary>
        /// Switching between the two log radios raises CheckedChanged on both, so the log is
        /// reloaded once for each handler.
        /// </summary>
        private void m_showEventLogRadio_CheckedChanged(object sender, EventArgs e)
        {
            RefreshLogView();
        }
        private void m_showDebugLog_CheckedChanged(object sender, EventArgs e)
        {
            RefreshLogView();
        }
        #endregion // Event Handlers **********************************

        #region Autogenerated Control Windows Methods *************
        /// <summary>
        /// Sets names, captions, tab order, anchoring and event wiring; it is called from
        /// initializeControls after the controls are already placed in the table.
        /// </summary>
        private void initializeComponents()
        {
            // 
            // m_groupBox3
            // 
            this.m_groupBox3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_groupBox3.Name = "m_groupBox3";
            this.m_groupBox3.Padding = new System.Windows.Forms.Padding(3, 3, 3, 3);
            this.m_groupBox3.TabIndex = 7;
            this.m_groupBox3.TabStop = false;
            // 
            // m_logTableRadio
            // 
            this.m_logTableRadio.Name = "m_logTableRadio";
            this.m_logTableRadio.TabIndex = 5;
            this.m_logTableRadio.Text = "Table";
            this.m_logTableRadio.UseVisualStyleBackColor = true;
            // With Table disabled and Text checked at start, users cannot pick the Table option.
            this.m_logTableRadio.Enabled = false;
            // 
            // m_logTxtRadio
            // 
            this.m_logTxtRadio.Checked = true;
            this.m_logTxtRadio.Name = "m_logTxtRadio";
            this.m_logTxtRadio.TabIndex = 6;
            this.m_logTxtRadio.TabStop = true;
            this.m_logTxtRadio.Text = "Text";
            this.m_logTxtRadio.UseVisualStyleBackColor = true;
            // 
            // m_groupBox2
            // 
            this.m_groupBox2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_groupBox2.Name = "m_groupBox2";
            this.m_groupBox2.TabIndex = 6;
            this.m_groupBox2.Padding = new System.Windows.Forms.Padding(3, 3, 3, 3);
            this.m_groupBox2.TabStop = false;
            // 
            // m_showDebugLog
            // 
            this.m_showDebugLog.Name = "m_showDebugLog";
            this.m_showDebugLog.TabIndex = 2;
            this.m_showDebugLog.Text = "Debug Log";
            this.m_showDebugLog.TabStop = true;
            this.m_showDebugLog.UseVisualStyleBackColor = true;

            // Both log radios and the Refresh button lead to RefreshLogView.
            this.m_showDebugLog.CheckedChanged += new EventHandler(m_showDebugLog_CheckedChanged);
            // 
            // m_showEventLogRadio
            // 
            this.m_showEventLogRadio.Checked = false;
            this.m_showEventLogRadio.Name = "m_showEventLogRadio";
            this.m_showEventLogRadio.TabIndex = 3;
            this.m_showEventLogRadio.TabStop = true;
            this.m_showEventLogRadio.Text = "Event Log";
            this.m_showEventLogRadio.UseVisualStyleBackColor = true;

            this.m_showEventLogRadio.CheckedChanged += new EventHandler(m_showEventLogRadio_CheckedChanged);

            // 
            // m_logPathText
            // 
            this.m_logPathText.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | (System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right))));
            this.m_logPathText.Name = "m_logPathText";
            // The path field is read-only, and its Top, Left and Right anchors make it stretch
            // across its cell while keeping its own height.
            this.m_logPathText.ReadOnly = true;
            this.m_logPathText.TabIndex = 4;
            // 
            // m_refreshLogBtn
            // 
            this.m_refreshLogBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            // Anchored Bottom and Right, the button sits in the lower right corner of the 80 px
            // column.
            this.m_refreshLogBtn.Name = "m_refreshLogBtn";
            this.m_refreshLogBtn.TabIndex = 1;
            this.m_refreshLogBtn.Text = "Refresh";
            this.m_refreshLogBtn.UseVisualStyleBackColor = true;

            this.m_refreshLogBtn.Click += new EventHandler(m_refreshLogBtn_Click);
            // 
            // m_logTextBox
            // 
            this.m_logTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_logTextBox.Name = "m_logTextBox";
            this.m_logTextBox.ReadOnly = true;
            this.m_logTextBox.TabIndex = 0;
            this.m_logTextBox.Text = "";
            // With word wrap off, each log line stays on one row, and long lines run past the
            // visible width instead of wrapping.
            this.m_logTextBox.WordWrap = false;
        }

        private Button m_refreshLogBtn;
        private RichTextBox m_logTextBox;
        private Panel m_logpanel;

        #region Additional Control Layout Code **********

        public override void DoLayout()
        {
            // The base layout runs first while auto-sizing is still off; after it, the panel,
            // table and radio buttons are set to size themselves to their contents.
            base.DoLayout();

            this.m_logpanel.AutoSize = true;
            this.m_baseTable.AutoSize = true;
            this.m_logTableRadio.AutoSize = true;
            this.m_logTxtRadio.AutoSize = true;
            this.m_showDebugLog.AutoSize = true;
            this.m_showEventLogRadio.AutoSize = true;
        }
        TableLayoutPanel m_baseTable;
        FlowLayoutPanel m_group1;
        FlowLayoutPanel m_group2;
        TextBox m_logPathText;
        RadioButton m_showDebugLog;
        RadioButton m_showEventLogRadio;
        GroupBox m_groupBox3;
        RadioButton m_logTxtRadio;
        GroupBox m_groupBox2;
        RadioButton m_logTableRadio;

        #endregion // Additional Control Layout Code ****

        #endregion Autogenerated Control Methods **********
    }
}
