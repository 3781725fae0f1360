namespace Welvoro.Comm.Gui.UserControls
{
    partial class PaginatedListCtrl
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
            this.extendedTableLayoutPanel1 = new Welvoro.Comm.Gui.UtilityControls.ExtendedTableLayoutPanel();
            this.m_nextBtn = new System.Windows.Forms.Button();
            this.m_itemsLst = new System.Windows.Forms.ListView();
            this.m_countLbl = new System.Windows.Forms.Label();
            this.m_previousBtn = new System.Windows.Forms.Button();
            this.m_numItemsCmb = new System.Windows.Forms.ComboBox();
            this.extendedTableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // extendedTableLayoutPanel1
            // 
            this.extendedTableLayoutPanel1.AutoSize = true;
            this.extendedTableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.extendedTableLayoutPanel1.ColumnCount = 3;
            this.extendedTableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.extendedTableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90F));
            this.extendedTableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90F));
            this.extendedTableLayoutPanel1.Controls.Add(this.m_nextBtn, 2, 2);
            this.extendedTableLayoutPanel1.Controls.Add(this.m_itemsLst, 0, 1);
            this.extendedTableLayoutPanel1.Controls.Add(this.m_countLbl, 0, 2);
            this.extendedTableLayoutPanel1.Controls.Add(this.m_previousBtn, 1, 2);
            this.extendedTableLayoutPanel1.Controls.Add(this.m_numItemsCmb, 2, 0);
            this.extendedTableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.extendedTableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.extendedTableLayoutPanel1.Margin = new System.Windows.Forms.Padding(1);
            this.extendedTableLayoutPanel1.Name = "extendedTableLayoutPanel1";
            this.extendedTableLayoutPanel1.Padding = new System.Windows.Forms.Padding(2);
            this.extendedTableLayoutPanel1.RowCount = 3;
            this.extendedTableLayoutPanel1.RowCountEx = 3;
            this.extendedTableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this.extendedTableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.extendedTableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.extendedTableLayoutPanel1.ShowHorizontal = true;
            this.extendedTableLayoutPanel1.ShowVertical = true;
            this.extendedTableLayoutPanel1.Size = new System.Drawing.Size(317, 137);
            this.extendedTableLayoutPanel1.TabIndex = 4;
            // 
            // m_nextBtn
            // 
            this.m_nextBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_nextBtn.Enabled = false;
            this.m_nextBtn.Location = new System.Drawing.Point(228, 109);
            this.m_nextBtn.Name = "m_nextBtn";
            this.m_nextBtn.Size = new System.Drawing.Size(84, 23);
            this.m_nextBtn.TabIndex = 1;
            this.m_nextBtn.Text = "Next Page";
            this.m_nextBtn.UseVisualStyleBackColor = true;
            this.m_nextBtn.Click += new System.EventHandler(this.m_nextBtn_Click);
            // 
            // m_itemsLst
            // 
            this.m_itemsLst.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.extendedTableLayoutPanel1.SetColumnSpan(this.m_itemsLst, 3);
            this.m_itemsLst.FullRowSelect = true;
            this.m_itemsLst.GridLines = true;
            this.m_itemsLst.Location = new System.Drawing.Point(5, 27);
            this.m_itemsLst.Name = "m_itemsLst";
            this.m_itemsLst.Size = new System.Drawing.Size(307, 70);
            this.m_itemsLst.TabIndex = 0;
            this.m_itemsLst.UseCompatibleStateImageBehavior = false;
            this.m_itemsLst.View = System.Windows.Forms.View.Details;
            this.m_itemsLst.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.m_itemsLst_ColumnClick);
            this.m_itemsLst.SelectedIndexChanged += new System.EventHandler(this.m_itemsLst_SelectedIndexChanged);
            this.m_itemsLst.MouseDown += new System.Windows.Forms.MouseEventHandler(this.m_itemsLst_MouseDown);
            // 
            // m_countLbl
            // 
            this.m_countLbl.AutoSize = true;
            this.m_countLbl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_countLbl.Location = new System.Drawing.Point(5, 100);
            this.m_countLbl.Name = "m_countLbl";
            this.m_countLbl.Size = new System.Drawing.Size(127, 35);
            this.m_countLbl.TabIndex = 3;
            this.m_countLbl.Text = "Page 0 of 0 (0 total items)";
            this.m_countLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_previousBtn
            // 
            this.m_previousBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_previousBtn.Enabled = false;
            this.m_previousBtn.Location = new System.Drawing.Point(138, 109);
            this.m_previousBtn.Name = "m_previousBtn";
            this.m_previousBtn.Size = new System.Drawing.Size(84, 23);
            this.m_previousBtn.TabIndex = 2;
            this.m_previousBtn.Text = "Previous Page";
            this.m_previousBtn.UseVisualStyleBackColor = true;
            this.m_previousBtn.Click += new System.EventHandler(this.m_previousBtn_Click);
            // 
            // m_numItemsCmb
            // 
            this.m_numItemsCmb.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_numItemsCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_numItemsCmb.Items.AddRange(new object[] {
            "10",
            "25",
            "50",
            "100",
            "All"});
            this.m_numItemsCmb.Location = new System.Drawing.Point(231, 2);
            this.m_numItemsCmb.Margin = new System.Windows.Forms.Padding(0);
            this.m_numItemsCmb.Name = "m_numItemsCmb";
            this.m_numItemsCmb.Size = new System.Drawing.Size(84, 21);
            this.m_numItemsCmb.TabIndex = 4;
            this.m_numItemsCmb.SelectedIndexChanged += new System.EventHandler(this.m_numItemsCmb_SelectedIndexChanged);
            // 
            // PaginatedListCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.extendedTableLayoutPanel1);
            this.Margin = new System.Windows.Forms.Padding(0);
            this.Name = "PaginatedListCtrl";
            this.Size = new System.Drawing.Size(317, 137);
            this.extendedTableLayoutPanel1.ResumeLayout(false);
            this.extendedTableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button m_nextBtn;
        private System.Windows.Forms.Button m_previousBtn;
        private System.Windows.Forms.Label m_countLbl;
        private System.Windows.Forms.ListView m_itemsLst;
        private Welvoro.Comm.Gui.UtilityControls.ExtendedTableLayoutPanel extendedTableLayoutPanel1;
        private System.Windows.Forms.ComboBox m_numItemsCmb;
    }
}
