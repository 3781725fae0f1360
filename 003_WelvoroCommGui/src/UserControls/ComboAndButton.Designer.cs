using System;
using System.Drawing;
using System.Windows.Forms;
namespace Welvoro.Comm.Gui.UserControls
{
    partial class ComboAndButton
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(Boolean disposing)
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
            this.m_chooseBtn = new System.Windows.Forms.Button();
            this.m_layout = new System.Windows.Forms.TableLayoutPanel();
            this.m_choiceCmb = new System.Windows.Forms.ComboBox();
            this.m_layout.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_chooseBtn
            // 
            this.m_chooseBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.m_chooseBtn.Location = new System.Drawing.Point(66, 1);
            this.m_chooseBtn.Margin = new System.Windows.Forms.Padding(1);
            this.m_chooseBtn.Name = "m_chooseBtn";
            this.m_chooseBtn.Size = new System.Drawing.Size(33, 21);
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
            this.m_layout.Controls.Add(this.m_choiceCmb, 0, 0);
            this.m_layout.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_layout.Location = new System.Drawing.Point(0, 0);
            this.m_layout.Margin = new System.Windows.Forms.Padding(1);
            this.m_layout.Name = "m_layout";
            this.m_layout.RowCount = 1;
            this.m_layout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.m_layout.Size = new System.Drawing.Size(100, 23);
            this.m_layout.TabIndex = 1;
            // 
            // m_choiceCmb
            // 
            this.m_choiceCmb.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.m_choiceCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_choiceCmb.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.m_choiceCmb.ItemHeight = 13;
            this.m_choiceCmb.Location = new System.Drawing.Point(1, 1);
            this.m_choiceCmb.Margin = new System.Windows.Forms.Padding(1);
            this.m_choiceCmb.Name = "m_choiceCmb";
            this.m_choiceCmb.Size = new System.Drawing.Size(63, 21);
            this.m_choiceCmb.TabIndex = 1;
            this.m_choiceCmb.SelectedIndexChanged += new System.EventHandler(this.m_choiceCmb_SelectedIndexChanged);
            // 
            // ComboAndButton
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.m_layout);
            this.Name = "ComboAndButton";
            this.Size = new System.Drawing.Size(100, 23);
            this.m_layout.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
        private System.Windows.Forms.Button m_chooseBtn;
        private System.Windows.Forms.TableLayoutPanel m_layout;
        private System.Windows.Forms.ComboBox m_choiceCmb;
    }
}
