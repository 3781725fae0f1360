Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart8()
        Me.editcylyzplanerinputNew.TabIndex = 108
        Me.editcylyzplanerinputNew.Text = "1"
        '
        'editcylyzplaneyunit
        '
        Me.editcylyzplaneyunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editcylyzplaneyunit.ItemHeight = 13
        Me.editcylyzplaneyunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editcylyzplaneyunit.Location = New System.Drawing.Point(176, 40)
        Me.editcylyzplaneyunit.Name = "editcylyzplaneyunit"
        Me.editcylyzplaneyunit.Size = New System.Drawing.Size(48, 21)
        Me.editcylyzplaneyunit.TabIndex = 111
        '
        'editcylyzplaneyinput
        '
        Me.editcylyzplaneyinput.Location = New System.Drawing.Point(120, 40)
        Me.editcylyzplaneyinput.Name = "editcylyzplaneyinput"
        Me.editcylyzplaneyinput.Size = New System.Drawing.Size(48, 20)
        Me.editcylyzplaneyinput.TabIndex = 87
        Me.editcylyzplaneyinput.Text = "2"
        Me.editcylyzplaneyinput.Visible = False
        '
        'Label215
        '
        Me.Label215.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label215.Location = New System.Drawing.Point(8, 40)
        Me.Label215.Name = "Label215"
        Me.Label215.Size = New System.Drawing.Size(96, 24)
        Me.Label215.TabIndex = 0
        Me.Label215.Text = "Start Y"
        '
        'editcylyzplanerunit
        '
        Me.editcylyzplanerunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editcylyzplanerunit.ItemHeight = 13
        Me.editcylyzplanerunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editcylyzplanerunit.Location = New System.Drawing.Point(176, 8)
        Me.editcylyzplanerunit.Name = "editcylyzplanerunit"
        Me.editcylyzplanerunit.Size = New System.Drawing.Size(48, 21)
        Me.editcylyzplanerunit.TabIndex = 109
        '
        'editcylyzplanerinput
        '
        Me.editcylyzplanerinput.Location = New System.Drawing.Point(120, 8)
        Me.editcylyzplanerinput.Name = "editcylyzplanerinput"
        Me.editcylyzplanerinput.Size = New System.Drawing.Size(48, 20)
        Me.editcylyzplanerinput.TabIndex = 84
        Me.editcylyzplanerinput.Text = "1"
        Me.editcylyzplanerinput.Visible = False
        '
        'Label216
        '
        Me.Label216.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label216.Location = New System.Drawing.Point(8, 8)
        Me.Label216.Name = "Label216"
        Me.Label216.Size = New System.Drawing.Size(96, 24)
        Me.Label216.TabIndex = 0
        Me.Label216.Text = "Diameter"
        '
        'editcylyzplanezunit
        '
        Me.editcylyzplanezunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editcylyzplanezunit.ItemHeight = 13
        Me.editcylyzplanezunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editcylyzplanezunit.Location = New System.Drawing.Point(176, 72)
        Me.editcylyzplanezunit.Name = "editcylyzplanezunit"
        Me.editcylyzplanezunit.Size = New System.Drawing.Size(48, 21)
        Me.editcylyzplanezunit.TabIndex = 113
        '
        'editcylyzplanezinput
        '
        Me.editcylyzplanezinput.Location = New System.Drawing.Point(120, 72)
        Me.editcylyzplanezinput.Name = "editcylyzplanezinput"
        Me.editcylyzplanezinput.Size = New System.Drawing.Size(48, 20)
        Me.editcylyzplanezinput.TabIndex = 112
        Me.editcylyzplanezinput.Text = "2"
        '
        'Label217
        '
        Me.Label217.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label217.Location = New System.Drawing.Point(8, 72)
        Me.Label217.Name = "Label217"
        Me.Label217.Size = New System.Drawing.Size(96, 24)
        Me.Label217.TabIndex = 0
        Me.Label217.Text = "Z Center"
        '
        'editcylyzplanexunit
        '
        Me.editcylyzplanexunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editcylyzplanexunit.ItemHeight = 13
        Me.editcylyzplanexunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editcylyzplanexunit.Location = New System.Drawing.Point(176, 104)
        Me.editcylyzplanexunit.Name = "editcylyzplanexunit"
        Me.editcylyzplanexunit.Size = New System.Drawing.Size(48, 21)
        Me.editcylyzplanexunit.TabIndex = 115
        '
        'editcylyzplanexinput
        '
        Me.editcylyzplanexinput.Location = New System.Drawing.Point(120, 104)
        Me.editcylyzplanexinput.Name = "editcylyzplanexinput"
        Me.editcylyzplanexinput.Size = New System.Drawing.Size(48, 20)
        Me.editcylyzplanexinput.TabIndex = 114
        Me.editcylyzplanexinput.Text = "2"
        '
        'Label218
        '
        Me.Label218.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label218.Location = New System.Drawing.Point(8, 104)
        Me.Label218.Name = "Label218"
        Me.Label218.Size = New System.Drawing.Size(96, 24)
        Me.Label218.TabIndex = 0
        Me.Label218.Text = "Start X"
        '
        'editcylyzplanehunit
        '
        Me.editcylyzplanehunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editcylyzplanehunit.ItemHeight = 13
        Me.editcylyzplanehunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editcylyzplanehunit.Location = New System.Drawing.Point(176, 136)
        Me.editcylyzplanehunit.Name = "editcylyzplanehunit"
        Me.editcylyzplanehunit.Size = New System.Drawing.Size(48, 21)
        Me.editcylyzplanehunit.TabIndex = 117
        '
        'editcylyzplanehinput
        '
        Me.editcylyzplanehinput.Location = New System.Drawing.Point(120, 136)
        Me.editcylyzplanehinput.Name = "editcylyzplanehinput"
        Me.editcylyzplanehinput.Size = New System.Drawing.Size(48, 20)
        Me.editcylyzplanehinput.TabIndex = 116
        Me.editcylyzplanehinput.Text = "2"
        '
        'Label219
        '
        Me.Label219.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label219.Location = New System.Drawing.Point(8, 136)
        Me.Label219.Name = "Label219"
        Me.Label219.Size = New System.Drawing.Size(96, 24)
        Me.Label219.TabIndex = 0
        Me.Label219.Text = "Length (X)"
        '
        'editcylxypanel
        '
        Me.editcylxypanel.Controls.Add(Me.editcylxyplaneyinputNew)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplanerinputNew)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplaneyunit)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplaneyinput)
        Me.editcylxypanel.Controls.Add(Me.Label210)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplanerunit)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplanezunit)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplanezinput)
        Me.editcylxypanel.Controls.Add(Me.Label212)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplanexunit)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplanexinput)
        Me.editcylxypanel.Controls.Add(Me.Label213)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplanehunit)
        Me.editcylxypanel.Controls.Add(Me.Label214)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplanehinput)
        Me.editcylxypanel.Controls.Add(Me.editcylxyplanerinput)
        Me.editcylxypanel.Controls.Add(Me.Label211)
        Me.editcylxypanel.Location = New System.Drawing.Point(0, 72)
        Me.editcylxypanel.Name = "editcylxypanel"
        Me.editcylxypanel.Size = New System.Drawing.Size(232, 168)
        Me.editcylxypanel.TabIndex = 0
        '
        'editcylxyplaneyinputNew
        '
        Me.editcylxyplaneyinputNew.Location = New System.Drawing.Point(120, 72)
        Me.editcylxyplaneyinputNew.Name = "editcylxyplaneyinputNew"
        Me.editcylxyplaneyinputNew.Size = New System.Drawing.Size(48, 20)
        Me.editcylxyplaneyinputNew.TabIndex = 190
        Me.editcylxyplaneyinputNew.Text = "2"
        '
        'editcylxyplanerinputNew
        '
        Me.editcylxyplanerinputNew.Location = New System.Drawing.Point(120, 8)
        Me.editcylxyplanerinputNew.Name = "editcylxyplanerinputNew"
        Me.editcylxyplanerinputNew.Size = New System.Drawing.Size(48, 20)
        Me.editcylxyplanerinputNew.TabIndex = 162
        Me.editcylxyplanerinputNew.Text = "1"
        '
        'editcylxyplaneyunit
        '
        Me.editcylxyplaneyunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editcylxyplaneyunit.ItemHeight = 13
        Me.editcylxyplaneyunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editcylxyplaneyunit.Location = New System.Drawing.Point(176, 72)
        Me.editcylxyplaneyunit.Name = "editcylxyplaneyunit"
        Me.editcylxyplaneyunit.Size = New System.Drawing.Size(48, 21)
        Me.editcylxyplaneyunit.TabIndex = 191
        '
        'editcylxyplaneyinput
        '
        Me.editcylxyplaneyinput.Location = New System.Drawing.Point(120, 72)
        Me.editcylxyplaneyinput.Name = "editcylxyplaneyinput"
        Me.editcylxyplaneyinput.Size = New System.Drawing.Size(48, 20)
        Me.editcylxyplaneyinput.TabIndex = 87
        Me.editcylxyplaneyinput.Text = "2"
        Me.editcylxyplaneyinput.Visible = False
        '
        'Label210
        '
        Me.Label210.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label210.Location = New System.Drawing.Point(8, 72)
        Me.Label210.Name = "Label210"
        Me.Label210.Size = New System.Drawing.Size(96, 24)
        Me.Label210.TabIndex = 86
        Me.Label210.Text = "Start Y"
        '
        'editcylxyplanerunit
        '
        Me.editcylxyplanerunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editcylxyplanerunit.ItemHeight = 13
        Me.editcylxyplanerunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editcylxyplanerunit.Location = New System.Drawing.Point(176, 8)
        Me.editcylxyplanerunit.Name = "editcylxyplanerunit"
        Me.editcylxyplanerunit.Size = New System.Drawing.Size(48, 21)
        Me.editcylxyplanerunit.TabIndex = 163
        '
        'editcylxyplanezunit
        '
        Me.editcylxyplanezunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editcylxyplanezunit.ItemHeight = 13
        Me.editcylxyplanezunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editcylxyplanezunit.Location = New System.Drawing.Point(176, 104)
        Me.editcylxyplanezunit.Name = "editcylxyplanezunit"
        Me.editcylxyplanezunit.Size = New System.Drawing.Size(48, 21)
        Me.editcylxyplanezunit.TabIndex = 193
        '
        'editcylxyplanezinput
        '
        Me.editcylxyplanezinput.Location = New System.Drawing.Point(120, 104)
        Me.editcylxyplanezinput.Name = "editcylxyplanezinput"
        Me.editcylxyplanezinput.Size = New System.Drawing.Size(48, 20)
        Me.editcylxyplanezinput.TabIndex = 192
        Me.editcylxyplanezinput.Text = "2"
        '
        'Label212
        '
        Me.Label212.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label212.Location = New System.Drawing.Point(8, 104)
        Me.Label212.Name = "Label212"
        Me.Label212.Size = New System.Drawing.Size(96, 24)
        Me.Label212.TabIndex = 80
        Me.Label212.Text = "Start Z"
        '
        'editcylxyplanexunit
        '
        Me.editcylxyplanexunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editcylxyplanexunit.ItemHeight = 13
        Me.editcylxyplanexunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editcylxyplanexunit.Location = New System.Drawing.Point(176, 40)
        Me.editcylxyplanexunit.Name = "editcylxyplanexunit"
        Me.editcylxyplanexunit.Size = New System.Drawing.Size(48, 21)
        Me.editcylxyplanexunit.TabIndex = 179
        '
        'editcylxyplanexinput
        '
        Me.editcylxyplanexinput.Location = New System.Drawing.Point(120, 40)
        Me.editcylxyplanexinput.Name = "editcylxyplanexinput"
        Me.editcylxyplanexinput.Size = New System.Drawing.Size(48, 20)
        Me.editcylxyplanexinput.TabIndex = 178
        Me.editcylxyplanexinput.Text = "2"
        '
        'Label213
        '
        Me.Label213.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label213.Location = New System.Drawing.Point(8, 40)
        Me.Label213.Name = "Label213"
        Me.Label213.Size = New System.Drawing.Size(96, 24)
        Me.Label213.TabIndex = 77
        Me.Label213.Text = "X Center"
        '
        'editcylxyplanehunit
        '
        Me.editcylxyplanehunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editcylxyplanehunit.ItemHeight = 13
        Me.editcylxyplanehunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editcylxyplanehunit.Location = New System.Drawing.Point(176, 136)
        Me.editcylxyplanehunit.Name = "editcylxyplanehunit"
        Me.editcylxyplanehunit.Size = New System.Drawing.Size(48, 21)
        Me.editcylxyplanehunit.TabIndex = 195
        '
        'Label214
        '
        Me.Label214.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label214.Location = New System.Drawing.Point(8, 136)
        Me.Label214.Name = "Label214"
        Me.Label214.Size = New System.Drawing.Size(96, 24)
        Me.Label214.TabIndex = 0
        Me.Label214.Text = "Length (Z)"
        '
        'editcylxyplanehinput
        '
        Me.editcylxyplanehinput.Location = New System.Drawing.Point(120, 136)
        Me.editcylxyplanehinput.Name = "editcylxyplanehinput"
        Me.editcylxyplanehinput.Size = New System.Drawing.Size(48, 20)
        Me.editcylxyplanehinput.TabIndex = 194
        Me.editcylxyplanehinput.Text = "2"
        '
        'editcylxyplanerinput
        '
        Me.editcylxyplanerinput.Location = New System.Drawing.Point(120, 8)
        Me.editcylxyplanerinput.Name = "editcylxyplanerinput"
        Me.editcylxyplanerinput.Size = New System.Drawing.Size(48, 20)
        Me.editcylxyplanerinput.TabIndex = 84
        Me.editcylxyplanerinput.Text = "1"
        Me.editcylxyplanerinput.Visible = False
        '
        'Label211
        '
        Me.Label211.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label211.Location = New System.Drawing.Point(8, 8)
        Me.Label211.Name = "Label211"
        Me.Label211.Size = New System.Drawing.Size(96, 24)
        Me.Label211.TabIndex = 83
        Me.Label211.Text = "Diameter"
        '
        'editcyVertPanel
        '
        Me.editcyVertPanel.Controls.Add(Me.editBlockRadNew)
        Me.editcyVertPanel.Controls.Add(Me.editBlockYcentNew)
        Me.editcyVertPanel.Controls.Add(Me.Label147)
        Me.editcyVertPanel.Controls.Add(Me.Label149)
        Me.editcyVertPanel.Controls.Add(Me.Label150)
        Me.editcyVertPanel.Controls.Add(Me.Label151)
        Me.editcyVertPanel.Controls.Add(Me.editBlockHgh)
        Me.editcyVertPanel.Controls.Add(Me.editBlockYcent)
        Me.editcyVertPanel.Controls.Add(Me.editBlockZcent)
        Me.editcyVertPanel.Controls.Add(Me.editBlockXcent)
        Me.editcyVertPanel.Controls.Add(Me.editBlockHghCylUnit)
        Me.editcyVertPanel.Controls.Add(Me.editBlockYcentUnit)
        Me.editcyVertPanel.Controls.Add(Me.editBlockZcentUnit)
        Me.editcyVertPanel.Controls.Add(Me.editBlockXcentUnit)
        Me.editcyVertPanel.Controls.Add(Me.editBlockRadUnit)
        Me.editcyVertPanel.Controls.Add(Me.Label148)
        Me.editcyVertPanel.Controls.Add(Me.editBlockRad)
        Me.editcyVertPanel.Location = New System.Drawing.Point(0, 72)
        Me.editcyVertPanel.Name = "editcyVertPanel"
        Me.editcyVertPanel.Size = New System.Drawing.Size(232, 168)
        Me.editcyVertPanel.TabIndex = 0
        '
        'editBlockRadNew
        '
        Me.editBlockRadNew.Location = New System.Drawing.Point(120, 8)
        Me.editBlockRadNew.Name = "editBlockRadNew"
        Me.editBlockRadNew.Size = New System.Drawing.Size(48, 20)
        Me.editBlockRadNew.TabIndex = 97
        Me.editBlockRadNew.Text = "1"
        '
        'editBlockYcentNew
        '
        Me.editBlockYcentNew.Location = New System.Drawing.Point(120, 104)
        Me.editBlockYcentNew.Name = "editBlockYcentNew"
        Me.editBlockYcentNew.Size = New System.Drawing.Size(48, 20)
        Me.editBlockYcentNew.TabIndex = 103
        Me.editBlockYcentNew.Text = "2"
        '
        'Label147
        '
        Me.Label147.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label147.Location = New System.Drawing.Point(8, 104)
        Me.Label147.Name = "Label147"
        Me.Label147.Size = New System.Drawing.Size(96, 24)
        Me.Label147.TabIndex = 86
        Me.Label147.Text = "Start  Y"
        '
        'Label149
        '
        Me.Label149.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label149.Location = New System.Drawing.Point(8, 72)
        Me.Label149.Name = "Label149"
        Me.Label149.Size = New System.Drawing.Size(96, 24)
        Me.Label149.TabIndex = 80
        Me.Label149.Text = "Z Center"
        '
        'Label150
        '
        Me.Label150.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label150.Location = New System.Drawing.Point(8, 40)
        Me.Label150.Name = "Label150"
        Me.Label150.Size = New System.Drawing.Size(96, 24)
        Me.Label150.TabIndex = 77
        Me.Label150.Text = "X Center"
        '
        'Label151
        '
        Me.Label151.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label151.Location = New System.Drawing.Point(8, 136)
        Me.Label151.Name = "Label151"
        Me.Label151.Size = New System.Drawing.Size(96, 24)
        Me.Label151.TabIndex = 74
        Me.Label151.Text = "Height (Y)"
        '
        'editBlockHgh
        '
        Me.editBlockHgh.Location = New System.Drawing.Point(120, 136)
        Me.editBlockHgh.Name = "editBlockHgh"
        Me.editBlockHgh.Size = New System.Drawing.Size(48, 20)
        Me.editBlockHgh.TabIndex = 105
        Me.editBlockHgh.Text = "2"
        '
        'editBlockYcent
        '
        Me.editBlockYcent.Location = New System.Drawing.Point(120, 104)
        Me.editBlockYcent.Name = "editBlockYcent"
        Me.editBlockYcent.Size = New System.Drawing.Size(48, 20)
        Me.editBlockYcent.TabIndex = 87
        Me.editBlockYcent.Text = "2"
        Me.editBlockYcent.Visible = False
        '
        'editBlockZcent
        '
        Me.editBlockZcent.Location = New System.Drawing.Point(120, 72)
        Me.editBlockZcent.Name = "editBlockZcent"
        Me.editBlockZcent.Size = New System.Drawing.Size(48, 20)
        Me.editBlockZcent.TabIndex = 101
        Me.editBlockZcent.Text = "2"
        '
        'editBlockXcent
        '
        Me.editBlockXcent.Location = New System.Drawing.Point(120, 40)
        Me.editBlockXcent.Name = "editBlockXcent"
        Me.editBlockXcent.Size = New System.Drawing.Size(48, 20)
        Me.editBlockXcent.TabIndex = 99
        Me.editBlockXcent.Text = "2"
        '
        'editBlockHghCylUnit
        '
        Me.editBlockHghCylUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockHghCylUnit.ItemHeight = 13
        Me.editBlockHghCylUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockHghCylUnit.Location = New System.Drawing.Point(176, 136)
        Me.editBlockHghCylUnit.Name = "editBlockHghCylUnit"
        Me.editBlockHghCylUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockHghCylUnit.TabIndex = 106
        '
        'editBlockYcentUnit
        '
        Me.editBlockYcentUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockYcentUnit.ItemHeight = 13
        Me.editBlockYcentUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockYcentUnit.Location = New System.Drawing.Point(176, 104)
        Me.editBlockYcentUnit.Name = "editBlockYcentUnit"
        Me.editBlockYcentUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockYcentUnit.TabIndex = 104
        '
        'editBlockZcentUnit
        '
        Me.editBlockZcentUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockZcentUnit.ItemHeight = 13
        Me.editBlockZcentUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockZcentUnit.Location = New System.Drawing.Point(176, 72)
        Me.editBlockZcentUnit.Name = "editBlockZcentUnit"
        Me.editBlockZcentUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockZcentUnit.TabIndex = 102
        '
        'editBlockXcentUnit
        '
        Me.editBlockXcentUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockXcentUnit.ItemHeight = 13
        Me.editBlockXcentUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockXcentUnit.Location = New System.Drawing.Point(176, 40)
        Me.editBlockXcentUnit.Name = "editBlockXcentUnit"
        Me.editBlockXcentUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockXcentUnit.TabIndex = 100
        '
        'editBlockRadUnit
        '
        Me.editBlockRadUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockRadUnit.ItemHeight = 13
        Me.editBlockRadUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockRadUnit.Location = New System.Drawing.Point(176, 8)
        Me.editBlockRadUnit.Name = "editBlockRadUnit"
        Me.editBlockRadUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockRadUnit.TabIndex = 98
        '
        'Label148
        '
        Me.Label148.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label148.Location = New System.Drawing.Point(8, 8)
        Me.Label148.Name = "Label148"
        Me.Label148.Size = New System.Drawing.Size(96, 24)
        Me.Label148.TabIndex = 83
        Me.Label148.Text = "Diameter"
        '
        'editBlockRad
        '
        Me.editBlockRad.Location = New System.Drawing.Point(120, 8)
        Me.editBlockRad.Name = "editBlockRad"
        Me.editBlockRad.Size = New System.Drawing.Size(48, 20)
        Me.editBlockRad.TabIndex = 84
        Me.editBlockRad.Text = "1"
        Me.editBlockRad.Visible = False
        '
        'polyPanel
        '
        Me.polyPanel.Controls.Add(Me.GroupBox1)
        Me.polyPanel.Controls.Add(Me.editblockirregPanel)
        Me.polyPanel.Controls.Add(Me.editBlockRegPanel)
        Me.polyPanel.Location = New System.Drawing.Point(0, 112)
        Me.polyPanel.Name = "polyPanel"
        Me.polyPanel.Size = New System.Drawing.Size(232, 240)
        Me.polyPanel.TabIndex = 65
        Me.polyPanel.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.irregularPoly)
        Me.GroupBox1.Controls.Add(Me.regularPoly)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(216, 40)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'irregularPoly
        '
        Me.irregularPoly.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.irregularPoly.Location = New System.Drawing.Point(136, 16)
        Me.irregularPoly.Name = "irregularPoly"
        Me.irregularPoly.Size = New System.Drawing.Size(72, 16)
        Me.irregularPoly.TabIndex = 1
        Me.irregularPoly.Text = "Irregular"
        '
        'regularPoly
        '
        Me.regularPoly.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.regularPoly.Checked = True
        Me.regularPoly.Location = New System.Drawing.Point(8, 16)
        Me.regularPoly.Name = "regularPoly"
        Me.regularPoly.Size = New System.Drawing.Size(72, 16)
        Me.regularPoly.TabIndex = 0
        Me.regularPoly.TabStop = True
        Me.regularPoly.Text = "Regular"
        '
        'editblockirregPanel
        '
        Me.editblockirregPanel.Controls.Add(Me.editBlockIrregYNew)
        Me.editblockirregPanel.Controls.Add(Me.removeVert)
        Me.editblockirregPanel.Controls.Add(Me.addVert)
        Me.editblockirregPanel.Controls.Add(Me.irregList)
        Me.editblockirregPanel.Controls.Add(Me.editBlockIrregZUnit)
        Me.editblockirregPanel.Controls.Add(Me.editBlockIrregZ)
        Me.editblockirregPanel.Controls.Add(Me.editBlockIrregYUnit)
        Me.editblockirregPanel.Controls.Add(Me.editBlockIrregY)
        Me.editblockirregPanel.Controls.Add(Me.editBlockIrregXUnit)
        Me.editblockirregPanel.Controls.Add(Me.editBlockIrregX)
        Me.editblockirregPanel.Controls.Add(Me.editBlockIrregHghUnit)
        Me.editblockirregPanel.Controls.Add(Me.editBlockIrregHgh)
        Me.editblockirregPanel.Controls.Add(Me.Label160)
        Me.editblockirregPanel.Controls.Add(Me.Label159)
        Me.editblockirregPanel.Controls.Add(Me.Label158)
        Me.editblockirregPanel.Controls.Add(Me.Label157)
        Me.editblockirregPanel.Location = New System.Drawing.Point(0, 40)
        Me.editblockirregPanel.Name = "editblockirregPanel"
        Me.editblockirregPanel.Size = New System.Drawing.Size(232, 200)
        Me.editblockirregPanel.TabIndex = 2
        Me.editblockirregPanel.Visible = False
        '
        'editBlockIrregYNew
        '
        Me.editBlockIrregYNew.Location = New System.Drawing.Point(120, 88)
        Me.editBlockIrregYNew.Name = "editBlockIrregYNew"
        Me.editBlockIrregYNew.Size = New System.Drawing.Size(48, 20)
        Me.editBlockIrregYNew.TabIndex = 84
        Me.editBlockIrregYNew.Text = "3"
        '
        'removeVert
        '
        Me.removeVert.Location = New System.Drawing.Point(120, 168)
        Me.removeVert.Name = "removeVert"
        Me.removeVert.Size = New System.Drawing.Size(104, 24)
        Me.removeVert.TabIndex = 83
        Me.removeVert.Text = "Remove Vertex"
        '
        'addVert
        '
        Me.addVert.Location = New System.Drawing.Point(8, 168)
        Me.addVert.Name = "addVert"
        Me.addVert.Size = New System.Drawing.Size(96, 24)
        Me.addVert.TabIndex = 82
        Me.addVert.Text = "Add Vertex"
        '
        'irregList
        '
        Me.irregList.BackColor = System.Drawing.SystemColors.Control
        Me.irregList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.irregList.IntegralHeight = False
        Me.irregList.Items.AddRange(New Object() {"Vertex.1", "Vertex.2", "Vertex.3"})
        Me.irregList.Location = New System.Drawing.Point(8, 8)
        Me.irregList.Name = "irregList"
        Me.irregList.ScrollAlwaysVisible = True
        Me.irregList.Size = New System.Drawing.Size(216, 48)
        Me.irregList.TabIndex = 81
        '
        'editBlockIrregZUnit
        '
        Me.editBlockIrregZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockIrregZUnit.ItemHeight = 13
        Me.editBlockIrregZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockIrregZUnit.Location = New System.Drawing.Point(176, 112)
        Me.editBlockIrregZUnit.Name = "editBlockIrregZUnit"
        Me.editBlockIrregZUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockIrregZUnit.TabIndex = 80
        '
        'editBlockIrregZ
        '
        Me.editBlockIrregZ.Location = New System.Drawing.Point(120, 112)
        Me.editBlockIrregZ.Name = "editBlockIrregZ"
        Me.editBlockIrregZ.Size = New System.Drawing.Size(48, 20)
        Me.editBlockIrregZ.TabIndex = 79
        Me.editBlockIrregZ.Text = "3"
        '
        'editBlockIrregYUnit
        '
        Me.editBlockIrregYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockIrregYUnit.ItemHeight = 13
        Me.editBlockIrregYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockIrregYUnit.Location = New System.Drawing.Point(176, 88)
        Me.editBlockIrregYUnit.Name = "editBlockIrregYUnit"
        Me.editBlockIrregYUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockIrregYUnit.TabIndex = 78
        '
        'editBlockIrregY
        '
        Me.editBlockIrregY.Location = New System.Drawing.Point(120, 88)
        Me.editBlockIrregY.Name = "editBlockIrregY"
        Me.editBlockIrregY.Size = New System.Drawing.Size(48, 20)
        Me.editBlockIrregY.TabIndex = 77
        Me.editBlockIrregY.Text = "3"
        Me.editBlockIrregY.Visible = False
        '
        'editBlockIrregXUnit
        '
        Me.editBlockIrregXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockIrregXUnit.ItemHeight = 13
        Me.editBlockIrregXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockIrregXUnit.Location = New System.Drawing.Point(176, 64)
        Me.editBlockIrregXUnit.Name = "editBlockIrregXUnit"
        Me.editBlockIrregXUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockIrregXUnit.TabIndex = 76
        '
        'editBlockIrregX
        '
        Me.editBlockIrregX.Location = New System.Drawing.Point(120, 64)
        Me.editBlockIrregX.Name = "editBlockIrregX"
        Me.editBlockIrregX.Size = New System.Drawing.Size(48, 20)
        Me.editBlockIrregX.TabIndex = 75
        Me.editBlockIrregX.Text = "3"
        '
        'editBlockIrregHghUnit
        '
        Me.editBlockIrregHghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockIrregHghUnit.ItemHeight = 13
        Me.editBlockIrregHghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockIrregHghUnit.Location = New System.Drawing.Point(176, 136)
        Me.editBlockIrregHghUnit.Name = "editBlockIrregHghUnit"
        Me.editBlockIrregHghUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockIrregHghUnit.TabIndex = 73
        '
        'editBlockIrregHgh
        '
        Me.editBlockIrregHgh.Location = New System.Drawing.Point(120, 136)
        Me.editBlockIrregHgh.Name = "editBlockIrregHgh"
        Me.editBlockIrregHgh.Size = New System.Drawing.Size(48, 20)
        Me.editBlockIrregHgh.TabIndex = 72
        Me.editBlockIrregHgh.Text = "3"
        '
        'Label160
        '
        Me.Label160.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label160.Location = New System.Drawing.Point(8, 136)
        Me.Label160.Name = "Label160"
        Me.Label160.Size = New System.Drawing.Size(96, 24)
        Me.Label160.TabIndex = 64
        Me.Label160.Text = "Height (Y)"
        '
        'Label159
        '
        Me.Label159.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label159.Location = New System.Drawing.Point(8, 112)
        Me.Label159.Name = "Label159"
        Me.Label159.Size = New System.Drawing.Size(96, 16)
        Me.Label159.TabIndex = 63
        Me.Label159.Text = "Z"
        '
        'Label158
        '
        Me.Label158.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label158.Location = New System.Drawing.Point(8, 88)
        Me.Label158.Name = "Label158"
        Me.Label158.Size = New System.Drawing.Size(96, 16)
        Me.Label158.TabIndex = 62
        Me.Label158.Text = "Y"
        '
        'Label157
        '
        Me.Label157.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label157.Location = New System.Drawing.Point(8, 64)
        Me.Label157.Name = "Label157"
        Me.Label157.Size = New System.Drawing.Size(96, 16)
        Me.Label157.TabIndex = 61
        Me.Label157.Text = "X"
        '
        'editBlockRegPanel
        '
        Me.editBlockRegPanel.Controls.Add(Me.editBlockstartYNew)
        Me.editBlockRegPanel.Controls.Add(Me.editblockreglenunit)
        Me.editBlockRegPanel.Controls.Add(Me.editblockreglen)
        Me.editBlockRegPanel.Controls.Add(Me.Label155)
        Me.editBlockRegPanel.Controls.Add(Me.editBlockHghregUnit)
        Me.editBlockRegPanel.Controls.Add(Me.editBlockSZUnit)
        Me.editBlockRegPanel.Controls.Add(Me.editBlockSYUnit)
        Me.editBlockRegPanel.Controls.Add(Me.editBlockSXUnit)
        Me.editBlockRegPanel.Controls.Add(Me.editblockReghgh)
        Me.editBlockRegPanel.Controls.Add(Me.editBlockstartZ)
        Me.editBlockRegPanel.Controls.Add(Me.editBlockstartY)
        Me.editBlockRegPanel.Controls.Add(Me.editblockstartX)
        Me.editBlockRegPanel.Controls.Add(Me.editBlocknumSides)
        Me.editBlockRegPanel.Controls.Add(Me.Label154)
        Me.editBlockRegPanel.Controls.Add(Me.Label153)
        Me.editBlockRegPanel.Controls.Add(Me.Label152)
        Me.editBlockRegPanel.Controls.Add(Me.Label65)
        Me.editBlockRegPanel.Controls.Add(Me.Label6)
        Me.editBlockRegPanel.Location = New System.Drawing.Point(0, 40)
        Me.editBlockRegPanel.Name = "editBlockRegPanel"
        Me.editBlockRegPanel.Size = New System.Drawing.Size(232, 200)
        Me.editBlockRegPanel.TabIndex = 1
        '
        'editBlockstartYNew
        '
        Me.editBlockstartYNew.Location = New System.Drawing.Point(120, 72)
        Me.editBlockstartYNew.Name = "editBlockstartYNew"
        Me.editBlockstartYNew.Size = New System.Drawing.Size(48, 20)
        Me.editBlockstartYNew.TabIndex = 78
        Me.editBlockstartYNew.Text = "3"
        '
        'editblockreglenunit
        '
        Me.editblockreglenunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editblockreglenunit.ItemHeight = 13
        Me.editblockreglenunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editblockreglenunit.Location = New System.Drawing.Point(176, 136)
        Me.editblockreglenunit.Name = "editblockreglenunit"
        Me.editblockreglenunit.Size = New System.Drawing.Size(48, 21)
        Me.editblockreglenunit.TabIndex = 77
        '
        'editblockreglen
        '
        Me.editblockreglen.Location = New System.Drawing.Point(120, 136)
        Me.editblockreglen.Name = "editblockreglen"
        Me.editblockreglen.Size = New System.Drawing.Size(48, 20)
        Me.editblockreglen.TabIndex = 76
        Me.editblockreglen.Text = "2"
        '
        'Label155
        '
        Me.Label155.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label155.Location = New System.Drawing.Point(8, 136)
        Me.Label155.Name = "Label155"
        Me.Label155.Size = New System.Drawing.Size(96, 24)
        Me.Label155.TabIndex = 75
        Me.Label155.Text = "Length (X)"
        '
        'editBlockHghregUnit
        '
        Me.editBlockHghregUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockHghregUnit.ItemHeight = 13
        Me.editBlockHghregUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockHghregUnit.Location = New System.Drawing.Point(176, 168)
        Me.editBlockHghregUnit.Name = "editBlockHghregUnit"
        Me.editBlockHghregUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockHghregUnit.TabIndex = 74
        '
        'editBlockSZUnit
        '
        Me.editBlockSZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockSZUnit.ItemHeight = 13
        Me.editBlockSZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockSZUnit.Location = New System.Drawing.Point(176, 104)
        Me.editBlockSZUnit.Name = "editBlockSZUnit"
        Me.editBlockSZUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockSZUnit.TabIndex = 73
        '
        'editBlockSYUnit
        '
        Me.editBlockSYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockSYUnit.ItemHeight = 13
        Me.editBlockSYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockSYUnit.Location = New System.Drawing.Point(176, 72)
        Me.editBlockSYUnit.Name = "editBlockSYUnit"
        Me.editBlockSYUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockSYUnit.TabIndex = 72
        '
        'editBlockSXUnit
        '
        Me.editBlockSXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockSXUnit.ItemHeight = 13
        Me.editBlockSXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockSXUnit.Location = New System.Drawing.Point(176, 40)
        Me.editBlockSXUnit.Name = "editBlockSXUnit"
        Me.editBlockSXUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockSXUnit.TabIndex = 71
        '
        'editblockReghgh
        '
        Me.editblockReghgh.Location = New System.Drawing.Point(120, 168)
        Me.editblockReghgh.Name = "editblockReghgh"
        Me.editblockReghgh.Size = New System.Drawing.Size(48, 20)
        Me.editblockReghgh.TabIndex = 48
        Me.editblockReghgh.Text = "3"
        '
        'editBlockstartZ
        '
        Me.editBlockstartZ.Location = New System.Drawing.Point(120, 104)
        Me.editBlockstartZ.Name = "editBlockstartZ"
        Me.editBlockstartZ.Size = New System.Drawing.Size(48, 20)
        Me.editBlockstartZ.TabIndex = 47
        Me.editBlockstartZ.Text = "3"
        '
        'editBlockstartY
        '
        Me.editBlockstartY.Location = New System.Drawing.Point(120, 72)
        Me.editBlockstartY.Name = "editBlockstartY"
        Me.editBlockstartY.Size = New System.Drawing.Size(48, 20)
        Me.editBlockstartY.TabIndex = 46
        Me.editBlockstartY.Text = "3"
        Me.editBlockstartY.Visible = False
        '
        'editblockstartX
        '
        Me.editblockstartX.Location = New System.Drawing.Point(120, 40)
        Me.editblockstartX.Name = "editblockstartX"
        Me.editblockstartX.Size = New System.Drawing.Size(48, 20)
        Me.editblockstartX.TabIndex = 45
        Me.editblockstartX.Text = "3"
        '
        'editBlocknumSides
        '
        Me.editBlocknumSides.Location = New System.Drawing.Point(120, 8)
        Me.editBlocknumSides.Name = "editBlocknumSides"
        Me.editBlocknumSides.Size = New System.Drawing.Size(104, 20)
        Me.editBlocknumSides.TabIndex = 44
        Me.editBlocknumSides.Text = "5"
        '
        'Label154
        '
        Me.Label154.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label154.Location = New System.Drawing.Point(8, 168)
        Me.Label154.Name = "Label154"
        Me.Label154.Size = New System.Drawing.Size(96, 24)
        Me.Label154.TabIndex = 41
        Me.Label154.Text = "Height (Y)"
        '
        'Label153
        '
        Me.Label153.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label153.Location = New System.Drawing.Point(8, 104)
        Me.Label153.Name = "Label153"
        Me.Label153.Size = New System.Drawing.Size(96, 24)
        Me.Label153.TabIndex = 40
        Me.Label153.Text = "Start Z"
        '
        'Label152
        '
        Me.Label152.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label152.Location = New System.Drawing.Point(8, 72)
        Me.Label152.Name = "Label152"
        Me.Label152.Size = New System.Drawing.Size(96, 24)
        Me.Label152.TabIndex = 39
        Me.Label152.Text = "Start Y"
        '
        'Label65
        '
        Me.Label65.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label65.Location = New System.Drawing.Point(8, 40)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(96, 24)
        Me.Label65.TabIndex = 38
        Me.Label65.Text = "Start X"
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 24)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "No. of Sides"
        '
        'editblockCubPanel
        '
        Me.editblockCubPanel.Controls.Add(Me.editBlockYDistUnit)
        Me.editblockCubPanel.Controls.Add(Me.editblockZDistUnit)
        Me.editblockCubPanel.Controls.Add(Me.editblockXDistUnit)
        Me.editblockCubPanel.Controls.Add(Me.editblockHghUnit)
        Me.editblockCubPanel.Controls.Add(Me.editblockZDistInput)
        Me.editblockCubPanel.Controls.Add(Me.editblockXDistInput)
        Me.editblockCubPanel.Controls.Add(Me.editblockHghInput)
        Me.editblockCubPanel.Controls.Add(Me.Label77)
        Me.editblockCubPanel.Controls.Add(Me.Label78)
        Me.editblockCubPanel.Controls.Add(Me.Label79)
        Me.editblockCubPanel.Controls.Add(Me.editblockWidUnit)
        Me.editblockCubPanel.Controls.Add(Me.editblockWidInput)
        Me.editblockCubPanel.Controls.Add(Me.editblockLenInput)
        Me.editblockCubPanel.Controls.Add(Me.Label80)
        Me.editblockCubPanel.Controls.Add(Me.Label81)
        Me.editblockCubPanel.Controls.Add(Me.editblockLenUnit)
        Me.editblockCubPanel.Controls.Add(Me.editBlockYDistInputNew)
        Me.editblockCubPanel.Controls.Add(Me.editBlockYDistInput)
        Me.editblockCubPanel.Controls.Add(Me.Label146)
        Me.editblockCubPanel.Location = New System.Drawing.Point(0, 112)
        Me.editblockCubPanel.Name = "editblockCubPanel"
        Me.editblockCubPanel.Size = New System.Drawing.Size(232, 240)
        Me.editblockCubPanel.TabIndex = 0
        '
        'editBlockYDistUnit
        '
        Me.editBlockYDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockYDistUnit.ItemHeight = 13
        Me.editBlockYDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editBlockYDistUnit.Location = New System.Drawing.Point(176, 72)
        Me.editBlockYDistUnit.Name = "editBlockYDistUnit"
        Me.editBlockYDistUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockYDistUnit.TabIndex = 51
        '
        'editblockZDistUnit
        '
        Me.editblockZDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editblockZDistUnit.ItemHeight = 13
        Me.editblockZDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editblockZDistUnit.Location = New System.Drawing.Point(176, 40)
        Me.editblockZDistUnit.Name = "editblockZDistUnit"
        Me.editblockZDistUnit.Size = New System.Drawing.Size(48, 21)
        Me.editblockZDistUnit.TabIndex = 49
        '
        'editblockXDistUnit
        '
        Me.editblockXDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editblockXDistUnit.ItemHeight = 13
        Me.editblockXDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editblockXDistUnit.Location = New System.Drawing.Point(176, 8)
        Me.editblockXDistUnit.Name = "editblockXDistUnit"
        Me.editblockXDistUnit.Size = New System.Drawing.Size(48, 21)
        Me.editblockXDistUnit.TabIndex = 47
        '
        'editblockHghUnit
        '
        Me.editblockHghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editblockHghUnit.ItemHeight = 13
        Me.editblockHghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editblockHghUnit.Location = New System.Drawing.Point(176, 168)
        Me.editblockHghUnit.Name = "editblockHghUnit"
        Me.editblockHghUnit.Size = New System.Drawing.Size(48, 21)
        Me.editblockHghUnit.TabIndex = 57
        '
        'editblockZDistInput
        '
        Me.editblockZDistInput.Location = New System.Drawing.Point(120, 40)
        Me.editblockZDistInput.Name = "editblockZDistInput"
        Me.editblockZDistInput.Size = New System.Drawing.Size(48, 20)
        Me.editblockZDistInput.TabIndex = 48
        Me.editblockZDistInput.Text = "0"
        '
        'editblockXDistInput
        '
        Me.editblockXDistInput.Location = New System.Drawing.Point(120, 8)
        Me.editblockXDistInput.Name = "editblockXDistInput"
        Me.editblockXDistInput.Size = New System.Drawing.Size(48, 20)
        Me.editblockXDistInput.TabIndex = 46
        Me.editblockXDistInput.Text = "0"
        '
        'editblockHghInput
        '
        Me.editblockHghInput.Location = New System.Drawing.Point(120, 168)
        Me.editblockHghInput.Name = "editblockHghInput"
        Me.editblockHghInput.Size = New System.Drawing.Size(48, 20)
        Me.editblockHghInput.TabIndex = 56
        Me.editblockHghInput.Text = "6"
        '
        'Label77
        '
        Me.Label77.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label77.Location = New System.Drawing.Point(8, 40)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(96, 24)
        Me.Label77.TabIndex = 71
        Me.Label77.Text = "Start Z"
        '
        'Label78
        '
        Me.Label78.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label78.Location = New System.Drawing.Point(8, 8)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(96, 24)
        Me.Label78.TabIndex = 70
        Me.Label78.Text = "Start X"
        '
        'Label79
        '
        Me.Label79.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label79.Location = New System.Drawing.Point(8, 168)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(96, 24)
        Me.Label79.TabIndex = 69
        Me.Label79.Text = "Height (Y)"
        '
        'editblockWidUnit
        '
        Me.editblockWidUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editblockWidUnit.ItemHeight = 13
        Me.editblockWidUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editblockWidUnit.Location = New System.Drawing.Point(176, 136)
        Me.editblockWidUnit.Name = "editblockWidUnit"
        Me.editblockWidUnit.Size = New System.Drawing.Size(48, 21)
        Me.editblockWidUnit.TabIndex = 55
        '
        'editblockWidInput
        '
        Me.editblockWidInput.Location = New System.Drawing.Point(120, 136)
        Me.editblockWidInput.Name = "editblockWidInput"
        Me.editblockWidInput.Size = New System.Drawing.Size(48, 20)
        Me.editblockWidInput.TabIndex = 54
        Me.editblockWidInput.Text = "3"
        '
        'editblockLenInput
        '
        Me.editblockLenInput.Location = New System.Drawing.Point(120, 104)
        Me.editblockLenInput.Name = "editblockLenInput"
        Me.editblockLenInput.Size = New System.Drawing.Size(48, 20)
        Me.editblockLenInput.TabIndex = 52
        Me.editblockLenInput.Text = "2"
        '
        'Label80
        '
        Me.Label80.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label80.Location = New System.Drawing.Point(8, 136)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(96, 24)
        Me.Label80.TabIndex = 65
        Me.Label80.Text = "Width (Z)"
        '
        'Label81
        '
        Me.Label81.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label81.Location = New System.Drawing.Point(8, 104)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(96, 24)
        Me.Label81.TabIndex = 64
        Me.Label81.Text = "Length (X)"
        '
        'editblockLenUnit
        '
        Me.editblockLenUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editblockLenUnit.ItemHeight = 13
        Me.editblockLenUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editblockLenUnit.Location = New System.Drawing.Point(176, 104)
        Me.editblockLenUnit.Name = "editblockLenUnit"
        Me.editblockLenUnit.Size = New System.Drawing.Size(48, 21)
        Me.editblockLenUnit.TabIndex = 53
        '
        'editBlockYDistInputNew
        '
        Me.editBlockYDistInputNew.Location = New System.Drawing.Point(120, 72)
        Me.editBlockYDistInputNew.Name = "editBlockYDistInputNew"
        Me.editBlockYDistInputNew.Size = New System.Drawing.Size(48, 20)
        Me.editBlockYDistInputNew.TabIndex = 50
        Me.editBlockYDistInputNew.Text = "0"
        '
        'editBlockYDistInput
        '
        Me.editBlockYDistInput.Location = New System.Drawing.Point(120, 72)
        Me.editBlockYDistInput.Name = "editBlockYDistInput"
        Me.editBlockYDistInput.Size = New System.Drawing.Size(48, 20)
        Me.editBlockYDistInput.TabIndex = 79
        Me.editBlockYDistInput.Text = "0"
        Me.editBlockYDistInput.Visible = False
        '
        'Label146
        '
        Me.Label146.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label146.Location = New System.Drawing.Point(8, 72)
        Me.Label146.Name = "Label146"
        Me.Label146.Size = New System.Drawing.Size(96, 24)
        Me.Label146.TabIndex = 78
        Me.Label146.Text = "Start Y"
        '
        'editblockFlow
        '
        Me.editblockFlow.Controls.Add(Me.editblockflowRateUnit)
        Me.editblockFlow.Controls.Add(Me.editblockflowRate)
        Me.editblockFlow.Controls.Add(Me.Label327)
        Me.editblockFlow.Controls.Add(Me.editBlockHeatGenUnit)
        Me.editblockFlow.Controls.Add(Me.editblockheatgenInput)
        Me.editblockFlow.Controls.Add(Me.Label83)
        Me.editblockFlow.Controls.Add(Me.editdummyBlockName)
        Me.editblockFlow.Controls.Add(Me.Label84)
        Me.editblockFlow.Location = New System.Drawing.Point(4, 22)
        Me.editblockFlow.Name = "editblockFlow"
        Me.editblockFlow.Size = New System.Drawing.Size(232, 486)
        Me.editblockFlow.TabIndex = 1
        Me.editblockFlow.Text = "Specifications"
        Me.editblockFlow.Visible = False
        '
        'editblockflowRateUnit
        '
        Me.editblockflowRateUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editblockflowRateUnit.Items.AddRange(New Object() {"CFM", "m3/sec"})
        Me.editblockflowRateUnit.Location = New System.Drawing.Point(176, 48)
        Me.editblockflowRateUnit.Name = "editblockflowRateUnit"
        Me.editblockflowRateUnit.Size = New System.Drawing.Size(48, 21)
        Me.editblockflowRateUnit.TabIndex = 51
        '
        'editblockflowRate
        '
        Me.editblockflowRate.Location = New System.Drawing.Point(112, 48)
        Me.editblockflowRate.Name = "editblockflowRate"
        Me.editblockflowRate.Size = New System.Drawing.Size(56, 20)
        Me.editblockflowRate.TabIndex = 50
        Me.editblockflowRate.Text = "0"
        '
        'Label327
        '
        Me.Label327.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label327.Location = New System.Drawing.Point(8, 48)
        Me.Label327.Name = "Label327"
        Me.Label327.Size = New System.Drawing.Size(96, 24)
        Me.Label327.TabIndex = 49
        Me.Label327.Text = "Flow Rate"
        '
        'editBlockHeatGenUnit
        '
        Me.editBlockHeatGenUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockHeatGenUnit.Items.AddRange(New Object() {"kW", "W", "lbf-ft/s", "hp", "Btu/h", "erg/s"})
        Me.editBlockHeatGenUnit.Location = New System.Drawing.Point(176, 16)
        Me.editBlockHeatGenUnit.Name = "editBlockHeatGenUnit"
        Me.editBlockHeatGenUnit.Size = New System.Drawing.Size(48, 21)
        Me.editBlockHeatGenUnit.TabIndex = 48
        '
        'editblockheatgenInput
        '
        Me.editblockheatgenInput.Location = New System.Drawing.Point(112, 16)
        Me.editblockheatgenInput.Name = "editblockheatgenInput"
        Me.editblockheatgenInput.Size = New System.Drawing.Size(56, 20)
        Me.editblockheatgenInput.TabIndex = 47
        Me.editblockheatgenInput.Text = "0"
        '
        'Label83
        '
        Me.Label83.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label83.Location = New System.Drawing.Point(8, 16)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(96, 24)
        Me.Label83.TabIndex = 46
        Me.Label83.Text = "Heat Load"
        '
        'editdummyBlockName
        '
        Me.editdummyBlockName.Location = New System.Drawing.Point(112, 16)
        Me.editdummyBlockName.Name = "editdummyBlockName"
        Me.editdummyBlockName.Size = New System.Drawing.Size(112, 20)
        Me.editdummyBlockName.TabIndex = 45
        Me.editdummyBlockName.Text = "Block-0"
        Me.editdummyBlockName.Visible = False
        '
        'Label84
        '
        Me.Label84.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label84.Location = New System.Drawing.Point(8, 16)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(96, 24)
        Me.Label84.TabIndex = 44
        Me.Label84.Text = "Block Name"
        '
        'editBlockDisplay
        '
        Me.editBlockDisplay.Controls.Add(Me.Panel28)
        Me.editBlockDisplay.Controls.Add(Me.Panel29)
        Me.editBlockDisplay.Controls.Add(Me.editBlockColor)
        Me.editBlockDisplay.Controls.Add(Me.Label132)
        Me.editBlockDisplay.Location = New System.Drawing.Point(4, 22)
        Me.editBlockDisplay.Name = "editBlockDisplay"
        Me.editBlockDisplay.Size = New System.Drawing.Size(232, 486)
        Me.editBlockDisplay.TabIndex = 2
        Me.editBlockDisplay.Text = "Display"
        '
        'Panel28
        '
        Me.Panel28.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel28.Controls.Add(Me.editBlockVisible)
        Me.Panel28.Location = New System.Drawing.Point(8, 136)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(216, 40)
        Me.Panel28.TabIndex = 19
        Me.Panel28.Visible = False
        '
        'editBlockVisible
        '
        Me.editBlockVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editBlockVisible.Checked = True
        Me.editBlockVisible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editBlockVisible.Location = New System.Drawing.Point(32, 8)
        Me.editBlockVisible.Name = "editBlockVisible"
        Me.editBlockVisible.Size = New System.Drawing.Size(144, 24)
        Me.editBlockVisible.TabIndex = 3
        Me.editBlockVisible.Text = "Object Visibility"
        '
        'Panel29
        '
        Me.Panel29.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel29.Controls.Add(Me.editBlockFill)
        Me.Panel29.Location = New System.Drawing.Point(8, 80)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(216, 40)
        Me.Panel29.TabIndex = 18
        Me.Panel29.Visible = False
        '
        'editBlockFill
        '
        Me.editBlockFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editBlockFill.Checked = True
        Me.editBlockFill.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editBlockFill.Location = New System.Drawing.Point(32, 8)
        Me.editBlockFill.Name = "editBlockFill"
        Me.editBlockFill.Size = New System.Drawing.Size(144, 24)
        Me.editBlockFill.TabIndex = 3
        Me.editBlockFill.Text = "Fill Object with Color"
        '
        'editBlockColor
        '
        Me.editBlockColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.editBlockColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editBlockColor.Location = New System.Drawing.Point(176, 24)
        Me.editBlockColor.Name = "editBlockColor"
        Me.editBlockColor.Size = New System.Drawing.Size(48, 32)
        Me.editBlockColor.TabIndex = 17
        '
        'Label132
        '
        Me.Label132.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label132.Location = New System.Drawing.Point(8, 24)
        Me.Label132.Name = "Label132"
        Me.Label132.Size = New System.Drawing.Size(160, 32)
        Me.Label132.TabIndex = 16
        Me.Label132.Text = "Select color by clicking on the color icon at right"
        Me.Label132.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'editTileTabControl
        '
        Me.editTileTabControl.Controls.Add(Me.editTileGeometry)
        Me.editTileTabControl.Controls.Add(Me.editTileFlow)
        Me.editTileTabControl.Controls.Add(Me.editTileDisplay)
        Me.editTileTabControl.Location = New System.Drawing.Point(1, 111)
        Me.editTileTabControl.Name = "editTileTabControl"
        Me.editTileTabControl.SelectedIndex = 0
        Me.editTileTabControl.Size = New System.Drawing.Size(240, 512)
        Me.editTileTabControl.TabIndex = 20
        Me.editTileTabControl.Visible = False
        '
        'editTileGeometry
        '
        Me.editTileGeometry.Controls.Add(Me.editTileNum)
        Me.editTileGeometry.Controls.Add(Me.editTileZDistUnit)
        Me.editTileGeometry.Controls.Add(Me.editTileZDistInput)
        Me.editTileGeometry.Controls.Add(Me.editTileXDistInput)
        Me.editTileGeometry.Controls.Add(Me.Label97)
        Me.editTileGeometry.Controls.Add(Me.Label98)
        Me.editTileGeometry.Controls.Add(Me.Label99)
        Me.editTileGeometry.Controls.Add(Me.editTileXDistUnit)
        Me.editTileGeometry.Controls.Add(Me.editTileAlign)
        Me.editTileGeometry.Controls.Add(Me.Label96)
        Me.editTileGeometry.Controls.Add(Me.editTileName)
        Me.editTileGeometry.Controls.Add(Me.Label100)
        Me.editTileGeometry.Location = New System.Drawing.Point(4, 22)
        Me.editTileGeometry.Name = "editTileGeometry"
        Me.editTileGeometry.Size = New System.Drawing.Size(232, 486)
        Me.editTileGeometry.TabIndex = 0
        Me.editTileGeometry.Text = "Geometry"
        '
        'editTileNum
        '
        Me.editTileNum.Location = New System.Drawing.Point(128, 56)
        Me.editTileNum.Name = "editTileNum"
        Me.editTileNum.Size = New System.Drawing.Size(96, 20)
        Me.editTileNum.TabIndex = 43
        Me.editTileNum.Text = "5"
        '
        'editTileZDistUnit
        '
        Me.editTileZDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editTileZDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editTileZDistUnit.Location = New System.Drawing.Point(180, 128)
        Me.editTileZDistUnit.Name = "editTileZDistUnit"
        Me.editTileZDistUnit.Size = New System.Drawing.Size(48, 21)
        Me.editTileZDistUnit.TabIndex = 47
        '
        'editTileZDistInput
        '
        Me.editTileZDistInput.Location = New System.Drawing.Point(128, 128)
        Me.editTileZDistInput.Name = "editTileZDistInput"
        Me.editTileZDistInput.Size = New System.Drawing.Size(48, 20)
        Me.editTileZDistInput.TabIndex = 46
        Me.editTileZDistInput.Text = "0"
        '
        'editTileXDistInput
        '
        Me.editTileXDistInput.Location = New System.Drawing.Point(128, 88)
        Me.editTileXDistInput.Name = "editTileXDistInput"
        Me.editTileXDistInput.Size = New System.Drawing.Size(48, 20)
        Me.editTileXDistInput.TabIndex = 44
        Me.editTileXDistInput.Text = "0"
        '
        'Label97
        '
        Me.Label97.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label97.Location = New System.Drawing.Point(8, 128)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(112, 24)
        Me.Label97.TabIndex = 38
        Me.Label97.Text = "Start Z"
        '
        'Label98
        '
        Me.Label98.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label98.Location = New System.Drawing.Point(8, 88)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(112, 24)
        Me.Label98.TabIndex = 37
        Me.Label98.Text = "Start X"
        '
        'Label99
        '
        Me.Label99.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label99.Location = New System.Drawing.Point(8, 56)
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(112, 24)
        Me.Label99.TabIndex = 35
        Me.Label99.Text = "Number of Vent Tiles"
        '
        'editTileXDistUnit
        '
        Me.editTileXDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editTileXDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editTileXDistUnit.Location = New System.Drawing.Point(180, 88)
        Me.editTileXDistUnit.Name = "editTileXDistUnit"
        Me.editTileXDistUnit.Size = New System.Drawing.Size(48, 21)
        Me.editTileXDistUnit.TabIndex = 45
        '
        'editTileAlign
        '
        Me.editTileAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editTileAlign.Items.AddRange(New Object() {"X axis", "Z axis"})
        Me.editTileAlign.Location = New System.Drawing.Point(128, 56)
        Me.editTileAlign.Name = "editTileAlign"
        Me.editTileAlign.Size = New System.Drawing.Size(96, 21)
        Me.editTileAlign.TabIndex = 47
        '
        'Label96
        '
        Me.Label96.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label96.Location = New System.Drawing.Point(8, 56)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(112, 12)
        Me.Label96.TabIndex = 46
        Me.Label96.Text = "Alignment Along"
        '
        'editTileName
        '
        Me.editTileName.Location = New System.Drawing.Point(128, 16)
        Me.editTileName.Name = "editTileName"
        Me.editTileName.Size = New System.Drawing.Size(96, 20)
        Me.editTileName.TabIndex = 42
        Me.editTileName.Text = "TileRow-0"
        '
        'Label100
        '
        Me.Label100.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label100.Location = New System.Drawing.Point(8, 16)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(112, 24)
        Me.Label100.TabIndex = 33
        Me.Label100.Text = "Tile Row Name"
        '
        'editTileFlow
        '
        Me.editTileFlow.Controls.Add(Me.grbAdaptiveTile)
        Me.editTileFlow.Controls.Add(Me.editTileModel)
        Me.editTileFlow.Controls.Add(Me.Label301)
        Me.editTileFlow.Controls.Add(Me.editTileMake)
        Me.editTileFlow.Controls.Add(Me.Label259)
        Me.editTileFlow.Controls.Add(Me.GroupBox14)
        Me.editTileFlow.Controls.Add(Me.editTileopenAreaInput)
        Me.editTileFlow.Controls.Add(Me.Label101)
        Me.editTileFlow.Controls.Add(Me.editdummyTileName)
        Me.editTileFlow.Controls.Add(Me.Label102)
        Me.editTileFlow.Controls.Add(Me.editTileOpenAreaUnit)
        Me.editTileFlow.Location = New System.Drawing.Point(4, 22)
        Me.editTileFlow.Name = "editTileFlow"
        Me.editTileFlow.Size = New System.Drawing.Size(232, 486)
        Me.editTileFlow.TabIndex = 1
        Me.editTileFlow.Text = "Specifications"
        Me.editTileFlow.Visible = False
        '
        'grbAdaptiveTile
        '
        Me.grbAdaptiveTile.Controls.Add(Me.cmbSensorHghUnit)
        Me.grbAdaptiveTile.Controls.Add(Me.txtSensorHgh)
        Me.grbAdaptiveTile.Controls.Add(Me.cmbRacksForAdaptive)
        Me.grbAdaptiveTile.Controls.Add(Me.Label338)
        Me.grbAdaptiveTile.Controls.Add(Me.Label337)
        Me.grbAdaptiveTile.Controls.Add(Me.Label333)
        Me.grbAdaptiveTile.Controls.Add(Me.Label330)
        Me.grbAdaptiveTile.Controls.Add(Me.chkAdaptiveTile)
        Me.grbAdaptiveTile.Enabled = False
        Me.grbAdaptiveTile.Location = New System.Drawing.Point(2, 209)
        Me.grbAdaptiveTile.Name = "grbAdaptiveTile"
        Me.grbAdaptiveTile.Size = New System.Drawing.Size(224, 156)
        Me.grbAdaptiveTile.TabIndex = 68
        Me.grbAdaptiveTile.TabStop = False
        '
        'cmbSensorHghUnit
        '
        Me.cmbSensorHghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSensorHghUnit.ItemHeight = 13
        Me.cmbSensorHghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.cmbSensorHghUnit.Location = New System.Drawing.Point(166, 111)
        Me.cmbSensorHghUnit.Name = "cmbSensorHghUnit"
        Me.cmbSensorHghUnit.Size = New System.Drawing.Size(48, 21)
        Me.cmbSensorHghUnit.TabIndex = 110
        '
        'txtSensorHgh
        '
        Me.txtSensorHgh.Location = New System.Drawing.Point(101, 111)
        Me.txtSensorHgh.Name = "txtSensorHgh"
        Me.txtSensorHgh.Size = New System.Drawing.Size(60, 20)
        Me.txtSensorHgh.TabIndex = 6
        Me.txtSensorHgh.Text = "0"
        '
        'cmbRacksForAdaptive
        '
        Me.cmbRacksForAdaptive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRacksForAdaptive.FormattingEnabled = True
        Me.cmbRacksForAdaptive.Location = New System.Drawing.Point(101, 80)
        Me.cmbRacksForAdaptive.Name = "cmbRacksForAdaptive"
        Me.cmbRacksForAdaptive.Size = New System.Drawing.Size(113, 21)
        Me.cmbRacksForAdaptive.TabIndex = 5
        '
        'Label338
        '
        Me.Label338.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label338.Location = New System.Drawing.Point(7, 80)
        Me.Label338.Name = "Label338"
        Me.Label338.Size = New System.Drawing.Size(86, 23)
        Me.Label338.TabIndex = 4
        Me.Label338.Text = "Rack"
        '
        'Label337
        '
        Me.Label337.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label337.Location = New System.Drawing.Point(6, 111)
        Me.Label337.Name = "Label337"
        Me.Label337.Size = New System.Drawing.Size(86, 23)
        Me.Label337.TabIndex = 3
        Me.Label337.Text = "Height"
        '
        'Label333
        '
        Me.Label333.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label333.Location = New System.Drawing.Point(40, 50)
        Me.Label333.Name = "Label333"
        Me.Label333.Size = New System.Drawing.Size(120, 23)
        Me.Label333.TabIndex = 2
        Me.Label333.Text = "Sensor Specifications"
    End Sub
End Class
