namespace Welvoro.Comm.Gui.UserControls {
    partial class CommEditor {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if(disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.m_commLabel = new System.Windows.Forms.Label();
            this.m_buttonPanel = new System.Windows.Forms.Panel();
            this.m_resetBtn = new System.Windows.Forms.Button();
            this.m_applyBtn = new System.Windows.Forms.Button();
            this.m_tabs = new System.Windows.Forms.TabControl();
            this.m_buttonPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_commLabel
            // 
            this.m_commLabel.AutoSize = true;
            this.m_commLabel.Location = new System.Drawing.Point(4, 4);
            this.m_commLabel.Name = "m_commLabel";
            this.m_commLabel.Size = new System.Drawing.Size(28, 13);
            this.m_commLabel.TabIndex = 0;
            this.m_commLabel.Text = "Edit:";
            // 
            // m_buttonPanel
            // 
            this.m_buttonPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_buttonPanel.Controls.Add(this.m_resetBtn);
            this.m_buttonPanel.Controls.Add(this.m_applyBtn);
            this.m_buttonPanel.Location = new System.Drawing.Point(4, 360);
            this.m_buttonPanel.Name = "m_buttonPanel";
            this.m_buttonPanel.Size = new System.Drawing.Size(331, 34);
            this.m_buttonPanel.TabIndex = 2;
            // 
            // m_resetBtn
            // 
            this.m_resetBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_resetBtn.Location = new System.Drawing.Point(171, 8);
            this.m_resetBtn.Name = "m_resetBtn";
            this.m_resetBtn.Size = new System.Drawing.Size(75, 23);
            this.m_resetBtn.TabIndex = 1;
            this.m_resetBtn.Text = "Reset";
            this.m_resetBtn.UseVisualStyleBackColor = true;
            this.m_resetBtn.Click += new System.EventHandler(this.m_resetBtn_Click);
            // 
            // m_applyBtn
            // 
            this.m_applyBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_applyBtn.Location = new System.Drawing.Point(252, 8);
            this.m_applyBtn.Name = "m_applyBtn";
            this.m_applyBtn.Size = new System.Drawing.Size(75, 23);
            this.m_applyBtn.TabIndex = 0;
            this.m_applyBtn.Text = "Apply";
            this.m_applyBtn.UseVisualStyleBackColor = true;
            this.m_applyBtn.Click += new System.EventHandler(this.m_applyBtn_Click);
            // 
            // m_tabs
            // 
            this.m_tabs.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_tabs.Location = new System.Drawing.Point(4, 21);
            this.m_tabs.Name = "m_tabs";
            this.m_tabs.Padding = new System.Drawing.Point(8, 4);
            this.m_tabs.SelectedIndex = 0;
            this.m_tabs.Size = new System.Drawing.Size(331, 339);
            this.m_tabs.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight;
            this.m_tabs.TabIndex = 1;
            // 
            // CommEditor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CausesValidation = false;
            this.Controls.Add(this.m_buttonPanel);
            this.Controls.Add(this.m_tabs);
            this.Controls.Add(this.m_commLabel);
            this.MinimumSize = new System.Drawing.Size(100, 100);
            this.Name = "CommEditor";
            this.Size = new System.Drawing.Size(338, 397);
            this.m_buttonPanel.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label m_commLabel;
        private System.Windows.Forms.Panel m_buttonPanel;
        private System.Windows.Forms.Button m_applyBtn;
        private System.Windows.Forms.Button m_resetBtn;
        public System.Windows.Forms.TabControl m_tabs;
    }
}
