Partial Class PerformanceDataForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PerformanceDataForm))
        Me.cancelBttn = New System.Windows.Forms.Button()
        Me.aaplyBttn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.retU = New System.Windows.Forms.ComboBox()
        Me.AirPanel = New System.Windows.Forms.Label()
        Me.editthermotempUnit = New System.Windows.Forms.ComboBox()
        Me.editthermotemp = New System.Windows.Forms.TextBox()
        Me.Label204 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.airData17 = New System.Windows.Forms.TextBox()
        Me.heatData17 = New System.Windows.Forms.TextBox()
        Me.airData16 = New System.Windows.Forms.TextBox()
        Me.heatData16 = New System.Windows.Forms.TextBox()
        Me.airData15 = New System.Windows.Forms.TextBox()
        Me.heatData15 = New System.Windows.Forms.TextBox()
        Me.airData14 = New System.Windows.Forms.TextBox()
        Me.heatData14 = New System.Windows.Forms.TextBox()
        Me.airdata13 = New System.Windows.Forms.TextBox()
        Me.heatData13 = New System.Windows.Forms.TextBox()
        Me.airData12 = New System.Windows.Forms.TextBox()
        Me.heatData12 = New System.Windows.Forms.TextBox()
        Me.airData11 = New System.Windows.Forms.TextBox()
        Me.airData1 = New System.Windows.Forms.TextBox()
        Me.airData2 = New System.Windows.Forms.TextBox()
        Me.airData3 = New System.Windows.Forms.TextBox()
        Me.airData4 = New System.Windows.Forms.TextBox()
        Me.airData5 = New System.Windows.Forms.TextBox()
        Me.airData6 = New System.Windows.Forms.TextBox()
        Me.airData7 = New System.Windows.Forms.TextBox()
        Me.airData8 = New System.Windows.Forms.TextBox()
        Me.airData9 = New System.Windows.Forms.TextBox()
        Me.airData10 = New System.Windows.Forms.TextBox()
        Me.heatData9 = New System.Windows.Forms.TextBox()
        Me.heatData8 = New System.Windows.Forms.TextBox()
        Me.heatData7 = New System.Windows.Forms.TextBox()
        Me.heatData6 = New System.Windows.Forms.TextBox()
        Me.heatData5 = New System.Windows.Forms.TextBox()
        Me.heatData4 = New System.Windows.Forms.TextBox()
        Me.heatData3 = New System.Windows.Forms.TextBox()
        Me.heatData2 = New System.Windows.Forms.TextBox()
        Me.heatData1 = New System.Windows.Forms.TextBox()
        Me.heatData11 = New System.Windows.Forms.TextBox()
        Me.heatData10 = New System.Windows.Forms.TextBox()
        Me.DataNum = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label179 = New System.Windows.Forms.Label()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.SupCoolSpec = New System.Windows.Forms.ComboBox()
        Me.AirFlowUnit = New System.Windows.Forms.ComboBox()
        Me.AirflowInput = New System.Windows.Forms.TextBox()
        Me.HeatPanel = New System.Windows.Forms.Label()
        Me.tempDropPanel = New System.Windows.Forms.Label()
        Me.TempPanel = New System.Windows.Forms.Label()
        Me.heatU = New System.Windows.Forms.ComboBox()
        Me.tempU = New System.Windows.Forms.ComboBox()
        Me.airData18 = New System.Windows.Forms.TextBox()
        Me.airData19 = New System.Windows.Forms.TextBox()
        Me.airData20 = New System.Windows.Forms.TextBox()
        Me.airData21 = New System.Windows.Forms.TextBox()
        Me.heatData21 = New System.Windows.Forms.TextBox()
        Me.heatData20 = New System.Windows.Forms.TextBox()
        Me.heatData19 = New System.Windows.Forms.TextBox()
        Me.heatData18 = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.DataNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cancelBttn
        '
        Me.cancelBttn.Location = New System.Drawing.Point(208, 328)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(160, 32)
        Me.cancelBttn.TabIndex = 22
        Me.cancelBttn.Text = "Cancel"
        '
        'aaplyBttn
        '
        Me.aaplyBttn.Location = New System.Drawing.Point(16, 328)
        Me.aaplyBttn.Name = "aaplyBttn"
        Me.aaplyBttn.Size = New System.Drawing.Size(168, 32)
        Me.aaplyBttn.TabIndex = 21
        Me.aaplyBttn.Text = "Apply"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.retU)
        Me.GroupBox1.Controls.Add(Me.AirPanel)
        Me.GroupBox1.Controls.Add(Me.editthermotempUnit)
        Me.GroupBox1.Controls.Add(Me.editthermotemp)
        Me.GroupBox1.Controls.Add(Me.Label204)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.DataNum)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label179)
        Me.GroupBox1.Controls.Add(Me.Label111)
        Me.GroupBox1.Controls.Add(Me.SupCoolSpec)
        Me.GroupBox1.Controls.Add(Me.AirFlowUnit)
        Me.GroupBox1.Controls.Add(Me.AirflowInput)
        Me.GroupBox1.Controls.Add(Me.HeatPanel)
        Me.GroupBox1.Controls.Add(Me.tempDropPanel)
        Me.GroupBox1.Controls.Add(Me.TempPanel)
        Me.GroupBox1.Controls.Add(Me.heatU)
        Me.GroupBox1.Controls.Add(Me.tempU)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(360, 304)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        '
        'TextBox1
        '
        Me.TextBox1.Enabled = False
        Me.TextBox1.Location = New System.Drawing.Point(44, 360)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(120, 20)
        Me.TextBox1.TabIndex = 81
        Me.TextBox1.Text = ""
        Me.TextBox1.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Enabled = False
        Me.TextBox2.Location = New System.Drawing.Point(188, 360)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(128, 20)
        Me.TextBox2.TabIndex = 82
        Me.TextBox2.Text = ""
        Me.TextBox2.Visible = False
        '
        'retU
        '
        Me.retU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.retU.Enabled = False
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
        Me.editthermotempUnit.Enabled = False
        Me.editthermotempUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editthermotempUnit.Location = New System.Drawing.Point(264, 64)
        Me.editthermotempUnit.Name = "editthermotempUnit"
        Me.editthermotempUnit.Size = New System.Drawing.Size(72, 21)
        Me.editthermotempUnit.TabIndex = 60
        '
        'editthermotemp
        '
        Me.editthermotemp.Enabled = False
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
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.GroupBox2)
        Me.GroupBox3.Controls.Add(Me.Panel1)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 128)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(328, 160)
        Me.GroupBox3.TabIndex = 55
        Me.GroupBox3.TabStop = False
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
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.AutoScrollMargin = New System.Drawing.Size(0, 10)
        Me.Panel1.Controls.Add(Me.heatData21)
        Me.Panel1.Controls.Add(Me.heatData20)
        Me.Panel1.Controls.Add(Me.heatData19)
        Me.Panel1.Controls.Add(Me.heatData18)
        Me.Panel1.Controls.Add(Me.airData21)
        Me.Panel1.Controls.Add(Me.airData20)
        Me.Panel1.Controls.Add(Me.airData19)
        Me.Panel1.Controls.Add(Me.airData18)
        Me.Panel1.Controls.Add(Me.airData17)
        Me.Panel1.Controls.Add(Me.heatData17)
        Me.Panel1.Controls.Add(Me.airData16)
        Me.Panel1.Controls.Add(Me.heatData16)
        Me.Panel1.Controls.Add(Me.airData15)
        Me.Panel1.Controls.Add(Me.heatData15)
        Me.Panel1.Controls.Add(Me.airData14)
        Me.Panel1.Controls.Add(Me.heatData14)
        Me.Panel1.Controls.Add(Me.airdata13)
        Me.Panel1.Controls.Add(Me.heatData13)
        Me.Panel1.Controls.Add(Me.airData12)
        Me.Panel1.Controls.Add(Me.heatData12)
        Me.Panel1.Controls.Add(Me.airData11)
        Me.Panel1.Controls.Add(Me.airData1)
        Me.Panel1.Controls.Add(Me.airData2)
        Me.Panel1.Controls.Add(Me.airData3)
        Me.Panel1.Controls.Add(Me.airData4)
        Me.Panel1.Controls.Add(Me.airData5)
        Me.Panel1.Controls.Add(Me.airData6)
        Me.Panel1.Controls.Add(Me.airData7)
        Me.Panel1.Controls.Add(Me.airData8)
        Me.Panel1.Controls.Add(Me.airData9)
        Me.Panel1.Controls.Add(Me.airData10)
        Me.Panel1.Controls.Add(Me.heatData9)
        Me.Panel1.Controls.Add(Me.heatData8)
        Me.Panel1.Controls.Add(Me.heatData7)
        Me.Panel1.Controls.Add(Me.heatData6)
        Me.Panel1.Controls.Add(Me.heatData5)
        Me.Panel1.Controls.Add(Me.heatData4)
        Me.Panel1.Controls.Add(Me.heatData3)
        Me.Panel1.Controls.Add(Me.heatData2)
        Me.Panel1.Controls.Add(Me.heatData1)
        Me.Panel1.Controls.Add(Me.heatData11)
        Me.Panel1.Controls.Add(Me.heatData10)
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(312, 144)
        Me.Panel1.TabIndex = 0
        '
        'airData17
        '
        Me.airData17.Enabled = False
        Me.airData17.Location = New System.Drawing.Point(16, 520)
        Me.airData17.Name = "airData17"
        Me.airData17.Size = New System.Drawing.Size(120, 20)
        Me.airData17.TabIndex = 36
        Me.airData17.Text = ""
        Me.airData17.Visible = False
        '
        'heatData17
        '
        Me.heatData17.Enabled = False
        Me.heatData17.Location = New System.Drawing.Point(160, 520)
        Me.heatData17.Name = "heatData17"
        Me.heatData17.Size = New System.Drawing.Size(128, 20)
        Me.heatData17.TabIndex = 37
        Me.heatData17.Text = ""
        Me.heatData17.Visible = False
        '
        'airData16
        '
        Me.airData16.Enabled = False
        Me.airData16.Location = New System.Drawing.Point(16, 488)
        Me.airData16.Name = "airData16"
        Me.airData16.Size = New System.Drawing.Size(120, 20)
        Me.airData16.TabIndex = 34
        Me.airData16.Text = ""
        Me.airData16.Visible = False
        '
        'heatData16
        '
        Me.heatData16.Enabled = False
        Me.heatData16.Location = New System.Drawing.Point(160, 488)
        Me.heatData16.Name = "heatData16"
        Me.heatData16.Size = New System.Drawing.Size(128, 20)
        Me.heatData16.TabIndex = 35
        Me.heatData16.Text = ""
        Me.heatData16.Visible = False
        '
        'airData15
        '
        Me.airData15.Enabled = False
        Me.airData15.Location = New System.Drawing.Point(16, 456)
        Me.airData15.Name = "airData15"
        Me.airData15.Size = New System.Drawing.Size(120, 20)
        Me.airData15.TabIndex = 32
        Me.airData15.Text = ""
        Me.airData15.Visible = False
        '
        'heatData15
        '
        Me.heatData15.Enabled = False
        Me.heatData15.Location = New System.Drawing.Point(160, 456)
        Me.heatData15.Name = "heatData15"
        Me.heatData15.Size = New System.Drawing.Size(128, 20)
        Me.heatData15.TabIndex = 33
        Me.heatData15.Text = ""
        Me.heatData15.Visible = False
        '
        'airData14
        '
        Me.airData14.Enabled = False
        Me.airData14.Location = New System.Drawing.Point(16, 424)
        Me.airData14.Name = "airData14"
        Me.airData14.Size = New System.Drawing.Size(120, 20)
        Me.airData14.TabIndex = 30
        Me.airData14.Text = ""
        Me.airData14.Visible = False
        '
        'heatData14
        '
        Me.heatData14.Enabled = False
        Me.heatData14.Location = New System.Drawing.Point(160, 424)
        Me.heatData14.Name = "heatData14"
        Me.heatData14.Size = New System.Drawing.Size(128, 20)
        Me.heatData14.TabIndex = 31
        Me.heatData14.Text = ""
        Me.heatData14.Visible = False
        '
        'airdata13
        '
        Me.airdata13.Enabled = False
        Me.airdata13.Location = New System.Drawing.Point(16, 392)
        Me.airdata13.Name = "airdata13"
        Me.airdata13.Size = New System.Drawing.Size(120, 20)
        Me.airdata13.TabIndex = 28
        Me.airdata13.Text = ""
        Me.airdata13.Visible = False
        '
        'heatData13
        '
        Me.heatData13.Enabled = False
        Me.heatData13.Location = New System.Drawing.Point(160, 392)
        Me.heatData13.Name = "heatData13"
        Me.heatData13.Size = New System.Drawing.Size(128, 20)
        Me.heatData13.TabIndex = 29
        Me.heatData13.Text = ""
        Me.heatData13.Visible = False
        '
        'airData12
        '
        Me.airData12.Enabled = False
        Me.airData12.Location = New System.Drawing.Point(16, 360)
        Me.airData12.Name = "airData12"
        Me.airData12.Size = New System.Drawing.Size(120, 20)
        Me.airData12.TabIndex = 22
        Me.airData12.Text = ""
        Me.airData12.Visible = False
        '
        'heatData12
        '
        Me.heatData12.Enabled = False
        Me.heatData12.Location = New System.Drawing.Point(160, 360)
        Me.heatData12.Name = "heatData12"
        Me.heatData12.Size = New System.Drawing.Size(128, 20)
        Me.heatData12.TabIndex = 23
        Me.heatData12.Text = ""
        Me.heatData12.Visible = False
        '
        'airData11
        '
        Me.airData11.Enabled = False
        Me.airData11.Location = New System.Drawing.Point(16, 328)
        Me.airData11.Name = "airData11"
        Me.airData11.Size = New System.Drawing.Size(120, 20)
        Me.airData11.TabIndex = 20
        Me.airData11.Text = ""
        Me.airData11.Visible = False
        '
        'airData1
        '
        Me.airData1.Enabled = False
        Me.airData1.Location = New System.Drawing.Point(16, 8)
        Me.airData1.Name = "airData1"
        Me.airData1.Size = New System.Drawing.Size(120, 20)
        Me.airData1.TabIndex = 0
        Me.airData1.Text = ""
        '
        'airData2
        '
        Me.airData2.Enabled = False
        Me.airData2.Location = New System.Drawing.Point(16, 40)
        Me.airData2.Name = "airData2"
        Me.airData2.Size = New System.Drawing.Size(120, 20)
        Me.airData2.TabIndex = 1
        Me.airData2.Text = ""
        '
        'airData3
        '
        Me.airData3.Enabled = False
        Me.airData3.Location = New System.Drawing.Point(16, 72)
        Me.airData3.Name = "airData3"
        Me.airData3.Size = New System.Drawing.Size(120, 20)
        Me.airData3.TabIndex = 2
        Me.airData3.Text = ""
        '
        'airData4
        '
        Me.airData4.Enabled = False
        Me.airData4.Location = New System.Drawing.Point(16, 104)
        Me.airData4.Name = "airData4"
        Me.airData4.Size = New System.Drawing.Size(120, 20)
        Me.airData4.TabIndex = 3
        Me.airData4.Text = ""
        '
        'airData5
        '
        Me.airData5.Enabled = False
        Me.airData5.Location = New System.Drawing.Point(16, 136)
        Me.airData5.Name = "airData5"
        Me.airData5.Size = New System.Drawing.Size(120, 20)
        Me.airData5.TabIndex = 4
        Me.airData5.Text = ""
        Me.airData5.Visible = False
        '
        'airData6
        '
        Me.airData6.Enabled = False
        Me.airData6.Location = New System.Drawing.Point(16, 168)
        Me.airData6.Name = "airData6"
        Me.airData6.Size = New System.Drawing.Size(120, 20)
        Me.airData6.TabIndex = 5
        Me.airData6.Text = ""
        Me.airData6.Visible = False
        '
        'airData7
        '
        Me.airData7.Enabled = False
        Me.airData7.Location = New System.Drawing.Point(16, 200)
        Me.airData7.Name = "airData7"
        Me.airData7.Size = New System.Drawing.Size(120, 20)
        Me.airData7.TabIndex = 6
        Me.airData7.Text = ""
        Me.airData7.Visible = False
        '
        'airData8
        '
        Me.airData8.Enabled = False
        Me.airData8.Location = New System.Drawing.Point(16, 232)
        Me.airData8.Name = "airData8"
        Me.airData8.Size = New System.Drawing.Size(120, 20)
        Me.airData8.TabIndex = 7
        Me.airData8.Text = ""
        Me.airData8.Visible = False
        '
        'airData9
        '
        Me.airData9.Enabled = False
        Me.airData9.Location = New System.Drawing.Point(16, 264)
        Me.airData9.Name = "airData9"
        Me.airData9.Size = New System.Drawing.Size(120, 20)
        Me.airData9.TabIndex = 8
        Me.airData9.Text = ""
        Me.airData9.Visible = False
        '
        'airData10
        '
        Me.airData10.Enabled = False
        Me.airData10.Location = New System.Drawing.Point(16, 296)
        Me.airData10.Name = "airData10"
        Me.airData10.Size = New System.Drawing.Size(120, 20)
        Me.airData10.TabIndex = 9
        Me.airData10.Text = ""
        Me.airData10.Visible = False
        '
        'heatData9
        '
        Me.heatData9.Enabled = False
        Me.heatData9.Location = New System.Drawing.Point(160, 264)
        Me.heatData9.Name = "heatData9"
        Me.heatData9.Size = New System.Drawing.Size(128, 20)
        Me.heatData9.TabIndex = 18
        Me.heatData9.Text = ""
        Me.heatData9.Visible = False
        '
        'heatData8
        '
        Me.heatData8.Enabled = False
        Me.heatData8.Location = New System.Drawing.Point(160, 232)
        Me.heatData8.Name = "heatData8"
        Me.heatData8.Size = New System.Drawing.Size(128, 20)
        Me.heatData8.TabIndex = 17
        Me.heatData8.Text = ""
        Me.heatData8.Visible = False
        '
        'heatData7
        '
        Me.heatData7.Enabled = False
        Me.heatData7.Location = New System.Drawing.Point(160, 200)
        Me.heatData7.Name = "heatData7"
        Me.heatData7.Size = New System.Drawing.Size(128, 20)
        Me.heatData7.TabIndex = 16
        Me.heatData7.Text = ""
        Me.heatData7.Visible = False
        '
        'heatData6
        '
        Me.heatData6.Enabled = False
        Me.heatData6.Location = New System.Drawing.Point(160, 168)
        Me.heatData6.Name = "heatData6"
        Me.heatData6.Size = New System.Drawing.Size(128, 20)
        Me.heatData6.TabIndex = 15
        Me.heatData6.Text = ""
        Me.heatData6.Visible = False
        '
        'heatData5
        '
        Me.heatData5.Enabled = False
        Me.heatData5.Location = New System.Drawing.Point(160, 136)
        Me.heatData5.Name = "heatData5"
        Me.heatData5.Size = New System.Drawing.Size(128, 20)
        Me.heatData5.TabIndex = 14
        Me.heatData5.Text = ""
        Me.heatData5.Visible = False
        '
        'heatData4
        '
        Me.heatData4.Enabled = False
        Me.heatData4.Location = New System.Drawing.Point(160, 104)
        Me.heatData4.Name = "heatData4"
        Me.heatData4.Size = New System.Drawing.Size(128, 20)
        Me.heatData4.TabIndex = 13
        Me.heatData4.Text = ""
        '
        'heatData3
        '
        Me.heatData3.Enabled = False
        Me.heatData3.Location = New System.Drawing.Point(160, 72)
        Me.heatData3.Name = "heatData3"
        Me.heatData3.Size = New System.Drawing.Size(128, 20)
        Me.heatData3.TabIndex = 12
        Me.heatData3.Text = ""
        '
        'heatData2
        '
        Me.heatData2.Enabled = False
        Me.heatData2.Location = New System.Drawing.Point(160, 40)
        Me.heatData2.Name = "heatData2"
        Me.heatData2.Size = New System.Drawing.Size(128, 20)
        Me.heatData2.TabIndex = 11
        Me.heatData2.Text = ""
        '
        'heatData1
        '
        Me.heatData1.Enabled = False
        Me.heatData1.Location = New System.Drawing.Point(160, 8)
        Me.heatData1.Name = "heatData1"
        Me.heatData1.Size = New System.Drawing.Size(128, 20)
        Me.heatData1.TabIndex = 10
        Me.heatData1.Text = ""
        '
        'heatData11
        '
        Me.heatData11.Enabled = False
        Me.heatData11.Location = New System.Drawing.Point(160, 328)
        Me.heatData11.Name = "heatData11"
        Me.heatData11.Size = New System.Drawing.Size(128, 20)
        Me.heatData11.TabIndex = 21
        Me.heatData11.Text = ""
        Me.heatData11.Visible = False
        '
        'heatData10
        '
        Me.heatData10.Enabled = False
        Me.heatData10.Location = New System.Drawing.Point(160, 296)
        Me.heatData10.Name = "heatData10"
        Me.heatData10.Size = New System.Drawing.Size(128, 20)
        Me.heatData10.TabIndex = 19
        Me.heatData10.Text = ""
        Me.heatData10.Visible = False
        '
        'DataNum
        '
        Me.DataNum.BackColor = System.Drawing.SystemColors.HighlightText
        Me.DataNum.Location = New System.Drawing.Point(184, 24)
        Me.DataNum.Maximum = New Decimal(New Integer() {21, 0, 0, 0})
        Me.DataNum.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.DataNum.Name = "DataNum"
        Me.DataNum.ReadOnly = True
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
        'SupCoolSpec
        '
        Me.SupCoolSpec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SupCoolSpec.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SupCoolSpec.ItemHeight = 15
        Me.SupCoolSpec.Items.AddRange(New Object() {"Cooling Capacity", "Supply Temperature", "Temperature Drop"})
        Me.SupCoolSpec.Location = New System.Drawing.Point(184, 24)
        Me.SupCoolSpec.Name = "SupCoolSpec"
        Me.SupCoolSpec.Size = New System.Drawing.Size(152, 23)
        Me.SupCoolSpec.TabIndex = 51
        Me.SupCoolSpec.Visible = False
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
        Me.HeatPanel.Visible = False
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
        'heatU
        '
        Me.heatU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.heatU.Enabled = False
        Me.heatU.Items.AddRange(New Object() {"kW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s", "Ton"})
        Me.heatU.Location = New System.Drawing.Point(288, 104)
        Me.heatU.Name = "heatU"
        Me.heatU.Size = New System.Drawing.Size(48, 21)
        Me.heatU.TabIndex = 80
        Me.heatU.Visible = False
        '
        'tempU
        '
        Me.tempU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tempU.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.tempU.Location = New System.Drawing.Point(288, 136)
        Me.tempU.Name = "tempU"
        Me.tempU.Size = New System.Drawing.Size(48, 21)
        Me.tempU.TabIndex = 79
        Me.tempU.Visible = False
        '
        'airData18
        '
        Me.airData18.Enabled = False
        Me.airData18.Location = New System.Drawing.Point(16, 552)
        Me.airData18.Name = "airData18"
        Me.airData18.Size = New System.Drawing.Size(120, 20)
        Me.airData18.TabIndex = 38
        Me.airData18.Text = ""
        Me.airData18.Visible = False
        '
        'airData19
        '
        Me.airData19.Enabled = False
        Me.airData19.Location = New System.Drawing.Point(16, 584)
        Me.airData19.Name = "airData19"
        Me.airData19.Size = New System.Drawing.Size(120, 20)
        Me.airData19.TabIndex = 39
        Me.airData19.Text = ""
        Me.airData19.Visible = False
        '
        'airData20
        '
        Me.airData20.Enabled = False
        Me.airData20.Location = New System.Drawing.Point(16, 616)
        Me.airData20.Name = "airData20"
        Me.airData20.Size = New System.Drawing.Size(120, 20)
        Me.airData20.TabIndex = 40
        Me.airData20.Text = ""
        Me.airData20.Visible = False
        '
        'airData21
        '
        Me.airData21.Enabled = False
        Me.airData21.Location = New System.Drawing.Point(16, 648)
        Me.airData21.Name = "airData21"
        Me.airData21.Size = New System.Drawing.Size(120, 20)
        Me.airData21.TabIndex = 41
        Me.airData21.Text = ""
        Me.airData21.Visible = False
        '
        'heatData21
        '
        Me.heatData21.Enabled = False
        Me.heatData21.Location = New System.Drawing.Point(160, 648)
        Me.heatData21.Name = "heatData21"
        Me.heatData21.Size = New System.Drawing.Size(120, 20)
        Me.heatData21.TabIndex = 45
        Me.heatData21.Text = ""
        Me.heatData21.Visible = False
        '
        'heatData20
        '
        Me.heatData20.Enabled = False
        Me.heatData20.Location = New System.Drawing.Point(160, 616)
        Me.heatData20.Name = "heatData20"
        Me.heatData20.Size = New System.Drawing.Size(120, 20)
        Me.heatData20.TabIndex = 44
        Me.heatData20.Text = ""
        Me.heatData20.Visible = False
        '
        'heatData19
        '
        Me.heatData19.Enabled = False
        Me.heatData19.Location = New System.Drawing.Point(160, 584)
        Me.heatData19.Name = "heatData19"
        Me.heatData19.Size = New System.Drawing.Size(120, 20)
        Me.heatData19.TabIndex = 43
        Me.heatData19.Text = ""
        Me.heatData19.Visible = False
        '
        'heatData18
        '
        Me.heatData18.Enabled = False
        Me.heatData18.Location = New System.Drawing.Point(160, 552)
        Me.heatData18.Name = "heatData18"
        Me.heatData18.Size = New System.Drawing.Size(120, 20)
        Me.heatData18.TabIndex = 42
        Me.heatData18.Text = ""
        Me.heatData18.Visible = False
        '
        'Form24
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(392, 374)
        Me.Controls.Add(Me.cancelBttn)
        Me.Controls.Add(Me.aaplyBttn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(400, 408)
        Me.Name = "Form24"
        Me.Text = "Performance Data"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.DataNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
