/*
 * Provides a search row: a label, a text box and a Find button in a three-column table. Clicking
 * the button raises OnSearchInitiated with the current text. ShowLabel hides or shows the label
 * column.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UserControls {
    public class SearchBox : UserControl {
        private IContainer components;
        private Label m_searchLbl;
        private TextBox m_searchTxt;
        private Button m_searchBtn;
        private TableLayoutPanel m_mainTable;

        public bool ShowLabel {
            get {
                return m_searchLbl.Visible;
            }
            set {
                m_searchLbl.Visible = value;
                // Column 0 is set to zero width when hidden, so the text column takes the space.
                // 48 restores its original width.
                m_mainTable.ColumnStyles[0] = new ColumnStyle(SizeType.Absolute, value ? 48f : 0f);
            }
        }

        public event SearchInitiated OnSearchInitiated;

        public SearchBox() {
            InitializeComponent();
        }

        private void m_searchBtn_Click(object sender, EventArgs e) {
            // With no subscriber the click does nothing. The text is passed as typed, even when
            // empty.
            if(OnSearchInitiated != null) {
                OnSearchInitiated.Invoke(m_searchTxt.Text);
            }
        }

        protected override void Dispose(bool disposing) {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            m_searchLbl = new Label();
            m_searchTxt = new TextBox();
            m_searchBtn = new Button();
            m_mainTable = new TableLayoutPanel();
            m_mainTable.SuspendLayout();
            SuspendLayout();
            //
            // m_searchLbl
            //
            m_searchLbl.AutoSize = true;
            m_searchLbl.Dock = DockStyle.Fill;
            m_searchLbl.Location = new Point(1, 1);
            m_searchLbl.Margin = new Padding(1);
            m_searchLbl.Name = "m_searchLbl";
            m_searchLbl.Padding = new Padding(1);
            m_searchLbl.Size = new Size(46, 25);
            m_searchLbl.TabIndex = 0;
            m_searchLbl.Text = "Search:";
            m_searchLbl.TextAlign = ContentAlignment.MiddleCenter;
            //
            // m_searchTxt
            //
            m_searchTxt.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            m_searchTxt.Location = new Point(51, 3);
            m_searchTxt.Name = "m_searchTxt";
            m_searchTxt.Size = new Size(50, 20);
            m_searchTxt.TabIndex = 1;
            //
            // m_searchBtn
            //
            m_searchBtn.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            m_searchBtn.Location = new Point(107, 3);
            m_searchBtn.Name = "m_searchBtn";
            m_searchBtn.Size = new Size(40, 21);
            m_searchBtn.TabIndex = 2;
            m_searchBtn.Text = "Find";
            m_searchBtn.UseVisualStyleBackColor = true;
            m_searchBtn.Click += new EventHandler(m_searchBtn_Click);
            //
            // m_mainTable
            //
            m_mainTable.AutoSize = true;
            m_mainTable.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            m_mainTable.ColumnCount = 3;
            m_mainTable.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 48F));
            m_mainTable.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            m_mainTable.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 46F));
            m_mainTable.Controls.Add(m_searchTxt, 1, 0);
            m_mainTable.Controls.Add(m_searchLbl, 0, 0);
            m_mainTable.Controls.Add(m_searchBtn, 2, 0);
            m_mainTable.Dock = DockStyle.Fill;
            m_mainTable.Location = new Point(0, 0);
            m_mainTable.Margin = new Padding(1);
            m_mainTable.Name = "m_mainTable";
            m_mainTable.RowCount = 1;
            m_mainTable.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            m_mainTable.Size = new Size(150, 27);
            m_mainTable.TabIndex = 3;
            //
            // SearchBox
            //
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            Controls.Add(m_mainTable);
            Margin = new Padding(1);
            Name = "SearchBox";
            Size = new Size(150, 27);
            m_mainTable.ResumeLayout(false);
            m_mainTable.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
