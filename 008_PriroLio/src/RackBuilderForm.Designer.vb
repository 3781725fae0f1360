Partial Class RackBuilderForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RackBuilderForm))
        Me.grboxRackBuilder = New System.Windows.Forms.GroupBox()
        Me.lblmsg = New System.Windows.Forms.Label()
        Me.btnGuideMe = New System.Windows.Forms.Button()
        Me.grbrackSummary = New System.Windows.Forms.GroupBox()
        Me.txtColFlowRate = New System.Windows.Forms.TextBox()
        Me.cmbColFlowRateUnit = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtColHeatLoad = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbColHeatLoadUnit = New System.Windows.Forms.ComboBox()
        Me.txtColServers = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.rbtTotRackSummary = New System.Windows.Forms.RadioButton()
        Me.rbtRackSummary = New System.Windows.Forms.RadioButton()
        Me.pnlOut = New System.Windows.Forms.Panel()
        Me.pnlBack = New System.Windows.Forms.Panel()
        Me.pnlRack = New System.Windows.Forms.Panel()
        Me.lblStand2 = New System.Windows.Forms.Label()
        Me.lblStand1 = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.tabControlList = New System.Windows.Forms.TabControl()
        Me.TabPageServers = New System.Windows.Forms.TabPage()
        Me.pnlServers = New System.Windows.Forms.Panel()
        Me.TabPageBlank = New System.Windows.Forms.TabPage()
        Me.pnlBlank = New System.Windows.Forms.Panel()
        Me.TabPageGap = New System.Windows.Forms.TabPage()
        Me.pnlGap = New System.Windows.Forms.Panel()
        Me.tabServerSpeci = New System.Windows.Forms.TabControl()
        Me.tabPageServSpeci = New System.Windows.Forms.TabPage()
        Me.txt1 = New System.Windows.Forms.TextBox()
        Me.cmbMake = New System.Windows.Forms.ComboBox()
        Me.txtType = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.txtServerSize = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtToLoc = New System.Windows.Forms.TextBox()
        Me.txtFromLoc = New System.Windows.Forms.TextBox()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tabPageNewServ = New System.Windows.Forms.TabPage()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtDerating = New System.Windows.Forms.TextBox()
        Me.btnEstimate = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtHeatLoad = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbHeatUnit = New System.Windows.Forms.ComboBox()
        Me.txtFlowRate = New System.Windows.Forms.TextBox()
        Me.cmbFlowRateUnit = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtTempRise = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cmbTempRiseUnit = New System.Windows.Forms.ComboBox()
        Me.cmbSpec = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.tabIndividual = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnIndEstimate = New System.Windows.Forms.Button()
        Me.txtIndHeatLoad = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.cmbIndHeatLoadUnit = New System.Windows.Forms.ComboBox()
        Me.txtIndFlowRate = New System.Windows.Forms.TextBox()
        Me.cmbIndFlowRateUnit = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtIndTempRise = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.cmbIndTempRiseUnit = New System.Windows.Forms.ComboBox()
        Me.cmbThermalSpeForInd = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.chkIndividual = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnAddServer = New System.Windows.Forms.Button()
        Me.btnDelFromLib = New System.Windows.Forms.Button()
        Me.btnCancelAll = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnAddToLib = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbRacks = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grbTotRackSummary = New System.Windows.Forms.GroupBox()
        Me.txtTotFlowRate = New System.Windows.Forms.TextBox()
        Me.cmbTotFlowRateUnit = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtTotHeatLoad = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cmbTotHeatLoadUnit = New System.Windows.Forms.ComboBox()
        Me.txtTotNoOfServers = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.grboxRackBuilder.SuspendLayout()
        Me.grbrackSummary.SuspendLayout()
        Me.pnlOut.SuspendLayout()
        Me.pnlBack.SuspendLayout()
        Me.tabControlList.SuspendLayout()
        Me.TabPageServers.SuspendLayout()
        Me.TabPageBlank.SuspendLayout()
        Me.TabPageGap.SuspendLayout()
        Me.tabServerSpeci.SuspendLayout()
        Me.tabPageServSpeci.SuspendLayout()
        Me.tabPageNewServ.SuspendLayout()
        Me.tabIndividual.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.grbTotRackSummary.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grboxRackBuilder
        '
        Me.grboxRackBuilder.Controls.Add(Me.lblmsg)
        Me.grboxRackBuilder.Controls.Add(Me.btnGuideMe)
        Me.grboxRackBuilder.Controls.Add(Me.rbtTotRackSummary)
        Me.grboxRackBuilder.Controls.Add(Me.rbtRackSummary)
        Me.grboxRackBuilder.Controls.Add(Me.pnlOut)
        Me.grboxRackBuilder.Controls.Add(Me.btnDelete)
        Me.grboxRackBuilder.Controls.Add(Me.tabControlList)
        Me.grboxRackBuilder.Controls.Add(Me.tabServerSpeci)
        Me.grboxRackBuilder.Controls.Add(Me.btnUpdate)
        Me.grboxRackBuilder.Controls.Add(Me.tabIndividual)
        Me.grboxRackBuilder.Controls.Add(Me.chkIndividual)
        Me.grboxRackBuilder.Controls.Add(Me.btnCancel)
        Me.grboxRackBuilder.Controls.Add(Me.btnAddServer)
        Me.grboxRackBuilder.Controls.Add(Me.btnDelFromLib)
        Me.grboxRackBuilder.Controls.Add(Me.btnCancelAll)
        Me.grboxRackBuilder.Controls.Add(Me.btnOk)
        Me.grboxRackBuilder.Controls.Add(Me.btnAddToLib)
        Me.grboxRackBuilder.Controls.Add(Me.Label2)
        Me.grboxRackBuilder.Controls.Add(Me.cmbRacks)
        Me.grboxRackBuilder.Controls.Add(Me.Label1)
        Me.grboxRackBuilder.Controls.Add(Me.grbTotRackSummary)
        Me.grboxRackBuilder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grboxRackBuilder.Location = New System.Drawing.Point(12, 3)
        Me.grboxRackBuilder.Name = "grboxRackBuilder"
        Me.grboxRackBuilder.Size = New System.Drawing.Size(869, 549)
        Me.grboxRackBuilder.TabIndex = 0
        Me.grboxRackBuilder.TabStop = False
        '
        'lblmsg
        '
        Me.lblmsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmsg.Location = New System.Drawing.Point(23, 449)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.Size = New System.Drawing.Size(232, 56)
        Me.lblmsg.TabIndex = 615
        Me.lblmsg.Text = "Label18"
        '
        'btnGuideMe
        '
        Me.btnGuideMe.Location = New System.Drawing.Point(788, 15)
        Me.btnGuideMe.Name = "btnGuideMe"
        Me.btnGuideMe.Size = New System.Drawing.Size(75, 23)
        Me.btnGuideMe.TabIndex = 614
        Me.btnGuideMe.Text = "Guide Me"
        Me.btnGuideMe.UseVisualStyleBackColor = True
        '
        'grbrackSummary
        '
        Me.grbrackSummary.Controls.Add(Me.txtColFlowRate)
        Me.grbrackSummary.Controls.Add(Me.cmbColFlowRateUnit)
        Me.grbrackSummary.Controls.Add(Me.Label5)
        Me.grbrackSummary.Controls.Add(Me.txtColHeatLoad)
        Me.grbrackSummary.Controls.Add(Me.Label8)
        Me.grbrackSummary.Controls.Add(Me.cmbColHeatLoadUnit)
        Me.grbrackSummary.Controls.Add(Me.txtColServers)
        Me.grbrackSummary.Controls.Add(Me.Label10)
        Me.grbrackSummary.Location = New System.Drawing.Point(391, 558)
        Me.grbrackSummary.Name = "grbrackSummary"
        Me.grbrackSummary.Size = New System.Drawing.Size(287, 104)
        Me.grbrackSummary.TabIndex = 613
        Me.grbrackSummary.TabStop = False
        '
        'txtColFlowRate
        '
        Me.txtColFlowRate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtColFlowRate.Location = New System.Drawing.Point(132, 74)
        Me.txtColFlowRate.Name = "txtColFlowRate"
        Me.txtColFlowRate.ReadOnly = True
        Me.txtColFlowRate.Size = New System.Drawing.Size(47, 20)
        Me.txtColFlowRate.TabIndex = 71
        Me.txtColFlowRate.Text = "0"
        '
        'cmbColFlowRateUnit
        '
        Me.cmbColFlowRateUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColFlowRateUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbColFlowRateUnit.FormattingEnabled = True
        Me.cmbColFlowRateUnit.Items.AddRange(New Object() {"CFM", "m3/Sec"})
        Me.cmbColFlowRateUnit.Location = New System.Drawing.Point(189, 73)
        Me.cmbColFlowRateUnit.Name = "cmbColFlowRateUnit"
        Me.cmbColFlowRateUnit.Size = New System.Drawing.Size(65, 21)
        Me.cmbColFlowRateUnit.TabIndex = 38
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(22, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 13)
        Me.Label5.TabIndex = 69
        Me.Label5.Text = "Rack Flow Rate"
        '
        'txtColHeatLoad
        '
        Me.txtColHeatLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtColHeatLoad.Location = New System.Drawing.Point(132, 49)
        Me.txtColHeatLoad.Name = "txtColHeatLoad"
        Me.txtColHeatLoad.ReadOnly = True
        Me.txtColHeatLoad.Size = New System.Drawing.Size(47, 20)
        Me.txtColHeatLoad.TabIndex = 68
        Me.txtColHeatLoad.Text = "0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(20, 51)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 13)
        Me.Label8.TabIndex = 67
        Me.Label8.Text = "Rack  Heat Load"
        '
        'cmbColHeatLoadUnit
        '
        Me.cmbColHeatLoadUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColHeatLoadUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbColHeatLoadUnit.FormattingEnabled = True
        Me.cmbColHeatLoadUnit.Items.AddRange(New Object() {"KW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s"})
        Me.cmbColHeatLoadUnit.Location = New System.Drawing.Point(188, 47)
        Me.cmbColHeatLoadUnit.Name = "cmbColHeatLoadUnit"
        Me.cmbColHeatLoadUnit.Size = New System.Drawing.Size(66, 21)
        Me.cmbColHeatLoadUnit.TabIndex = 37
        '
        'txtColServers
        '
        Me.txtColServers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtColServers.Location = New System.Drawing.Point(131, 23)
        Me.txtColServers.Name = "txtColServers"
        Me.txtColServers.ReadOnly = True
        Me.txtColServers.Size = New System.Drawing.Size(47, 20)
        Me.txtColServers.TabIndex = 65
        Me.txtColServers.Text = "0"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(18, 26)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(84, 13)
        Me.Label10.TabIndex = 64
        Me.Label10.Text = "Servers In Rack"
        '
        'rbtTotRackSummary
        '
        Me.rbtTotRackSummary.AutoSize = True
        Me.rbtTotRackSummary.Location = New System.Drawing.Point(721, 377)
        Me.rbtTotRackSummary.Name = "rbtTotRackSummary"
        Me.rbtTotRackSummary.Size = New System.Drawing.Size(122, 17)
        Me.rbtTotRackSummary.TabIndex = 612
        Me.rbtTotRackSummary.Text = "Rack Row Summary"
        Me.rbtTotRackSummary.UseVisualStyleBackColor = True
        '
        'rbtRackSummary
        '
        Me.rbtRackSummary.AutoSize = True
        Me.rbtRackSummary.Checked = True
        Me.rbtRackSummary.Location = New System.Drawing.Point(554, 377)
        Me.rbtRackSummary.Name = "rbtRackSummary"
        Me.rbtRackSummary.Size = New System.Drawing.Size(97, 17)
        Me.rbtRackSummary.TabIndex = 611
        Me.rbtRackSummary.TabStop = True
        Me.rbtRackSummary.Text = "Rack Summary"
        Me.rbtRackSummary.UseVisualStyleBackColor = True
        '
        'pnlOut
        '
        Me.pnlOut.AutoScroll = True
        Me.pnlOut.BackColor = System.Drawing.SystemColors.Control
        Me.pnlOut.Controls.Add(Me.pnlBack)
        Me.pnlOut.Controls.Add(Me.lblStand2)
        Me.pnlOut.Controls.Add(Me.lblStand1)
        Me.pnlOut.Location = New System.Drawing.Point(280, 73)
        Me.pnlOut.Name = "pnlOut"
        Me.pnlOut.Size = New System.Drawing.Size(260, 447)
        Me.pnlOut.TabIndex = 610
        '
        'pnlBack
        '
        Me.pnlBack.AutoScroll = True
        Me.pnlBack.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlBack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBack.Controls.Add(Me.pnlRack)
        Me.pnlBack.Location = New System.Drawing.Point(0, 0)
        Me.pnlBack.Name = "pnlBack"
        Me.pnlBack.Size = New System.Drawing.Size(219, 432)
        Me.pnlBack.TabIndex = 12
        '
        'pnlRack
        '
        Me.pnlRack.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlRack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRack.Location = New System.Drawing.Point(5, 5)
        Me.pnlRack.Name = "pnlRack"
        Me.pnlRack.Size = New System.Drawing.Size(209, 419)
        Me.pnlRack.TabIndex = 2
        '
        'lblStand2
        '
        Me.lblStand2.BackColor = System.Drawing.Color.SteelBlue
        Me.lblStand2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStand2.Location = New System.Drawing.Point(189, 431)
        Me.lblStand2.Name = "lblStand2"
        Me.lblStand2.Size = New System.Drawing.Size(30, 12)
        Me.lblStand2.TabIndex = 14
        Me.lblStand2.Text = "       "
        '
        'lblStand1
        '
        Me.lblStand1.BackColor = System.Drawing.Color.SteelBlue
        Me.lblStand1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStand1.Location = New System.Drawing.Point(0, 431)
        Me.lblStand1.Name = "lblStand1"
        Me.lblStand1.Size = New System.Drawing.Size(30, 12)
        Me.lblStand1.TabIndex = 15
        Me.lblStand1.Text = "       "
        '
        'btnDelete
        '
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.Location = New System.Drawing.Point(358, 523)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(81, 22)
        Me.btnDelete.TabIndex = 609
        '
        'tabControlList
        '
        Me.tabControlList.Controls.Add(Me.TabPageServers)
        Me.tabControlList.Controls.Add(Me.TabPageBlank)
        Me.tabControlList.Controls.Add(Me.TabPageGap)
        Me.tabControlList.Location = New System.Drawing.Point(19, 53)
        Me.tabControlList.Name = "tabControlList"
        Me.tabControlList.SelectedIndex = 0
        Me.tabControlList.Size = New System.Drawing.Size(242, 384)
        Me.tabControlList.TabIndex = 44
        '
        'TabPageServers
        '
        Me.TabPageServers.Controls.Add(Me.pnlServers)
        Me.TabPageServers.Location = New System.Drawing.Point(4, 22)
        Me.TabPageServers.Name = "TabPageServers"
        Me.TabPageServers.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageServers.Size = New System.Drawing.Size(234, 358)
        Me.TabPageServers.TabIndex = 0
        Me.TabPageServers.Text = "Servers"
        Me.TabPageServers.UseVisualStyleBackColor = True
        '
        'pnlServers
        '
        Me.pnlServers.AutoScroll = True
        Me.pnlServers.AutoScrollMargin = New System.Drawing.Size(0, 3)
        Me.pnlServers.AutoScrollMinSize = New System.Drawing.Size(0, 3)
        Me.pnlServers.BackColor = System.Drawing.Color.White
        Me.pnlServers.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlServers.Location = New System.Drawing.Point(-1, 2)
        Me.pnlServers.Name = "pnlServers"
        Me.pnlServers.Size = New System.Drawing.Size(233, 354)
        Me.pnlServers.TabIndex = 3
        '
        'TabPageBlank
        '
        Me.TabPageBlank.Controls.Add(Me.pnlBlank)
        Me.TabPageBlank.Location = New System.Drawing.Point(4, 22)
        Me.TabPageBlank.Name = "TabPageBlank"
        Me.TabPageBlank.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageBlank.Size = New System.Drawing.Size(234, 358)
        Me.TabPageBlank.TabIndex = 1
        Me.TabPageBlank.Text = "Blank"
        Me.TabPageBlank.UseVisualStyleBackColor = True
        '
        'pnlBlank
        '
        Me.pnlBlank.AutoScroll = True
        Me.pnlBlank.AutoScrollMargin = New System.Drawing.Size(0, 3)
        Me.pnlBlank.AutoScrollMinSize = New System.Drawing.Size(0, 3)
        Me.pnlBlank.BackColor = System.Drawing.Color.White
        Me.pnlBlank.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBlank.Location = New System.Drawing.Point(-1, 2)
        Me.pnlBlank.Name = "pnlBlank"
        Me.pnlBlank.Size = New System.Drawing.Size(233, 353)
        Me.pnlBlank.TabIndex = 4
        '
        'TabPageGap
        '
        Me.TabPageGap.Controls.Add(Me.pnlGap)
        Me.TabPageGap.Location = New System.Drawing.Point(4, 22)
        Me.TabPageGap.Name = "TabPageGap"
        Me.TabPageGap.Size = New System.Drawing.Size(234, 358)
        Me.TabPageGap.TabIndex = 2
        Me.TabPageGap.Text = "Gap"
        Me.TabPageGap.UseVisualStyleBackColor = True
        '
        'pnlGap
        '
        Me.pnlGap.AutoScroll = True
        Me.pnlGap.AutoScrollMargin = New System.Drawing.Size(0, 3)
        Me.pnlGap.AutoScrollMinSize = New System.Drawing.Size(0, 3)
        Me.pnlGap.BackColor = System.Drawing.Color.White
        Me.pnlGap.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlGap.Location = New System.Drawing.Point(-1, 2)
        Me.pnlGap.Name = "pnlGap"
        Me.pnlGap.Size = New System.Drawing.Size(233, 353)
        Me.pnlGap.TabIndex = 4
        '
        'tabServerSpeci
        '
        Me.tabServerSpeci.Controls.Add(Me.tabPageServSpeci)
        Me.tabServerSpeci.Controls.Add(Me.tabPageNewServ)
        Me.tabServerSpeci.Location = New System.Drawing.Point(552, 103)
        Me.tabServerSpeci.Name = "tabServerSpeci"
        Me.tabServerSpeci.SelectedIndex = 0
        Me.tabServerSpeci.Size = New System.Drawing.Size(286, 199)
        Me.tabServerSpeci.TabIndex = 7
        '
        'tabPageServSpeci
        '
        Me.tabPageServSpeci.BackColor = System.Drawing.Color.Transparent
        Me.tabPageServSpeci.Controls.Add(Me.txt1)
        Me.tabPageServSpeci.Controls.Add(Me.cmbMake)
        Me.tabPageServSpeci.Controls.Add(Me.txtType)
        Me.tabPageServSpeci.Controls.Add(Me.Label38)
        Me.tabPageServSpeci.Controls.Add(Me.Label7)
        Me.tabPageServSpeci.Controls.Add(Me.txtServerName)
        Me.tabPageServSpeci.Controls.Add(Me.txtServerSize)
        Me.tabPageServSpeci.Controls.Add(Me.Label16)
        Me.tabPageServSpeci.Controls.Add(Me.Label11)
        Me.tabPageServSpeci.Controls.Add(Me.txtToLoc)
        Me.tabPageServSpeci.Controls.Add(Me.txtFromLoc)
        Me.tabPageServSpeci.Controls.Add(Me.lblLocation)
        Me.tabPageServSpeci.Controls.Add(Me.Label4)
        Me.tabPageServSpeci.Controls.Add(Me.Label3)
        Me.tabPageServSpeci.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabPageServSpeci.Location = New System.Drawing.Point(4, 22)
        Me.tabPageServSpeci.Name = "tabPageServSpeci"
        Me.tabPageServSpeci.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageServSpeci.Size = New System.Drawing.Size(278, 173)
        Me.tabPageServSpeci.TabIndex = 0
        Me.tabPageServSpeci.Text = "Geometry"
        Me.tabPageServSpeci.UseVisualStyleBackColor = True
        '
        'txt1
        '
        Me.txt1.Location = New System.Drawing.Point(123, 77)
        Me.txt1.Name = "txt1"
        Me.txt1.Size = New System.Drawing.Size(100, 20)
        Me.txt1.TabIndex = 75
        Me.txt1.Visible = False
        '
        'cmbMake
        '
        Me.cmbMake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMake.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMake.FormattingEnabled = True
        Me.cmbMake.Items.AddRange(New Object() {"User Defined"})
        Me.cmbMake.Location = New System.Drawing.Point(124, 18)
        Me.cmbMake.Name = "cmbMake"
        Me.cmbMake.Size = New System.Drawing.Size(123, 21)
        Me.cmbMake.TabIndex = 74
        '
        'txtType
        '
        Me.txtType.BackColor = System.Drawing.Color.White
        Me.txtType.Location = New System.Drawing.Point(123, 48)
        Me.txtType.Name = "txtType"
        Me.txtType.ReadOnly = True
        Me.txtType.Size = New System.Drawing.Size(126, 20)
        Me.txtType.TabIndex = 72
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(32, 49)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(76, 13)
        Me.Label38.TabIndex = 73
        Me.Label38.Text = "Selected Type"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(154, 107)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(15, 13)
        Me.Label7.TabIndex = 70
        Me.Label7.Text = "U"
        '
        'txtServerName
        '
        Me.txtServerName.BackColor = System.Drawing.Color.White
        Me.txtServerName.Location = New System.Drawing.Point(122, 76)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.ReadOnly = True
        Me.txtServerName.Size = New System.Drawing.Size(126, 20)
        Me.txtServerName.TabIndex = 9
        '
        'txtServerSize
        '
        Me.txtServerSize.BackColor = System.Drawing.Color.White
        Me.txtServerSize.Location = New System.Drawing.Point(122, 103)
        Me.txtServerSize.Name = "txtServerSize"
        Me.txtServerSize.Size = New System.Drawing.Size(31, 20)
        Me.txtServerSize.TabIndex = 10
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(31, 21)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(67, 13)
        Me.Label16.TabIndex = 69
        Me.Label16.Text = "Select Make"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(177, 133)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(20, 13)
        Me.Label11.TabIndex = 68
        Me.Label11.Text = "To"
        '
        'txtToLoc
        '
        Me.txtToLoc.BackColor = System.Drawing.SystemColors.Control
        Me.txtToLoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToLoc.Location = New System.Drawing.Point(201, 130)
        Me.txtToLoc.Name = "txtToLoc"
        Me.txtToLoc.ReadOnly = True
        Me.txtToLoc.Size = New System.Drawing.Size(47, 20)
        Me.txtToLoc.TabIndex = 67
        '
        'txtFromLoc
        '
        Me.txtFromLoc.BackColor = System.Drawing.SystemColors.Control
        Me.txtFromLoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFromLoc.Location = New System.Drawing.Point(122, 130)
        Me.txtFromLoc.Name = "txtFromLoc"
        Me.txtFromLoc.ReadOnly = True
        Me.txtFromLoc.Size = New System.Drawing.Size(47, 20)
        Me.txtFromLoc.TabIndex = 66
        '
        'lblLocation
        '
        Me.lblLocation.AutoSize = True
        Me.lblLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocation.Location = New System.Drawing.Point(36, 133)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(65, 13)
        Me.lblLocation.TabIndex = 65
        Me.lblLocation.Text = "Location (U)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(32, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(27, 13)
        Me.Label4.TabIndex = 63
        Me.Label4.Text = "Size"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(31, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "Name "
        '
        'tabPageNewServ
        '
        Me.tabPageNewServ.BackColor = System.Drawing.Color.Transparent
        Me.tabPageNewServ.Controls.Add(Me.btnHelp)
        Me.tabPageNewServ.Controls.Add(Me.Label17)
        Me.tabPageNewServ.Controls.Add(Me.Label12)
        Me.tabPageNewServ.Controls.Add(Me.txtDerating)
        Me.tabPageNewServ.Controls.Add(Me.btnEstimate)
        Me.tabPageNewServ.Controls.Add(Me.Label24)
        Me.tabPageNewServ.Controls.Add(Me.Label26)
        Me.tabPageNewServ.Controls.Add(Me.Label27)
        Me.tabPageNewServ.Controls.Add(Me.Label28)
        Me.tabPageNewServ.Controls.Add(Me.Label6)
        Me.tabPageNewServ.Controls.Add(Me.txtHeatLoad)
        Me.tabPageNewServ.Controls.Add(Me.Label9)
        Me.tabPageNewServ.Controls.Add(Me.cmbHeatUnit)
        Me.tabPageNewServ.Controls.Add(Me.txtFlowRate)
        Me.tabPageNewServ.Controls.Add(Me.cmbFlowRateUnit)
        Me.tabPageNewServ.Controls.Add(Me.Label13)
        Me.tabPageNewServ.Controls.Add(Me.txtTempRise)
        Me.tabPageNewServ.Controls.Add(Me.Label14)
        Me.tabPageNewServ.Controls.Add(Me.cmbTempRiseUnit)
        Me.tabPageNewServ.Controls.Add(Me.cmbSpec)
        Me.tabPageNewServ.Controls.Add(Me.Label15)
        Me.tabPageNewServ.Location = New System.Drawing.Point(4, 22)
        Me.tabPageNewServ.Name = "tabPageNewServ"
        Me.tabPageNewServ.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageNewServ.Size = New System.Drawing.Size(278, 173)
        Me.tabPageNewServ.TabIndex = 1
        Me.tabPageNewServ.Text = "Specifications"
        Me.tabPageNewServ.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.Location = New System.Drawing.Point(220, 61)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp.TabIndex = 614
        Me.btnHelp.Text = "?"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(194, 67)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(15, 13)
        Me.Label17.TabIndex = 63
        Me.Label17.Text = "%"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(26, 67)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 13)
        Me.Label12.TabIndex = 62
        Me.Label12.Text = "Derating"
        '
        'txtDerating
        '
        Me.txtDerating.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDerating.Location = New System.Drawing.Point(143, 63)
        Me.txtDerating.Name = "txtDerating"
        Me.txtDerating.Size = New System.Drawing.Size(47, 20)
        Me.txtDerating.TabIndex = 61
        Me.txtDerating.Text = "0"
        '
        'btnEstimate
        '
        Me.btnEstimate.Location = New System.Drawing.Point(143, 114)
        Me.btnEstimate.Name = "btnEstimate"
        Me.btnEstimate.Size = New System.Drawing.Size(117, 22)
        Me.btnEstimate.TabIndex = 60
        Me.btnEstimate.Text = "Estimate"
        Me.btnEstimate.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(26, 41)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(80, 13)
        Me.Label24.TabIndex = 58
        Me.Label24.Text = "Max Heat Load"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(25, 143)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(95, 13)
        Me.Label26.TabIndex = 57
        Me.Label26.Text = "Flow Rate in Rack"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(26, 92)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(106, 13)
        Me.Label27.TabIndex = 56
        Me.Label27.Text = "Expected Temp Rise"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(26, 14)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(78, 13)
        Me.Label28.TabIndex = 55
        Me.Label28.Text = "Thermal Specs"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(19, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 13)
        Me.Label6.TabIndex = 50
        '
        'txtHeatLoad
        '
        Me.txtHeatLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHeatLoad.Location = New System.Drawing.Point(143, 37)
        Me.txtHeatLoad.Name = "txtHeatLoad"
        Me.txtHeatLoad.Size = New System.Drawing.Size(47, 20)
        Me.txtHeatLoad.TabIndex = 20
        Me.txtHeatLoad.Text = "0.1"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(19, 106)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(0, 13)
        Me.Label9.TabIndex = 47
        '
        'cmbHeatUnit
        '
        Me.cmbHeatUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHeatUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbHeatUnit.FormattingEnabled = True
        Me.cmbHeatUnit.Items.AddRange(New Object() {"KW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s"})
        Me.cmbHeatUnit.Location = New System.Drawing.Point(196, 36)
        Me.cmbHeatUnit.Name = "cmbHeatUnit"
        Me.cmbHeatUnit.Size = New System.Drawing.Size(64, 21)
        Me.cmbHeatUnit.TabIndex = 21
        '
        'txtFlowRate
        '
        Me.txtFlowRate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFlowRate.Location = New System.Drawing.Point(143, 142)
        Me.txtFlowRate.Name = "txtFlowRate"
        Me.txtFlowRate.Size = New System.Drawing.Size(47, 20)
        Me.txtFlowRate.TabIndex = 24
        Me.txtFlowRate.Text = "15"
        '
        'cmbFlowRateUnit
        '
        Me.cmbFlowRateUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFlowRateUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFlowRateUnit.FormattingEnabled = True
        Me.cmbFlowRateUnit.Items.AddRange(New Object() {"CFM", "m3/Sec"})
        Me.cmbFlowRateUnit.Location = New System.Drawing.Point(196, 142)
        Me.cmbFlowRateUnit.Name = "cmbFlowRateUnit"
        Me.cmbFlowRateUnit.Size = New System.Drawing.Size(64, 21)
        Me.cmbFlowRateUnit.TabIndex = 25
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(18, 236)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(0, 13)
        Me.Label13.TabIndex = 42
        '
        'txtTempRise
        '
        Me.txtTempRise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTempRise.Location = New System.Drawing.Point(143, 88)
        Me.txtTempRise.Name = "txtTempRise"
        Me.txtTempRise.Size = New System.Drawing.Size(47, 20)
        Me.txtTempRise.TabIndex = 22
        Me.txtTempRise.Text = "20"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(19, 202)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(0, 13)
        Me.Label14.TabIndex = 40
        '
        'cmbTempRiseUnit
        '
        Me.cmbTempRiseUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTempRiseUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTempRiseUnit.FormattingEnabled = True
        Me.cmbTempRiseUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.cmbTempRiseUnit.Location = New System.Drawing.Point(196, 88)
        Me.cmbTempRiseUnit.Name = "cmbTempRiseUnit"
        Me.cmbTempRiseUnit.Size = New System.Drawing.Size(64, 21)
        Me.cmbTempRiseUnit.TabIndex = 23
        '
        'cmbSpec
        '
        Me.cmbSpec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSpec.FormattingEnabled = True
        Me.cmbSpec.Items.AddRange(New Object() {"Heat Load"})
        Me.cmbSpec.Location = New System.Drawing.Point(143, 10)
        Me.cmbSpec.Name = "cmbSpec"
        Me.cmbSpec.Size = New System.Drawing.Size(117, 21)
        Me.cmbSpec.TabIndex = 19
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(19, 48)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(0, 13)
        Me.Label15.TabIndex = 37
        '
        'btnUpdate
        '
        Me.btnUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdate.Location = New System.Drawing.Point(708, 307)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(102, 23)
        Me.btnUpdate.TabIndex = 43
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'tabIndividual
        '
        Me.tabIndividual.Controls.Add(Me.TabPage1)
        Me.tabIndividual.Location = New System.Drawing.Point(552, 104)
        Me.tabIndividual.Name = "tabIndividual"
        Me.tabIndividual.SelectedIndex = 0
        Me.tabIndividual.Size = New System.Drawing.Size(286, 197)
        Me.tabIndividual.TabIndex = 24
        Me.tabIndividual.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.btnIndEstimate)
        Me.TabPage1.Controls.Add(Me.txtIndHeatLoad)
        Me.TabPage1.Controls.Add(Me.Label33)
        Me.TabPage1.Controls.Add(Me.cmbIndHeatLoadUnit)
        Me.TabPage1.Controls.Add(Me.txtIndFlowRate)
        Me.TabPage1.Controls.Add(Me.cmbIndFlowRateUnit)
        Me.TabPage1.Controls.Add(Me.Label34)
        Me.TabPage1.Controls.Add(Me.txtIndTempRise)
        Me.TabPage1.Controls.Add(Me.Label35)
        Me.TabPage1.Controls.Add(Me.cmbIndTempRiseUnit)
        Me.TabPage1.Controls.Add(Me.cmbThermalSpeForInd)
        Me.TabPage1.Controls.Add(Me.Label36)
        Me.TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(278, 171)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Average Load"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnIndEstimate
        '
        Me.btnIndEstimate.Location = New System.Drawing.Point(127, 101)
        Me.btnIndEstimate.Name = "btnIndEstimate"
        Me.btnIndEstimate.Size = New System.Drawing.Size(122, 22)
        Me.btnIndEstimate.TabIndex = 62
        Me.btnIndEstimate.Text = "Estimate"
        Me.btnIndEstimate.UseVisualStyleBackColor = True
        '
        'txtIndHeatLoad
        '
        Me.txtIndHeatLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIndHeatLoad.Location = New System.Drawing.Point(127, 48)
        Me.txtIndHeatLoad.Name = "txtIndHeatLoad"
        Me.txtIndHeatLoad.Size = New System.Drawing.Size(47, 20)
        Me.txtIndHeatLoad.TabIndex = 30
        Me.txtIndHeatLoad.Text = "4"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(18, 54)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(57, 13)
        Me.Label33.TabIndex = 61
        Me.Label33.Text = "Heat Load"
        '
        'cmbIndHeatLoadUnit
        '
        Me.cmbIndHeatLoadUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndHeatLoadUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIndHeatLoadUnit.FormattingEnabled = True
        Me.cmbIndHeatLoadUnit.Items.AddRange(New Object() {"KW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s"})
        Me.cmbIndHeatLoadUnit.Location = New System.Drawing.Point(180, 47)
        Me.cmbIndHeatLoadUnit.Name = "cmbIndHeatLoadUnit"
        Me.cmbIndHeatLoadUnit.Size = New System.Drawing.Size(70, 21)
        Me.cmbIndHeatLoadUnit.TabIndex = 31
        '
        'txtIndFlowRate
        '
        Me.txtIndFlowRate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIndFlowRate.Location = New System.Drawing.Point(127, 130)
        Me.txtIndFlowRate.Name = "txtIndFlowRate"
        Me.txtIndFlowRate.Size = New System.Drawing.Size(47, 20)
        Me.txtIndFlowRate.TabIndex = 34
        Me.txtIndFlowRate.Text = "624"
        '
        'cmbIndFlowRateUnit
        '
        Me.cmbIndFlowRateUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndFlowRateUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIndFlowRateUnit.FormattingEnabled = True
        Me.cmbIndFlowRateUnit.Items.AddRange(New Object() {"CFM", "m3/Sec"})
        Me.cmbIndFlowRateUnit.Location = New System.Drawing.Point(180, 130)
        Me.cmbIndFlowRateUnit.Name = "cmbIndFlowRateUnit"
        Me.cmbIndFlowRateUnit.Size = New System.Drawing.Size(70, 21)
        Me.cmbIndFlowRateUnit.TabIndex = 35
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(17, 130)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(95, 13)
        Me.Label34.TabIndex = 57
        Me.Label34.Text = "Flow Rate in Rack"
        '
        'txtIndTempRise
        '
        Me.txtIndTempRise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIndTempRise.Location = New System.Drawing.Point(127, 74)
        Me.txtIndTempRise.Name = "txtIndTempRise"
        Me.txtIndTempRise.Size = New System.Drawing.Size(47, 20)
        Me.txtIndTempRise.TabIndex = 32
        Me.txtIndTempRise.Text = "20"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(18, 77)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(106, 13)
        Me.Label35.TabIndex = 55
        Me.Label35.Text = "Expected Temp Rise"
        '
        'cmbIndTempRiseUnit
        '
        Me.cmbIndTempRiseUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndTempRiseUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIndTempRiseUnit.FormattingEnabled = True
        Me.cmbIndTempRiseUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.cmbIndTempRiseUnit.Location = New System.Drawing.Point(180, 74)
        Me.cmbIndTempRiseUnit.Name = "cmbIndTempRiseUnit"
        Me.cmbIndTempRiseUnit.Size = New System.Drawing.Size(70, 21)
        Me.cmbIndTempRiseUnit.TabIndex = 33
        '
        'cmbThermalSpeForInd
        '
        Me.cmbThermalSpeForInd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbThermalSpeForInd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbThermalSpeForInd.FormattingEnabled = True
        Me.cmbThermalSpeForInd.Items.AddRange(New Object() {"Heat Load"})
        Me.cmbThermalSpeForInd.Location = New System.Drawing.Point(127, 20)
        Me.cmbThermalSpeForInd.Name = "cmbThermalSpeForInd"
        Me.cmbThermalSpeForInd.Size = New System.Drawing.Size(123, 21)
        Me.cmbThermalSpeForInd.TabIndex = 29
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(18, 22)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(78, 13)
        Me.Label36.TabIndex = 52
        Me.Label36.Text = "Thermal Specs"
        '
        'chkIndividual
        '
        Me.chkIndividual.AutoSize = True
        Me.chkIndividual.Location = New System.Drawing.Point(367, 51)
        Me.chkIndividual.Name = "chkIndividual"
        Me.chkIndividual.Size = New System.Drawing.Size(103, 17)
        Me.chkIndividual.TabIndex = 2
        Me.chkIndividual.Text = "Total Heat Load"
        Me.chkIndividual.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(708, 335)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(103, 23)
        Me.btnCancel.TabIndex = 28
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnAddServer
        '
        Me.btnAddServer.Location = New System.Drawing.Point(637, 71)
        Me.btnAddServer.Name = "btnAddServer"
        Me.btnAddServer.Size = New System.Drawing.Size(131, 27)
        Me.btnAddServer.TabIndex = 21
        Me.btnAddServer.Text = "Define Server"
        Me.btnAddServer.UseVisualStyleBackColor = True
        '
        'btnDelFromLib
        '
        Me.btnDelFromLib.Enabled = False
        Me.btnDelFromLib.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelFromLib.Location = New System.Drawing.Point(587, 336)
        Me.btnDelFromLib.Name = "btnDelFromLib"
        Me.btnDelFromLib.Size = New System.Drawing.Size(103, 23)
        Me.btnDelFromLib.TabIndex = 27
        Me.btnDelFromLib.Text = "Remove from Lib"
        Me.btnDelFromLib.UseVisualStyleBackColor = True
        '
        'btnCancelAll
        '
        Me.btnCancelAll.Location = New System.Drawing.Point(722, 505)
        Me.btnCancelAll.Name = "btnCancelAll"
        Me.btnCancelAll.Size = New System.Drawing.Size(92, 23)
        Me.btnCancelAll.TabIndex = 40
        Me.btnCancelAll.Text = "Cancel"
        Me.btnCancelAll.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(590, 505)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(96, 23)
        Me.btnOk.TabIndex = 39
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnAddToLib
        '
        Me.btnAddToLib.Enabled = False
        Me.btnAddToLib.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddToLib.Location = New System.Drawing.Point(587, 307)
        Me.btnAddToLib.Name = "btnAddToLib"
        Me.btnAddToLib.Size = New System.Drawing.Size(102, 23)
        Me.btnAddToLib.TabIndex = 26
        Me.btnAddToLib.Text = "Add to Lib"
        Me.btnAddToLib.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(20, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Equipment Library"
        '
        'cmbRacks
        '
        Me.cmbRacks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRacks.FormattingEnabled = True
        Me.cmbRacks.Location = New System.Drawing.Point(366, 22)
        Me.cmbRacks.Name = "cmbRacks"
        Me.cmbRacks.Size = New System.Drawing.Size(134, 21)
        Me.cmbRacks.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(286, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Select Rack"
        '
        'grbTotRackSummary
        '
        Me.grbTotRackSummary.Controls.Add(Me.txtTotFlowRate)
        Me.grbTotRackSummary.Controls.Add(Me.cmbTotFlowRateUnit)
        Me.grbTotRackSummary.Controls.Add(Me.Label21)
        Me.grbTotRackSummary.Controls.Add(Me.txtTotHeatLoad)
        Me.grbTotRackSummary.Controls.Add(Me.Label20)
        Me.grbTotRackSummary.Controls.Add(Me.cmbTotHeatLoadUnit)
        Me.grbTotRackSummary.Controls.Add(Me.txtTotNoOfServers)
        Me.grbTotRackSummary.Controls.Add(Me.Label19)
        Me.grbTotRackSummary.Location = New System.Drawing.Point(551, 394)
        Me.grbTotRackSummary.Name = "grbTotRackSummary"
        Me.grbTotRackSummary.Size = New System.Drawing.Size(287, 104)
        Me.grbTotRackSummary.TabIndex = 8
        Me.grbTotRackSummary.TabStop = False
        '
        'txtTotFlowRate
        '
        Me.txtTotFlowRate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotFlowRate.Location = New System.Drawing.Point(132, 74)
        Me.txtTotFlowRate.Name = "txtTotFlowRate"
        Me.txtTotFlowRate.ReadOnly = True
        Me.txtTotFlowRate.Size = New System.Drawing.Size(47, 20)
        Me.txtTotFlowRate.TabIndex = 71
        Me.txtTotFlowRate.Text = "0"
        '
        'cmbTotFlowRateUnit
        '
        Me.cmbTotFlowRateUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTotFlowRateUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTotFlowRateUnit.FormattingEnabled = True
        Me.cmbTotFlowRateUnit.Items.AddRange(New Object() {"CFM", "m3/Sec"})
        Me.cmbTotFlowRateUnit.Location = New System.Drawing.Point(189, 73)
        Me.cmbTotFlowRateUnit.Name = "cmbTotFlowRateUnit"
        Me.cmbTotFlowRateUnit.Size = New System.Drawing.Size(65, 21)
        Me.cmbTotFlowRateUnit.TabIndex = 38
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(22, 74)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(95, 13)
        Me.Label21.TabIndex = 69
        Me.Label21.Text = "Flow Rate in Rack"
        '
        'txtTotHeatLoad
        '
        Me.txtTotHeatLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotHeatLoad.Location = New System.Drawing.Point(132, 49)
        Me.txtTotHeatLoad.Name = "txtTotHeatLoad"
        Me.txtTotHeatLoad.ReadOnly = True
        Me.txtTotHeatLoad.Size = New System.Drawing.Size(47, 20)
        Me.txtTotHeatLoad.TabIndex = 68
        Me.txtTotHeatLoad.Text = "0"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(20, 51)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(84, 13)
        Me.Label20.TabIndex = 67
        Me.Label20.Text = "Total Heat Load"
        '
        'cmbTotHeatLoadUnit
        '
        Me.cmbTotHeatLoadUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTotHeatLoadUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTotHeatLoadUnit.FormattingEnabled = True
        Me.cmbTotHeatLoadUnit.Items.AddRange(New Object() {"KW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s"})
        Me.cmbTotHeatLoadUnit.Location = New System.Drawing.Point(188, 47)
        Me.cmbTotHeatLoadUnit.Name = "cmbTotHeatLoadUnit"
        Me.cmbTotHeatLoadUnit.Size = New System.Drawing.Size(66, 21)
        Me.cmbTotHeatLoadUnit.TabIndex = 37
        '
        'txtTotNoOfServers
        '
        Me.txtTotNoOfServers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotNoOfServers.Location = New System.Drawing.Point(131, 23)
        Me.txtTotNoOfServers.Name = "txtTotNoOfServers"
        Me.txtTotNoOfServers.ReadOnly = True
        Me.txtTotNoOfServers.Size = New System.Drawing.Size(47, 20)
        Me.txtTotNoOfServers.TabIndex = 65
        Me.txtTotNoOfServers.Text = "0"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(18, 26)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(99, 13)
        Me.Label19.TabIndex = 64
        Me.Label19.Text = "Total No of Servers"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(108, 26)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.AddToolStripMenuItem.Text = "Delete"
        '
        'RackBuilderForm
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(888, 564)
        Me.Controls.Add(Me.grbrackSummary)
        Me.Controls.Add(Me.grboxRackBuilder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "RackBuilderForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Rack Builder"
        Me.grboxRackBuilder.ResumeLayout(False)
        Me.grboxRackBuilder.PerformLayout()
        Me.grbrackSummary.ResumeLayout(False)
        Me.grbrackSummary.PerformLayout()
        Me.pnlOut.ResumeLayout(False)
        Me.pnlBack.ResumeLayout(False)
        Me.tabControlList.ResumeLayout(False)
        Me.TabPageServers.ResumeLayout(False)
        Me.TabPageBlank.ResumeLayout(False)
        Me.TabPageGap.ResumeLayout(False)
        Me.tabServerSpeci.ResumeLayout(False)
        Me.tabPageServSpeci.ResumeLayout(False)
        Me.tabPageServSpeci.PerformLayout()
        Me.tabPageNewServ.ResumeLayout(False)
        Me.tabPageNewServ.PerformLayout()
        Me.tabIndividual.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.grbTotRackSummary.ResumeLayout(False)
        Me.grbTotRackSummary.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
