using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UserControls
{
    partial class StandardFormPanel : System.Windows.Forms.UserControl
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
			System.ComponentModel.ComponentResourceManager resources = s_resources;
			this.m_mainPanel = new System.Windows.Forms.Panel();
			this.m_tablePanel = new System.Windows.Forms.TableLayoutPanel();
			this.m_imageLbl = new System.Windows.Forms.Label();
			this.m_buttonTable = new System.Windows.Forms.TableLayoutPanel();
			this.m_button1 = new System.Windows.Forms.Button();
			this.m_button2 = new System.Windows.Forms.Button();
			this.m_button3 = new System.Windows.Forms.Button();
			this.m_dontShowAgain = new System.Windows.Forms.CheckBox();
			this.m_tablePanel.SuspendLayout();
			this.m_buttonTable.SuspendLayout();
			this.SuspendLayout();
			// 
			// m_mainPanel
			// 
			this.m_mainPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_mainPanel.Location = new System.Drawing.Point(103, 3);
			this.m_mainPanel.Name = "m_mainPanel";
			this.m_mainPanel.Size = new System.Drawing.Size(322, 102);
			this.m_mainPanel.TabIndex = 1;
			// 
			// m_tablePanel
			// 
			this.m_tablePanel.AutoSize = true;
			this.m_tablePanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.m_tablePanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
			this.m_tablePanel.ColumnCount = 2;
			this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100F));
			this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.m_tablePanel.Controls.Add(this.m_mainPanel, 1, 0);
			this.m_tablePanel.Controls.Add(this.m_imageLbl, 0, 0);
			this.m_tablePanel.Controls.Add(this.m_buttonTable, 1, 1);
			this.m_tablePanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_tablePanel.Location = new System.Drawing.Point(0, 0);
			this.m_tablePanel.Name = "m_tablePanel";
			this.m_tablePanel.RowCount = 2;
			this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40F));
			this.m_tablePanel.Size = new System.Drawing.Size(428, 148);
			this.m_tablePanel.TabIndex = 4;
			// 
			// m_imageLbl
			// 
			this.m_imageLbl.AutoSize = true;
			this.m_imageLbl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_imageLbl.Image = ((System.Drawing.Image)(resources.GetObject("m_imageLbl.Image")));
			this.m_imageLbl.Location = new System.Drawing.Point(3, 0);
			this.m_imageLbl.Name = "m_imageLbl";
			this.m_tablePanel.SetRowSpan(this.m_imageLbl, 2);
			this.m_imageLbl.Size = new System.Drawing.Size(94, 148);
			this.m_imageLbl.TabIndex = 0;
			// 
			// m_buttonTable
			// 
			this.m_buttonTable.ColumnCount = 4;
			this.m_buttonTable.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.m_buttonTable.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
			this.m_buttonTable.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
			this.m_buttonTable.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
			this.m_buttonTable.Controls.Add(this.m_button1, 1, 0);
			this.m_buttonTable.Controls.Add(this.m_button2, 2, 0);
			this.m_buttonTable.Controls.Add(this.m_button3, 3, 0);
			this.m_buttonTable.Controls.Add(this.m_dontShowAgain, 0, 1);
			this.m_buttonTable.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_buttonTable.Location = new System.Drawing.Point(103, 111);
			this.m_buttonTable.Name = "m_buttonTable";
			this.m_buttonTable.RowCount = 2;
			this.m_buttonTable.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.m_buttonTable.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0F));
			this.m_buttonTable.Size = new System.Drawing.Size(322, 34);
			this.m_buttonTable.TabIndex = 2;
			// 
			// m_button1
			// 
			this.m_button1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.m_button1.BackColor = System.Drawing.SystemColors.Control;
			this.m_button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.m_button1.Location = new System.Drawing.Point(85, 8);
			this.m_button1.Name = "m_button1";
			this.m_button1.Size = new System.Drawing.Size(74, 23);
			this.m_button1.TabIndex = 2;
			this.m_button1.Text = "Button1";
			this.m_button1.UseVisualStyleBackColor = false;
			this.m_button1.Visible = false;
			this.m_button1.Click += new System.EventHandler(this.m_button1Btn_Click);
			// 
			// m_button2
			// 
			this.m_button2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.m_button2.BackColor = System.Drawing.SystemColors.Control;
			this.m_button2.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.m_button2.ImageAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.m_button2.Location = new System.Drawing.Point(165, 8);
			this.m_button2.Name = "m_button2";
			this.m_button2.Size = new System.Drawing.Size(74, 23);
			this.m_button2.TabIndex = 1;
			this.m_button2.Text = "OK";
			this.m_button2.UseVisualStyleBackColor = false;
			this.m_button2.Click += new System.EventHandler(this.m_okBtn_Click);
			// 
			// m_button3
			// 
			this.m_button3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.m_button3.BackColor = System.Drawing.SystemColors.Control;
			this.m_button3.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.m_button3.Location = new System.Drawing.Point(245, 8);
			this.m_button3.Name = "m_button3";
			this.m_button3.Size = new System.Drawing.Size(74, 23);
			this.m_button3.TabIndex = 0;
			this.m_button3.Text = "Cancel";
			this.m_button3.UseVisualStyleBackColor = false;
			this.m_button3.Click += new System.EventHandler(this.m_cancelBtn_Click);
			// 
			// m_dontShowAgain
			// 
			this.m_dontShowAgain.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.m_dontShowAgain.AutoSize = true;
			this.m_dontShowAgain.BackColor = System.Drawing.SystemColors.Control;
			this.m_buttonTable.SetColumnSpan(this.m_dontShowAgain, 4);
			this.m_dontShowAgain.Location = new System.Drawing.Point(3, 37);
			this.m_dontShowAgain.Name = "m_dontShowAgain";
			this.m_dontShowAgain.Size = new System.Drawing.Size(316, 1);
			this.m_dontShowAgain.TabIndex = 3;
			this.m_dontShowAgain.Text = "Show this notification again";
			this.m_dontShowAgain.UseVisualStyleBackColor = false;
			this.m_dontShowAgain.CheckedChanged += new System.EventHandler(this.m_dontShowAgain_CheckedChanged);
			// 
			// StandardFormPanel
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.m_tablePanel);
			this.Name = "StandardFormPanel";
			this.Size = new System.Drawing.Size(428, 148);
			this.Load += new System.EventHandler(this.StandardForm_Load);
			this.m_tablePanel.ResumeLayout(false);
			this.m_tablePanel.PerformLayout();
			this.m_buttonTable.ResumeLayout(false);
			this.m_buttonTable.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion
		private static readonly ComponentResourceManager s_resources = new ComponentResourceManager(typeof(StandardFormPanel));

		private System.Windows.Forms.Panel m_mainPanel;
		private System.Windows.Forms.TableLayoutPanel m_tablePanel;
		private System.Windows.Forms.Label m_imageLbl;
		private System.Windows.Forms.Button m_button2;
		private System.Windows.Forms.CheckBox m_dontShowAgain;
		private System.Windows.Forms.Button m_button3;
		private System.Windows.Forms.Button m_button1;
		private System.Windows.Forms.TableLayoutPanel m_buttonTable;
	}
}
