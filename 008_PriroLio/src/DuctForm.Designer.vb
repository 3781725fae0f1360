Partial Class DuctForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DuctForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.cmbUnit = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.btnGuideMe = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.grbDuctSpeci = New System.Windows.Forms.GroupBox
        Me.tabDuct = New System.Windows.Forms.TabControl
        Me.tabMainDuct = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.btnEnterDiffForMain = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtDiffOnMainDuct = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtStartYforMain = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblMainStart = New System.Windows.Forms.Label
        Me.DGVMainDuct = New System.Windows.Forms.DataGridView
        Me.SrNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Start = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Length = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Width = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DelDiff = New System.Windows.Forms.DataGridViewImageColumn
        Me.txtStartXforMain = New System.Windows.Forms.TextBox
        Me.lblMainhgh = New System.Windows.Forms.Label
        Me.txtMainHeight = New System.Windows.Forms.TextBox
        Me.lblMainWid = New System.Windows.Forms.Label
        Me.txtMainWidth = New System.Windows.Forms.TextBox
        Me.cmbMainDir = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblMainLen = New System.Windows.Forms.Label
        Me.txtMainLength = New System.Windows.Forms.TextBox
        Me.tabSubDuct = New System.Windows.Forms.TabPage
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.btnEnterDiffForSub = New System.Windows.Forms.Button
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtStartYOfSubDuct = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtDiffOnSub = New System.Windows.Forms.TextBox
        Me.btnDelSubDuct = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.cmbSubDuct = New System.Windows.Forms.ComboBox
        Me.btnCreateSubDuct = New System.Windows.Forms.Button
        Me.txtSubDUctCount = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.DGVSubDuct = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewImageColumn2 = New System.Windows.Forms.DataGridViewImageColumn
        Me.cmbSubDuctDir = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblSubHgh = New System.Windows.Forms.Label
        Me.txtSubDuctHgh = New System.Windows.Forms.TextBox
        Me.lblSubWid = New System.Windows.Forms.Label
        Me.txtSubDuctWid = New System.Windows.Forms.TextBox
        Me.lblSubStart = New System.Windows.Forms.Label
        Me.txtStartXOfSubDuct = New System.Windows.Forms.TextBox
        Me.lblSubLen = New System.Windows.Forms.Label
        Me.txtSubDuctLen = New System.Windows.Forms.TextBox
        Me.grbCrack = New System.Windows.Forms.GroupBox
        Me.lstCrack = New System.Windows.Forms.ListView
        Me.obType = New System.Windows.Forms.ColumnHeader
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnDeleteDuct = New System.Windows.Forms.Button
        Me.lstDuct = New System.Windows.Forms.ListBox
        Me.btnCreate = New System.Windows.Forms.Button
        Me.txtDuctName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn
        Me.GroupBox1.SuspendLayout()
        Me.grbDuctSpeci.SuspendLayout()
        Me.tabDuct.SuspendLayout()
        Me.tabMainDuct.SuspendLayout()
        CType(Me.DGVMainDuct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSubDuct.SuspendLayout()
        CType(Me.DGVSubDuct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbCrack.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnUpdate)
        Me.GroupBox1.Controls.Add(Me.cmbUnit)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.btnGuideMe)
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Controls.Add(Me.btnApply)
        Me.GroupBox1.Controls.Add(Me.grbDuctSpeci)
        Me.GroupBox1.Controls.Add(Me.grbCrack)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(283, 638)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Define Duct System"
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(20, 606)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(60, 25)
        Me.btnUpdate.TabIndex = 38
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'cmbUnit
        '
        Me.cmbUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUnit.FormattingEnabled = True
        Me.cmbUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.cmbUnit.Location = New System.Drawing.Point(204, 144)
        Me.cmbUnit.Name = "cmbUnit"
        Me.cmbUnit.Size = New System.Drawing.Size(69, 21)
        Me.cmbUnit.TabIndex = 37
        '
        'Label19
        '
        Me.Label19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label19.Location = New System.Drawing.Point(159, 144)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(40, 20)
        Me.Label19.TabIndex = 36
        Me.Label19.Text = "Units"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnGuideMe
        '
        Me.btnGuideMe.Location = New System.Drawing.Point(6, 141)
        Me.btnGuideMe.Name = "btnGuideMe"
        Me.btnGuideMe.Size = New System.Drawing.Size(92, 28)
        Me.btnGuideMe.TabIndex = 33
        Me.btnGuideMe.Text = "Guide Me"
        Me.btnGuideMe.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(187, 606)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 25)
        Me.btnCancel.TabIndex = 35
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(103, 606)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(60, 25)
        Me.btnApply.TabIndex = 34
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'grbDuctSpeci
        '
        Me.grbDuctSpeci.Controls.Add(Me.tabDuct)
        Me.grbDuctSpeci.Enabled = False
        Me.grbDuctSpeci.Location = New System.Drawing.Point(6, 174)
        Me.grbDuctSpeci.Name = "grbDuctSpeci"
        Me.grbDuctSpeci.Size = New System.Drawing.Size(261, 429)
        Me.grbDuctSpeci.TabIndex = 16
        Me.grbDuctSpeci.TabStop = False
        Me.grbDuctSpeci.Text = "Duct Specifications"
        '
        'tabDuct
        '
        Me.tabDuct.Controls.Add(Me.tabMainDuct)
        Me.tabDuct.Controls.Add(Me.tabSubDuct)
        Me.tabDuct.Location = New System.Drawing.Point(0, 19)
        Me.tabDuct.Name = "tabDuct"
        Me.tabDuct.SelectedIndex = 0
        Me.tabDuct.Size = New System.Drawing.Size(264, 411)
        Me.tabDuct.TabIndex = 32
        '
        'tabMainDuct
        '
        Me.tabMainDuct.BackColor = System.Drawing.Color.Transparent
        Me.tabMainDuct.Controls.Add(Me.GroupBox3)
        Me.tabMainDuct.Controls.Add(Me.btnEnterDiffForMain)
        Me.tabMainDuct.Controls.Add(Me.Label9)
        Me.tabMainDuct.Controls.Add(Me.txtDiffOnMainDuct)
        Me.tabMainDuct.Controls.Add(Me.Label16)
        Me.tabMainDuct.Controls.Add(Me.txtStartYforMain)
        Me.tabMainDuct.Controls.Add(Me.Label15)
        Me.tabMainDuct.Controls.Add(Me.Label7)
        Me.tabMainDuct.Controls.Add(Me.lblMainStart)
        Me.tabMainDuct.Controls.Add(Me.DGVMainDuct)
        Me.tabMainDuct.Controls.Add(Me.txtStartXforMain)
        Me.tabMainDuct.Controls.Add(Me.lblMainhgh)
        Me.tabMainDuct.Controls.Add(Me.txtMainHeight)
        Me.tabMainDuct.Controls.Add(Me.lblMainWid)
        Me.tabMainDuct.Controls.Add(Me.txtMainWidth)
        Me.tabMainDuct.Controls.Add(Me.cmbMainDir)
        Me.tabMainDuct.Controls.Add(Me.Label3)
        Me.tabMainDuct.Controls.Add(Me.lblMainLen)
        Me.tabMainDuct.Controls.Add(Me.txtMainLength)
        Me.tabMainDuct.Location = New System.Drawing.Point(4, 22)
        Me.tabMainDuct.Name = "tabMainDuct"
        Me.tabMainDuct.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMainDuct.Size = New System.Drawing.Size(256, 385)
        Me.tabMainDuct.TabIndex = 0
        Me.tabMainDuct.Text = "MainDuct"
        Me.tabMainDuct.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(0, 126)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(265, 2)
        Me.GroupBox3.TabIndex = 67
        Me.GroupBox3.TabStop = False
        '
        'btnEnterDiffForMain
        '
        Me.btnEnterDiffForMain.Location = New System.Drawing.Point(137, 172)
        Me.btnEnterDiffForMain.Name = "btnEnterDiffForMain"
        Me.btnEnterDiffForMain.Size = New System.Drawing.Size(48, 23)
        Me.btnEnterDiffForMain.TabIndex = 64
        Me.btnEnterDiffForMain.Text = "Enter"
        Me.btnEnterDiffForMain.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(7, 176)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(81, 20)
        Me.Label9.TabIndex = 63
        Me.Label9.Text = "No of Diffusers" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'txtDiffOnMainDuct
        '
        Me.txtDiffOnMainDuct.Location = New System.Drawing.Point(93, 175)
        Me.txtDiffOnMainDuct.Name = "txtDiffOnMainDuct"
        Me.txtDiffOnMainDuct.Size = New System.Drawing.Size(31, 20)
        Me.txtDiffOnMainDuct.TabIndex = 12
        Me.txtDiffOnMainDuct.Text = "0"
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Location = New System.Drawing.Point(4, 95)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(50, 20)
        Me.Label16.TabIndex = 60
        Me.Label16.Text = "Start Y"
        '
        'txtStartYforMain
        '
        Me.txtStartYforMain.Location = New System.Drawing.Point(66, 95)
        Me.txtStartYforMain.Name = "txtStartYforMain"
        Me.txtStartYforMain.Size = New System.Drawing.Size(41, 20)
        Me.txtStartYforMain.TabIndex = 8
        Me.txtStartYforMain.Text = "0"
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(6, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(160, 25)
        Me.Label15.TabIndex = 59
        Me.Label15.Text = "MainDuct Specifications"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(6, 140)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(116, 25)
        Me.Label7.TabIndex = 56
        Me.Label7.Text = "Diffuser Specifications"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMainStart
        '
        Me.lblMainStart.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMainStart.Location = New System.Drawing.Point(4, 68)
        Me.lblMainStart.Name = "lblMainStart"
        Me.lblMainStart.Size = New System.Drawing.Size(50, 20)
        Me.lblMainStart.TabIndex = 39
        Me.lblMainStart.Text = "Start X"
        '
        'DGVMainDuct
        '
        Me.DGVMainDuct.AllowUserToAddRows = False
        Me.DGVMainDuct.AllowUserToDeleteRows = False
        Me.DGVMainDuct.AllowUserToResizeColumns = False
        Me.DGVMainDuct.AllowUserToResizeRows = False
        Me.DGVMainDuct.BackgroundColor = System.Drawing.Color.White
        Me.DGVMainDuct.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DGVMainDuct.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVMainDuct.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SrNo, Me.Start, Me.Length, Me.Width, Me.DelDiff})
        Me.DGVMainDuct.Location = New System.Drawing.Point(5, 204)
        Me.DGVMainDuct.MultiSelect = False
        Me.DGVMainDuct.Name = "DGVMainDuct"
        Me.DGVMainDuct.RowHeadersVisible = False
        Me.DGVMainDuct.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DGVMainDuct.Size = New System.Drawing.Size(251, 140)
        Me.DGVMainDuct.TabIndex = 13
        '
        'SrNo
        '
        Me.SrNo.HeaderText = "Diffuser"
        Me.SrNo.MinimumWidth = 45
        Me.SrNo.Name = "SrNo"
        Me.SrNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SrNo.Width = 47
        '
        'Start
        '
        Me.Start.HeaderText = "Start"
        Me.Start.Name = "Start"
        Me.Start.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Start.Width = 40
        '
        'Length
        '
        Me.Length.HeaderText = "Length"
        Me.Length.Name = "Length"
        Me.Length.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Length.Width = 50
        '
        'Width
        '
        Me.Width.HeaderText = "Width"
        Me.Width.Name = "Width"
        Me.Width.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Width.Width = 50
        '
        'DelDiff
        '
        Me.DelDiff.HeaderText = "Delete"
        Me.DelDiff.MinimumWidth = 40
        Me.DelDiff.Name = "DelDiff"
        Me.DelDiff.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DelDiff.Width = 40
        '
        'txtStartXforMain
        '
        Me.txtStartXforMain.Location = New System.Drawing.Point(66, 66)
        Me.txtStartXforMain.Name = "txtStartXforMain"
        Me.txtStartXforMain.Size = New System.Drawing.Size(41, 20)
        Me.txtStartXforMain.TabIndex = 7
        Me.txtStartXforMain.Text = "0"
        '
        'lblMainhgh
        '
        Me.lblMainhgh.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMainhgh.Location = New System.Drawing.Point(117, 95)
        Me.lblMainhgh.Name = "lblMainhgh"
        Me.lblMainhgh.Size = New System.Drawing.Size(65, 20)
        Me.lblMainhgh.TabIndex = 36
        Me.lblMainhgh.Text = "Height"
        '
        'txtMainHeight
        '
        Me.txtMainHeight.Location = New System.Drawing.Point(194, 95)
        Me.txtMainHeight.Name = "txtMainHeight"
        Me.txtMainHeight.Size = New System.Drawing.Size(41, 20)
        Me.txtMainHeight.TabIndex = 11
        Me.txtMainHeight.Text = "0"
        '
        'lblMainWid
        '
        Me.lblMainWid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMainWid.Location = New System.Drawing.Point(118, 65)
        Me.lblMainWid.Name = "lblMainWid"
        Me.lblMainWid.Size = New System.Drawing.Size(65, 20)
        Me.lblMainWid.TabIndex = 33
        Me.lblMainWid.Text = "Width"
        '
        'txtMainWidth
        '
        Me.txtMainWidth.Location = New System.Drawing.Point(194, 65)
        Me.txtMainWidth.Name = "txtMainWidth"
        Me.txtMainWidth.Size = New System.Drawing.Size(41, 20)
        Me.txtMainWidth.TabIndex = 10
        Me.txtMainWidth.Text = "0"
        '
        'cmbMainDir
        '
        Me.cmbMainDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMainDir.Items.AddRange(New Object() {"X", "Z"})
        Me.cmbMainDir.Location = New System.Drawing.Point(67, 38)
        Me.cmbMainDir.Name = "cmbMainDir"
        Me.cmbMainDir.Size = New System.Drawing.Size(41, 21)
        Me.cmbMainDir.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 20)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Direction"
        '
        'lblMainLen
        '
        Me.lblMainLen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMainLen.Location = New System.Drawing.Point(119, 38)
        Me.lblMainLen.Name = "lblMainLen"
        Me.lblMainLen.Size = New System.Drawing.Size(65, 20)
        Me.lblMainLen.TabIndex = 26
        Me.lblMainLen.Text = "Length"
        '
        'txtMainLength
        '
        Me.txtMainLength.Location = New System.Drawing.Point(194, 36)
        Me.txtMainLength.Name = "txtMainLength"
        Me.txtMainLength.Size = New System.Drawing.Size(41, 20)
        Me.txtMainLength.TabIndex = 9
        Me.txtMainLength.Text = "0"
        '
        'tabSubDuct
        '
        Me.tabSubDuct.BackColor = System.Drawing.Color.Transparent
        Me.tabSubDuct.Controls.Add(Me.GroupBox6)
        Me.tabSubDuct.Controls.Add(Me.btnEnterDiffForSub)
        Me.tabSubDuct.Controls.Add(Me.Label20)
        Me.tabSubDuct.Controls.Add(Me.txtStartYOfSubDuct)
        Me.tabSubDuct.Controls.Add(Me.Label17)
        Me.tabSubDuct.Controls.Add(Me.txtDiffOnSub)
        Me.tabSubDuct.Controls.Add(Me.btnDelSubDuct)
        Me.tabSubDuct.Controls.Add(Me.GroupBox5)
        Me.tabSubDuct.Controls.Add(Me.Label4)
        Me.tabSubDuct.Controls.Add(Me.Label18)
        Me.tabSubDuct.Controls.Add(Me.cmbSubDuct)
        Me.tabSubDuct.Controls.Add(Me.btnCreateSubDuct)
        Me.tabSubDuct.Controls.Add(Me.txtSubDUctCount)
        Me.tabSubDuct.Controls.Add(Me.Label1)
        Me.tabSubDuct.Controls.Add(Me.DGVSubDuct)
        Me.tabSubDuct.Controls.Add(Me.cmbSubDuctDir)
        Me.tabSubDuct.Controls.Add(Me.Label6)
        Me.tabSubDuct.Controls.Add(Me.lblSubHgh)
        Me.tabSubDuct.Controls.Add(Me.txtSubDuctHgh)
        Me.tabSubDuct.Controls.Add(Me.lblSubWid)
        Me.tabSubDuct.Controls.Add(Me.txtSubDuctWid)
        Me.tabSubDuct.Controls.Add(Me.lblSubStart)
        Me.tabSubDuct.Controls.Add(Me.txtStartXOfSubDuct)
        Me.tabSubDuct.Controls.Add(Me.lblSubLen)
        Me.tabSubDuct.Controls.Add(Me.txtSubDuctLen)
        Me.tabSubDuct.Location = New System.Drawing.Point(4, 22)
        Me.tabSubDuct.Name = "tabSubDuct"
        Me.tabSubDuct.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSubDuct.Size = New System.Drawing.Size(256, 385)
        Me.tabSubDuct.TabIndex = 1
        Me.tabSubDuct.Text = "SubDuct"
        Me.tabSubDuct.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(0, 161)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(265, 2)
        Me.GroupBox6.TabIndex = 80
        Me.GroupBox6.TabStop = False
        '
        'btnEnterDiffForSub
        '
        Me.btnEnterDiffForSub.Location = New System.Drawing.Point(131, 203)
        Me.btnEnterDiffForSub.Name = "btnEnterDiffForSub"
        Me.btnEnterDiffForSub.Size = New System.Drawing.Size(41, 23)
        Me.btnEnterDiffForSub.TabIndex = 68
        Me.btnEnterDiffForSub.Text = "Enter"
        Me.btnEnterDiffForSub.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label20.Location = New System.Drawing.Point(5, 132)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(55, 20)
        Me.Label20.TabIndex = 67
        Me.Label20.Text = "Start Y1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'txtStartYOfSubDuct
        '
        Me.txtStartYOfSubDuct.Location = New System.Drawing.Point(68, 132)
        Me.txtStartYOfSubDuct.Name = "txtStartYOfSubDuct"
        Me.txtStartYOfSubDuct.Size = New System.Drawing.Size(41, 20)
        Me.txtStartYOfSubDuct.TabIndex = 20
        Me.txtStartYOfSubDuct.Text = "0"
        '
        'Label17
        '
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label17.Location = New System.Drawing.Point(6, 205)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(81, 20)
        Me.Label17.TabIndex = 65
        Me.Label17.Text = "No of Diffusers" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'txtDiffOnSub
        '
        Me.txtDiffOnSub.Location = New System.Drawing.Point(93, 204)
        Me.txtDiffOnSub.Name = "txtDiffOnSub"
        Me.txtDiffOnSub.Size = New System.Drawing.Size(31, 20)
        Me.txtDiffOnSub.TabIndex = 24
        Me.txtDiffOnSub.Text = "0"
        '
        'btnDelSubDuct
        '
        Me.btnDelSubDuct.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDelSubDuct.Location = New System.Drawing.Point(170, 34)
        Me.btnDelSubDuct.Name = "btnDelSubDuct"
        Me.btnDelSubDuct.Size = New System.Drawing.Size(47, 23)
        Me.btnDelSubDuct.TabIndex = 17
        Me.btnDelSubDuct.Text = "Delete "
        Me.btnDelSubDuct.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Location = New System.Drawing.Point(0, 64)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(265, 2)
        Me.GroupBox5.TabIndex = 60
        Me.GroupBox5.TabStop = False
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(6, 173)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 25)
        Me.Label4.TabIndex = 55
        Me.Label4.Text = "Diffuser Specifications"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label18.Location = New System.Drawing.Point(6, 38)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(54, 20)
        Me.Label18.TabIndex = 54
        Me.Label18.Text = "SubDuct"
        '
        'cmbSubDuct
        '
        Me.cmbSubDuct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubDuct.FormattingEnabled = True
        Me.cmbSubDuct.Location = New System.Drawing.Point(71, 36)
        Me.cmbSubDuct.Name = "cmbSubDuct"
        Me.cmbSubDuct.Size = New System.Drawing.Size(93, 21)
        Me.cmbSubDuct.TabIndex = 16
        '
        'btnCreateSubDuct
        '
        Me.btnCreateSubDuct.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCreateSubDuct.Location = New System.Drawing.Point(171, 4)
        Me.btnCreateSubDuct.Name = "btnCreateSubDuct"
        Me.btnCreateSubDuct.Size = New System.Drawing.Size(46, 23)
        Me.btnCreateSubDuct.TabIndex = 15
        Me.btnCreateSubDuct.Text = "Enter"
        Me.btnCreateSubDuct.UseVisualStyleBackColor = True
        '
        'txtSubDUctCount
        '
        Me.txtSubDUctCount.Location = New System.Drawing.Point(128, 8)
        Me.txtSubDUctCount.Name = "txtSubDUctCount"
        Me.txtSubDUctCount.Size = New System.Drawing.Size(36, 20)
        Me.txtSubDUctCount.TabIndex = 14
        Me.txtSubDUctCount.Text = "0"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 20)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Number of SubDucts"
        '
        'DGVSubDuct
        '
        Me.DGVSubDuct.AllowUserToAddRows = False
        Me.DGVSubDuct.AllowUserToDeleteRows = False
        Me.DGVSubDuct.AllowUserToResizeColumns = False
        Me.DGVSubDuct.AllowUserToResizeRows = False
        Me.DGVSubDuct.BackgroundColor = System.Drawing.Color.White
        Me.DGVSubDuct.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DGVSubDuct.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVSubDuct.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewImageColumn2})
        Me.DGVSubDuct.GridColor = System.Drawing.Color.SeaGreen
        Me.DGVSubDuct.Location = New System.Drawing.Point(6, 231)
        Me.DGVSubDuct.MultiSelect = False
        Me.DGVSubDuct.Name = "DGVSubDuct"
        Me.DGVSubDuct.RowHeadersVisible = False
        Me.DGVSubDuct.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DGVSubDuct.Size = New System.Drawing.Size(250, 140)
        Me.DGVSubDuct.TabIndex = 25
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Diffuser"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 47
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Start"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 40
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Length"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 50
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Width"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 50
        '
        'DataGridViewImageColumn2
        '
        Me.DataGridViewImageColumn2.HeaderText = "Delete"
        Me.DataGridViewImageColumn2.MinimumWidth = 40
        Me.DataGridViewImageColumn2.Name = "DataGridViewImageColumn2"
        Me.DataGridViewImageColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewImageColumn2.Width = 40
        '
        'cmbSubDuctDir
        '
        Me.cmbSubDuctDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubDuctDir.FormattingEnabled = True
        Me.cmbSubDuctDir.Items.AddRange(New Object() {"+X", "-X", "+Z", "-Z"})
        Me.cmbSubDuctDir.Location = New System.Drawing.Point(69, 75)
        Me.cmbSubDuctDir.Name = "cmbSubDuctDir"
        Me.cmbSubDuctDir.Size = New System.Drawing.Size(41, 21)
        Me.cmbSubDuctDir.TabIndex = 18
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(5, 77)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 20)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Direction"
        '
        'lblSubHgh
        '
        Me.lblSubHgh.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSubHgh.Location = New System.Drawing.Point(120, 132)
        Me.lblSubHgh.Name = "lblSubHgh"
        Me.lblSubHgh.Size = New System.Drawing.Size(65, 20)
        Me.lblSubHgh.TabIndex = 45
        Me.lblSubHgh.Text = "Height"
        '
        'txtSubDuctHgh
        '
        Me.txtSubDuctHgh.Location = New System.Drawing.Point(195, 132)
        Me.txtSubDuctHgh.Name = "txtSubDuctHgh"
        Me.txtSubDuctHgh.Size = New System.Drawing.Size(41, 20)
        Me.txtSubDuctHgh.TabIndex = 23
        Me.txtSubDuctHgh.Text = "0"
        '
        'lblSubWid
        '
        Me.lblSubWid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSubWid.Location = New System.Drawing.Point(121, 102)
        Me.lblSubWid.Name = "lblSubWid"
        Me.lblSubWid.Size = New System.Drawing.Size(65, 20)
        Me.lblSubWid.TabIndex = 42
        Me.lblSubWid.Text = "Width"
        '
        'txtSubDuctWid
        '
        Me.txtSubDuctWid.Location = New System.Drawing.Point(195, 102)
        Me.txtSubDuctWid.Name = "txtSubDuctWid"
        Me.txtSubDuctWid.Size = New System.Drawing.Size(41, 20)
        Me.txtSubDuctWid.TabIndex = 22
        Me.txtSubDuctWid.Text = "0"
        '
        'lblSubStart
        '
        Me.lblSubStart.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSubStart.Location = New System.Drawing.Point(5, 105)
        Me.lblSubStart.Name = "lblSubStart"
        Me.lblSubStart.Size = New System.Drawing.Size(55, 20)
        Me.lblSubStart.TabIndex = 40
        Me.lblSubStart.Text = "Start X1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'txtStartXOfSubDuct
        '
        Me.txtStartXOfSubDuct.Location = New System.Drawing.Point(68, 103)
        Me.txtStartXOfSubDuct.Name = "txtStartXOfSubDuct"
        Me.txtStartXOfSubDuct.Size = New System.Drawing.Size(41, 20)
        Me.txtStartXOfSubDuct.TabIndex = 19
        Me.txtStartXOfSubDuct.Text = "0"
        '
        'lblSubLen
        '
        Me.lblSubLen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSubLen.Location = New System.Drawing.Point(122, 75)
        Me.lblSubLen.Name = "lblSubLen"
        Me.lblSubLen.Size = New System.Drawing.Size(65, 20)
        Me.lblSubLen.TabIndex = 33
        Me.lblSubLen.Text = "Length"
        '
        'txtSubDuctLen
        '
        Me.txtSubDuctLen.Location = New System.Drawing.Point(195, 73)
        Me.txtSubDuctLen.Name = "txtSubDuctLen"
        Me.txtSubDuctLen.Size = New System.Drawing.Size(41, 20)
        Me.txtSubDuctLen.TabIndex = 21
        Me.txtSubDuctLen.Text = "0"
        '
        'grbCrack
        '
        Me.grbCrack.Controls.Add(Me.lstCrack)
        Me.grbCrack.Location = New System.Drawing.Point(160, 13)
        Me.grbCrack.Name = "grbCrack"
        Me.grbCrack.Size = New System.Drawing.Size(114, 122)
        Me.grbCrack.TabIndex = 15
        Me.grbCrack.TabStop = False
        '
        'lstCrack
        '
        Me.lstCrack.CheckBoxes = True
        Me.lstCrack.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.obType})
        Me.lstCrack.Enabled = False
        Me.lstCrack.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCrack.FullRowSelect = True
        Me.lstCrack.GridLines = True
        Me.lstCrack.Location = New System.Drawing.Point(7, 18)
        Me.lstCrack.Name = "lstCrack"
        Me.lstCrack.Size = New System.Drawing.Size(101, 95)
        Me.lstCrack.TabIndex = 3
        Me.lstCrack.UseCompatibleStateImageBehavior = False
        Me.lstCrack.View = System.Windows.Forms.View.Details
        '
        'obType
        '
        Me.obType.Text = "CRAC List"
        Me.obType.Width = 96
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnDeleteDuct)
        Me.GroupBox2.Controls.Add(Me.lstDuct)
        Me.GroupBox2.Controls.Add(Me.btnCreate)
        Me.GroupBox2.Controls.Add(Me.txtDuctName)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(147, 122)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        '
        'btnDeleteDuct
        '
        Me.btnDeleteDuct.Enabled = False
        Me.btnDeleteDuct.Location = New System.Drawing.Point(93, 77)
        Me.btnDeleteDuct.Name = "btnDeleteDuct"
        Me.btnDeleteDuct.Size = New System.Drawing.Size(48, 23)
        Me.btnDeleteDuct.TabIndex = 5
        Me.btnDeleteDuct.Text = "Delete"
        Me.btnDeleteDuct.UseVisualStyleBackColor = True
        '
        'lstDuct
        '
        Me.lstDuct.FormattingEnabled = True
        Me.lstDuct.Location = New System.Drawing.Point(6, 47)
        Me.lstDuct.Name = "lstDuct"
        Me.lstDuct.Size = New System.Drawing.Size(75, 69)
        Me.lstDuct.TabIndex = 4
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(92, 48)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(49, 23)
        Me.btnCreate.TabIndex = 2
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'txtDuctName
        '
        Me.txtDuctName.Location = New System.Drawing.Point(70, 21)
        Me.txtDuctName.Name = "txtDuctName"
        Me.txtDuctName.Size = New System.Drawing.Size(72, 20)
        Me.txtDuctName.TabIndex = 1
        Me.txtDuctName.Text = "NewDuct"
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(4, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 20)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Duct Name"
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.HeaderText = "Delete"
        Me.DataGridViewImageColumn1.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Stretch
        Me.DataGridViewImageColumn1.MinimumWidth = 55
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewImageColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewImageColumn1.Width = 55
        '
        'DuctForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(296, 649)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "DuctForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Duct System"
        Me.GroupBox1.ResumeLayout(False)
        Me.grbDuctSpeci.ResumeLayout(False)
        Me.tabDuct.ResumeLayout(False)
        Me.tabMainDuct.ResumeLayout(False)
        Me.tabMainDuct.PerformLayout()
        CType(Me.DGVMainDuct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSubDuct.ResumeLayout(False)
        Me.tabSubDuct.PerformLayout()
        CType(Me.DGVSubDuct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbCrack.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
