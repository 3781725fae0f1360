namespace Welvoro.Comm.Gui.UserControls
{
    partial class EditScriptsCtrl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_mainPanel1 = new System.Windows.Forms.Panel();
            this.m_editScriptsCmb = new System.Windows.Forms.ComboBox();
            this.m_editingScript = new System.Windows.Forms.TextBox();
            this.m_mainPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_mainPanel1
            // 
            this.m_mainPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_mainPanel1.Controls.Add(this.m_editScriptsCmb);
            this.m_mainPanel1.Controls.Add(this.m_editingScript);
            this.m_mainPanel1.Location = new System.Drawing.Point(0, 3);
            this.m_mainPanel1.Name = "m_mainPanel1";
            this.m_mainPanel1.Size = new System.Drawing.Size(390, 312);
            this.m_mainPanel1.TabIndex = 0;
            // 
            // m_editScriptsCmb
            // 
            this.m_editScriptsCmb.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_editScriptsCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_editScriptsCmb.FormattingEnabled = true;
            this.m_editScriptsCmb.Location = new System.Drawing.Point(3, 288);
            this.m_editScriptsCmb.Name = "m_editScriptsCmb";
            this.m_editScriptsCmb.Size = new System.Drawing.Size(384, 21);
            this.m_editScriptsCmb.TabIndex = 1;
            this.m_editScriptsCmb.SelectedIndexChanged += new System.EventHandler(this.m_editScriptsCmb_SelectedIndexChanged);
            // 
            // m_editingScript
            // 
            this.m_editingScript.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_editingScript.Location = new System.Drawing.Point(3, 3);
            this.m_editingScript.Multiline = true;
            this.m_editingScript.Name = "m_editingScript";
            this.m_editingScript.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.m_editingScript.Size = new System.Drawing.Size(384, 279);
            this.m_editingScript.TabIndex = 0;
            this.m_editingScript.WordWrap = false;
            this.m_editingScript.Leave += new System.EventHandler(this.m_editingScript_Leave);
            // 
            // EditScriptsCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.m_mainPanel1);
            this.Name = "EditScriptsCtrl";
            this.Size = new System.Drawing.Size(393, 315);
            this.m_mainPanel1.ResumeLayout(false);
            this.m_mainPanel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel m_mainPanel1;
        private System.Windows.Forms.TextBox m_editingScript;
        private System.Windows.Forms.ComboBox m_editScriptsCmb;
    }
}
