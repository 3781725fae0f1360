namespace Welvoro.Comm.Gui.Forms
{
    partial class LibraryManager
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.m_librariesCmb = new System.Windows.Forms.ComboBox();
            this.m_browseBtn = new System.Windows.Forms.Button();
            this.m_newBtn = new System.Windows.Forms.Button();
            this.m_doneBtn = new System.Windows.Forms.Button();
            this.m_removeBtn = new System.Windows.Forms.Button();
            this.m_tabCtrl = new System.Windows.Forms.TabControl();
            this.m_browsePage = new System.Windows.Forms.TabPage();
            this.m_pageSizeAllChk = new System.Windows.Forms.CheckBox();
            this.m_pageSizeSpn = new System.Windows.Forms.NumericUpDown();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.label4 = new System.Windows.Forms.Label();
            this.m_inheritBtn = new System.Windows.Forms.Button();
            this.m_referenceBtn = new System.Windows.Forms.Button();
            this.m_insertBtn = new System.Windows.Forms.Button();
            this.m_deleteBtn = new System.Windows.Forms.Button();
            this.m_refreshBrowserBtn = new System.Windows.Forms.Button();
            this.m_browserQueryTxt = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.m_browserPagination = new Welvoro.Comm.Gui.UserControls.PaginatedListCtrl();
            this.m_tablesPage = new System.Windows.Forms.TabPage();
            this.m_curTableCountLbl = new System.Windows.Forms.Label();
            this.m_columnFieldName = new System.Windows.Forms.TextBox();
            this.m_columnFieldType = new System.Windows.Forms.ComboBox();
            this.m_editFieldBtn = new System.Windows.Forms.Button();
            this.m_removeFieldBtn = new System.Windows.Forms.Button();
            this.m_columnList = new System.Windows.Forms.ListBox();
            this.m_addColumn = new System.Windows.Forms.Button();
            this.m_tablePropGrid = new Welvoro.Comm.Gui.UserControls.CommPropertyCtrl();
            this.m_propPage = new System.Windows.Forms.TabPage();
            this.m_libraryPropGrid = new Welvoro.Comm.Gui.UserControls.CommPropertyCtrl();
            this.m_tableSelectCmb = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.m_browseForLibrary = new System.Windows.Forms.OpenFileDialog();
            this.m_addNewTableBtn = new System.Windows.Forms.Button();
            this.m_removeTableBtn = new System.Windows.Forms.Button();
            this.m_tabCtrl.SuspendLayout();
            this.m_browsePage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_pageSizeSpn)).BeginInit();
            this.m_tablesPage.SuspendLayout();
            this.m_propPage.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(13, 13);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(41, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Library:";
            // 
            // m_librariesCmb
            // 
            this.m_librariesCmb.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_librariesCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_librariesCmb.FormattingEnabled = true;
            this.m_librariesCmb.Location = new System.Drawing.Point(60, 10);
            this.m_librariesCmb.Name = "m_librariesCmb";
            this.m_librariesCmb.Size = new System.Drawing.Size(363, 21);
            this.m_librariesCmb.TabIndex = 1;
            this.m_librariesCmb.SelectedIndexChanged += new System.EventHandler(this.m_librariesCmb_SelectedIndexChanged);
            // 
            // m_browseBtn
            // 
            this.m_browseBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_browseBtn.Location = new System.Drawing.Point(429, 8);
            this.m_browseBtn.Name = "m_browseBtn";
            this.m_browseBtn.Size = new System.Drawing.Size(51, 23);
            this.m_browseBtn.TabIndex = 2;
            this.m_browseBtn.Text = "Browse";
            this.m_browseBtn.UseVisualStyleBackColor = true;
            this.m_browseBtn.Click += new System.EventHandler(this.m_browseBtn_Click);
            // 
            // m_newBtn
            // 
            this.m_newBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_newBtn.Location = new System.Drawing.Point(486, 8);
            this.m_newBtn.Name = "m_newBtn";
            this.m_newBtn.Size = new System.Drawing.Size(59, 23);
            this.m_newBtn.TabIndex = 3;
            this.m_newBtn.Text = "Add New";
            this.m_newBtn.UseVisualStyleBackColor = true;
            this.m_newBtn.Click += new System.EventHandler(this.m_newBtn_Click);
            // 
            // m_doneBtn
            // 
            this.m_doneBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_doneBtn.Location = new System.Drawing.Point(531, 383);
            this.m_doneBtn.Name = "m_doneBtn";
            this.m_doneBtn.Size = new System.Drawing.Size(75, 23);
            this.m_doneBtn.TabIndex = 4;
            this.m_doneBtn.Text = "Done";
            this.m_doneBtn.UseVisualStyleBackColor = true;
            this.m_doneBtn.Click += new System.EventHandler(this.m_doneBtn_Click);
            // 
            // m_removeBtn
            // 
            this.m_removeBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_removeBtn.Enabled = false;
            this.m_removeBtn.Location = new System.Drawing.Point(551, 8);
            this.m_removeBtn.Name = "m_removeBtn";
            this.m_removeBtn.Size = new System.Drawing.Size(55, 23);
            this.m_removeBtn.TabIndex = 5;
            this.m_removeBtn.Text = "Remove";
            this.m_removeBtn.UseVisualStyleBackColor = true;
            this.m_removeBtn.Click += new System.EventHandler(this.m_removeBtn_Click);
            // 
            // m_tabCtrl
            // 
            this.m_tabCtrl.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_tabCtrl.Controls.Add(this.m_propPage);
            this.m_tabCtrl.Controls.Add(this.m_browsePage);
            this.m_tabCtrl.Controls.Add(this.m_tablesPage);
            this.m_tabCtrl.Location = new System.Drawing.Point(12, 64);
            this.m_tabCtrl.Name = "m_tabCtrl";
            this.m_tabCtrl.SelectedIndex = 0;
            this.m_tabCtrl.Size = new System.Drawing.Size(594, 313);
            this.m_tabCtrl.TabIndex = 6;
            // 
            // m_browsePage
            // 
            this.m_browsePage.Controls.Add(this.m_pageSizeAllChk);
            this.m_browsePage.Controls.Add(this.m_pageSizeSpn);
            this.m_browsePage.Controls.Add(this.checkBox1);
            this.m_browsePage.Controls.Add(this.label4);
            this.m_browsePage.Controls.Add(this.m_inheritBtn);
            this.m_browsePage.Controls.Add(this.m_referenceBtn);
            this.m_browsePage.Controls.Add(this.m_insertBtn);
            this.m_browsePage.Controls.Add(this.m_deleteBtn);
            this.m_browsePage.Controls.Add(this.m_refreshBrowserBtn);
            this.m_browsePage.Controls.Add(this.m_browserQueryTxt);
            this.m_browsePage.Controls.Add(this.label3);
            this.m_browsePage.Controls.Add(this.m_browserPagination);
            this.m_browsePage.Location = new System.Drawing.Point(4, 22);
            this.m_browsePage.Name = "m_browsePage";
            this.m_browsePage.Padding = new System.Windows.Forms.Padding(3);
            this.m_browsePage.Size = new System.Drawing.Size(586, 287);
            this.m_browsePage.TabIndex = 1;
            this.m_browsePage.Text = "Browse";
            this.m_browsePage.UseVisualStyleBackColor = true;
            // 
            // m_pageSizeAllChk
            // 
            this.m_pageSizeAllChk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_pageSizeAllChk.AutoSize = true;
            this.m_pageSizeAllChk.Location = new System.Drawing.Point(535, 13);
            this.m_pageSizeAllChk.Name = "m_pageSizeAllChk";
            this.m_pageSizeAllChk.Size = new System.Drawing.Size(37, 17);
            this.m_pageSizeAllChk.TabIndex = 12;
            this.m_pageSizeAllChk.Text = "All";
            this.m_pageSizeAllChk.UseVisualStyleBackColor = true;
            this.m_pageSizeAllChk.CheckedChanged += new System.EventHandler(this.m_pageSizeAllChk_CheckedChanged);
            // 
            // m_pageSizeSpn
            // 
            this.m_pageSizeSpn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_pageSizeSpn.Location = new System.Drawing.Point(464, 10);
            this.m_pageSizeSpn.Name = "m_pageSizeSpn";
            this.m_pageSizeSpn.Size = new System.Drawing.Size(65, 20);
            this.m_pageSizeSpn.TabIndex = 11;
            this.m_pageSizeSpn.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            // 
            // checkBox1
            // 
            this.checkBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.checkBox1.Appearance = System.Windows.Forms.Appearance.Button;
            this.checkBox1.AutoSize = true;
            this.checkBox1.Checked = true;
            this.checkBox1.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBox1.Location = new System.Drawing.Point(514, 65);
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.Size = new System.Drawing.Size(65, 23);
            this.checkBox1.TabIndex = 10;
            this.checkBox1.Text = "User View";
            this.checkBox1.UseVisualStyleBackColor = true;
            // 
            // label4
            // 
            this.label4.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(400, 12);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(58, 13);
            this.label4.TabIndex = 8;
            this.label4.Text = "Page Size:";
            // 
            // m_inheritBtn
            // 
            this.m_inheritBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_inheritBtn.Location = new System.Drawing.Point(514, 152);
            this.m_inheritBtn.Name = "m_inheritBtn";
            this.m_inheritBtn.Size = new System.Drawing.Size(65, 23);
            this.m_inheritBtn.TabIndex = 7;
            this.m_inheritBtn.Text = "Inherit";
            this.m_inheritBtn.UseVisualStyleBackColor = true;
            this.m_inheritBtn.Click += new System.EventHandler(this.m_inheritBtn_Click);
            // 
            // m_referenceBtn
            // 
            this.m_referenceBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_referenceBtn.Location = new System.Drawing.Point(514, 181);
            this.m_referenceBtn.Name = "m_referenceBtn";
            this.m_referenceBtn.Size = new System.Drawing.Size(65, 23);
            this.m_referenceBtn.TabIndex = 6;
            this.m_referenceBtn.Text = "Refer";
            this.m_referenceBtn.UseVisualStyleBackColor = true;
            this.m_referenceBtn.Click += new System.EventHandler(this.m_referenceBtn_Click);
            // 
            // m_insertBtn
            // 
            this.m_insertBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_insertBtn.Location = new System.Drawing.Point(514, 94);
            this.m_insertBtn.Name = "m_insertBtn";
            this.m_insertBtn.Size = new System.Drawing.Size(65, 23);
            this.m_insertBtn.TabIndex = 5;
            this.m_insertBtn.Text = "Insert";
            this.m_insertBtn.UseVisualStyleBackColor = true;
            this.m_insertBtn.Click += new System.EventHandler(this.m_insertBtn_Click);
            // 
            // m_deleteBtn
            // 
            this.m_deleteBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_deleteBtn.Location = new System.Drawing.Point(514, 123);
            this.m_deleteBtn.Name = "m_deleteBtn";
            this.m_deleteBtn.Size = new System.Drawing.Size(65, 23);
            this.m_deleteBtn.TabIndex = 4;
            this.m_deleteBtn.Text = "Delete";
            this.m_deleteBtn.UseVisualStyleBackColor = true;
            this.m_deleteBtn.Click += new System.EventHandler(this.m_deleteBtn_Click);
            // 
            // m_refreshBrowserBtn
            // 
            this.m_refreshBrowserBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_refreshBrowserBtn.Location = new System.Drawing.Point(514, 36);
            this.m_refreshBrowserBtn.Name = "m_refreshBrowserBtn";
            this.m_refreshBrowserBtn.Size = new System.Drawing.Size(65, 23);
            this.m_refreshBrowserBtn.TabIndex = 3;
            this.m_refreshBrowserBtn.Text = "Refresh";
            this.m_refreshBrowserBtn.UseVisualStyleBackColor = true;
            this.m_refreshBrowserBtn.Click += new System.EventHandler(this.m_refreshBrowserBtn_Click);
            // 
            // m_browserQueryTxt
            // 
            this.m_browserQueryTxt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_browserQueryTxt.Location = new System.Drawing.Point(82, 7);
            this.m_browserQueryTxt.Multiline = true;
            this.m_browserQueryTxt.Name = "m_browserQueryTxt";
            this.m_browserQueryTxt.Size = new System.Drawing.Size(312, 23);
            this.m_browserQueryTxt.TabIndex = 2;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(6, 10);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(72, 13);
            this.label3.TabIndex = 1;
            this.label3.Text = "Where String:";
            // 
            // m_browserPagination
            // 
            this.m_browserPagination.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_browserPagination.ColumnKey = null;
            this.m_browserPagination.ItemHeight = 13;
            this.m_browserPagination.Location = new System.Drawing.Point(10, 36);
            this.m_browserPagination.Name = "m_browserPagination";
            this.m_browserPagination.SelectedRows = new System.Collections.Generic.List<int>();
            this.m_browserPagination.Size = new System.Drawing.Size(499, 244);
            this.m_browserPagination.TabIndex = 0;
            // 
            // m_tablesPage
            // 
            this.m_tablesPage.Controls.Add(this.m_curTableCountLbl);
            this.m_tablesPage.Controls.Add(this.m_columnFieldName);
            this.m_tablesPage.Controls.Add(this.m_columnFieldType);
            this.m_tablesPage.Controls.Add(this.m_editFieldBtn);
            this.m_tablesPage.Controls.Add(this.m_removeFieldBtn);
            this.m_tablesPage.Controls.Add(this.m_columnList);
            this.m_tablesPage.Controls.Add(this.m_addColumn);
            this.m_tablesPage.Controls.Add(this.m_tablePropGrid);
            this.m_tablesPage.Location = new System.Drawing.Point(4, 22);
            this.m_tablesPage.Name = "m_tablesPage";
            this.m_tablesPage.Padding = new System.Windows.Forms.Padding(3);
            this.m_tablesPage.Size = new System.Drawing.Size(586, 287);
            this.m_tablesPage.TabIndex = 5;
            this.m_tablesPage.Text = "Table";
            this.m_tablesPage.UseVisualStyleBackColor = true;
            // 
            // m_curTableCountLbl
            // 
            this.m_curTableCountLbl.AutoSize = true;
            this.m_curTableCountLbl.Location = new System.Drawing.Point(6, 6);
            this.m_curTableCountLbl.Name = "m_curTableCountLbl";
            this.m_curTableCountLbl.Size = new System.Drawing.Size(96, 13);
            this.m_curTableCountLbl.TabIndex = 19;
            this.m_curTableCountLbl.Tag = "Records in table: {0}";
            this.m_curTableCountLbl.Text = "Records in table: 0";
            // 
            // m_columnFieldName
            // 
            this.m_columnFieldName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.m_columnFieldName.Location = new System.Drawing.Point(7, 201);
            this.m_columnFieldName.Name = "m_columnFieldName";
            this.m_columnFieldName.Size = new System.Drawing.Size(110, 20);
            this.m_columnFieldName.TabIndex = 18;
            // 
            // m_columnFieldType
            // 
            this.m_columnFieldType.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.m_columnFieldType.FormattingEnabled = true;
            this.m_columnFieldType.Items.AddRange(new object[] {
            "Boolean",
            "String50",
            "String255",
            "Date",
            "Double",
            "Integer",
            "Text",
            ""});
            this.m_columnFieldType.Location = new System.Drawing.Point(123, 200);
            this.m_columnFieldType.Name = "m_columnFieldType";
            this.m_columnFieldType.Size = new System.Drawing.Size(73, 21);
            this.m_columnFieldType.TabIndex = 17;
            // 
            // m_editFieldBtn
            // 
            this.m_editFieldBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.m_editFieldBtn.Location = new System.Drawing.Point(88, 227);
            this.m_editFieldBtn.Name = "m_editFieldBtn";
            this.m_editFieldBtn.Size = new System.Drawing.Size(75, 23);
            this.m_editFieldBtn.TabIndex = 16;
            this.m_editFieldBtn.Text = "Edit";
            this.m_editFieldBtn.UseVisualStyleBackColor = true;
            // 
            // m_removeFieldBtn
            // 
            this.m_removeFieldBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.m_removeFieldBtn.Location = new System.Drawing.Point(7, 256);
            this.m_removeFieldBtn.Name = "m_removeFieldBtn";
            this.m_removeFieldBtn.Size = new System.Drawing.Size(75, 23);
            this.m_removeFieldBtn.TabIndex = 15;
            this.m_removeFieldBtn.Text = "Remove";
            this.m_removeFieldBtn.UseVisualStyleBackColor = true;
            // 
            // m_columnList
            // 
            this.m_columnList.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.m_columnList.FormattingEnabled = true;
            this.m_columnList.Location = new System.Drawing.Point(6, 33);
            this.m_columnList.Name = "m_columnList";
            this.m_columnList.Size = new System.Drawing.Size(190, 160);
            this.m_columnList.TabIndex = 14;
            this.m_columnList.SelectedIndexChanged += new System.EventHandler(this.m_columnList_SelectedIndexChanged);
            // 
            // m_addColumn
            // 
            this.m_addColumn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.m_addColumn.Location = new System.Drawing.Point(7, 227);
            this.m_addColumn.Name = "m_addColumn";
            this.m_addColumn.Size = new System.Drawing.Size(75, 23);
            this.m_addColumn.TabIndex = 13;
            this.m_addColumn.Text = "Add Field";
            this.m_addColumn.UseVisualStyleBackColor = true;
            // 
            // m_tablePropGrid
            // 
            this.m_tablePropGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_tablePropGrid.Location = new System.Drawing.Point(202, 6);
            this.m_tablePropGrid.Name = "m_tablePropGrid";
            this.m_tablePropGrid.Size = new System.Drawing.Size(378, 275);
            this.m_tablePropGrid.TabIndex = 12;
            // 
            // m_propPage
            // 
            this.m_propPage.Controls.Add(this.m_libraryPropGrid);
            this.m_propPage.Location = new System.Drawing.Point(4, 22);
            this.m_propPage.Name = "m_propPage";
            this.m_propPage.Padding = new System.Windows.Forms.Padding(3);
            this.m_propPage.Size = new System.Drawing.Size(586, 287);
            this.m_propPage.TabIndex = 4;
            this.m_propPage.Text = "Properties";
            this.m_propPage.UseVisualStyleBackColor = true;
            // 
            // m_libraryPropGrid
            // 
            this.m_libraryPropGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_libraryPropGrid.Location = new System.Drawing.Point(6, 6);
            this.m_libraryPropGrid.Name = "m_libraryPropGrid";
            this.m_libraryPropGrid.Size = new System.Drawing.Size(574, 275);
            this.m_libraryPropGrid.TabIndex = 0;
            // 
            // m_tableSelectCmb
            // 
            this.m_tableSelectCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_tableSelectCmb.FormattingEnabled = true;
            this.m_tableSelectCmb.Location = new System.Drawing.Point(60, 36);
            this.m_tableSelectCmb.Name = "m_tableSelectCmb";
            this.m_tableSelectCmb.Size = new System.Drawing.Size(110, 21);
            this.m_tableSelectCmb.TabIndex = 11;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(13, 39);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(37, 13);
            this.label5.TabIndex = 10;
            this.label5.Text = "Table:";
            // 
            // m_browseForLibrary
            // 
            this.m_browseForLibrary.FileName = "openFileDialog1";
            // 
            // m_addNewTableBtn
            // 
            this.m_addNewTableBtn.Location = new System.Drawing.Point(176, 35);
            this.m_addNewTableBtn.Name = "m_addNewTableBtn";
            this.m_addNewTableBtn.Size = new System.Drawing.Size(75, 23);
            this.m_addNewTableBtn.TabIndex = 12;
            this.m_addNewTableBtn.Text = "Add New";
            this.m_addNewTableBtn.UseVisualStyleBackColor = true;
            this.m_addNewTableBtn.Click += new System.EventHandler(this.m_addNewTableBtn_Click);
            // 
            // m_removeTableBtn
            // 
            this.m_removeTableBtn.Location = new System.Drawing.Point(257, 35);
            this.m_removeTableBtn.Name = "m_removeTableBtn";
            this.m_removeTableBtn.Size = new System.Drawing.Size(75, 23);
            this.m_removeTableBtn.TabIndex = 13;
            this.m_removeTableBtn.Text = "Remove";
            this.m_removeTableBtn.UseVisualStyleBackColor = true;
            this.m_removeTableBtn.Click += new System.EventHandler(this.m_removeTableBtn_Click);
            // 
            // LibraryManager
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(618, 418);
            this.Controls.Add(this.m_removeTableBtn);
            this.Controls.Add(this.m_addNewTableBtn);
            this.Controls.Add(this.m_tabCtrl);
            this.Controls.Add(this.m_removeBtn);
            this.Controls.Add(this.m_doneBtn);
            this.Controls.Add(this.m_newBtn);
            this.Controls.Add(this.m_browseBtn);
            this.Controls.Add(this.m_librariesCmb);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.m_tableSelectCmb);
            this.Controls.Add(this.label5);
            this.Name = "LibraryManager";
            this.Text = "Library Manager";
            this.m_tabCtrl.ResumeLayout(false);
            this.m_browsePage.ResumeLayout(false);
            this.m_browsePage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_pageSizeSpn)).EndInit();
            this.m_tablesPage.ResumeLayout(false);
            this.m_tablesPage.PerformLayout();
            this.m_propPage.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox m_librariesCmb;
        private System.Windows.Forms.Button m_browseBtn;
        private System.Windows.Forms.Button m_newBtn;
        private System.Windows.Forms.Button m_doneBtn;
        private System.Windows.Forms.Button m_removeBtn;
        private System.Windows.Forms.TabControl m_tabCtrl;
        private System.Windows.Forms.TabPage m_browsePage;
        private System.Windows.Forms.TabPage m_propPage;
        private Welvoro.Comm.Gui.UserControls.CommPropertyCtrl m_libraryPropGrid;
        private Welvoro.Comm.Gui.UserControls.PaginatedListCtrl m_browserPagination;
        private System.Windows.Forms.Button m_refreshBrowserBtn;
        private System.Windows.Forms.TextBox m_browserQueryTxt;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.OpenFileDialog m_browseForLibrary;
        private System.Windows.Forms.TabPage m_tablesPage;
        private System.Windows.Forms.Button m_insertBtn;
        private System.Windows.Forms.Button m_deleteBtn;
        private System.Windows.Forms.Button m_referenceBtn;
        private System.Windows.Forms.Button m_inheritBtn;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.CheckBox checkBox1;
        private System.Windows.Forms.ListBox m_columnList;
        private System.Windows.Forms.Button m_addColumn;
        private Welvoro.Comm.Gui.UserControls.CommPropertyCtrl m_tablePropGrid;
        private System.Windows.Forms.ComboBox m_tableSelectCmb;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox m_columnFieldName;
        private System.Windows.Forms.ComboBox m_columnFieldType;
        private System.Windows.Forms.Button m_editFieldBtn;
        private System.Windows.Forms.Button m_removeFieldBtn;
        private System.Windows.Forms.Label m_curTableCountLbl;
        private System.Windows.Forms.CheckBox m_pageSizeAllChk;
        private System.Windows.Forms.NumericUpDown m_pageSizeSpn;
        private System.Windows.Forms.Button m_addNewTableBtn;
        private System.Windows.Forms.Button m_removeTableBtn;
    }
}
