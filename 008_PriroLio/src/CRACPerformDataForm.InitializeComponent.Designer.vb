Partial Class CRACPerformDataForm
    Inherits System.Windows.Forms.Form

    'Windows Form Designer generated code 
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CRACPerformDataForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.retU = New System.Windows.Forms.ComboBox()
        Me.AirPanel = New System.Windows.Forms.Label()
        Me.editthermotempUnit = New System.Windows.Forms.ComboBox()
        Me.editthermotemp = New System.Windows.Forms.TextBox()
        Me.Label204 = New System.Windows.Forms.Label()
        Me.DataNum = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label179 = New System.Windows.Forms.Label()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.CrackSpec = New System.Windows.Forms.ComboBox()
        Me.AirFlowUnit = New System.Windows.Forms.ComboBox()
        Me.AirflowInput = New System.Windows.Forms.TextBox()
        Me.HeatPanel = New System.Windows.Forms.Label()
        Me.heatU = New System.Windows.Forms.ComboBox()
        Me.tempU = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.airData11 = New System.Windows.Forms.TextBox()
        Me.airData12 = New System.Windows.Forms.TextBox()
        Me.airData13 = New System.Windows.Forms.TextBox()
        Me.heatData13 = New System.Windows.Forms.TextBox()
        Me.heatData12 = New System.Windows.Forms.TextBox()
        Me.heatData11 = New System.Windows.Forms.TextBox()
        Me.airData2 = New System.Windows.Forms.TextBox()
        Me.airData3 = New System.Windows.Forms.TextBox()
        Me.airData4 = New System.Windows.Forms.TextBox()
        Me.airData5 = New System.Windows.Forms.TextBox()
        Me.airData6 = New System.Windows.Forms.TextBox()
        Me.airData7 = New System.Windows.Forms.TextBox()
        Me.airData8 = New System.Windows.Forms.TextBox()
        Me.airData9 = New System.Windows.Forms.TextBox()
        Me.airData10 = New System.Windows.Forms.TextBox()
        Me.heatData10 = New System.Windows.Forms.TextBox()
        Me.heatData9 = New System.Windows.Forms.TextBox()
        Me.heatData8 = New System.Windows.Forms.TextBox()
        Me.heatData7 = New System.Windows.Forms.TextBox()
        Me.heatData6 = New System.Windows.Forms.TextBox()
        Me.heatData5 = New System.Windows.Forms.TextBox()
        Me.heatData4 = New System.Windows.Forms.TextBox()
        Me.heatData3 = New System.Windows.Forms.TextBox()
        Me.heatData2 = New System.Windows.Forms.TextBox()
        Me.heatData1 = New System.Windows.Forms.TextBox()
        Me.airData1 = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tempDropPanel = New System.Windows.Forms.Label()
        Me.TempPanel = New System.Windows.Forms.Label()
        Me.cancelBttn = New System.Windows.Forms.Button()
        Me.aaplyBttn = New System.Windows.Forms.Button()
        Me.airdata14 = New System.Windows.Forms.TextBox()
        Me.airdata15 = New System.Windows.Forms.TextBox()
        Me.airdata16 = New System.Windows.Forms.TextBox()
        Me.airdata17 = New System.Windows.Forms.TextBox()
        Me.airdata18 = New System.Windows.Forms.TextBox()
        Me.airdata19 = New System.Windows.Forms.TextBox()
        Me.airData20 = New System.Windows.Forms.TextBox()
        Me.airdata21 = New System.Windows.Forms.TextBox()
        Me.airdata22 = New System.Windows.Forms.TextBox()
        Me.airData23 = New System.Windows.Forms.TextBox()
        Me.airData24 = New System.Windows.Forms.TextBox()
        Me.airData25 = New System.Windows.Forms.TextBox()
        Me.heatData25 = New System.Windows.Forms.TextBox()
        Me.heatData24 = New System.Windows.Forms.TextBox()
        Me.heatData23 = New System.Windows.Forms.TextBox()
        Me.heatData22 = New System.Windows.Forms.TextBox()
        Me.heatData21 = New System.Windows.Forms.TextBox()
        Me.heatData20 = New System.Windows.Forms.TextBox()
        Me.heatData19 = New System.Windows.Forms.TextBox()
        Me.heatData18 = New System.Windows.Forms.TextBox()
        Me.heatData17 = New System.Windows.Forms.TextBox()
        Me.heatData16 = New System.Windows.Forms.TextBox()
        Me.heatData15 = New System.Windows.Forms.TextBox()
        Me.heatData14 = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.retU)
        Me.GroupBox1.Controls.Add(Me.AirPanel)
        Me.GroupBox1.Controls.Add(Me.editthermotempUnit)
        Me.GroupBox1.Controls.Add(Me.editthermotemp)
        Me.GroupBox1.Controls.Add(Me.Label204)
        Me.GroupBox1.Controls.Add(Me.DataNum)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label179)
        Me.GroupBox1.Controls.Add(Me.Label111)
        Me.GroupBox1.Controls.Add(Me.CrackSpec)
        Me.GroupBox1.Controls.Add(Me.AirFlowUnit)
        Me.GroupBox1.Controls.Add(Me.AirflowInput)
        Me.GroupBox1.Controls.Add(Me.HeatPanel)
        Me.GroupBox1.Controls.Add(Me.heatU)
        Me.GroupBox1.Controls.Add(Me.tempU)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.tempDropPanel)
        Me.GroupBox1.Controls.Add(Me.TempPanel)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(360, 304)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'retU
        '
        Me.retU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.retU.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.retU.Location = New System.Drawing.Point(112, 104)
        Me.retU.Name = "retU"
        Me.retU.Size = New System.Drawing.Size(48, 21)
        Me.retU.TabIndex = 77
        '
        'AirPanel
        '
        Me.AirPanel.Location = New System.Drawing.Point(24, 104)
        Me.AirPanel.Name = "AirPanel"
        Me.AirPanel.Size = New System.Drawing.Size(80, 24)
        Me.AirPanel.TabIndex = 61
        Me.AirPanel.Text = "Return  Temp"
        Me.AirPanel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'editthermotempUnit
        '
        Me.editthermotempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editthermotempUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editthermotempUnit.Location = New System.Drawing.Point(264, 64)
        Me.editthermotempUnit.Name = "editthermotempUnit"
        Me.editthermotempUnit.Size = New System.Drawing.Size(72, 21)
        Me.editthermotempUnit.TabIndex = 60
        '
        'editthermotemp
        '
        Me.editthermotemp.Location = New System.Drawing.Point(184, 64)
        Me.editthermotemp.Name = "editthermotemp"
        Me.editthermotemp.Size = New System.Drawing.Size(72, 20)
        Me.editthermotemp.TabIndex = 59
        Me.editthermotemp.Text = "75"
        '
        'Label204
        '
        Me.Label204.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label204.Location = New System.Drawing.Point(16, 64)
        Me.Label204.Name = "Label204"
        Me.Label204.Size = New System.Drawing.Size(144, 24)
        Me.Label204.TabIndex = 58
        Me.Label204.Text = "Thermostat Setting"
        '
        'DataNum
        '
        Me.DataNum.BackColor = System.Drawing.SystemColors.HighlightText
        Me.DataNum.Location = New System.Drawing.Point(184, 24)
        Me.DataNum.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.DataNum.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.DataNum.Name = "DataNum"
        Me.DataNum.Size = New System.Drawing.Size(72, 20)
        Me.DataNum.TabIndex = 54
        Me.DataNum.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 24)
        Me.Label1.TabIndex = 53
        Me.Label1.Text = "Number of Data Points"
        '
        'Label179
        '
        Me.Label179.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label179.Location = New System.Drawing.Point(16, 24)
        Me.Label179.Name = "Label179"
        Me.Label179.Size = New System.Drawing.Size(144, 24)
        Me.Label179.TabIndex = 52
        Me.Label179.Text = "Specification Method"
        '
        'Label111
        '
        Me.Label111.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label111.Location = New System.Drawing.Point(16, 24)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(144, 24)
        Me.Label111.TabIndex = 43
        Me.Label111.Text = "Flow Rate"
        Me.Label111.Visible = False
        '
        'CrackSpec
        '
        Me.CrackSpec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CrackSpec.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CrackSpec.ItemHeight = 15
        Me.CrackSpec.Items.AddRange(New Object() {"Cooling Capacity", "Supply Temperature", "Temperature Drop"})
        Me.CrackSpec.Location = New System.Drawing.Point(184, 24)
        Me.CrackSpec.Name = "CrackSpec"
        Me.CrackSpec.Size = New System.Drawing.Size(152, 23)
        Me.CrackSpec.TabIndex = 51
        Me.CrackSpec.Visible = False
        '
        'AirFlowUnit
        '
        Me.AirFlowUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AirFlowUnit.Items.AddRange(New Object() {"CFM", "m3/sec"})
        Me.AirFlowUnit.Location = New System.Drawing.Point(272, 24)
        Me.AirFlowUnit.Name = "AirFlowUnit"
        Me.AirFlowUnit.Size = New System.Drawing.Size(64, 21)
        Me.AirFlowUnit.TabIndex = 45
        Me.AirFlowUnit.Visible = False
        '
        'AirflowInput
        '
        Me.AirflowInput.Location = New System.Drawing.Point(184, 24)
        Me.AirflowInput.Name = "AirflowInput"
        Me.AirflowInput.Size = New System.Drawing.Size(72, 20)
        Me.AirflowInput.TabIndex = 44
        Me.AirflowInput.Text = "12710"
        Me.AirflowInput.Visible = False
        '
        'HeatPanel
        '
        Me.HeatPanel.Location = New System.Drawing.Point(184, 104)
        Me.HeatPanel.Name = "HeatPanel"
        Me.HeatPanel.Size = New System.Drawing.Size(96, 24)
        Me.HeatPanel.TabIndex = 63
        Me.HeatPanel.Text = "Cooling Capacity"
        Me.HeatPanel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'heatU
        '
        Me.heatU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.heatU.Items.AddRange(New Object() {"kW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s", "Ton"})
        Me.heatU.Location = New System.Drawing.Point(288, 104)
        Me.heatU.Name = "heatU"
        Me.heatU.Size = New System.Drawing.Size(48, 21)
        Me.heatU.TabIndex = 80
        '
        'tempU
        '
        Me.tempU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tempU.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.tempU.Location = New System.Drawing.Point(288, 104)
        Me.tempU.Name = "tempU"
        Me.tempU.Size = New System.Drawing.Size(48, 21)
        Me.tempU.TabIndex = 79
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Panel1)
        Me.GroupBox3.Controls.Add(Me.GroupBox2)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 128)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(328, 160)
        Me.GroupBox3.TabIndex = 55
        Me.GroupBox3.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.heatData17)
        Me.Panel1.Controls.Add(Me.heatData16)
        Me.Panel1.Controls.Add(Me.heatData15)
        Me.Panel1.Controls.Add(Me.heatData14)
        Me.Panel1.Controls.Add(Me.heatData21)
        Me.Panel1.Controls.Add(Me.heatData20)
        Me.Panel1.Controls.Add(Me.heatData19)
        Me.Panel1.Controls.Add(Me.heatData18)
        Me.Panel1.Controls.Add(Me.heatData25)
        Me.Panel1.Controls.Add(Me.heatData24)
        Me.Panel1.Controls.Add(Me.heatData23)
        Me.Panel1.Controls.Add(Me.heatData22)
        Me.Panel1.Controls.Add(Me.airData25)
        Me.Panel1.Controls.Add(Me.airData24)
        Me.Panel1.Controls.Add(Me.airData23)
        Me.Panel1.Controls.Add(Me.airdata22)
        Me.Panel1.Controls.Add(Me.airdata21)
        Me.Panel1.Controls.Add(Me.airData20)
        Me.Panel1.Controls.Add(Me.airdata19)
        Me.Panel1.Controls.Add(Me.airdata18)
        Me.Panel1.Controls.Add(Me.airdata17)
        Me.Panel1.Controls.Add(Me.airdata16)
        Me.Panel1.Controls.Add(Me.airdata15)
        Me.Panel1.Controls.Add(Me.airdata14)
        Me.Panel1.Controls.Add(Me.airData11)
        Me.Panel1.Controls.Add(Me.airData12)
        Me.Panel1.Controls.Add(Me.airData13)
        Me.Panel1.Controls.Add(Me.heatData12)
        Me.Panel1.Controls.Add(Me.heatData11)
        Me.Panel1.Controls.Add(Me.airData2)
        Me.Panel1.Controls.Add(Me.airData3)
        Me.Panel1.Controls.Add(Me.airData4)
        Me.Panel1.Controls.Add(Me.airData5)
        Me.Panel1.Controls.Add(Me.airData6)
        Me.Panel1.Controls.Add(Me.airData7)
        Me.Panel1.Controls.Add(Me.airData8)
        Me.Panel1.Controls.Add(Me.airData9)
        Me.Panel1.Controls.Add(Me.airData10)
        Me.Panel1.Controls.Add(Me.heatData10)
        Me.Panel1.Controls.Add(Me.heatData9)
        Me.Panel1.Controls.Add(Me.heatData8)
        Me.Panel1.Controls.Add(Me.heatData7)
        Me.Panel1.Controls.Add(Me.heatData6)
        Me.Panel1.Controls.Add(Me.heatData5)
        Me.Panel1.Controls.Add(Me.heatData4)
        Me.Panel1.Controls.Add(Me.heatData3)
        Me.Panel1.Controls.Add(Me.heatData2)
        Me.Panel1.Controls.Add(Me.heatData1)
        Me.Panel1.Controls.Add(Me.airData1)
        Me.Panel1.Controls.Add(Me.heatData13)
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(312, 144)
        Me.Panel1.TabIndex = 0
        '
        'airData11
        '
        Me.airData11.Location = New System.Drawing.Point(16, 336)
        Me.airData11.Name = "airData11"
        Me.airData11.Size = New System.Drawing.Size(120, 20)
        Me.airData11.TabIndex = 20
        Me.airData11.Text = ""
        Me.airData11.Visible = False
        '
        'airData12
        '
        Me.airData12.Location = New System.Drawing.Point(16, 368)
        Me.airData12.Name = "airData12"
        Me.airData12.Size = New System.Drawing.Size(120, 20)
        Me.airData12.TabIndex = 21
        Me.airData12.Text = ""
        Me.airData12.Visible = False
        '
        'airData13
        '
        Me.airData13.Location = New System.Drawing.Point(16, 400)
        Me.airData13.Name = "airData13"
        Me.airData13.Size = New System.Drawing.Size(120, 20)
        Me.airData13.TabIndex = 22
        Me.airData13.Text = ""
        Me.airData13.Visible = False
        '
        'heatData13
        '
        Me.heatData13.Location = New System.Drawing.Point(160, 400)
        Me.heatData13.Name = "heatData13"
        Me.heatData13.Size = New System.Drawing.Size(128, 20)
        Me.heatData13.TabIndex = 25
        Me.heatData13.Text = ""
        Me.heatData13.Visible = False
        '
        'heatData12
        '
        Me.heatData12.Location = New System.Drawing.Point(160, 368)
        Me.heatData12.Name = "heatData12"
        Me.heatData12.Size = New System.Drawing.Size(128, 20)
        Me.heatData12.TabIndex = 24
        Me.heatData12.Text = ""
        Me.heatData12.Visible = False
        '
        'heatData11
        '
        Me.heatData11.Location = New System.Drawing.Point(160, 336)
        Me.heatData11.Name = "heatData11"
        Me.heatData11.Size = New System.Drawing.Size(128, 20)
        Me.heatData11.TabIndex = 23
        Me.heatData11.Text = ""
        Me.heatData11.Visible = False
        '
        'airData2
        '
        Me.airData2.Location = New System.Drawing.Point(16, 48)
        Me.airData2.Name = "airData2"
        Me.airData2.Size = New System.Drawing.Size(120, 20)
        Me.airData2.TabIndex = 1
        Me.airData2.Text = ""
        '
        'airData3
        '
        Me.airData3.Location = New System.Drawing.Point(16, 80)
        Me.airData3.Name = "airData3"
        Me.airData3.Size = New System.Drawing.Size(120, 20)
        Me.airData3.TabIndex = 2
        Me.airData3.Text = ""
        '
        'airData4
        '
        Me.airData4.Location = New System.Drawing.Point(16, 112)
        Me.airData4.Name = "airData4"
        Me.airData4.Size = New System.Drawing.Size(120, 20)
        Me.airData4.TabIndex = 3
        Me.airData4.Text = ""
        '
        'airData5
        '
        Me.airData5.Location = New System.Drawing.Point(16, 144)
        Me.airData5.Name = "airData5"
        Me.airData5.Size = New System.Drawing.Size(120, 20)
        Me.airData5.TabIndex = 4
        Me.airData5.Text = ""
        Me.airData5.Visible = False
        '
        'airData6
        '
        Me.airData6.Location = New System.Drawing.Point(16, 176)
        Me.airData6.Name = "airData6"
        Me.airData6.Size = New System.Drawing.Size(120, 20)
        Me.airData6.TabIndex = 5
        Me.airData6.Text = ""
        Me.airData6.Visible = False
        '
        'airData7
        '
        Me.airData7.Location = New System.Drawing.Point(16, 208)
        Me.airData7.Name = "airData7"
        Me.airData7.Size = New System.Drawing.Size(120, 20)
        Me.airData7.TabIndex = 6
        Me.airData7.Text = ""
        Me.airData7.Visible = False
        '
        'airData8
        '
        Me.airData8.Location = New System.Drawing.Point(16, 240)
        Me.airData8.Name = "airData8"
        Me.airData8.Size = New System.Drawing.Size(120, 20)
        Me.airData8.TabIndex = 7
        Me.airData8.Text = ""
        Me.airData8.Visible = False
        '
        'airData9
        '
        Me.airData9.Location = New System.Drawing.Point(16, 272)
        Me.airData9.Name = "airData9"
        Me.airData9.Size = New System.Drawing.Size(120, 20)
        Me.airData9.TabIndex = 8
        Me.airData9.Text = ""
        Me.airData9.Visible = False
        '
        'airData10
        '
        Me.airData10.Location = New System.Drawing.Point(16, 304)
        Me.airData10.Name = "airData10"
        Me.airData10.Size = New System.Drawing.Size(120, 20)
        Me.airData10.TabIndex = 9
        Me.airData10.Text = ""
        Me.airData10.Visible = False
        '
        'heatData10
        '
        Me.heatData10.Location = New System.Drawing.Point(160, 304)
        Me.heatData10.Name = "heatData10"
        Me.heatData10.Size = New System.Drawing.Size(128, 20)
        Me.heatData10.TabIndex = 19
        Me.heatData10.Text = ""
        Me.heatData10.Visible = False
        '
        'heatData9
        '
        Me.heatData9.Location = New System.Drawing.Point(160, 272)
        Me.heatData9.Name = "heatData9"
        Me.heatData9.Size = New System.Drawing.Size(128, 20)
        Me.heatData9.TabIndex = 18
        Me.heatData9.Text = ""
        Me.heatData9.Visible = False
        '
        'heatData8
        '
        Me.heatData8.Location = New System.Drawing.Point(160, 240)
        Me.heatData8.Name = "heatData8"
        Me.heatData8.Size = New System.Drawing.Size(128, 20)
        Me.heatData8.TabIndex = 17
        Me.heatData8.Text = ""
        Me.heatData8.Visible = False
        '
        'heatData7
        '
        Me.heatData7.Location = New System.Drawing.Point(160, 208)
        Me.heatData7.Name = "heatData7"
        Me.heatData7.Size = New System.Drawing.Size(128, 20)
        Me.heatData7.TabIndex = 16
        Me.heatData7.Text = ""
        Me.heatData7.Visible = False
        '
        'heatData6
        '
        Me.heatData6.Location = New System.Drawing.Point(160, 176)
        Me.heatData6.Name = "heatData6"
        Me.heatData6.Size = New System.Drawing.Size(128, 20)
        Me.heatData6.TabIndex = 15
        Me.heatData6.Text = ""
        Me.heatData6.Visible = False
        '
        'heatData5
        '
        Me.heatData5.Location = New System.Drawing.Point(160, 144)
        Me.heatData5.Name = "heatData5"
        Me.heatData5.Size = New System.Drawing.Size(128, 20)
        Me.heatData5.TabIndex = 14
        Me.heatData5.Text = ""
        Me.heatData5.Visible = False
        '
        'heatData4
        '
        Me.heatData4.Location = New System.Drawing.Point(160, 112)
        Me.heatData4.Name = "heatData4"
        Me.heatData4.Size = New System.Drawing.Size(128, 20)
        Me.heatData4.TabIndex = 13
        Me.heatData4.Text = ""
        '
        'heatData3
        '
        Me.heatData3.Location = New System.Drawing.Point(160, 80)
        Me.heatData3.Name = "heatData3"
        Me.heatData3.Size = New System.Drawing.Size(128, 20)
        Me.heatData3.TabIndex = 12
        Me.heatData3.Text = ""
        '
        'heatData2
        '
        Me.heatData2.Location = New System.Drawing.Point(160, 48)
        Me.heatData2.Name = "heatData2"
        Me.heatData2.Size = New System.Drawing.Size(128, 20)
        Me.heatData2.TabIndex = 11
        Me.heatData2.Text = ""
        '
        'heatData1
        '
        Me.heatData1.Location = New System.Drawing.Point(160, 16)
        Me.heatData1.Name = "heatData1"
        Me.heatData1.Size = New System.Drawing.Size(128, 20)
        Me.heatData1.TabIndex = 10
        Me.heatData1.Text = ""
        '
        'airData1
        '
        Me.airData1.Location = New System.Drawing.Point(16, 16)
        Me.airData1.Name = "airData1"
        Me.airData1.Size = New System.Drawing.Size(120, 20)
        Me.airData1.TabIndex = 0
        Me.airData1.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(152, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(2, 192)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'tempDropPanel
        '
        Me.tempDropPanel.Location = New System.Drawing.Point(184, 136)
        Me.tempDropPanel.Name = "tempDropPanel"
        Me.tempDropPanel.Size = New System.Drawing.Size(96, 24)
        Me.tempDropPanel.TabIndex = 76
        Me.tempDropPanel.Text = "Temp Drop"
        Me.tempDropPanel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tempDropPanel.Visible = False
        '
        'TempPanel
        '
        Me.TempPanel.Location = New System.Drawing.Point(184, 136)
        Me.TempPanel.Name = "TempPanel"
        Me.TempPanel.Size = New System.Drawing.Size(88, 24)
        Me.TempPanel.TabIndex = 62
        Me.TempPanel.Text = "Supply Temp"
        Me.TempPanel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TempPanel.Visible = False
        '
        'cancelBttn
        '
        Me.cancelBttn.Location = New System.Drawing.Point(200, 328)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(160, 32)
        Me.cancelBttn.TabIndex = 19
        Me.cancelBttn.Text = "Cancel"
        '
        'aaplyBttn
        '
        Me.aaplyBttn.Location = New System.Drawing.Point(8, 328)
        Me.aaplyBttn.Name = "aaplyBttn"
        Me.aaplyBttn.Size = New System.Drawing.Size(168, 32)
        Me.aaplyBttn.TabIndex = 18
        Me.aaplyBttn.Text = "Apply"
        '
        'airdata14
        '
        Me.airdata14.Location = New System.Drawing.Point(16, 432)
        Me.airdata14.Name = "airdata14"
        Me.airdata14.Size = New System.Drawing.Size(120, 20)
        Me.airdata14.TabIndex = 26
        Me.airdata14.Text = ""
        Me.airdata14.Visible = False
        '
        'airdata15
        '
        Me.airdata15.Location = New System.Drawing.Point(16, 464)
        Me.airdata15.Name = "airdata15"
        Me.airdata15.Size = New System.Drawing.Size(120, 20)
        Me.airdata15.TabIndex = 27
        Me.airdata15.Text = ""
        Me.airdata15.Visible = False
        '
        'airdata16
        '
        Me.airdata16.Location = New System.Drawing.Point(16, 496)
        Me.airdata16.Name = "airdata16"
        Me.airdata16.Size = New System.Drawing.Size(120, 20)
        Me.airdata16.TabIndex = 28
        Me.airdata16.Text = ""
        Me.airdata16.Visible = False
        '
        'airdata17
        '
        Me.airdata17.Location = New System.Drawing.Point(16, 528)
        Me.airdata17.Name = "airdata17"
        Me.airdata17.Size = New System.Drawing.Size(120, 20)
        Me.airdata17.TabIndex = 29
        Me.airdata17.Text = ""
        Me.airdata17.Visible = False
        '
        'airdata18
        '
        Me.airdata18.Location = New System.Drawing.Point(16, 560)
        Me.airdata18.Name = "airdata18"
        Me.airdata18.Size = New System.Drawing.Size(120, 20)
        Me.airdata18.TabIndex = 30
        Me.airdata18.Text = ""
        Me.airdata18.Visible = False
        '
        'airdata19
        '
        Me.airdata19.Location = New System.Drawing.Point(16, 592)
        Me.airdata19.Name = "airdata19"
        Me.airdata19.Size = New System.Drawing.Size(120, 20)
        Me.airdata19.TabIndex = 31
        Me.airdata19.Text = ""
        Me.airdata19.Visible = False
        '
        'airData20
        '
        Me.airData20.Location = New System.Drawing.Point(16, 624)
        Me.airData20.Name = "airData20"
        Me.airData20.Size = New System.Drawing.Size(120, 20)
        Me.airData20.TabIndex = 32
        Me.airData20.Text = ""
        Me.airData20.Visible = False
        '
        'airdata21
        '
        Me.airdata21.Location = New System.Drawing.Point(16, 656)
        Me.airdata21.Name = "airdata21"
        Me.airdata21.Size = New System.Drawing.Size(120, 20)
        Me.airdata21.TabIndex = 33
        Me.airdata21.Text = ""
        Me.airdata21.Visible = False
        '
        'airdata22
        '
        Me.airdata22.Location = New System.Drawing.Point(16, 688)
        Me.airdata22.Name = "airdata22"
        Me.airdata22.Size = New System.Drawing.Size(120, 20)
        Me.airdata22.TabIndex = 34
        Me.airdata22.Text = ""
        Me.airdata22.Visible = False
        '
        'airData23
        '
        Me.airData23.Location = New System.Drawing.Point(16, 720)
        Me.airData23.Name = "airData23"
        Me.airData23.Size = New System.Drawing.Size(120, 20)
        Me.airData23.TabIndex = 35
        Me.airData23.Text = ""
        Me.airData23.Visible = False
        '
        'airData24
        '
        Me.airData24.Location = New System.Drawing.Point(16, 752)
        Me.airData24.Name = "airData24"
        Me.airData24.Size = New System.Drawing.Size(120, 20)
        Me.airData24.TabIndex = 36
        Me.airData24.Text = ""
        Me.airData24.Visible = False
        '
        'airData25
        '
        Me.airData25.Location = New System.Drawing.Point(16, 784)
        Me.airData25.Name = "airData25"
        Me.airData25.Size = New System.Drawing.Size(120, 20)
        Me.airData25.TabIndex = 37
        Me.airData25.Text = ""
        Me.airData25.Visible = False
        '
        'heatData25
        '
        Me.heatData25.Location = New System.Drawing.Point(160, 784)
        Me.heatData25.Name = "heatData25"
        Me.heatData25.Size = New System.Drawing.Size(120, 20)
        Me.heatData25.TabIndex = 41
        Me.heatData25.Text = ""
        Me.heatData25.Visible = False
        '
        'heatData24
        '
        Me.heatData24.Location = New System.Drawing.Point(160, 752)
        Me.heatData24.Name = "heatData24"
        Me.heatData24.Size = New System.Drawing.Size(120, 20)
        Me.heatData24.TabIndex = 40
        Me.heatData24.Text = ""
        Me.heatData24.Visible = False
        '
        'heatData23
        '
        Me.heatData23.Location = New System.Drawing.Point(160, 720)
        Me.heatData23.Name = "heatData23"
        Me.heatData23.Size = New System.Drawing.Size(120, 20)
        Me.heatData23.TabIndex = 39
        Me.heatData23.Text = ""
        Me.heatData23.Visible = False
        '
        'heatData22
        '
        Me.heatData22.Location = New System.Drawing.Point(160, 688)
        Me.heatData22.Name = "heatData22"
        Me.heatData22.Size = New System.Drawing.Size(120, 20)
        Me.heatData22.TabIndex = 38
        Me.heatData22.Text = ""
        Me.heatData22.Visible = False
        '
        'heatData21
        '
        Me.heatData21.Location = New System.Drawing.Point(160, 656)
        Me.heatData21.Name = "heatData21"
        Me.heatData21.Size = New System.Drawing.Size(120, 20)
        Me.heatData21.TabIndex = 45
        Me.heatData21.Text = ""
        Me.heatData21.Visible = False
        '
        'heatData20
        '
        Me.heatData20.Location = New System.Drawing.Point(160, 624)
        Me.heatData20.Name = "heatData20"
        Me.heatData20.Size = New System.Drawing.Size(120, 20)
        Me.heatData20.TabIndex = 44
        Me.heatData20.Text = ""
        Me.heatData20.Visible = False
        '
        'heatData19
        '
        Me.heatData19.Location = New System.Drawing.Point(160, 592)
        Me.heatData19.Name = "heatData19"
        Me.heatData19.Size = New System.Drawing.Size(120, 20)
        Me.heatData19.TabIndex = 43
        Me.heatData19.Text = ""
        Me.heatData19.Visible = False
        '
        'heatData18
        '
        Me.heatData18.Location = New System.Drawing.Point(160, 560)
        Me.heatData18.Name = "heatData18"
        Me.heatData18.Size = New System.Drawing.Size(120, 20)
        Me.heatData18.TabIndex = 42
        Me.heatData18.Text = ""
        Me.heatData18.Visible = False
        '
        'heatData17
        '
        Me.heatData17.Location = New System.Drawing.Point(160, 528)
        Me.heatData17.Name = "heatData17"
        Me.heatData17.Size = New System.Drawing.Size(120, 20)
        Me.heatData17.TabIndex = 49
        Me.heatData17.Text = ""
        Me.heatData17.Visible = False
        '
        'heatData16
        '
        Me.heatData16.Location = New System.Drawing.Point(160, 496)
        Me.heatData16.Name = "heatData16"
        Me.heatData16.Size = New System.Drawing.Size(120, 20)
        Me.heatData16.TabIndex = 48
        Me.heatData16.Text = ""
        Me.heatData16.Visible = False
        '
        'heatData15
        '
        Me.heatData15.Location = New System.Drawing.Point(160, 464)
        Me.heatData15.Name = "heatData15"
        Me.heatData15.Size = New System.Drawing.Size(120, 20)
        Me.heatData15.TabIndex = 47
        Me.heatData15.Text = ""
        Me.heatData15.Visible = False
        '
        'heatData14
        '
        Me.heatData14.Location = New System.Drawing.Point(160, 432)
        Me.heatData14.Name = "heatData14"
        Me.heatData14.Size = New System.Drawing.Size(120, 20)
        Me.heatData14.TabIndex = 46
        Me.heatData14.Text = ""
        Me.heatData14.Visible = False
        '
        'CRACPerformDataForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 374)
        Me.Controls.Add(Me.cancelBttn)
        Me.Controls.Add(Me.aaplyBttn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(376, 408)
        Me.MinimumSize = New System.Drawing.Size(376, 408)
        Me.Name = "Form12"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "CRAC Performance Data"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DataNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
