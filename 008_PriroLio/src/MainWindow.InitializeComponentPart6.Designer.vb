Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Me.editupdatebttn.Size = New System.Drawing.Size(32, 28)
        Me.editupdatebttn.TabIndex = 4
        '
        'fileNew
        '
        Me.fileNew.Image = CType(resources.GetObject("fileNew.Image"), System.Drawing.Image)
        Me.fileNew.Location = New System.Drawing.Point(0, 0)
        Me.fileNew.Name = "fileNew"
        Me.fileNew.Size = New System.Drawing.Size(32, 28)
        Me.fileNew.TabIndex = 601
        '
        'fileSaveBttn
        '
        Me.fileSaveBttn.Image = CType(resources.GetObject("fileSaveBttn.Image"), System.Drawing.Image)
        Me.fileSaveBttn.Location = New System.Drawing.Point(64, 0)
        Me.fileSaveBttn.Name = "fileSaveBttn"
        Me.fileSaveBttn.Size = New System.Drawing.Size(32, 28)
        Me.fileSaveBttn.TabIndex = 603
        '
        'fileOpenBttn
        '
        Me.fileOpenBttn.Image = CType(resources.GetObject("fileOpenBttn.Image"), System.Drawing.Image)
        Me.fileOpenBttn.Location = New System.Drawing.Point(32, 0)
        Me.fileOpenBttn.Name = "fileOpenBttn"
        Me.fileOpenBttn.Size = New System.Drawing.Size(32, 28)
        Me.fileOpenBttn.TabIndex = 602
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.showtext)
        Me.Panel2.Location = New System.Drawing.Point(0, 704)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(260, 40)
        Me.Panel2.TabIndex = 5
        '
        'showtext
        '
        Me.showtext.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Bold)
        Me.showtext.ForeColor = System.Drawing.Color.Blue
        Me.showtext.Location = New System.Drawing.Point(0, 8)
        Me.showtext.Name = "showtext"
        Me.showtext.Size = New System.Drawing.Size(260, 24)
        Me.showtext.TabIndex = 0
        '
        'editPanel
        '
        Me.editPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.editPanel.Controls.Add(Me.editRoomTabControl)
        Me.editPanel.Controls.Add(Me.editbaffleTabControl)
        Me.editPanel.Controls.Add(Me.editRackTabControl)
        Me.editPanel.Controls.Add(Me.editCrackTabControl)
        Me.editPanel.Controls.Add(Me.editblockTabControl)
        Me.editPanel.Controls.Add(Me.editTileTabControl)
        Me.editPanel.Controls.Add(Me.editSupCoolTabControl)
        Me.editPanel.Controls.Add(Me.editGrilTabcontrol)
        Me.editPanel.Controls.Add(Me.editCableTabcontrol)
        Me.editPanel.Controls.Add(Me.Label70)
        Me.editPanel.Controls.Add(Me.editSaveasDefBttn)
        Me.editPanel.Controls.Add(Me.updateBttn)
        Me.editPanel.Controls.Add(Me.editsubobjInput)
        Me.editPanel.Controls.Add(Me.Label58)
        Me.editPanel.Controls.Add(Me.editobjTypeInput)
        Me.editPanel.Controls.Add(Me.Label59)
        Me.editPanel.Controls.Add(Me.editCopy)
        Me.editPanel.Controls.Add(Me.editDeleteBttn)
        Me.editPanel.Location = New System.Drawing.Point(0, 32)
        Me.editPanel.Name = "editPanel"
        Me.editPanel.Size = New System.Drawing.Size(240, 672)
        Me.editPanel.TabIndex = 9
        Me.editPanel.Visible = False
        '
        'editRoomTabControl
        '
        Me.editRoomTabControl.Controls.Add(Me.editRoomLayout)
        Me.editRoomTabControl.Controls.Add(Me.editroomGeometry)
        Me.editRoomTabControl.Controls.Add(Me.editRoomDisplay)
        Me.editRoomTabControl.Location = New System.Drawing.Point(-1, 112)
        Me.editRoomTabControl.Name = "editRoomTabControl"
        Me.editRoomTabControl.SelectedIndex = 0
        Me.editRoomTabControl.Size = New System.Drawing.Size(240, 512)
        Me.editRoomTabControl.TabIndex = 16
        Me.editRoomTabControl.Visible = False
        '
        'editRoomLayout
        '
        Me.editRoomLayout.Controls.Add(Me.btnTileLekage)
        Me.editRoomLayout.Controls.Add(Me.tilelayoutbutton)
        Me.editRoomLayout.Controls.Add(Me.GroupBox35)
        Me.editRoomLayout.Controls.Add(Me.returnType)
        Me.editRoomLayout.Location = New System.Drawing.Point(4, 22)
        Me.editRoomLayout.Name = "editRoomLayout"
        Me.editRoomLayout.Size = New System.Drawing.Size(232, 486)
        Me.editRoomLayout.TabIndex = 3
        Me.editRoomLayout.Text = "Layout"
        '
        'btnTileLekage
        '
        Me.btnTileLekage.Location = New System.Drawing.Point(2, 283)
        Me.btnTileLekage.Name = "btnTileLekage"
        Me.btnTileLekage.Size = New System.Drawing.Size(228, 24)
        Me.btnTileLekage.TabIndex = 42
        Me.btnTileLekage.Text = "Tile Leakage"
        '
        'tilelayoutbutton
        '
        Me.tilelayoutbutton.Location = New System.Drawing.Point(2, 256)
        Me.tilelayoutbutton.Name = "tilelayoutbutton"
        Me.tilelayoutbutton.Size = New System.Drawing.Size(228, 24)
        Me.tilelayoutbutton.TabIndex = 41
        Me.tilelayoutbutton.Text = "Tile Layout"
        '
        'GroupBox35
        '
        Me.GroupBox35.Controls.Add(Me.editRoomSupplementalCooling)
        Me.GroupBox35.Location = New System.Drawing.Point(0, 192)
        Me.GroupBox35.Name = "GroupBox35"
        Me.GroupBox35.Size = New System.Drawing.Size(232, 48)
        Me.GroupBox35.TabIndex = 34
        Me.GroupBox35.TabStop = False
        '
        'editRoomSupplementalCooling
        '
        Me.editRoomSupplementalCooling.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editRoomSupplementalCooling.Location = New System.Drawing.Point(16, 16)
        Me.editRoomSupplementalCooling.Name = "editRoomSupplementalCooling"
        Me.editRoomSupplementalCooling.Size = New System.Drawing.Size(136, 16)
        Me.editRoomSupplementalCooling.TabIndex = 3
        Me.editRoomSupplementalCooling.Text = "Supplemental Cooling"
        '
        'returnType
        '
        Me.returnType.Controls.Add(Me.Panel36)
        Me.returnType.Controls.Add(Me.nonRaisedFloor)
        Me.returnType.Controls.Add(Me.raisedFloor)
        Me.returnType.Location = New System.Drawing.Point(0, 0)
        Me.returnType.Name = "returnType"
        Me.returnType.Size = New System.Drawing.Size(232, 184)
        Me.returnType.TabIndex = 33
        Me.returnType.TabStop = False
        '
        'Panel36
        '
        Me.Panel36.Controls.Add(Me.celReturn)
        Me.Panel36.Controls.Add(Me.roomReturn)
        Me.Panel36.Location = New System.Drawing.Point(32, 48)
        Me.Panel36.Name = "Panel36"
        Me.Panel36.Size = New System.Drawing.Size(176, 80)
        Me.Panel36.TabIndex = 38
        '
        'celReturn
        '
        Me.celReturn.Location = New System.Drawing.Point(24, 44)
        Me.celReturn.Name = "celReturn"
        Me.celReturn.Size = New System.Drawing.Size(150, 24)
        Me.celReturn.TabIndex = 38
        Me.celReturn.Text = "Ceiling Plenum Return"
        '
        'roomReturn
        '
        Me.roomReturn.Checked = True
        Me.roomReturn.Location = New System.Drawing.Point(24, 12)
        Me.roomReturn.Name = "roomReturn"
        Me.roomReturn.Size = New System.Drawing.Size(96, 24)
        Me.roomReturn.TabIndex = 37
        Me.roomReturn.TabStop = True
        Me.roomReturn.Text = "Room Return"
        '
        'nonRaisedFloor
        '
        Me.nonRaisedFloor.Location = New System.Drawing.Point(110, 22)
        Me.nonRaisedFloor.Name = "nonRaisedFloor"
        Me.nonRaisedFloor.Size = New System.Drawing.Size(120, 35)
        Me.nonRaisedFloor.TabIndex = 37
        Me.nonRaisedFloor.Text = "Non-Raised Floor"
        '
        'raisedFloor
        '
        Me.raisedFloor.Checked = True
        Me.raisedFloor.Location = New System.Drawing.Point(16, 28)
        Me.raisedFloor.Name = "raisedFloor"
        Me.raisedFloor.Size = New System.Drawing.Size(96, 24)
        Me.raisedFloor.TabIndex = 36
        Me.raisedFloor.TabStop = True
        Me.raisedFloor.Text = "Raised Floor"
        '
        'editroomGeometry
        '
        Me.editroomGeometry.Controls.Add(Me.roomguideme)
        Me.editroomGeometry.Controls.Add(Me.tileoffsetzunit)
        Me.editroomGeometry.Controls.Add(Me.tileoffsetz)
        Me.editroomGeometry.Controls.Add(Me.tileoffsetx)
        Me.editroomGeometry.Controls.Add(Me.Label331)
        Me.editroomGeometry.Controls.Add(Me.tileoffsetxunit)
        Me.editroomGeometry.Controls.Add(Me.Label332)
        Me.editroomGeometry.Controls.Add(Me.gridLayout)
        Me.editroomGeometry.Controls.Add(Me.Label313)
        Me.editroomGeometry.Controls.Add(Me.totalhtunit)
        Me.editroomGeometry.Controls.Add(Me.totalht)
        Me.editroomGeometry.Controls.Add(Me.Label221)
        Me.editroomGeometry.Controls.Add(Me.returnPlenhtunit)
        Me.editroomGeometry.Controls.Add(Me.returnPlenht)
        Me.editroomGeometry.Controls.Add(Me.Label220)
        Me.editroomGeometry.Controls.Add(Me.GroupBox4)
        Me.editroomGeometry.Controls.Add(Me.editroomptUnit)
        Me.editroomGeometry.Controls.Add(Me.editroomHghUnit)
        Me.editroomGeometry.Controls.Add(Me.editroomWidUnit)
        Me.editroomGeometry.Controls.Add(Me.editroomlenUnit)
        Me.editroomGeometry.Controls.Add(Me.editroompt)
        Me.editroomGeometry.Controls.Add(Me.editroomHgh)
        Me.editroomGeometry.Controls.Add(Me.editroomWid)
        Me.editroomGeometry.Controls.Add(Me.editroomlen)
        Me.editroomGeometry.Controls.Add(Me.Label60)
        Me.editroomGeometry.Controls.Add(Me.Label61)
        Me.editroomGeometry.Controls.Add(Me.Label62)
        Me.editroomGeometry.Controls.Add(Me.Label63)
        Me.editroomGeometry.Controls.Add(Me.editroomName)
        Me.editroomGeometry.Controls.Add(Me.Label64)
        Me.editroomGeometry.Location = New System.Drawing.Point(4, 22)
        Me.editroomGeometry.Name = "editroomGeometry"
        Me.editroomGeometry.Size = New System.Drawing.Size(232, 486)
        Me.editroomGeometry.TabIndex = 0
        Me.editroomGeometry.Text = "Specifications"
        '
        'roomguideme
        '
        Me.roomguideme.BackColor = System.Drawing.SystemColors.Info
        Me.roomguideme.Location = New System.Drawing.Point(8, 360)
        Me.roomguideme.Name = "roomguideme"
        Me.roomguideme.Size = New System.Drawing.Size(96, 24)
        Me.roomguideme.TabIndex = 68
        Me.roomguideme.Text = "Guide Me"
        Me.roomguideme.UseVisualStyleBackColor = False
        '
        'tileoffsetzunit
        '
        Me.tileoffsetzunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tileoffsetzunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.tileoffsetzunit.Location = New System.Drawing.Point(176, 336)
        Me.tileoffsetzunit.Name = "tileoffsetzunit"
        Me.tileoffsetzunit.Size = New System.Drawing.Size(48, 21)
        Me.tileoffsetzunit.TabIndex = 49
        Me.tileoffsetzunit.Visible = False
        '
        'tileoffsetz
        '
        Me.tileoffsetz.Location = New System.Drawing.Point(120, 336)
        Me.tileoffsetz.Name = "tileoffsetz"
        Me.tileoffsetz.Size = New System.Drawing.Size(48, 20)
        Me.tileoffsetz.TabIndex = 48
        Me.tileoffsetz.Text = "1.5"
        Me.tileoffsetz.Visible = False
        '
        'tileoffsetx
        '
        Me.tileoffsetx.Location = New System.Drawing.Point(120, 296)
        Me.tileoffsetx.Name = "tileoffsetx"
        Me.tileoffsetx.Size = New System.Drawing.Size(48, 20)
        Me.tileoffsetx.TabIndex = 46
        Me.tileoffsetx.Text = "0"
        Me.tileoffsetx.Visible = False
        '
        'Label331
        '
        Me.Label331.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label331.Location = New System.Drawing.Point(8, 336)
        Me.Label331.Name = "Label331"
        Me.Label331.Size = New System.Drawing.Size(104, 24)
        Me.Label331.TabIndex = 51
        Me.Label331.Text = "Tile Offset (Z)"
        Me.Label331.Visible = False
        '
        'tileoffsetxunit
        '
        Me.tileoffsetxunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tileoffsetxunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.tileoffsetxunit.Location = New System.Drawing.Point(176, 296)
        Me.tileoffsetxunit.Name = "tileoffsetxunit"
        Me.tileoffsetxunit.Size = New System.Drawing.Size(48, 21)
        Me.tileoffsetxunit.TabIndex = 47
        Me.tileoffsetxunit.Visible = False
        '
        'Label332
        '
        Me.Label332.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label332.Location = New System.Drawing.Point(8, 296)
        Me.Label332.Name = "Label332"
        Me.Label332.Size = New System.Drawing.Size(104, 24)
        Me.Label332.TabIndex = 50
        Me.Label332.Text = "Tile Offset (X)"
        Me.Label332.Visible = False
        '
        'gridLayout
        '
        Me.gridLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.gridLayout.Items.AddRange(New Object() {"Central", "North-East", "South-East", "North-West", "South-West"})
        Me.gridLayout.Location = New System.Drawing.Point(120, 296)
        Me.gridLayout.Name = "gridLayout"
        Me.gridLayout.Size = New System.Drawing.Size(104, 21)
        Me.gridLayout.TabIndex = 28
        Me.gridLayout.Visible = False
        '
        'Label313
        '
        Me.Label313.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label313.Location = New System.Drawing.Point(8, 296)
        Me.Label313.Name = "Label313"
        Me.Label313.Size = New System.Drawing.Size(104, 24)
        Me.Label313.TabIndex = 38
        Me.Label313.Text = "Grid Layout"
        Me.Label313.Visible = False
        '
        'totalhtunit
        '
        Me.totalhtunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.totalhtunit.Enabled = False
        Me.totalhtunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.totalhtunit.Location = New System.Drawing.Point(176, 262)
        Me.totalhtunit.Name = "totalhtunit"
        Me.totalhtunit.Size = New System.Drawing.Size(48, 21)
        Me.totalhtunit.TabIndex = 27
        '
        'totalht
        '
        Me.totalht.Enabled = False
        Me.totalht.Location = New System.Drawing.Point(120, 262)
        Me.totalht.Name = "totalht"
        Me.totalht.Size = New System.Drawing.Size(48, 20)
        Me.totalht.TabIndex = 26
        Me.totalht.Text = "1.5"
        '
        'Label221
        '
        Me.Label221.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label221.Location = New System.Drawing.Point(8, 262)
        Me.Label221.Name = "Label221"
        Me.Label221.Size = New System.Drawing.Size(104, 24)
        Me.Label221.TabIndex = 33
        Me.Label221.Text = "Total Height  (Y)"
        '
        'returnPlenhtunit
        '
        Me.returnPlenhtunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.returnPlenhtunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.returnPlenhtunit.Location = New System.Drawing.Point(176, 222)
        Me.returnPlenhtunit.Name = "returnPlenhtunit"
        Me.returnPlenhtunit.Size = New System.Drawing.Size(48, 21)
        Me.returnPlenhtunit.TabIndex = 25
        '
        'returnPlenht
        '
        Me.returnPlenht.Location = New System.Drawing.Point(120, 222)
        Me.returnPlenht.Name = "returnPlenht"
        Me.returnPlenht.Size = New System.Drawing.Size(48, 20)
        Me.returnPlenht.TabIndex = 24
        Me.returnPlenht.Text = "0"
        '
        'Label220
        '
        Me.Label220.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label220.Location = New System.Drawing.Point(8, 222)
        Me.Label220.Name = "Label220"
        Me.Label220.Size = New System.Drawing.Size(104, 24)
        Me.Label220.TabIndex = 30
        Me.Label220.Text = "Return Plen Height"
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(8, 120)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(216, 8)
        Me.GroupBox4.TabIndex = 29
        Me.GroupBox4.TabStop = False
        '
        'editroomptUnit
        '
        Me.editroomptUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editroomptUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editroomptUnit.Location = New System.Drawing.Point(176, 144)
        Me.editroomptUnit.Name = "editroomptUnit"
        Me.editroomptUnit.Size = New System.Drawing.Size(48, 21)
        Me.editroomptUnit.TabIndex = 21
        '
        'editroomHghUnit
        '
        Me.editroomHghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editroomHghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editroomHghUnit.Location = New System.Drawing.Point(176, 184)
        Me.editroomHghUnit.Name = "editroomHghUnit"
        Me.editroomHghUnit.Size = New System.Drawing.Size(48, 21)
        Me.editroomHghUnit.TabIndex = 23
        '
        'editroomWidUnit
        '
        Me.editroomWidUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editroomWidUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editroomWidUnit.Location = New System.Drawing.Point(176, 91)
        Me.editroomWidUnit.Name = "editroomWidUnit"
        Me.editroomWidUnit.Size = New System.Drawing.Size(48, 21)
        Me.editroomWidUnit.TabIndex = 19
        '
        'editroomlenUnit
        '
        Me.editroomlenUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editroomlenUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editroomlenUnit.Location = New System.Drawing.Point(176, 53)
        Me.editroomlenUnit.Name = "editroomlenUnit"
        Me.editroomlenUnit.Size = New System.Drawing.Size(48, 21)
        Me.editroomlenUnit.TabIndex = 17
        '
        'editroompt
        '
        Me.editroompt.Location = New System.Drawing.Point(120, 144)
        Me.editroompt.Name = "editroompt"
        Me.editroompt.Size = New System.Drawing.Size(48, 20)
        Me.editroompt.TabIndex = 20
        Me.editroompt.Text = "1.5"
        '
        'editroomHgh
        '
        Me.editroomHgh.Location = New System.Drawing.Point(120, 184)
        Me.editroomHgh.Name = "editroomHgh"
        Me.editroomHgh.Size = New System.Drawing.Size(48, 20)
        Me.editroomHgh.TabIndex = 22
        Me.editroomHgh.Text = "10"
        '
        'editroomWid
        '
        Me.editroomWid.Location = New System.Drawing.Point(120, 92)
        Me.editroomWid.Name = "editroomWid"
        Me.editroomWid.Size = New System.Drawing.Size(48, 20)
        Me.editroomWid.TabIndex = 18
        Me.editroomWid.Text = "20"
        '
        'editroomlen
        '
        Me.editroomlen.Location = New System.Drawing.Point(120, 54)
        Me.editroomlen.Name = "editroomlen"
        Me.editroomlen.Size = New System.Drawing.Size(48, 20)
        Me.editroomlen.TabIndex = 16
        Me.editroomlen.Text = "30"
        '
        'Label60
        '
        Me.Label60.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label60.Location = New System.Drawing.Point(8, 144)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(104, 24)
        Me.Label60.TabIndex = 19
        Me.Label60.Text = "Supply Plen Height"
        '
        'Label61
        '
        Me.Label61.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label61.Location = New System.Drawing.Point(8, 184)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(104, 22)
        Me.Label61.TabIndex = 18
        Me.Label61.Text = "Room Height"
        '
        'Label62
        '
        Me.Label62.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label62.Location = New System.Drawing.Point(8, 92)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(104, 24)
        Me.Label62.TabIndex = 17
        Me.Label62.Text = "Width  (Z)"
        '
        'Label63
        '
        Me.Label63.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label63.Location = New System.Drawing.Point(8, 54)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(104, 24)
        Me.Label63.TabIndex = 16
        Me.Label63.Text = "Length  (X)"
        '
        'editroomName
        '
        Me.editroomName.Location = New System.Drawing.Point(120, 16)
        Me.editroomName.Name = "editroomName"
        Me.editroomName.Size = New System.Drawing.Size(104, 20)
        Me.editroomName.TabIndex = 15
        Me.editroomName.Text = "Room_0"
        '
        'Label64
        '
        Me.Label64.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label64.Location = New System.Drawing.Point(8, 16)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(104, 24)
        Me.Label64.TabIndex = 1
        Me.Label64.Text = "Name"
        '
        'editRoomDisplay
        '
        Me.editRoomDisplay.Controls.Add(Me.Panel20)
        Me.editRoomDisplay.Controls.Add(Me.Panel21)
        Me.editRoomDisplay.Controls.Add(Me.editRoomColor)
        Me.editRoomDisplay.Controls.Add(Me.Label128)
        Me.editRoomDisplay.Location = New System.Drawing.Point(4, 22)
        Me.editRoomDisplay.Name = "editRoomDisplay"
        Me.editRoomDisplay.Size = New System.Drawing.Size(232, 486)
        Me.editRoomDisplay.TabIndex = 2
        Me.editRoomDisplay.Text = "Display"
        '
        'Panel20
        '
        Me.Panel20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel20.Controls.Add(Me.editRoomVisible)
        Me.Panel20.Location = New System.Drawing.Point(8, 136)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(216, 40)
        Me.Panel20.TabIndex = 19
        Me.Panel20.Visible = False
        '
        'editRoomVisible
        '
        Me.editRoomVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editRoomVisible.Checked = True
        Me.editRoomVisible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editRoomVisible.Location = New System.Drawing.Point(32, 8)
        Me.editRoomVisible.Name = "editRoomVisible"
        Me.editRoomVisible.Size = New System.Drawing.Size(144, 24)
        Me.editRoomVisible.TabIndex = 3
        Me.editRoomVisible.Text = "Object Visibility"
        '
        'Panel21
        '
        Me.Panel21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel21.Controls.Add(Me.editRoomFill)
        Me.Panel21.Location = New System.Drawing.Point(8, 80)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(216, 40)
        Me.Panel21.TabIndex = 18
        Me.Panel21.Visible = False
        '
        'editRoomFill
        '
        Me.editRoomFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editRoomFill.Checked = True
        Me.editRoomFill.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editRoomFill.Location = New System.Drawing.Point(32, 8)
        Me.editRoomFill.Name = "editRoomFill"
        Me.editRoomFill.Size = New System.Drawing.Size(144, 24)
        Me.editRoomFill.TabIndex = 3
        Me.editRoomFill.Text = "Fill Object with Color"
        '
        'editRoomColor
        '
        Me.editRoomColor.BackColor = System.Drawing.Color.SkyBlue
        Me.editRoomColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editRoomColor.Location = New System.Drawing.Point(176, 24)
        Me.editRoomColor.Name = "editRoomColor"
        Me.editRoomColor.Size = New System.Drawing.Size(48, 32)
        Me.editRoomColor.TabIndex = 17
        '
        'Label128
        '
        Me.Label128.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label128.Location = New System.Drawing.Point(8, 24)
        Me.Label128.Name = "Label128"
        Me.Label128.Size = New System.Drawing.Size(160, 32)
        Me.Label128.TabIndex = 16
        Me.Label128.Text = "Select color by clicking on the color icon at right"
        Me.Label128.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'editbaffleTabControl
        '
        Me.editbaffleTabControl.Controls.Add(Me.editbaffleGeometry)
        Me.editbaffleTabControl.Controls.Add(Me.editBaffleFlow)
        Me.editbaffleTabControl.Controls.Add(Me.editBaffleDisplay)
        Me.editbaffleTabControl.Location = New System.Drawing.Point(0, 112)
        Me.editbaffleTabControl.Name = "editbaffleTabControl"
        Me.editbaffleTabControl.SelectedIndex = 0
        Me.editbaffleTabControl.Size = New System.Drawing.Size(240, 512)
        Me.editbaffleTabControl.TabIndex = 17
        Me.editbaffleTabControl.Visible = False
        '
        'editbaffleGeometry
        '
        Me.editbaffleGeometry.Controls.Add(Me.cmbBaffleLocForNonRaised)
        Me.editbaffleGeometry.Controls.Add(Me.editbaffleEndZUnit)
        Me.editbaffleGeometry.Controls.Add(Me.editbaffleEndZ)
        Me.editbaffleGeometry.Controls.Add(Me.Label28)
        Me.editbaffleGeometry.Controls.Add(Me.Label29)
        Me.editbaffleGeometry.Controls.Add(Me.Label31)
        Me.editbaffleGeometry.Controls.Add(Me.Label32)
        Me.editbaffleGeometry.Controls.Add(Me.Label68)
        Me.editbaffleGeometry.Controls.Add(Me.Label69)
        Me.editbaffleGeometry.Controls.Add(Me.editbafflestartZUnit)
        Me.editbaffleGeometry.Controls.Add(Me.editbaffleEndYUnit)
        Me.editbaffleGeometry.Controls.Add(Me.editbafflestartYUnit)
        Me.editbaffleGeometry.Controls.Add(Me.editbafflestartZ)
        Me.editbaffleGeometry.Controls.Add(Me.editbaffleEndY)
        Me.editbaffleGeometry.Controls.Add(Me.editbafflestartY)
        Me.editbaffleGeometry.Controls.Add(Me.editbaffleEndXUnit)
        Me.editbaffleGeometry.Controls.Add(Me.editbaffleEndX)
        Me.editbaffleGeometry.Controls.Add(Me.editbafflestartX)
        Me.editbaffleGeometry.Controls.Add(Me.editbafflestartXUnit)
        Me.editbaffleGeometry.Controls.Add(Me.editbaffleLocation)
        Me.editbaffleGeometry.Controls.Add(Me.editbafflePlane)
        Me.editbaffleGeometry.Controls.Add(Me.Label66)
        Me.editbaffleGeometry.Controls.Add(Me.Label67)
        Me.editbaffleGeometry.Controls.Add(Me.editbaffleName)
        Me.editbaffleGeometry.Controls.Add(Me.Label73)
        Me.editbaffleGeometry.Location = New System.Drawing.Point(4, 22)
        Me.editbaffleGeometry.Name = "editbaffleGeometry"
        Me.editbaffleGeometry.Size = New System.Drawing.Size(232, 486)
        Me.editbaffleGeometry.TabIndex = 0
        Me.editbaffleGeometry.Text = "Geometry"
        '
        'cmbBaffleLocForNonRaised
        '
        Me.cmbBaffleLocForNonRaised.FormattingEnabled = True
        Me.cmbBaffleLocForNonRaised.Items.AddRange(New Object() {"In Room", "Partition"})
        Me.cmbBaffleLocForNonRaised.Location = New System.Drawing.Point(104, 50)
        Me.cmbBaffleLocForNonRaised.Name = "cmbBaffleLocForNonRaised"
        Me.cmbBaffleLocForNonRaised.Size = New System.Drawing.Size(120, 21)
        Me.cmbBaffleLocForNonRaised.TabIndex = 108
        Me.cmbBaffleLocForNonRaised.Visible = False
        '
        'editbaffleEndZUnit
        '
        Me.editbaffleEndZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editbaffleEndZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editbaffleEndZUnit.Location = New System.Drawing.Point(168, 280)
        Me.editbaffleEndZUnit.Name = "editbaffleEndZUnit"
        Me.editbaffleEndZUnit.Size = New System.Drawing.Size(56, 21)
        Me.editbaffleEndZUnit.TabIndex = 103
        '
        'editbaffleEndZ
        '
        Me.editbaffleEndZ.Location = New System.Drawing.Point(104, 280)
        Me.editbaffleEndZ.Name = "editbaffleEndZ"
        Me.editbaffleEndZ.Size = New System.Drawing.Size(56, 20)
        Me.editbaffleEndZ.TabIndex = 102
        Me.editbaffleEndZ.Text = "3"
        '
        'Label28
        '
        Me.Label28.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label28.Location = New System.Drawing.Point(8, 248)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(88, 24)
        Me.Label28.TabIndex = 101
        Me.Label28.Text = "Start Z"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label29
        '
        Me.Label29.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label29.Location = New System.Drawing.Point(8, 280)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(88, 24)
        Me.Label29.TabIndex = 100
        Me.Label29.Text = "End Z"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label31.Location = New System.Drawing.Point(8, 216)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(88, 24)
        Me.Label31.TabIndex = 99
        Me.Label31.Text = "End Y"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label32.Location = New System.Drawing.Point(8, 184)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(88, 24)
        Me.Label32.TabIndex = 98
        Me.Label32.Text = "Start Y"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label68
        '
        Me.Label68.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label68.Location = New System.Drawing.Point(8, 152)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(88, 24)
        Me.Label68.TabIndex = 97
        Me.Label68.Text = "End X"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label69
        '
        Me.Label69.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label69.Location = New System.Drawing.Point(8, 120)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(88, 24)
        Me.Label69.TabIndex = 96
        Me.Label69.Text = "Start X"
        Me.Label69.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'editbafflestartZUnit
        '
        Me.editbafflestartZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editbafflestartZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editbafflestartZUnit.Location = New System.Drawing.Point(168, 248)
        Me.editbafflestartZUnit.Name = "editbafflestartZUnit"
        Me.editbafflestartZUnit.Size = New System.Drawing.Size(56, 21)
        Me.editbafflestartZUnit.TabIndex = 95
        '
        'editbaffleEndYUnit
        '
        Me.editbaffleEndYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editbaffleEndYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editbaffleEndYUnit.Location = New System.Drawing.Point(168, 216)
        Me.editbaffleEndYUnit.Name = "editbaffleEndYUnit"
        Me.editbaffleEndYUnit.Size = New System.Drawing.Size(56, 21)
        Me.editbaffleEndYUnit.TabIndex = 94
        '
        'editbafflestartYUnit
        '
        Me.editbafflestartYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editbafflestartYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editbafflestartYUnit.Location = New System.Drawing.Point(168, 184)
        Me.editbafflestartYUnit.Name = "editbafflestartYUnit"
        Me.editbafflestartYUnit.Size = New System.Drawing.Size(56, 21)
        Me.editbafflestartYUnit.TabIndex = 93
        '
        'editbafflestartZ
        '
        Me.editbafflestartZ.Location = New System.Drawing.Point(104, 248)
        Me.editbafflestartZ.Name = "editbafflestartZ"
        Me.editbafflestartZ.Size = New System.Drawing.Size(56, 20)
        Me.editbafflestartZ.TabIndex = 92
        Me.editbafflestartZ.Text = "0"
        '
        'editbaffleEndY
        '
        Me.editbaffleEndY.Location = New System.Drawing.Point(104, 216)
        Me.editbaffleEndY.Name = "editbaffleEndY"
        Me.editbaffleEndY.Size = New System.Drawing.Size(56, 20)
        Me.editbaffleEndY.TabIndex = 91
        Me.editbaffleEndY.Text = "6"
        '
        'editbafflestartY
        '
        Me.editbafflestartY.Location = New System.Drawing.Point(104, 184)
        Me.editbafflestartY.Name = "editbafflestartY"
        Me.editbafflestartY.Size = New System.Drawing.Size(56, 20)
        Me.editbafflestartY.TabIndex = 90
        Me.editbafflestartY.Text = "0"
        '
        'editbaffleEndXUnit
        '
        Me.editbaffleEndXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editbaffleEndXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editbaffleEndXUnit.Location = New System.Drawing.Point(168, 152)
        Me.editbaffleEndXUnit.Name = "editbaffleEndXUnit"
        Me.editbaffleEndXUnit.Size = New System.Drawing.Size(56, 21)
        Me.editbaffleEndXUnit.TabIndex = 89
        '
        'editbaffleEndX
        '
        Me.editbaffleEndX.Location = New System.Drawing.Point(104, 152)
        Me.editbaffleEndX.Name = "editbaffleEndX"
        Me.editbaffleEndX.Size = New System.Drawing.Size(56, 20)
        Me.editbaffleEndX.TabIndex = 88
        Me.editbaffleEndX.Text = "3"
        '
        'editbafflestartX
        '
        Me.editbafflestartX.Location = New System.Drawing.Point(104, 120)
        Me.editbafflestartX.Name = "editbafflestartX"
        Me.editbafflestartX.Size = New System.Drawing.Size(56, 20)
        Me.editbafflestartX.TabIndex = 87
        Me.editbafflestartX.Text = "0"
        '
        'editbafflestartXUnit
        '
        Me.editbafflestartXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editbafflestartXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editbafflestartXUnit.Location = New System.Drawing.Point(168, 120)
        Me.editbafflestartXUnit.Name = "editbafflestartXUnit"
        Me.editbafflestartXUnit.Size = New System.Drawing.Size(56, 21)
        Me.editbafflestartXUnit.TabIndex = 86
        '
        'editbaffleLocation
        '
        Me.editbaffleLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editbaffleLocation.Items.AddRange(New Object() {"In Room", "In Plenum", "Partition"})
        Me.editbaffleLocation.Location = New System.Drawing.Point(104, 50)
        Me.editbaffleLocation.Name = "editbaffleLocation"
        Me.editbaffleLocation.Size = New System.Drawing.Size(120, 21)
        Me.editbaffleLocation.TabIndex = 59
        '
        'editbafflePlane
        '
        Me.editbafflePlane.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editbafflePlane.Items.AddRange(New Object() {"X-Y", "Z-Y", "X-Z"})
        Me.editbafflePlane.Location = New System.Drawing.Point(104, 88)
        Me.editbafflePlane.MaxDropDownItems = 3
        Me.editbafflePlane.Name = "editbafflePlane"
        Me.editbafflePlane.Size = New System.Drawing.Size(120, 21)
        Me.editbafflePlane.TabIndex = 58
        '
        'Label66
        '
        Me.Label66.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label66.Location = New System.Drawing.Point(8, 88)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(88, 24)
        Me.Label66.TabIndex = 57
        Me.Label66.Text = "Baffle Plane"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label67
        '
        Me.Label67.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label67.Location = New System.Drawing.Point(8, 48)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(88, 24)
        Me.Label67.TabIndex = 54
        Me.Label67.Text = "Baffle Location"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'editbaffleName
        '
        Me.editbaffleName.Location = New System.Drawing.Point(104, 16)
        Me.editbaffleName.Name = "editbaffleName"
        Me.editbaffleName.Size = New System.Drawing.Size(120, 20)
        Me.editbaffleName.TabIndex = 44
        Me.editbaffleName.Text = "Baffle.0"
        '
        'Label73
        '
        Me.Label73.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label73.Location = New System.Drawing.Point(8, 16)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(88, 24)
        Me.Label73.TabIndex = 37
        Me.Label73.Text = "Baffle Name"
        Me.Label73.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'editBaffleFlow
        '
        Me.editBaffleFlow.Controls.Add(Me.GroupBox2)
        Me.editBaffleFlow.Controls.Add(Me.editbaffleThermalCondInput)
        Me.editBaffleFlow.Controls.Add(Me.Label74)
        Me.editBaffleFlow.Controls.Add(Me.editdummybaffleName)
        Me.editBaffleFlow.Controls.Add(Me.Label75)
        Me.editBaffleFlow.Location = New System.Drawing.Point(4, 22)
        Me.editBaffleFlow.Name = "editBaffleFlow"
        Me.editBaffleFlow.Size = New System.Drawing.Size(232, 486)
        Me.editBaffleFlow.TabIndex = 1
        Me.editBaffleFlow.Text = "Specifications"
        Me.editBaffleFlow.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.editBafflePerOpenAreaInput)
        Me.GroupBox2.Controls.Add(Me.Label117)
        Me.GroupBox2.Controls.Add(Me.editbaffleAllowFlowInput)
        Me.GroupBox2.Controls.Add(Me.editBafflePerOpenAreaUnit)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(232, 80)
        Me.GroupBox2.TabIndex = 54
        Me.GroupBox2.TabStop = False
        '
        'editBafflePerOpenAreaInput
        '
        Me.editBafflePerOpenAreaInput.Location = New System.Drawing.Point(128, 48)
        Me.editBafflePerOpenAreaInput.Name = "editBafflePerOpenAreaInput"
        Me.editBafflePerOpenAreaInput.Size = New System.Drawing.Size(96, 20)
        Me.editBafflePerOpenAreaInput.TabIndex = 53
        Me.editBafflePerOpenAreaInput.Text = "40"
        Me.editBafflePerOpenAreaInput.Visible = False
        '
        'Label117
        '
        Me.Label117.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label117.Location = New System.Drawing.Point(8, 48)
        Me.Label117.Name = "Label117"
        Me.Label117.Size = New System.Drawing.Size(88, 24)
        Me.Label117.TabIndex = 52
        Me.Label117.Text = "% Open Area"
        Me.Label117.Visible = False
        '
        'editbaffleAllowFlowInput
        '
        Me.editbaffleAllowFlowInput.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editbaffleAllowFlowInput.Location = New System.Drawing.Point(8, 16)
        Me.editbaffleAllowFlowInput.Name = "editbaffleAllowFlowInput"
        Me.editbaffleAllowFlowInput.Size = New System.Drawing.Size(168, 24)
        Me.editbaffleAllowFlowInput.TabIndex = 51
        Me.editbaffleAllowFlowInput.Text = "Allow Flow through Baffle"
        '
        'editBafflePerOpenAreaUnit
        '
        Me.editBafflePerOpenAreaUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBafflePerOpenAreaUnit.Items.AddRange(New Object() {"%"})
        Me.editBafflePerOpenAreaUnit.Location = New System.Drawing.Point(160, 48)
        Me.editBafflePerOpenAreaUnit.Name = "editBafflePerOpenAreaUnit"
        Me.editBafflePerOpenAreaUnit.Size = New System.Drawing.Size(64, 21)
        Me.editBafflePerOpenAreaUnit.TabIndex = 54
        Me.editBafflePerOpenAreaUnit.Visible = False
        '
        'editbaffleThermalCondInput
        '
        Me.editbaffleThermalCondInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editbaffleThermalCondInput.Enabled = False
        Me.editbaffleThermalCondInput.Items.AddRange(New Object() {"Adiabatic", "Planar Conduction"})
        Me.editbaffleThermalCondInput.Location = New System.Drawing.Point(136, 56)
        Me.editbaffleThermalCondInput.Name = "editbaffleThermalCondInput"
        Me.editbaffleThermalCondInput.Size = New System.Drawing.Size(88, 21)
        Me.editbaffleThermalCondInput.TabIndex = 48
        Me.editbaffleThermalCondInput.Visible = False
        '
        'Label74
        '
        Me.Label74.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label74.Enabled = False
        Me.Label74.Location = New System.Drawing.Point(8, 56)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(112, 24)
        Me.Label74.TabIndex = 47
        Me.Label74.Text = "Thermal Condition"
        Me.Label74.Visible = False
        '
        'editdummybaffleName
        '
        Me.editdummybaffleName.Location = New System.Drawing.Point(128, 16)
        Me.editdummybaffleName.Name = "editdummybaffleName"
        Me.editdummybaffleName.Size = New System.Drawing.Size(96, 20)
        Me.editdummybaffleName.TabIndex = 46
        Me.editdummybaffleName.Text = "Baffle.0"
        '
        'Label75
        '
        Me.Label75.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label75.Location = New System.Drawing.Point(8, 16)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(88, 24)
        Me.Label75.TabIndex = 45
        Me.Label75.Text = "Baffle Name"
        Me.Label75.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'editBaffleDisplay
        '
        Me.editBaffleDisplay.Controls.Add(Me.Panel18)
        Me.editBaffleDisplay.Controls.Add(Me.Panel19)
        Me.editBaffleDisplay.Controls.Add(Me.editBaffleColor)
        Me.editBaffleDisplay.Controls.Add(Me.Label127)
        Me.editBaffleDisplay.Location = New System.Drawing.Point(4, 22)
        Me.editBaffleDisplay.Name = "editBaffleDisplay"
        Me.editBaffleDisplay.Size = New System.Drawing.Size(232, 486)
        Me.editBaffleDisplay.TabIndex = 2
        Me.editBaffleDisplay.Text = "Display"
        '
        'Panel18
        '
        Me.Panel18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel18.Controls.Add(Me.editBaffleVisible)
        Me.Panel18.Location = New System.Drawing.Point(8, 136)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(216, 40)
        Me.Panel18.TabIndex = 19
        Me.Panel18.Visible = False
        '
        'editBaffleVisible
        '
        Me.editBaffleVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editBaffleVisible.Checked = True
        Me.editBaffleVisible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editBaffleVisible.Location = New System.Drawing.Point(32, 8)
        Me.editBaffleVisible.Name = "editBaffleVisible"
        Me.editBaffleVisible.Size = New System.Drawing.Size(144, 24)
        Me.editBaffleVisible.TabIndex = 3
        Me.editBaffleVisible.Text = "Object Visibility"
        '
        'Panel19
        '
        Me.Panel19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel19.Controls.Add(Me.editBaffleFill)
        Me.Panel19.Location = New System.Drawing.Point(8, 80)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(216, 40)
        Me.Panel19.TabIndex = 18
        Me.Panel19.Visible = False
        '
        'editBaffleFill
        '
        Me.editBaffleFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editBaffleFill.Checked = True
        Me.editBaffleFill.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editBaffleFill.Location = New System.Drawing.Point(32, 8)
        Me.editBaffleFill.Name = "editBaffleFill"
        Me.editBaffleFill.Size = New System.Drawing.Size(144, 24)
        Me.editBaffleFill.TabIndex = 3
        Me.editBaffleFill.Text = "Fill Object with Color"
        '
        'editBaffleColor
        '
        Me.editBaffleColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.editBaffleColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editBaffleColor.Location = New System.Drawing.Point(176, 24)
        Me.editBaffleColor.Name = "editBaffleColor"
        Me.editBaffleColor.Size = New System.Drawing.Size(48, 32)
        Me.editBaffleColor.TabIndex = 17
        '
        'Label127
        '
        Me.Label127.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label127.Location = New System.Drawing.Point(8, 24)
        Me.Label127.Name = "Label127"
        Me.Label127.Size = New System.Drawing.Size(160, 32)
        Me.Label127.TabIndex = 16
        Me.Label127.Text = "Select color by clicking on the color icon at right"
        Me.Label127.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'editRackTabControl
        '
        Me.editRackTabControl.Controls.Add(Me.editRackGeometry)
        Me.editRackTabControl.Controls.Add(Me.editRackFlow)
        Me.editRackTabControl.Controls.Add(Me.editRackDisplay)
        Me.editRackTabControl.Location = New System.Drawing.Point(0, 111)
        Me.editRackTabControl.Name = "editRackTabControl"
        Me.editRackTabControl.SelectedIndex = 0
        Me.editRackTabControl.Size = New System.Drawing.Size(240, 512)
        Me.editRackTabControl.TabIndex = 29
        Me.editRackTabControl.Visible = False
        '
        'editRackGeometry
        '
        Me.editRackGeometry.Controls.Add(Me.GroupBox31)
        Me.editRackGeometry.Controls.Add(Me.editRackModel)
        Me.editRackGeometry.Controls.Add(Me.Label226)
        Me.editRackGeometry.Controls.Add(Me.editRackMake)
        Me.editRackGeometry.Controls.Add(Me.editcrackselectmake)
        Me.editRackGeometry.Controls.Add(Me.editracknum)
        Me.editRackGeometry.Controls.Add(Me.editRackZDistUnit)
        Me.editRackGeometry.Controls.Add(Me.editRackZDistInput)
        Me.editRackGeometry.Controls.Add(Me.editRackXDistInput)
        Me.editRackGeometry.Controls.Add(Me.Label86)
        Me.editRackGeometry.Controls.Add(Me.Label87)
        Me.editRackGeometry.Controls.Add(Me.Label88)
        Me.editRackGeometry.Controls.Add(Me.editRackXDistUnit)
        Me.editRackGeometry.Controls.Add(Me.editRackAlign)
        Me.editRackGeometry.Controls.Add(Me.Label85)
        Me.editRackGeometry.Controls.Add(Me.editRackName)
        Me.editRackGeometry.Controls.Add(Me.Label89)
        Me.editRackGeometry.Controls.Add(Me.editRackChatPanel)
        Me.editRackGeometry.Controls.Add(Me.editRackDefPanel)
        Me.editRackGeometry.Location = New System.Drawing.Point(4, 22)
        Me.editRackGeometry.Name = "editRackGeometry"
        Me.editRackGeometry.Size = New System.Drawing.Size(232, 486)
        Me.editRackGeometry.TabIndex = 0
        Me.editRackGeometry.Text = "Geometry"
        '
        'GroupBox31
        '
        Me.GroupBox31.Controls.Add(Me.vertHghLabel)
        Me.GroupBox31.Controls.Add(Me.editRackVEDLengthUnit)
        Me.GroupBox31.Controls.Add(Me.editRackVEDLength)
        Me.GroupBox31.Controls.Add(Me.editRackVED)
        Me.GroupBox31.Controls.Add(Me.TextBox2)
        Me.GroupBox31.Controls.Add(Me.ComboBox7)
        Me.GroupBox31.Controls.Add(Me.Label326)
        Me.GroupBox31.Location = New System.Drawing.Point(0, 368)
        Me.GroupBox31.Name = "GroupBox31"
        Me.GroupBox31.Size = New System.Drawing.Size(232, 72)
        Me.GroupBox31.TabIndex = 66
        Me.GroupBox31.TabStop = False
        '
        'vertHghLabel
        '
        Me.vertHghLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.vertHghLabel.Location = New System.Drawing.Point(8, 40)
        Me.vertHghLabel.Name = "vertHghLabel"
        Me.vertHghLabel.Size = New System.Drawing.Size(104, 24)
        Me.vertHghLabel.TabIndex = 83
        Me.vertHghLabel.Text = "Length of Duct"
        '
        'editRackVEDLengthUnit
        '
        Me.editRackVEDLengthUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackVEDLengthUnit.Enabled = False
        Me.editRackVEDLengthUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editRackVEDLengthUnit.Location = New System.Drawing.Point(176, 40)
        Me.editRackVEDLengthUnit.Name = "editRackVEDLengthUnit"
        Me.editRackVEDLengthUnit.Size = New System.Drawing.Size(48, 21)
        Me.editRackVEDLengthUnit.TabIndex = 70
        '
        'editRackVEDLength
        '
        Me.editRackVEDLength.Enabled = False
        Me.editRackVEDLength.Location = New System.Drawing.Point(120, 40)
        Me.editRackVEDLength.Name = "editRackVEDLength"
        Me.editRackVEDLength.Size = New System.Drawing.Size(48, 20)
        Me.editRackVEDLength.TabIndex = 69
        Me.editRackVEDLength.Text = "2"
        '
        'editRackVED
        '
        Me.editRackVED.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editRackVED.Location = New System.Drawing.Point(8, 8)
        Me.editRackVED.Name = "editRackVED"
        Me.editRackVED.Size = New System.Drawing.Size(144, 24)
        Me.editRackVED.TabIndex = 68
        Me.editRackVED.Text = "Vertical Exhaust Duct"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(128, 248)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(40, 20)
        Me.TextBox2.TabIndex = 65
        Me.TextBox2.Text = "1803"
        '
        'ComboBox7
        '
        Me.ComboBox7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox7.Items.AddRange(New Object() {"CFM", "m3/sec"})
        Me.ComboBox7.Location = New System.Drawing.Point(176, 248)
        Me.ComboBox7.Name = "ComboBox7"
        Me.ComboBox7.Size = New System.Drawing.Size(48, 21)
        Me.ComboBox7.TabIndex = 64
        '
        'Label326
        '
        Me.Label326.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label326.Location = New System.Drawing.Point(8, 248)
        Me.Label326.Name = "Label326"
        Me.Label326.Size = New System.Drawing.Size(112, 24)
        Me.Label326.TabIndex = 63
        Me.Label326.Text = "Flow Rate per Rack"
        '
        'editRackModel
        '
        Me.editRackModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackModel.Location = New System.Drawing.Point(120, 56)
        Me.editRackModel.Name = "editRackModel"
        Me.editRackModel.Size = New System.Drawing.Size(104, 21)
        Me.editRackModel.TabIndex = 54
        '
        'Label226
        '
        Me.Label226.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label226.Location = New System.Drawing.Point(8, 56)
        Me.Label226.Name = "Label226"
        Me.Label226.Size = New System.Drawing.Size(104, 24)
        Me.Label226.TabIndex = 54
        Me.Label226.Text = "Select Model"
        '
        'editRackMake
        '
        Me.editRackMake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackMake.Items.AddRange(New Object() {"Chatsworth", "User Defined"})
        Me.editRackMake.Location = New System.Drawing.Point(120, 16)
        Me.editRackMake.Name = "editRackMake"
        Me.editRackMake.Size = New System.Drawing.Size(104, 21)
        Me.editRackMake.TabIndex = 53
        '
        'editcrackselectmake
        '
        Me.editcrackselectmake.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editcrackselectmake.Location = New System.Drawing.Point(8, 16)
        Me.editcrackselectmake.Name = "editcrackselectmake"
        Me.editcrackselectmake.Size = New System.Drawing.Size(104, 24)
        Me.editcrackselectmake.TabIndex = 52
        Me.editcrackselectmake.Text = "Select Make"
        '
        'editracknum
        '
        Me.editracknum.Location = New System.Drawing.Point(120, 137)
        Me.editracknum.MaximumSize = New System.Drawing.Size(114, 25)
        Me.editracknum.MinimumSize = New System.Drawing.Size(0, 21)
        Me.editracknum.Name = "editracknum"
        Me.editracknum.Size = New System.Drawing.Size(104, 21)
        Me.editracknum.TabIndex = 57
        Me.editracknum.Text = "5"
        '
        'editRackZDistUnit
        '
        Me.editRackZDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackZDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editRackZDistUnit.Location = New System.Drawing.Point(178, 216)
        Me.editRackZDistUnit.Name = "editRackZDistUnit"
        Me.editRackZDistUnit.Size = New System.Drawing.Size(48, 21)
        Me.editRackZDistUnit.TabIndex = 61
        '
        'editRackZDistInput
        '
        Me.editRackZDistInput.Location = New System.Drawing.Point(120, 216)
        Me.editRackZDistInput.Name = "editRackZDistInput"
        Me.editRackZDistInput.Size = New System.Drawing.Size(48, 20)
        Me.editRackZDistInput.TabIndex = 60
        Me.editRackZDistInput.Text = "2"
        '
        'editRackXDistInput
        '
        Me.editRackXDistInput.Location = New System.Drawing.Point(120, 176)
        Me.editRackXDistInput.Name = "editRackXDistInput"
        Me.editRackXDistInput.Size = New System.Drawing.Size(48, 20)
        Me.editRackXDistInput.TabIndex = 58
        Me.editRackXDistInput.Text = "2"
        '
        'Label86
        '
        Me.Label86.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label86.Location = New System.Drawing.Point(8, 216)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(104, 24)
        Me.Label86.TabIndex = 28
        Me.Label86.Text = "Start Z"
        '
        'Label87
        '
        Me.Label87.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label87.Location = New System.Drawing.Point(8, 176)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(104, 24)
        Me.Label87.TabIndex = 27
        Me.Label87.Text = "Start X"
        '
        'Label88
        '
        Me.Label88.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label88.Location = New System.Drawing.Point(8, 136)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(104, 24)
        Me.Label88.TabIndex = 25
        Me.Label88.Text = "Number of Racks"
        '
        'editRackXDistUnit
        '
        Me.editRackXDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackXDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editRackXDistUnit.Location = New System.Drawing.Point(178, 176)
        Me.editRackXDistUnit.Name = "editRackXDistUnit"
        Me.editRackXDistUnit.Size = New System.Drawing.Size(48, 21)
        Me.editRackXDistUnit.TabIndex = 59
        '
        'editRackAlign
        '
        Me.editRackAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackAlign.Items.AddRange(New Object() {"X Axis", "Z Axis"})
        Me.editRackAlign.Location = New System.Drawing.Point(120, 136)
        Me.editRackAlign.Name = "editRackAlign"
        Me.editRackAlign.Size = New System.Drawing.Size(104, 21)
        Me.editRackAlign.TabIndex = 34
        '
        'Label85
        '
        Me.Label85.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label85.Location = New System.Drawing.Point(8, 136)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(104, 24)
        Me.Label85.TabIndex = 33
        Me.Label85.Text = "Alignment Along"
        '
        'editRackName
        '
        Me.editRackName.Location = New System.Drawing.Point(120, 96)
        Me.editRackName.Name = "editRackName"
        Me.editRackName.Size = New System.Drawing.Size(104, 20)
        Me.editRackName.TabIndex = 56
        Me.editRackName.Text = "RackRow-0"
        '
        'Label89
        '
        Me.Label89.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label89.Location = New System.Drawing.Point(8, 96)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(104, 24)
        Me.Label89.TabIndex = 23
        Me.Label89.Text = "Name"
        '
        'editRackChatPanel
        '
        Me.editRackChatPanel.Controls.Add(Me.editRackChatHeightUnit)
        Me.editRackChatPanel.Controls.Add(Me.editRackChatDepth)
        Me.editRackChatPanel.Controls.Add(Me.editRackChatWidth)
        Me.editRackChatPanel.Controls.Add(Me.editRackChatHeight)
        Me.editRackChatPanel.Controls.Add(Me.Label323)
        Me.editRackChatPanel.Controls.Add(Me.editRackChatDepthUnit)
        Me.editRackChatPanel.Controls.Add(Me.Label324)
        Me.editRackChatPanel.Controls.Add(Me.editRackChatWidthUnit)
        Me.editRackChatPanel.Controls.Add(Me.Label325)
        Me.editRackChatPanel.Location = New System.Drawing.Point(-1, 248)
        Me.editRackChatPanel.Name = "editRackChatPanel"
        Me.editRackChatPanel.Size = New System.Drawing.Size(232, 112)
        Me.editRackChatPanel.TabIndex = 64
        Me.editRackChatPanel.Visible = False
        '
        'editRackChatHeightUnit
        '
        Me.editRackChatHeightUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackChatHeightUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm", "U"})
        Me.editRackChatHeightUnit.Location = New System.Drawing.Point(178, 8)
        Me.editRackChatHeightUnit.Name = "editRackChatHeightUnit"
        Me.editRackChatHeightUnit.Size = New System.Drawing.Size(48, 21)
        Me.editRackChatHeightUnit.TabIndex = 63
        '
        'editRackChatDepth
        '
        Me.editRackChatDepth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackChatDepth.Items.AddRange(New Object() {"1171", "1196", "1222", "1247", "1273", "1295"})
        Me.editRackChatDepth.Location = New System.Drawing.Point(120, 80)
        Me.editRackChatDepth.Name = "editRackChatDepth"
        Me.editRackChatDepth.Size = New System.Drawing.Size(50, 21)
        Me.editRackChatDepth.TabIndex = 66
        '
        'editRackChatWidth
        '
        Me.editRackChatWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackChatWidth.Items.AddRange(New Object() {"600", "700"})
        Me.editRackChatWidth.Location = New System.Drawing.Point(120, 44)
        Me.editRackChatWidth.Name = "editRackChatWidth"
        Me.editRackChatWidth.Size = New System.Drawing.Size(50, 21)
        Me.editRackChatWidth.TabIndex = 64
        '
        'editRackChatHeight
        '
        Me.editRackChatHeight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackChatHeight.Items.AddRange(New Object() {"42U", "43U", "44U", "45U"})
        Me.editRackChatHeight.Location = New System.Drawing.Point(120, 8)
        Me.editRackChatHeight.Name = "editRackChatHeight"
        Me.editRackChatHeight.Size = New System.Drawing.Size(48, 21)
        Me.editRackChatHeight.TabIndex = 62
        '
        'Label323
        '
        Me.Label323.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label323.Location = New System.Drawing.Point(8, 8)
        Me.Label323.Name = "Label323"
        Me.Label323.Size = New System.Drawing.Size(102, 24)
        Me.Label323.TabIndex = 51
        Me.Label323.Text = "Height (Y)"
        '
        'editRackChatDepthUnit
        '
        Me.editRackChatDepthUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackChatDepthUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editRackChatDepthUnit.Location = New System.Drawing.Point(178, 80)
        Me.editRackChatDepthUnit.Name = "editRackChatDepthUnit"
        Me.editRackChatDepthUnit.Size = New System.Drawing.Size(48, 21)
        Me.editRackChatDepthUnit.TabIndex = 67
        '
        'Label324
        '
        Me.Label324.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label324.Location = New System.Drawing.Point(8, 80)
        Me.Label324.Name = "Label324"
        Me.Label324.Size = New System.Drawing.Size(102, 24)
        Me.Label324.TabIndex = 48
        Me.Label324.Text = "Depth (Z)"
        '
        'editRackChatWidthUnit
        '
        Me.editRackChatWidthUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackChatWidthUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editRackChatWidthUnit.Location = New System.Drawing.Point(178, 44)
        Me.editRackChatWidthUnit.Name = "editRackChatWidthUnit"
        Me.editRackChatWidthUnit.Size = New System.Drawing.Size(48, 21)
        Me.editRackChatWidthUnit.TabIndex = 65
        '
        'Label325
        '
        Me.Label325.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label325.Location = New System.Drawing.Point(8, 44)
        Me.Label325.Name = "Label325"
        Me.Label325.Size = New System.Drawing.Size(102, 24)
        Me.Label325.TabIndex = 45
        Me.Label325.Text = "Width (X)"
        '
        'editRackDefPanel
        '
        Me.editRackDefPanel.Controls.Add(Me.editRackhunit)
        Me.editRackDefPanel.Controls.Add(Me.editRackHgh)
        Me.editRackDefPanel.Controls.Add(Me.Label162)
        Me.editRackDefPanel.Controls.Add(Me.Label161)
        Me.editRackDefPanel.Controls.Add(Me.editRackwunit)
        Me.editRackDefPanel.Controls.Add(Me.editRackWid)
        Me.editRackDefPanel.Controls.Add(Me.editRacklunit)
        Me.editRackDefPanel.Controls.Add(Me.editRackLen)
        Me.editRackDefPanel.Controls.Add(Me.Label156)
        Me.editRackDefPanel.Location = New System.Drawing.Point(-1, 248)
        Me.editRackDefPanel.Name = "editRackDefPanel"
        Me.editRackDefPanel.Size = New System.Drawing.Size(240, 120)
        Me.editRackDefPanel.TabIndex = 56
        '
        'editRackhunit
        '
        Me.editRackhunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackhunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm", "U"})
        Me.editRackhunit.Location = New System.Drawing.Point(178, 8)
        Me.editRackhunit.Name = "editRackhunit"
        Me.editRackhunit.Size = New System.Drawing.Size(48, 21)
        Me.editRackhunit.TabIndex = 83
        '
        'editRackHgh
        '
        Me.editRackHgh.Location = New System.Drawing.Point(120, 8)
        Me.editRackHgh.Name = "editRackHgh"
        Me.editRackHgh.Size = New System.Drawing.Size(48, 20)
        Me.editRackHgh.TabIndex = 82
        Me.editRackHgh.Text = "7"
        '
        'Label162
        '
        Me.Label162.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label162.Location = New System.Drawing.Point(8, 8)
        Me.Label162.Name = "Label162"
        Me.Label162.Size = New System.Drawing.Size(106, 24)
        Me.Label162.TabIndex = 81
        Me.Label162.Text = "Height"
        '
        'Label161
        '
        Me.Label161.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label161.Location = New System.Drawing.Point(8, 88)
        Me.Label161.Name = "Label161"
        Me.Label161.Size = New System.Drawing.Size(106, 24)
        Me.Label161.TabIndex = 80
        Me.Label161.Text = "Depth"
        '
        'editRackwunit
        '
        Me.editRackwunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackwunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editRackwunit.Location = New System.Drawing.Point(178, 88)
        Me.editRackwunit.Name = "editRackwunit"
        Me.editRackwunit.Size = New System.Drawing.Size(48, 21)
        Me.editRackwunit.TabIndex = 72
        '
        'editRackWid
        '
        Me.editRackWid.Location = New System.Drawing.Point(120, 88)
        Me.editRackWid.Name = "editRackWid"
        Me.editRackWid.Size = New System.Drawing.Size(48, 20)
        Me.editRackWid.TabIndex = 71
        Me.editRackWid.Text = "2"
        '
        'editRacklunit
        '
        Me.editRacklunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRacklunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editRacklunit.Location = New System.Drawing.Point(178, 48)
        Me.editRacklunit.Name = "editRacklunit"
        Me.editRacklunit.Size = New System.Drawing.Size(48, 21)
        Me.editRacklunit.TabIndex = 47
        '
        'editRackLen
        '
        Me.editRackLen.Location = New System.Drawing.Point(120, 48)
        Me.editRackLen.Name = "editRackLen"
        Me.editRackLen.Size = New System.Drawing.Size(48, 20)
        Me.editRackLen.TabIndex = 46
        Me.editRackLen.Text = "2"
        '
        'Label156
        '
        Me.Label156.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label156.Location = New System.Drawing.Point(8, 48)
        Me.Label156.Name = "Label156"
    End Sub

#End Region

End Class
