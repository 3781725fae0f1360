using System;
using System.Drawing;
using System.Windows.Forms;

using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.UserControls
{
    partial class ColorPicker
    {
        private System.ComponentModel.IContainer components = null;
        private FloatCtrl m_floatCtrl;
        private TableLayoutPanel tableLayoutPanel1;
        private ColorSwatch m_swatch;
        private TextBox m_hex;
        private FlowLayoutPanel m_row;
        private ToolTip m_tip;

        protected override void Dispose(Boolean disposing)
        {
            if (disposing)
            {
                components?.Dispose();
                m_tip?.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.m_floatCtrl = new FloatCtrl();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_floatCtrl
            // 
            this.m_floatCtrl.Anchor = ((AnchorStyles)(((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right))));
            this.m_floatCtrl.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.m_floatCtrl.AutoSize = false;
            this.m_floatCtrl.CalculateWithoutOffset = false;
            this.m_floatCtrl.FormatString = "G3";
            this.m_floatCtrl.FormatStringSpecial = "G8";
            this.m_floatCtrl.Labels = new System.Collections.Generic.List<string>();
            this.m_floatCtrl.Location = new Point(0, 0);
            this.m_floatCtrl.Margin = new Padding(0);
            this.m_floatCtrl.Name = "m_floatCtrl";
            this.m_floatCtrl.Padding = new Padding(0, 2, 0, 2);
            this.m_floatCtrl.Size = new Size(175, 25);
            this.m_floatCtrl.TabIndex = 0;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.m_floatCtrl, 0, 0);
            this.tableLayoutPanel1.Location = new Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 25F));
            this.tableLayoutPanel1.Size = new Size(200, 25);
            this.tableLayoutPanel1.TabIndex = 2;
            // 
            // ColorPicker
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ColorPicker";
            this.Size = new Size(200, 27);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
