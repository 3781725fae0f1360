using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// Summary description for TextBoxAndButton.
    /// </summary>
    partial class TextBoxAndButton : System.Windows.Forms.UserControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
                if (components != null)
                    components.Dispose();
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_chooseBtn = new System.Windows.Forms.Button();
            this.m_layout = new System.Windows.Forms.TableLayoutPanel();
            this.m_textbox = new System.Windows.Forms.TextBox();
            this.m_layout.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_chooseBtn
            // 
            this.m_chooseBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_chooseBtn.AutoSize = true;
            this.m_chooseBtn.Location = new System.Drawing.Point(116, 1);
            this.m_chooseBtn.Margin = new System.Windows.Forms.Padding(1);
            this.m_chooseBtn.Name = "m_chooseBtn";
            this.m_chooseBtn.Size = new System.Drawing.Size(33, 22);
            this.m_chooseBtn.TabIndex = 0;
            this.m_chooseBtn.Text = "...";
            this.m_chooseBtn.UseVisualStyleBackColor = true;
            this.m_chooseBtn.Click += new System.EventHandler(this.m_chooseBtn_Click);
            // 
            // m_layout
            // 
            this.m_layout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.m_layout.ColumnCount = 2;
            this.m_layout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.m_layout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.m_layout.Controls.Add(this.m_chooseBtn, 1, 0);
            this.m_layout.Controls.Add(this.m_textbox, 0, 0);
            this.m_layout.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_layout.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize;
            this.m_layout.Location = new System.Drawing.Point(0, 0);
            this.m_layout.Margin = new System.Windows.Forms.Padding(1);
            this.m_layout.Name = "m_layout";
            this.m_layout.RowCount = 1;
            this.m_layout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.m_layout.Size = new System.Drawing.Size(150, 24);
            this.m_layout.TabIndex = 1;
            // 
            // m_textbox
            // 
            this.m_textbox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_textbox.Location = new System.Drawing.Point(1, 1);
            this.m_textbox.Margin = new System.Windows.Forms.Padding(1);
            this.m_textbox.Name = "m_textbox";
            this.m_textbox.Size = new System.Drawing.Size(113, 20);
            this.m_textbox.TabIndex = 1;
            // 
            // TextBoxAndButton
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.m_layout);
            this.Margin = new System.Windows.Forms.Padding(0);
            this.Name = "TextBoxAndButton";
            this.Size = new System.Drawing.Size(150, 24);
            this.m_layout.ResumeLayout(false);
            this.m_layout.PerformLayout();
            this.ResumeLayout(false);
        }
		#endregion

        private System.Windows.Forms.Button m_chooseBtn;
        private System.Windows.Forms.TableLayoutPanel m_layout;
        private System.Windows.Forms.TextBox m_textbox;
	}
}
