Partial Class CracRSDimXZForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CracRSDimXZForm))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.inletTabControl = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.inletOffZ6unit = New System.Windows.Forms.ComboBox
        Me.inletOffZ6 = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.inletOffZ5unit = New System.Windows.Forms.ComboBox
        Me.inletOffZ5 = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.inletOffZ4unit = New System.Windows.Forms.ComboBox
        Me.inletOffZ4 = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.inletOffZ3unit = New System.Windows.Forms.ComboBox
        Me.inletOffZ3 = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.inletOffZ2unit = New System.Windows.Forms.ComboBox
        Me.inletOffZ2 = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.inletOffZ1unit = New System.Windows.Forms.ComboBox
        Me.inletOffZ1 = New System.Windows.Forms.TextBox
        Me.Label = New System.Windows.Forms.Label
        Me.inletOffX6unit = New System.Windows.Forms.ComboBox
        Me.inletOffX6 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.inletOffX5unit = New System.Windows.Forms.ComboBox
        Me.inletOffX5 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.inletOffX4unit = New System.Windows.Forms.ComboBox
        Me.inletOffX4 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.inletOffX3unit = New System.Windows.Forms.ComboBox
        Me.inletOffX3 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.inletOffX2unit = New System.Windows.Forms.ComboBox
        Me.inletOffX2 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.inletOffX1unit = New System.Windows.Forms.ComboBox
        Me.inletOffX1 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.inletwidUnit = New System.Windows.Forms.ComboBox
        Me.inletWid = New System.Windows.Forms.TextBox
        Me.inletLenunit = New System.Windows.Forms.ComboBox
        Me.inletLen = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.inletNum = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.OutletTabControl = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.outletOffZ6unit = New System.Windows.Forms.ComboBox
        Me.outletOffZ6 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.outletOffZ5unit = New System.Windows.Forms.ComboBox
        Me.outletOffZ5 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.outletOffZ4unit = New System.Windows.Forms.ComboBox
        Me.outletOffZ4 = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.outletOffZ3unit = New System.Windows.Forms.ComboBox
        Me.outletOffZ3 = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.outletOffZ2unit = New System.Windows.Forms.ComboBox
        Me.outletOffZ2 = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.outletOffZ1unit = New System.Windows.Forms.ComboBox
        Me.outletOffZ1 = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.outletOffX6unit = New System.Windows.Forms.ComboBox
        Me.outletOffX6 = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.outletOffX5unit = New System.Windows.Forms.ComboBox
        Me.outletOffX5 = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.outletOffX4unit = New System.Windows.Forms.ComboBox
        Me.outletOffX4 = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.outletOffX3unit = New System.Windows.Forms.ComboBox
        Me.outletOffX3 = New System.Windows.Forms.TextBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.outletOffX2unit = New System.Windows.Forms.ComboBox
        Me.outletOffX2 = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.outletOffX1unit = New System.Windows.Forms.ComboBox
        Me.outletOffX1 = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.outletNum = New System.Windows.Forms.NumericUpDown
        Me.outletLenUnit = New System.Windows.Forms.ComboBox
        Me.outletLen = New System.Windows.Forms.TextBox
        Me.outletWidUnit = New System.Windows.Forms.ComboBox
        Me.outletWid = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.cancelBttn = New System.Windows.Forms.Button
        Me.aaplyBttn = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.TabControl1.SuspendLayout()
        Me.inletTabControl.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.inletNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OutletTabControl.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.outletNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.inletTabControl)
        Me.TabControl1.Controls.Add(Me.OutletTabControl)
        Me.TabControl1.Location = New System.Drawing.Point(8, 200)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(320, 240)
        Me.TabControl1.TabIndex = 0
        '
        'inletTabControl
        '
        Me.inletTabControl.Controls.Add(Me.GroupBox3)
        Me.inletTabControl.Controls.Add(Me.inletwidUnit)
        Me.inletTabControl.Controls.Add(Me.inletWid)
        Me.inletTabControl.Controls.Add(Me.inletLenunit)
        Me.inletTabControl.Controls.Add(Me.inletLen)
        Me.inletTabControl.Controls.Add(Me.Label3)
        Me.inletTabControl.Controls.Add(Me.Label2)
        Me.inletTabControl.Controls.Add(Me.inletNum)
        Me.inletTabControl.Controls.Add(Me.Label1)
        Me.inletTabControl.Location = New System.Drawing.Point(4, 22)
        Me.inletTabControl.Name = "inletTabControl"
        Me.inletTabControl.Size = New System.Drawing.Size(312, 214)
        Me.inletTabControl.TabIndex = 0
        Me.inletTabControl.Text = "Return Dimensions"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Panel1)
        Me.GroupBox3.Location = New System.Drawing.Point(0, 104)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(312, 88)
        Me.GroupBox3.TabIndex = 91
        Me.GroupBox3.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.inletOffZ6unit)
        Me.Panel1.Controls.Add(Me.inletOffZ6)
        Me.Panel1.Controls.Add(Me.Label24)
        Me.Panel1.Controls.Add(Me.inletOffZ5unit)
        Me.Panel1.Controls.Add(Me.inletOffZ5)
        Me.Panel1.Controls.Add(Me.Label23)
        Me.Panel1.Controls.Add(Me.inletOffZ4unit)
        Me.Panel1.Controls.Add(Me.inletOffZ4)
        Me.Panel1.Controls.Add(Me.Label22)
        Me.Panel1.Controls.Add(Me.inletOffZ3unit)
        Me.Panel1.Controls.Add(Me.inletOffZ3)
        Me.Panel1.Controls.Add(Me.Label21)
        Me.Panel1.Controls.Add(Me.inletOffZ2unit)
        Me.Panel1.Controls.Add(Me.inletOffZ2)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.inletOffZ1unit)
        Me.Panel1.Controls.Add(Me.inletOffZ1)
        Me.Panel1.Controls.Add(Me.Label)
        Me.Panel1.Controls.Add(Me.inletOffX6unit)
        Me.Panel1.Controls.Add(Me.inletOffX6)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.inletOffX5unit)
        Me.Panel1.Controls.Add(Me.inletOffX5)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.inletOffX4unit)
        Me.Panel1.Controls.Add(Me.inletOffX4)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.inletOffX3unit)
        Me.Panel1.Controls.Add(Me.inletOffX3)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.inletOffX2unit)
        Me.Panel1.Controls.Add(Me.inletOffX2)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.inletOffX1unit)
        Me.Panel1.Controls.Add(Me.inletOffX1)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(296, 72)
        Me.Panel1.TabIndex = 93
        '
        'inletOffZ6unit
        '
        Me.inletOffZ6unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffZ6unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffZ6unit.Location = New System.Drawing.Point(216, 360)
        Me.inletOffZ6unit.Name = "inletOffZ6unit"
        Me.inletOffZ6unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffZ6unit.TabIndex = 121
        '
        'inletOffZ6
        '
        Me.inletOffZ6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffZ6.Location = New System.Drawing.Point(128, 360)
        Me.inletOffZ6.Name = "inletOffZ6"
        Me.inletOffZ6.Size = New System.Drawing.Size(72, 22)
        Me.inletOffZ6.TabIndex = 120
        Me.inletOffZ6.Text = "6"
        '
        'Label24
        '
        Me.Label24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label24.Location = New System.Drawing.Point(8, 360)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(104, 24)
        Me.Label24.TabIndex = 119
        Me.Label24.Text = "Offset (Z6)"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'inletOffZ5unit
        '
        Me.inletOffZ5unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffZ5unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffZ5unit.Location = New System.Drawing.Point(216, 296)
        Me.inletOffZ5unit.Name = "inletOffZ5unit"
        Me.inletOffZ5unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffZ5unit.TabIndex = 118
        '
        'inletOffZ5
        '
        Me.inletOffZ5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffZ5.Location = New System.Drawing.Point(128, 296)
        Me.inletOffZ5.Name = "inletOffZ5"
        Me.inletOffZ5.Size = New System.Drawing.Size(72, 22)
        Me.inletOffZ5.TabIndex = 117
        Me.inletOffZ5.Text = "6"
        '
        'Label23
        '
        Me.Label23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label23.Location = New System.Drawing.Point(8, 296)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(104, 24)
        Me.Label23.TabIndex = 116
        Me.Label23.Text = "Offset (Z5)"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'inletOffZ4unit
        '
        Me.inletOffZ4unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffZ4unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffZ4unit.Location = New System.Drawing.Point(216, 232)
        Me.inletOffZ4unit.Name = "inletOffZ4unit"
        Me.inletOffZ4unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffZ4unit.TabIndex = 115
        '
        'inletOffZ4
        '
        Me.inletOffZ4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffZ4.Location = New System.Drawing.Point(128, 232)
        Me.inletOffZ4.Name = "inletOffZ4"
        Me.inletOffZ4.Size = New System.Drawing.Size(72, 22)
        Me.inletOffZ4.TabIndex = 114
        Me.inletOffZ4.Text = "6"
        '
        'Label22
        '
        Me.Label22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label22.Location = New System.Drawing.Point(8, 232)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(104, 24)
        Me.Label22.TabIndex = 113
        Me.Label22.Text = "Offset (Z4)"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'inletOffZ3unit
        '
        Me.inletOffZ3unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffZ3unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffZ3unit.Location = New System.Drawing.Point(216, 168)
        Me.inletOffZ3unit.Name = "inletOffZ3unit"
        Me.inletOffZ3unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffZ3unit.TabIndex = 112
        '
        'inletOffZ3
        '
        Me.inletOffZ3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffZ3.Location = New System.Drawing.Point(128, 168)
        Me.inletOffZ3.Name = "inletOffZ3"
        Me.inletOffZ3.Size = New System.Drawing.Size(72, 22)
        Me.inletOffZ3.TabIndex = 111
        Me.inletOffZ3.Text = "6"
        '
        'Label21
        '
        Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label21.Location = New System.Drawing.Point(8, 168)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(104, 24)
        Me.Label21.TabIndex = 110
        Me.Label21.Text = "Offset (Z3)"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'inletOffZ2unit
        '
        Me.inletOffZ2unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffZ2unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffZ2unit.Location = New System.Drawing.Point(216, 104)
        Me.inletOffZ2unit.Name = "inletOffZ2unit"
        Me.inletOffZ2unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffZ2unit.TabIndex = 109
        '
        'inletOffZ2
        '
        Me.inletOffZ2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffZ2.Location = New System.Drawing.Point(128, 104)
        Me.inletOffZ2.Name = "inletOffZ2"
        Me.inletOffZ2.Size = New System.Drawing.Size(72, 22)
        Me.inletOffZ2.TabIndex = 108
        Me.inletOffZ2.Text = "6"
        '
        'Label20
        '
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label20.Location = New System.Drawing.Point(8, 104)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(104, 24)
        Me.Label20.TabIndex = 107
        Me.Label20.Text = "Offset (Z2)"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'inletOffZ1unit
        '
        Me.inletOffZ1unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffZ1unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffZ1unit.Location = New System.Drawing.Point(216, 40)
        Me.inletOffZ1unit.Name = "inletOffZ1unit"
        Me.inletOffZ1unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffZ1unit.TabIndex = 106
        '
        'inletOffZ1
        '
        Me.inletOffZ1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffZ1.Location = New System.Drawing.Point(128, 40)
        Me.inletOffZ1.Name = "inletOffZ1"
        Me.inletOffZ1.Size = New System.Drawing.Size(72, 22)
        Me.inletOffZ1.TabIndex = 105
        Me.inletOffZ1.Text = "6"
        '
        'Label
        '
        Me.Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label.Location = New System.Drawing.Point(8, 40)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(104, 24)
        Me.Label.TabIndex = 104
        Me.Label.Text = "Offset (Z1)"
        Me.Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'inletOffX6unit
        '
        Me.inletOffX6unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffX6unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffX6unit.Location = New System.Drawing.Point(216, 328)
        Me.inletOffX6unit.Name = "inletOffX6unit"
        Me.inletOffX6unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffX6unit.TabIndex = 103
        Me.inletOffX6unit.Visible = False
        '
        'inletOffX6
        '
        Me.inletOffX6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffX6.Location = New System.Drawing.Point(128, 328)
        Me.inletOffX6.Name = "inletOffX6"
        Me.inletOffX6.Size = New System.Drawing.Size(72, 22)
        Me.inletOffX6.TabIndex = 102
        Me.inletOffX6.Text = "6"
        Me.inletOffX6.Visible = False
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Location = New System.Drawing.Point(8, 328)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(104, 24)
        Me.Label13.TabIndex = 101
        Me.Label13.Text = "Offset (X6)"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label13.Visible = False
        '
        'inletOffX5unit
        '
        Me.inletOffX5unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffX5unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffX5unit.Location = New System.Drawing.Point(216, 264)
        Me.inletOffX5unit.Name = "inletOffX5unit"
        Me.inletOffX5unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffX5unit.TabIndex = 100
        Me.inletOffX5unit.Visible = False
        '
        'inletOffX5
        '
        Me.inletOffX5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffX5.Location = New System.Drawing.Point(128, 264)
        Me.inletOffX5.Name = "inletOffX5"
        Me.inletOffX5.Size = New System.Drawing.Size(72, 22)
        Me.inletOffX5.TabIndex = 99
        Me.inletOffX5.Text = "6"
        Me.inletOffX5.Visible = False
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(8, 264)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(104, 24)
        Me.Label12.TabIndex = 98
        Me.Label12.Text = "Offset (X5)"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label12.Visible = False
        '
        'inletOffX4unit
        '
        Me.inletOffX4unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffX4unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffX4unit.Location = New System.Drawing.Point(216, 200)
        Me.inletOffX4unit.Name = "inletOffX4unit"
        Me.inletOffX4unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffX4unit.TabIndex = 97
        Me.inletOffX4unit.Visible = False
        '
        'inletOffX4
        '
        Me.inletOffX4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffX4.Location = New System.Drawing.Point(128, 200)
        Me.inletOffX4.Name = "inletOffX4"
        Me.inletOffX4.Size = New System.Drawing.Size(72, 22)
        Me.inletOffX4.TabIndex = 96
        Me.inletOffX4.Text = "6"
        Me.inletOffX4.Visible = False
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(8, 200)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 24)
        Me.Label11.TabIndex = 95
        Me.Label11.Text = "Offset (X4)"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label11.Visible = False
        '
        'inletOffX3unit
        '
        Me.inletOffX3unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffX3unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffX3unit.Location = New System.Drawing.Point(216, 136)
        Me.inletOffX3unit.Name = "inletOffX3unit"
        Me.inletOffX3unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffX3unit.TabIndex = 94
        Me.inletOffX3unit.Visible = False
        '
        'inletOffX3
        '
        Me.inletOffX3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffX3.Location = New System.Drawing.Point(128, 136)
        Me.inletOffX3.Name = "inletOffX3"
        Me.inletOffX3.Size = New System.Drawing.Size(72, 22)
        Me.inletOffX3.TabIndex = 93
        Me.inletOffX3.Text = "6"
        Me.inletOffX3.Visible = False
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(8, 136)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 24)
        Me.Label10.TabIndex = 92
        Me.Label10.Text = "Offset (X3)"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label10.Visible = False
        '
        'inletOffX2unit
        '
        Me.inletOffX2unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffX2unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffX2unit.Location = New System.Drawing.Point(216, 72)
        Me.inletOffX2unit.Name = "inletOffX2unit"
        Me.inletOffX2unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffX2unit.TabIndex = 91
        Me.inletOffX2unit.Visible = False
        '
        'inletOffX2
        '
        Me.inletOffX2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffX2.Location = New System.Drawing.Point(128, 72)
        Me.inletOffX2.Name = "inletOffX2"
        Me.inletOffX2.Size = New System.Drawing.Size(72, 22)
        Me.inletOffX2.TabIndex = 90
        Me.inletOffX2.Text = "6"
        Me.inletOffX2.Visible = False
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(8, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(104, 24)
        Me.Label9.TabIndex = 89
        Me.Label9.Text = "Offset (X2)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label9.Visible = False
        '
        'inletOffX1unit
        '
        Me.inletOffX1unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletOffX1unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletOffX1unit.Location = New System.Drawing.Point(216, 8)
        Me.inletOffX1unit.Name = "inletOffX1unit"
        Me.inletOffX1unit.Size = New System.Drawing.Size(56, 21)
        Me.inletOffX1unit.TabIndex = 88
        '
        'inletOffX1
        '
        Me.inletOffX1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletOffX1.Location = New System.Drawing.Point(128, 8)
        Me.inletOffX1.Name = "inletOffX1"
        Me.inletOffX1.Size = New System.Drawing.Size(72, 22)
        Me.inletOffX1.TabIndex = 87
        Me.inletOffX1.Text = "6"
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 24)
        Me.Label8.TabIndex = 86
        Me.Label8.Text = "Offset (X1)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'inletwidUnit
        '
        Me.inletwidUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletwidUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletwidUnit.Location = New System.Drawing.Point(224, 72)
        Me.inletwidUnit.Name = "inletwidUnit"
        Me.inletwidUnit.Size = New System.Drawing.Size(56, 21)
        Me.inletwidUnit.TabIndex = 87
        '
        'inletWid
        '
        Me.inletWid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletWid.Location = New System.Drawing.Point(136, 72)
        Me.inletWid.Name = "inletWid"
        Me.inletWid.Size = New System.Drawing.Size(72, 22)
        Me.inletWid.TabIndex = 86
        Me.inletWid.Text = "6"
        '
        'inletLenunit
        '
        Me.inletLenunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.inletLenunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.inletLenunit.Location = New System.Drawing.Point(224, 40)
        Me.inletLenunit.Name = "inletLenunit"
        Me.inletLenunit.Size = New System.Drawing.Size(56, 21)
        Me.inletLenunit.TabIndex = 85
        '
        'inletLen
        '
        Me.inletLen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletLen.Location = New System.Drawing.Point(136, 40)
        Me.inletLen.Name = "inletLen"
        Me.inletLen.Size = New System.Drawing.Size(72, 22)
        Me.inletLen.TabIndex = 84
        Me.inletLen.Text = "6"
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(16, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 24)
        Me.Label3.TabIndex = 83
        Me.Label3.Text = "Return Width  (W)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(16, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 24)
        Me.Label2.TabIndex = 82
        Me.Label2.Text = "Return Length  (L)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'inletNum
        '
        Me.inletNum.BackColor = System.Drawing.SystemColors.HighlightText
        Me.inletNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inletNum.Location = New System.Drawing.Point(136, 8)
        Me.inletNum.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.inletNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.inletNum.Name = "inletNum"
        Me.inletNum.ReadOnly = True
        Me.inletNum.Size = New System.Drawing.Size(72, 22)
        Me.inletNum.TabIndex = 81
        Me.inletNum.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 24)
        Me.Label1.TabIndex = 80
        Me.Label1.Text = "No of Return"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OutletTabControl
        '
        Me.OutletTabControl.Controls.Add(Me.GroupBox2)
        Me.OutletTabControl.Controls.Add(Me.outletNum)
        Me.OutletTabControl.Controls.Add(Me.outletLenUnit)
        Me.OutletTabControl.Controls.Add(Me.outletLen)
        Me.OutletTabControl.Controls.Add(Me.outletWidUnit)
        Me.OutletTabControl.Controls.Add(Me.outletWid)
        Me.OutletTabControl.Controls.Add(Me.Label5)
        Me.OutletTabControl.Controls.Add(Me.Label6)
        Me.OutletTabControl.Controls.Add(Me.Label7)
        Me.OutletTabControl.Location = New System.Drawing.Point(4, 22)
        Me.OutletTabControl.Name = "OutletTabControl"
        Me.OutletTabControl.Size = New System.Drawing.Size(312, 214)
        Me.OutletTabControl.TabIndex = 1
        Me.OutletTabControl.Text = "Supply Dimensions"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Panel2)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 104)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(312, 88)
        Me.GroupBox2.TabIndex = 119
        Me.GroupBox2.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.Controls.Add(Me.outletOffZ6unit)
        Me.Panel2.Controls.Add(Me.outletOffZ6)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.outletOffZ5unit)
        Me.Panel2.Controls.Add(Me.outletOffZ5)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.outletOffZ4unit)
        Me.Panel2.Controls.Add(Me.outletOffZ4)
        Me.Panel2.Controls.Add(Me.Label15)
        Me.Panel2.Controls.Add(Me.outletOffZ3unit)
        Me.Panel2.Controls.Add(Me.outletOffZ3)
        Me.Panel2.Controls.Add(Me.Label16)
        Me.Panel2.Controls.Add(Me.outletOffZ2unit)
        Me.Panel2.Controls.Add(Me.outletOffZ2)
        Me.Panel2.Controls.Add(Me.Label17)
        Me.Panel2.Controls.Add(Me.outletOffZ1unit)
        Me.Panel2.Controls.Add(Me.outletOffZ1)
        Me.Panel2.Controls.Add(Me.Label18)
        Me.Panel2.Controls.Add(Me.outletOffX6unit)
        Me.Panel2.Controls.Add(Me.outletOffX6)
        Me.Panel2.Controls.Add(Me.Label19)
        Me.Panel2.Controls.Add(Me.outletOffX5unit)
        Me.Panel2.Controls.Add(Me.outletOffX5)
        Me.Panel2.Controls.Add(Me.Label25)
        Me.Panel2.Controls.Add(Me.outletOffX4unit)
        Me.Panel2.Controls.Add(Me.outletOffX4)
        Me.Panel2.Controls.Add(Me.Label26)
        Me.Panel2.Controls.Add(Me.outletOffX3unit)
        Me.Panel2.Controls.Add(Me.outletOffX3)
        Me.Panel2.Controls.Add(Me.Label27)
        Me.Panel2.Controls.Add(Me.outletOffX2unit)
        Me.Panel2.Controls.Add(Me.outletOffX2)
        Me.Panel2.Controls.Add(Me.Label28)
        Me.Panel2.Controls.Add(Me.outletOffX1unit)
        Me.Panel2.Controls.Add(Me.outletOffX1)
        Me.Panel2.Controls.Add(Me.Label29)
        Me.Panel2.Location = New System.Drawing.Point(8, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(296, 72)
        Me.Panel2.TabIndex = 93
        '
        'outletOffZ6unit
        '
        Me.outletOffZ6unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffZ6unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffZ6unit.Location = New System.Drawing.Point(216, 360)
        Me.outletOffZ6unit.Name = "outletOffZ6unit"
        Me.outletOffZ6unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffZ6unit.TabIndex = 121
        '
        'outletOffZ6
        '
        Me.outletOffZ6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffZ6.Location = New System.Drawing.Point(128, 360)
        Me.outletOffZ6.Name = "outletOffZ6"
        Me.outletOffZ6.Size = New System.Drawing.Size(72, 22)
        Me.outletOffZ6.TabIndex = 120
        Me.outletOffZ6.Text = "6"
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(8, 360)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 24)
        Me.Label4.TabIndex = 119
        Me.Label4.Text = "Offset (Z6)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'outletOffZ5unit
        '
        Me.outletOffZ5unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffZ5unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffZ5unit.Location = New System.Drawing.Point(216, 296)
        Me.outletOffZ5unit.Name = "outletOffZ5unit"
        Me.outletOffZ5unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffZ5unit.TabIndex = 118
        '
        'outletOffZ5
        '
        Me.outletOffZ5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffZ5.Location = New System.Drawing.Point(128, 296)
        Me.outletOffZ5.Name = "outletOffZ5"
        Me.outletOffZ5.Size = New System.Drawing.Size(72, 22)
        Me.outletOffZ5.TabIndex = 117
        Me.outletOffZ5.Text = "6"
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Location = New System.Drawing.Point(8, 296)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(104, 24)
        Me.Label14.TabIndex = 116
        Me.Label14.Text = "Offset (Z5)"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'outletOffZ4unit
        '
        Me.outletOffZ4unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffZ4unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffZ4unit.Location = New System.Drawing.Point(216, 232)
        Me.outletOffZ4unit.Name = "outletOffZ4unit"
        Me.outletOffZ4unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffZ4unit.TabIndex = 115
        '
        'outletOffZ4
        '
        Me.outletOffZ4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffZ4.Location = New System.Drawing.Point(128, 232)
        Me.outletOffZ4.Name = "outletOffZ4"
        Me.outletOffZ4.Size = New System.Drawing.Size(72, 22)
        Me.outletOffZ4.TabIndex = 114
        Me.outletOffZ4.Text = "6"
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(8, 232)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(104, 24)
        Me.Label15.TabIndex = 113
        Me.Label15.Text = "Offset (Z4)"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'outletOffZ3unit
        '
        Me.outletOffZ3unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffZ3unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffZ3unit.Location = New System.Drawing.Point(216, 168)
        Me.outletOffZ3unit.Name = "outletOffZ3unit"
        Me.outletOffZ3unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffZ3unit.TabIndex = 112
        '
        'outletOffZ3
        '
        Me.outletOffZ3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffZ3.Location = New System.Drawing.Point(128, 168)
        Me.outletOffZ3.Name = "outletOffZ3"
        Me.outletOffZ3.Size = New System.Drawing.Size(72, 22)
        Me.outletOffZ3.TabIndex = 111
        Me.outletOffZ3.Text = "6"
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Location = New System.Drawing.Point(8, 168)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(104, 24)
        Me.Label16.TabIndex = 110
        Me.Label16.Text = "Offset (Z3)"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'outletOffZ2unit
        '
        Me.outletOffZ2unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffZ2unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffZ2unit.Location = New System.Drawing.Point(216, 104)
        Me.outletOffZ2unit.Name = "outletOffZ2unit"
        Me.outletOffZ2unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffZ2unit.TabIndex = 109
        '
        'outletOffZ2
        '
        Me.outletOffZ2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffZ2.Location = New System.Drawing.Point(128, 104)
        Me.outletOffZ2.Name = "outletOffZ2"
        Me.outletOffZ2.Size = New System.Drawing.Size(72, 22)
        Me.outletOffZ2.TabIndex = 108
        Me.outletOffZ2.Text = "6"
        '
        'Label17
        '
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label17.Location = New System.Drawing.Point(8, 104)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(104, 24)
        Me.Label17.TabIndex = 107
        Me.Label17.Text = "Offset (Z2)"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'outletOffZ1unit
        '
        Me.outletOffZ1unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffZ1unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffZ1unit.Location = New System.Drawing.Point(216, 40)
        Me.outletOffZ1unit.Name = "outletOffZ1unit"
        Me.outletOffZ1unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffZ1unit.TabIndex = 106
        '
        'outletOffZ1
        '
        Me.outletOffZ1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffZ1.Location = New System.Drawing.Point(128, 40)
        Me.outletOffZ1.Name = "outletOffZ1"
        Me.outletOffZ1.Size = New System.Drawing.Size(72, 22)
        Me.outletOffZ1.TabIndex = 105
        Me.outletOffZ1.Text = "6"
        '
        'Label18
        '
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label18.Location = New System.Drawing.Point(8, 40)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(104, 24)
        Me.Label18.TabIndex = 104
        Me.Label18.Text = "Offset (Z1)"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'outletOffX6unit
        '
        Me.outletOffX6unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffX6unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffX6unit.Location = New System.Drawing.Point(216, 328)
        Me.outletOffX6unit.Name = "outletOffX6unit"
        Me.outletOffX6unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffX6unit.TabIndex = 103
        Me.outletOffX6unit.Visible = False
        '
        'outletOffX6
        '
        Me.outletOffX6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffX6.Location = New System.Drawing.Point(128, 328)
        Me.outletOffX6.Name = "outletOffX6"
        Me.outletOffX6.Size = New System.Drawing.Size(72, 22)
        Me.outletOffX6.TabIndex = 102
        Me.outletOffX6.Text = "6"
        Me.outletOffX6.Visible = False
        '
        'Label19
        '
        Me.Label19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label19.Location = New System.Drawing.Point(8, 328)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(104, 24)
        Me.Label19.TabIndex = 101
        Me.Label19.Text = "Offset (X6)"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label19.Visible = False
        '
        'outletOffX5unit
        '
        Me.outletOffX5unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffX5unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffX5unit.Location = New System.Drawing.Point(216, 264)
        Me.outletOffX5unit.Name = "outletOffX5unit"
        Me.outletOffX5unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffX5unit.TabIndex = 100
        Me.outletOffX5unit.Visible = False
        '
        'outletOffX5
        '
        Me.outletOffX5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffX5.Location = New System.Drawing.Point(128, 264)
        Me.outletOffX5.Name = "outletOffX5"
        Me.outletOffX5.Size = New System.Drawing.Size(72, 22)
        Me.outletOffX5.TabIndex = 99
        Me.outletOffX5.Text = "6"
        Me.outletOffX5.Visible = False
        '
        'Label25
        '
        Me.Label25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label25.Location = New System.Drawing.Point(8, 264)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(104, 24)
        Me.Label25.TabIndex = 98
        Me.Label25.Text = "Offset (X5)"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label25.Visible = False
        '
        'outletOffX4unit
        '
        Me.outletOffX4unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffX4unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffX4unit.Location = New System.Drawing.Point(216, 200)
        Me.outletOffX4unit.Name = "outletOffX4unit"
        Me.outletOffX4unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffX4unit.TabIndex = 97
        Me.outletOffX4unit.Visible = False
        '
        'outletOffX4
        '
        Me.outletOffX4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffX4.Location = New System.Drawing.Point(128, 200)
        Me.outletOffX4.Name = "outletOffX4"
        Me.outletOffX4.Size = New System.Drawing.Size(72, 22)
        Me.outletOffX4.TabIndex = 96
        Me.outletOffX4.Text = "6"
        Me.outletOffX4.Visible = False
        '
        'Label26
        '
        Me.Label26.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label26.Location = New System.Drawing.Point(8, 200)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(104, 24)
        Me.Label26.TabIndex = 95
        Me.Label26.Text = "Offset (X4)"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label26.Visible = False
        '
        'outletOffX3unit
        '
        Me.outletOffX3unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffX3unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffX3unit.Location = New System.Drawing.Point(216, 136)
        Me.outletOffX3unit.Name = "outletOffX3unit"
        Me.outletOffX3unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffX3unit.TabIndex = 94
        Me.outletOffX3unit.Visible = False
        '
        'outletOffX3
        '
        Me.outletOffX3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffX3.Location = New System.Drawing.Point(128, 136)
        Me.outletOffX3.Name = "outletOffX3"
        Me.outletOffX3.Size = New System.Drawing.Size(72, 22)
        Me.outletOffX3.TabIndex = 93
        Me.outletOffX3.Text = "6"
        Me.outletOffX3.Visible = False
        '
        'Label27
        '
        Me.Label27.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label27.Location = New System.Drawing.Point(8, 136)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(104, 24)
        Me.Label27.TabIndex = 92
        Me.Label27.Text = "Offset (X3)"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label27.Visible = False
        '
        'outletOffX2unit
        '
        Me.outletOffX2unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffX2unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffX2unit.Location = New System.Drawing.Point(216, 72)
        Me.outletOffX2unit.Name = "outletOffX2unit"
        Me.outletOffX2unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffX2unit.TabIndex = 91
        Me.outletOffX2unit.Visible = False
        '
        'outletOffX2
        '
        Me.outletOffX2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffX2.Location = New System.Drawing.Point(128, 72)
        Me.outletOffX2.Name = "outletOffX2"
        Me.outletOffX2.Size = New System.Drawing.Size(72, 22)
        Me.outletOffX2.TabIndex = 90
        Me.outletOffX2.Text = "6"
        Me.outletOffX2.Visible = False
        '
        'Label28
        '
        Me.Label28.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label28.Location = New System.Drawing.Point(8, 72)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(104, 24)
        Me.Label28.TabIndex = 89
        Me.Label28.Text = "Offset (X2)"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label28.Visible = False
        '
        'outletOffX1unit
        '
        Me.outletOffX1unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletOffX1unit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletOffX1unit.Location = New System.Drawing.Point(216, 8)
        Me.outletOffX1unit.Name = "outletOffX1unit"
        Me.outletOffX1unit.Size = New System.Drawing.Size(56, 21)
        Me.outletOffX1unit.TabIndex = 88
        '
        'outletOffX1
        '
        Me.outletOffX1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletOffX1.Location = New System.Drawing.Point(128, 8)
        Me.outletOffX1.Name = "outletOffX1"
        Me.outletOffX1.Size = New System.Drawing.Size(72, 22)
        Me.outletOffX1.TabIndex = 87
        Me.outletOffX1.Text = "6"
        '
        'Label29
        '
        Me.Label29.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label29.Location = New System.Drawing.Point(8, 8)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(104, 24)
        Me.Label29.TabIndex = 86
        Me.Label29.Text = "Offset (X1)"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'outletNum
        '
        Me.outletNum.BackColor = System.Drawing.SystemColors.HighlightText
        Me.outletNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletNum.Location = New System.Drawing.Point(136, 8)
        Me.outletNum.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.outletNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.outletNum.Name = "outletNum"
        Me.outletNum.ReadOnly = True
        Me.outletNum.Size = New System.Drawing.Size(72, 22)
        Me.outletNum.TabIndex = 118
        Me.outletNum.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'outletLenUnit
        '
        Me.outletLenUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletLenUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletLenUnit.Location = New System.Drawing.Point(224, 40)
        Me.outletLenUnit.Name = "outletLenUnit"
        Me.outletLenUnit.Size = New System.Drawing.Size(56, 21)
        Me.outletLenUnit.TabIndex = 117
        '
        'outletLen
        '
        Me.outletLen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletLen.Location = New System.Drawing.Point(136, 40)
        Me.outletLen.Name = "outletLen"
        Me.outletLen.Size = New System.Drawing.Size(72, 22)
        Me.outletLen.TabIndex = 116
        Me.outletLen.Text = "6"
        '
        'outletWidUnit
        '
        Me.outletWidUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.outletWidUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.outletWidUnit.Location = New System.Drawing.Point(224, 72)
        Me.outletWidUnit.Name = "outletWidUnit"
        Me.outletWidUnit.Size = New System.Drawing.Size(56, 21)
        Me.outletWidUnit.TabIndex = 115
        '
        'outletWid
        '
        Me.outletWid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outletWid.Location = New System.Drawing.Point(136, 72)
        Me.outletWid.Name = "outletWid"
        Me.outletWid.Size = New System.Drawing.Size(72, 22)
        Me.outletWid.TabIndex = 114
        Me.outletWid.Text = "6"
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(16, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 24)
        Me.Label5.TabIndex = 95
        Me.Label5.Text = "Supply Width  (W)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(16, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 24)
        Me.Label6.TabIndex = 94
        Me.Label6.Text = "Supply Length  (L)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(16, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 24)
        Me.Label7.TabIndex = 92
        Me.Label7.Text = "No of Supply"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cancelBttn
        '
        Me.cancelBttn.Location = New System.Drawing.Point(200, 456)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(128, 32)
        Me.cancelBttn.TabIndex = 17
        Me.cancelBttn.Text = "Cancel"
        '
        'aaplyBttn
        '
        Me.aaplyBttn.Location = New System.Drawing.Point(8, 456)
        Me.aaplyBttn.Name = "aaplyBttn"
        Me.aaplyBttn.Size = New System.Drawing.Size(128, 32)
        Me.aaplyBttn.TabIndex = 16
        Me.aaplyBttn.Text = "Apply"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox6)
        Me.GroupBox1.Controls.Add(Me.PictureBox5)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.PictureBox3)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.PictureBox4)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 192)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(304, 176)
        Me.PictureBox6.TabIndex = 24
        Me.PictureBox6.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(304, 176)
        Me.PictureBox5.TabIndex = 23
        Me.PictureBox5.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(304, 176)
        Me.PictureBox2.TabIndex = 20
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(304, 176)
        Me.PictureBox3.TabIndex = 21
        Me.PictureBox3.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(304, 168)
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(304, 176)
        Me.PictureBox4.TabIndex = 22
        Me.PictureBox4.TabStop = False
        '
        'CracRSDimXZForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(336, 502)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cancelBttn)
        Me.Controls.Add(Me.aaplyBttn)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form10"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "CRAC Return/Supply Dimensions"
        Me.TabControl1.ResumeLayout(False)
        Me.inletTabControl.ResumeLayout(False)
        Me.inletTabControl.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.inletNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OutletTabControl.ResumeLayout(False)
        Me.OutletTabControl.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.outletNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
