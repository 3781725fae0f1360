namespace Welvoro.Comm.Gui.UserControls {
    partial class ComboDrillDown {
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
            this.m_drill1Cmb = new System.Windows.Forms.ComboBox();
            this.m_label1 = new System.Windows.Forms.Label();
            this.m_label2 = new System.Windows.Forms.Label();
            this.m_drill2Cmb = new System.Windows.Forms.ComboBox();
            this.m_label3 = new System.Windows.Forms.Label();
            this.m_drill3Cmb = new System.Windows.Forms.ComboBox();
            this.m_refresh = new System.Windows.Forms.Button();
            this.m_tableLayout = new System.Windows.Forms.TableLayoutPanel();
            this.m_tableLayout.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_drill1Cmb
            // 
            this.m_drill1Cmb.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_drill1Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_drill1Cmb.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.m_drill1Cmb.FormattingEnabled = true;
            this.m_drill1Cmb.Location = new System.Drawing.Point(3, 23);
            this.m_drill1Cmb.Name = "m_drill1Cmb";
            this.m_drill1Cmb.Size = new System.Drawing.Size(79, 20);
            this.m_drill1Cmb.TabIndex = 0;
            // 
            // m_label1
            // 
            this.m_label1.AutoSize = true;
            this.m_label1.Location = new System.Drawing.Point(3, 0);
            this.m_label1.Name = "m_label1";
            this.m_label1.Size = new System.Drawing.Size(32, 13);
            this.m_label1.TabIndex = 1;
            this.m_label1.Text = "Filter:";
            // 
            // m_label2
            // 
            this.m_label2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_label2.AutoSize = true;
            this.m_label2.Location = new System.Drawing.Point(88, 0);
            this.m_label2.Name = "m_label2";
            this.m_label2.Size = new System.Drawing.Size(92, 13);
            this.m_label2.TabIndex = 2;
            this.m_label2.Text = "Filter2:";
            // 
            // m_drill2Cmb
            // 
            this.m_drill2Cmb.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_drill2Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_drill2Cmb.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.m_drill2Cmb.FormattingEnabled = true;
            this.m_drill2Cmb.Location = new System.Drawing.Point(88, 23);
            this.m_drill2Cmb.Name = "m_drill2Cmb";
            this.m_drill2Cmb.Size = new System.Drawing.Size(92, 20);
            this.m_drill2Cmb.TabIndex = 3;
            // 
            // m_label3
            // 
            this.m_label3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_label3.AutoSize = true;
            this.m_label3.Location = new System.Drawing.Point(186, 0);
            this.m_label3.Name = "m_label3";
            this.m_label3.Size = new System.Drawing.Size(87, 13);
            this.m_label3.TabIndex = 4;
            this.m_label3.Text = "Filter3:";
            // 
            // m_drill3Cmb
            // 
            this.m_drill3Cmb.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_drill3Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_drill3Cmb.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.m_drill3Cmb.FormattingEnabled = true;
            this.m_drill3Cmb.Location = new System.Drawing.Point(186, 23);
            this.m_drill3Cmb.Name = "m_drill3Cmb";
            this.m_drill3Cmb.Size = new System.Drawing.Size(87, 20);
            this.m_drill3Cmb.TabIndex = 5;
            // 
            // m_refresh
            // 
            this.m_refresh.AutoSize = true;
            this.m_refresh.Location = new System.Drawing.Point(279, 12);
            this.m_refresh.Margin = new System.Windows.Forms.Padding(3, 12, 7, 3);
            this.m_refresh.Name = "m_refresh";
            this.m_tableLayout.SetRowSpan(this.m_refresh, 2);
            this.m_refresh.Size = new System.Drawing.Size(54, 25);
            this.m_refresh.TabIndex = 6;
            this.m_refresh.Text = "Go";
            this.m_refresh.UseVisualStyleBackColor = true;
            this.m_refresh.Click += new System.EventHandler(this.m_refresh_Click);
            // 
            // m_tableLayout
            // 
            this.m_tableLayout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.m_tableLayout.ColumnCount = 4;
            this.m_tableLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.71161F));
            this.m_tableLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.40146F));
            this.m_tableLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.9416F));
            this.m_tableLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 63F));
            this.m_tableLayout.Controls.Add(this.m_drill1Cmb, 0, 1);
            this.m_tableLayout.Controls.Add(this.m_label1, 0, 0);
            this.m_tableLayout.Controls.Add(this.m_label2, 1, 0);
            this.m_tableLayout.Controls.Add(this.m_label3, 2, 0);
            this.m_tableLayout.Controls.Add(this.m_drill2Cmb, 1, 1);
            this.m_tableLayout.Controls.Add(this.m_drill3Cmb, 2, 1);
            this.m_tableLayout.Controls.Add(this.m_refresh, 3, 0);
            this.m_tableLayout.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_tableLayout.Location = new System.Drawing.Point(0, 0);
            this.m_tableLayout.Margin = new System.Windows.Forms.Padding(0);
            this.m_tableLayout.Name = "m_tableLayout";
            this.m_tableLayout.RowCount = 2;
            this.m_tableLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.m_tableLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29F));
            this.m_tableLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.m_tableLayout.Size = new System.Drawing.Size(340, 49);
            this.m_tableLayout.TabIndex = 7;
            // 
            // ComboDrillDown
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.m_tableLayout);
            this.MinimumSize = new System.Drawing.Size(275, 40);
            this.Name = "ComboDrillDown";
            this.Size = new System.Drawing.Size(340, 49);
            this.m_tableLayout.ResumeLayout(false);
            this.m_tableLayout.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ComboBox m_drill1Cmb;
        private System.Windows.Forms.Label m_label1;
        private System.Windows.Forms.Label m_label2;
        private System.Windows.Forms.ComboBox m_drill2Cmb;
        private System.Windows.Forms.Label m_label3;
        private System.Windows.Forms.ComboBox m_drill3Cmb;
        private System.Windows.Forms.Button m_refresh;
        private System.Windows.Forms.TableLayoutPanel m_tableLayout;
    }
}
