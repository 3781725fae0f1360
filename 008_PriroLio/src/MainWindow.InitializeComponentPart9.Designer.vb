Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    <DebuggerStepThrough()> _
    Private Sub InitializeComponentPart9()
        Me.Label333.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label330
        '
        Me.Label330.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label330.Location = New System.Drawing.Point(41, 19)
        Me.Label330.Name = "Label330"
        Me.Label330.Size = New System.Drawing.Size(90, 23)
        Me.Label330.TabIndex = 1
        Me.Label330.Text = "AdaptivCool Tile"
        Me.Label330.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkAdaptiveTile
        '
        Me.chkAdaptiveTile.AutoSize = True
        Me.chkAdaptiveTile.Location = New System.Drawing.Point(140, 25)
        Me.chkAdaptiveTile.Name = "chkAdaptiveTile"
        Me.chkAdaptiveTile.Size = New System.Drawing.Size(15, 14)
        Me.chkAdaptiveTile.TabIndex = 0
        Me.chkAdaptiveTile.UseVisualStyleBackColor = True
        '
        'editTileModel
        '
        Me.editTileModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editTileModel.Location = New System.Drawing.Point(104, 136)
        Me.editTileModel.Name = "editTileModel"
        Me.editTileModel.Size = New System.Drawing.Size(120, 21)
        Me.editTileModel.TabIndex = 65
        '
        'Label301
        '
        Me.Label301.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label301.Location = New System.Drawing.Point(8, 136)
        Me.Label301.Name = "Label301"
        Me.Label301.Size = New System.Drawing.Size(88, 24)
        Me.Label301.TabIndex = 64
        Me.Label301.Text = "Select Model"
        '
        'editTileMake
        '
        Me.editTileMake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editTileMake.Items.AddRange(New Object() {"Tate", "User Defined"})
        Me.editTileMake.Location = New System.Drawing.Point(104, 96)
        Me.editTileMake.Name = "editTileMake"
        Me.editTileMake.Size = New System.Drawing.Size(120, 21)
        Me.editTileMake.TabIndex = 63
        '
        'Label259
        '
        Me.Label259.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label259.Location = New System.Drawing.Point(8, 96)
        Me.Label259.Name = "Label259"
        Me.Label259.Size = New System.Drawing.Size(88, 24)
        Me.Label259.TabIndex = 62
        Me.Label259.Text = "Select Make"
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.editTileNumber)
        Me.GroupBox14.Controls.Add(Me.Label133)
        Me.GroupBox14.Controls.Add(Me.editindividualtile)
        Me.GroupBox14.Location = New System.Drawing.Point(0, 8)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(232, 80)
        Me.GroupBox14.TabIndex = 59
        Me.GroupBox14.TabStop = False
        '
        'editTileNumber
        '
        Me.editTileNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editTileNumber.Enabled = False
        Me.editTileNumber.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7"})
        Me.editTileNumber.Location = New System.Drawing.Point(104, 48)
        Me.editTileNumber.Name = "editTileNumber"
        Me.editTileNumber.Size = New System.Drawing.Size(120, 21)
        Me.editTileNumber.TabIndex = 61
        '
        'Label133
        '
        Me.Label133.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label133.Enabled = False
        Me.Label133.Location = New System.Drawing.Point(8, 48)
        Me.Label133.Name = "Label133"
        Me.Label133.Size = New System.Drawing.Size(88, 24)
        Me.Label133.TabIndex = 60
        Me.Label133.Text = "Tile Number"
        '
        'editindividualtile
        '
        Me.editindividualtile.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editindividualtile.Location = New System.Drawing.Point(8, 15)
        Me.editindividualtile.Name = "editindividualtile"
        Me.editindividualtile.Size = New System.Drawing.Size(180, 22)
        Me.editindividualtile.TabIndex = 59
        Me.editindividualtile.Text = "Individual Tile Specification"
        '
        'editTileopenAreaInput
        '
        Me.editTileopenAreaInput.Location = New System.Drawing.Point(104, 178)
        Me.editTileopenAreaInput.Name = "editTileopenAreaInput"
        Me.editTileopenAreaInput.Size = New System.Drawing.Size(120, 20)
        Me.editTileopenAreaInput.TabIndex = 67
        Me.editTileopenAreaInput.Text = "40"
        '
        'Label101
        '
        Me.Label101.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label101.Location = New System.Drawing.Point(8, 176)
        Me.Label101.Name = "Label101"
        Me.Label101.Size = New System.Drawing.Size(88, 24)
        Me.Label101.TabIndex = 45
        Me.Label101.Text = "% Open Area"
        '
        'editdummyTileName
        '
        Me.editdummyTileName.Location = New System.Drawing.Point(128, 24)
        Me.editdummyTileName.Name = "editdummyTileName"
        Me.editdummyTileName.Size = New System.Drawing.Size(96, 20)
        Me.editdummyTileName.TabIndex = 44
        Me.editdummyTileName.Text = "TileRow-0"
        '
        'Label102
        '
        Me.Label102.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label102.Location = New System.Drawing.Point(8, 24)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(104, 24)
        Me.Label102.TabIndex = 43
        Me.Label102.Text = "Tile Row Name"
        '
        'editTileOpenAreaUnit
        '
        Me.editTileOpenAreaUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editTileOpenAreaUnit.Items.AddRange(New Object() {"%"})
        Me.editTileOpenAreaUnit.Location = New System.Drawing.Point(160, 176)
        Me.editTileOpenAreaUnit.Name = "editTileOpenAreaUnit"
        Me.editTileOpenAreaUnit.Size = New System.Drawing.Size(64, 21)
        Me.editTileOpenAreaUnit.TabIndex = 47
        Me.editTileOpenAreaUnit.Visible = False
        '
        'editTileDisplay
        '
        Me.editTileDisplay.Controls.Add(Me.Panel24)
        Me.editTileDisplay.Controls.Add(Me.Panel25)
        Me.editTileDisplay.Controls.Add(Me.editTileColor)
        Me.editTileDisplay.Controls.Add(Me.Label130)
        Me.editTileDisplay.Location = New System.Drawing.Point(4, 22)
        Me.editTileDisplay.Name = "editTileDisplay"
        Me.editTileDisplay.Size = New System.Drawing.Size(232, 486)
        Me.editTileDisplay.TabIndex = 2
        Me.editTileDisplay.Text = "Display"
        '
        'Panel24
        '
        Me.Panel24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel24.Controls.Add(Me.editTileVisible)
        Me.Panel24.Location = New System.Drawing.Point(8, 136)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(216, 40)
        Me.Panel24.TabIndex = 19
        Me.Panel24.Visible = False
        '
        'editTileVisible
        '
        Me.editTileVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editTileVisible.Checked = True
        Me.editTileVisible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editTileVisible.Location = New System.Drawing.Point(32, 8)
        Me.editTileVisible.Name = "editTileVisible"
        Me.editTileVisible.Size = New System.Drawing.Size(144, 24)
        Me.editTileVisible.TabIndex = 3
        Me.editTileVisible.Text = "Object Visibility"
        '
        'Panel25
        '
        Me.Panel25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel25.Controls.Add(Me.editTileFill)
        Me.Panel25.Location = New System.Drawing.Point(8, 80)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(216, 40)
        Me.Panel25.TabIndex = 18
        Me.Panel25.Visible = False
        '
        'editTileFill
        '
        Me.editTileFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editTileFill.Checked = True
        Me.editTileFill.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editTileFill.Location = New System.Drawing.Point(32, 8)
        Me.editTileFill.Name = "editTileFill"
        Me.editTileFill.Size = New System.Drawing.Size(144, 24)
        Me.editTileFill.TabIndex = 3
        Me.editTileFill.Text = "Fill Object with Color"
        '
        'editTileColor
        '
        Me.editTileColor.BackColor = System.Drawing.Color.White
        Me.editTileColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editTileColor.Location = New System.Drawing.Point(176, 24)
        Me.editTileColor.Name = "editTileColor"
        Me.editTileColor.Size = New System.Drawing.Size(48, 32)
        Me.editTileColor.TabIndex = 17
        '
        'Label130
        '
        Me.Label130.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label130.Location = New System.Drawing.Point(8, 24)
        Me.Label130.Name = "Label130"
        Me.Label130.Size = New System.Drawing.Size(160, 32)
        Me.Label130.TabIndex = 16
        Me.Label130.Text = "Select color by clicking on the color icon at right"
        Me.Label130.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'editSupCoolTabControl
        '
        Me.editSupCoolTabControl.Controls.Add(Me.editsupgeometry)
        Me.editSupCoolTabControl.Controls.Add(Me.editsupspec)
        Me.editSupCoolTabControl.Controls.Add(Me.editsupdisplay)
        Me.editSupCoolTabControl.Location = New System.Drawing.Point(-1, 112)
        Me.editSupCoolTabControl.Name = "editSupCoolTabControl"
        Me.editSupCoolTabControl.SelectedIndex = 0
        Me.editSupCoolTabControl.Size = New System.Drawing.Size(240, 512)
        Me.editSupCoolTabControl.TabIndex = 28
        Me.editSupCoolTabControl.Visible = False
        '
        'editsupgeometry
        '
        Me.editsupgeometry.Controls.Add(Me.editSupNum)
        Me.editsupgeometry.Controls.Add(Me.Label298)
        Me.editsupgeometry.Controls.Add(Me.editSupMake)
        Me.editsupgeometry.Controls.Add(Me.Label236)
        Me.editsupgeometry.Controls.Add(Me.editSupName)
        Me.editsupgeometry.Controls.Add(Me.editSupModel)
        Me.editsupgeometry.Controls.Add(Me.Label251)
        Me.editsupgeometry.Controls.Add(Me.Label252)
        Me.editsupgeometry.Controls.Add(Me.Label299)
        Me.editsupgeometry.Controls.Add(Me.editSupAlign)
        Me.editsupgeometry.Controls.Add(Me.editSupXDOPanel)
        Me.editsupgeometry.Controls.Add(Me.editSupXDVPanel)
        Me.editsupgeometry.Controls.Add(Me.editSupDiffPanel)
        Me.editsupgeometry.Location = New System.Drawing.Point(4, 22)
        Me.editsupgeometry.Name = "editsupgeometry"
        Me.editsupgeometry.Size = New System.Drawing.Size(232, 486)
        Me.editsupgeometry.TabIndex = 0
        Me.editsupgeometry.Text = "Geometry"
        '
        'editSupNum
        '
        Me.editSupNum.Location = New System.Drawing.Point(120, 92)
        Me.editSupNum.Name = "editSupNum"
        Me.editSupNum.Size = New System.Drawing.Size(104, 20)
        Me.editSupNum.TabIndex = 62
        Me.editSupNum.Text = "5"
        '
        'Label298
        '
        Me.Label298.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label298.Location = New System.Drawing.Point(8, 92)
        Me.Label298.Name = "Label298"
        Me.Label298.Size = New System.Drawing.Size(104, 24)
        Me.Label298.TabIndex = 61
        Me.Label298.Text = "Number"
        '
        'editSupMake
        '
        Me.editSupMake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupMake.Items.AddRange(New Object() {"Liebert-XDV", "Liebert-XDO", "User Defined"})
        Me.editSupMake.Location = New System.Drawing.Point(120, 8)
        Me.editSupMake.Name = "editSupMake"
        Me.editSupMake.Size = New System.Drawing.Size(104, 21)
        Me.editSupMake.TabIndex = 57
        '
        'Label236
        '
        Me.Label236.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label236.Location = New System.Drawing.Point(8, 8)
        Me.Label236.Name = "Label236"
        Me.Label236.Size = New System.Drawing.Size(104, 24)
        Me.Label236.TabIndex = 56
        Me.Label236.Text = "Select Make"
        '
        'editSupName
        '
        Me.editSupName.Location = New System.Drawing.Point(120, 64)
        Me.editSupName.Name = "editSupName"
        Me.editSupName.Size = New System.Drawing.Size(104, 20)
        Me.editSupName.TabIndex = 35
        Me.editSupName.Text = "Sup_Cool_0"
        '
        'editSupModel
        '
        Me.editSupModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupModel.Items.AddRange(New Object() {"New"})
        Me.editSupModel.Location = New System.Drawing.Point(120, 36)
        Me.editSupModel.Name = "editSupModel"
        Me.editSupModel.Size = New System.Drawing.Size(104, 21)
        Me.editSupModel.TabIndex = 53
        '
        'Label251
        '
        Me.Label251.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label251.Location = New System.Drawing.Point(8, 64)
        Me.Label251.Name = "Label251"
        Me.Label251.Size = New System.Drawing.Size(104, 24)
        Me.Label251.TabIndex = 21
        Me.Label251.Text = "Name"
        '
        'Label252
        '
        Me.Label252.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label252.Location = New System.Drawing.Point(8, 36)
        Me.Label252.Name = "Label252"
        Me.Label252.Size = New System.Drawing.Size(104, 24)
        Me.Label252.TabIndex = 52
        Me.Label252.Text = "Select Model"
        '
        'Label299
        '
        Me.Label299.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label299.Location = New System.Drawing.Point(8, 92)
        Me.Label299.Name = "Label299"
        Me.Label299.Size = New System.Drawing.Size(104, 24)
        Me.Label299.TabIndex = 63
        Me.Label299.Text = "Align"
        '
        'editSupAlign
        '
        Me.editSupAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupAlign.Items.AddRange(New Object() {"X", "Z"})
        Me.editSupAlign.Location = New System.Drawing.Point(120, 92)
        Me.editSupAlign.Name = "editSupAlign"
        Me.editSupAlign.Size = New System.Drawing.Size(104, 21)
        Me.editSupAlign.TabIndex = 64
        '
        'editSupXDOPanel
        '
        Me.editSupXDOPanel.Controls.Add(Me.editXDOStartYunit)
        Me.editSupXDOPanel.Controls.Add(Me.editXDOStartY)
        Me.editSupXDOPanel.Controls.Add(Me.Label265)
        Me.editSupXDOPanel.Controls.Add(Me.editXDOStartZunit)
        Me.editSupXDOPanel.Controls.Add(Me.editXDOStartXunit)
        Me.editSupXDOPanel.Controls.Add(Me.editXDOStartZ)
        Me.editSupXDOPanel.Controls.Add(Me.editXDOStartX)
        Me.editSupXDOPanel.Controls.Add(Me.Label237)
        Me.editSupXDOPanel.Controls.Add(Me.Label264)
        Me.editSupXDOPanel.Location = New System.Drawing.Point(0, 120)
        Me.editSupXDOPanel.Name = "editSupXDOPanel"
        Me.editSupXDOPanel.Size = New System.Drawing.Size(232, 232)
        Me.editSupXDOPanel.TabIndex = 60
        '
        'editXDOStartYunit
        '
        Me.editXDOStartYunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editXDOStartYunit.ItemHeight = 13
        Me.editXDOStartYunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editXDOStartYunit.Location = New System.Drawing.Point(176, 72)
        Me.editXDOStartYunit.Name = "editXDOStartYunit"
        Me.editXDOStartYunit.Size = New System.Drawing.Size(48, 21)
        Me.editXDOStartYunit.TabIndex = 87
        '
        'editXDOStartY
        '
        Me.editXDOStartY.Location = New System.Drawing.Point(120, 72)
        Me.editXDOStartY.Name = "editXDOStartY"
        Me.editXDOStartY.Size = New System.Drawing.Size(48, 20)
        Me.editXDOStartY.TabIndex = 86
        Me.editXDOStartY.Text = "0"
        '
        'Label265
        '
        Me.Label265.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label265.Location = New System.Drawing.Point(8, 72)
        Me.Label265.Name = "Label265"
        Me.Label265.Size = New System.Drawing.Size(100, 24)
        Me.Label265.TabIndex = 85
        Me.Label265.Text = "Start Y"
        '
        'editXDOStartZunit
        '
        Me.editXDOStartZunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editXDOStartZunit.ItemHeight = 13
        Me.editXDOStartZunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editXDOStartZunit.Location = New System.Drawing.Point(176, 40)
        Me.editXDOStartZunit.Name = "editXDOStartZunit"
        Me.editXDOStartZunit.Size = New System.Drawing.Size(48, 21)
        Me.editXDOStartZunit.TabIndex = 84
        '
        'editXDOStartXunit
        '
        Me.editXDOStartXunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editXDOStartXunit.ItemHeight = 13
        Me.editXDOStartXunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editXDOStartXunit.Location = New System.Drawing.Point(176, 8)
        Me.editXDOStartXunit.Name = "editXDOStartXunit"
        Me.editXDOStartXunit.Size = New System.Drawing.Size(48, 21)
        Me.editXDOStartXunit.TabIndex = 83
        '
        'editXDOStartZ
        '
        Me.editXDOStartZ.Location = New System.Drawing.Point(120, 40)
        Me.editXDOStartZ.Name = "editXDOStartZ"
        Me.editXDOStartZ.Size = New System.Drawing.Size(48, 20)
        Me.editXDOStartZ.TabIndex = 80
        Me.editXDOStartZ.Text = "0"
        '
        'editXDOStartX
        '
        Me.editXDOStartX.Location = New System.Drawing.Point(120, 8)
        Me.editXDOStartX.Name = "editXDOStartX"
        Me.editXDOStartX.Size = New System.Drawing.Size(48, 20)
        Me.editXDOStartX.TabIndex = 79
        Me.editXDOStartX.Text = "0"
        '
        'Label237
        '
        Me.Label237.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label237.Location = New System.Drawing.Point(8, 40)
        Me.Label237.Name = "Label237"
        Me.Label237.Size = New System.Drawing.Size(104, 24)
        Me.Label237.TabIndex = 75
        Me.Label237.Text = "Start Z"
        '
        'Label264
        '
        Me.Label264.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label264.Location = New System.Drawing.Point(8, 8)
        Me.Label264.Name = "Label264"
        Me.Label264.Size = New System.Drawing.Size(104, 24)
        Me.Label264.TabIndex = 74
        Me.Label264.Text = "Start X"
        '
        'editSupXDVPanel
        '
        Me.editSupXDVPanel.Controls.Add(Me.GroupBox36)
        Me.editSupXDVPanel.Controls.Add(Me.editXDVStartYunit)
        Me.editSupXDVPanel.Controls.Add(Me.editXDVStartY)
        Me.editSupXDVPanel.Controls.Add(Me.Label268)
        Me.editSupXDVPanel.Controls.Add(Me.editXDVStartZunit)
        Me.editSupXDVPanel.Controls.Add(Me.editXDVStartXunit)
        Me.editSupXDVPanel.Controls.Add(Me.editXDVStartZ)
        Me.editSupXDVPanel.Controls.Add(Me.editXDVStartX)
        Me.editSupXDVPanel.Controls.Add(Me.Label266)
        Me.editSupXDVPanel.Controls.Add(Me.Label267)
        Me.editSupXDVPanel.Controls.Add(Me.editXDVRackNum)
        Me.editSupXDVPanel.Controls.Add(Me.Label262)
        Me.editSupXDVPanel.Controls.Add(Me.editXDVLoc)
        Me.editSupXDVPanel.Controls.Add(Me.Label269)
        Me.editSupXDVPanel.Location = New System.Drawing.Point(0, 120)
        Me.editSupXDVPanel.Name = "editSupXDVPanel"
        Me.editSupXDVPanel.Size = New System.Drawing.Size(232, 232)
        Me.editSupXDVPanel.TabIndex = 59
        '
        'GroupBox36
        '
        Me.GroupBox36.Controls.Add(Me.editXDVStacked)
        Me.GroupBox36.Location = New System.Drawing.Point(8, 104)
        Me.GroupBox36.Name = "GroupBox36"
        Me.GroupBox36.Size = New System.Drawing.Size(216, 32)
        Me.GroupBox36.TabIndex = 93
        Me.GroupBox36.TabStop = False
        '
        'editXDVStacked
        '
        Me.editXDVStacked.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editXDVStacked.Location = New System.Drawing.Point(8, 8)
        Me.editXDVStacked.Name = "editXDVStacked"
        Me.editXDVStacked.Size = New System.Drawing.Size(120, 16)
        Me.editXDVStacked.TabIndex = 2
        Me.editXDVStacked.Text = "Stacked"
        '
        'editXDVStartYunit
        '
        Me.editXDVStartYunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editXDVStartYunit.ItemHeight = 13
        Me.editXDVStartYunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editXDVStartYunit.Location = New System.Drawing.Point(176, 72)
        Me.editXDVStartYunit.Name = "editXDVStartYunit"
        Me.editXDVStartYunit.Size = New System.Drawing.Size(48, 21)
        Me.editXDVStartYunit.TabIndex = 87
        '
        'editXDVStartY
        '
        Me.editXDVStartY.Location = New System.Drawing.Point(120, 72)
        Me.editXDVStartY.Name = "editXDVStartY"
        Me.editXDVStartY.Size = New System.Drawing.Size(48, 20)
        Me.editXDVStartY.TabIndex = 86
        Me.editXDVStartY.Text = "0"
        '
        'Label268
        '
        Me.Label268.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label268.Location = New System.Drawing.Point(8, 72)
        Me.Label268.Name = "Label268"
        Me.Label268.Size = New System.Drawing.Size(104, 24)
        Me.Label268.TabIndex = 85
        Me.Label268.Text = "Start Y"
        '
        'editXDVStartZunit
        '
        Me.editXDVStartZunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editXDVStartZunit.ItemHeight = 13
        Me.editXDVStartZunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editXDVStartZunit.Location = New System.Drawing.Point(176, 40)
        Me.editXDVStartZunit.Name = "editXDVStartZunit"
        Me.editXDVStartZunit.Size = New System.Drawing.Size(48, 21)
        Me.editXDVStartZunit.TabIndex = 84
        '
        'editXDVStartXunit
        '
        Me.editXDVStartXunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editXDVStartXunit.ItemHeight = 13
        Me.editXDVStartXunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editXDVStartXunit.Location = New System.Drawing.Point(176, 8)
        Me.editXDVStartXunit.Name = "editXDVStartXunit"
        Me.editXDVStartXunit.Size = New System.Drawing.Size(48, 21)
        Me.editXDVStartXunit.TabIndex = 83
        '
        'editXDVStartZ
        '
        Me.editXDVStartZ.Location = New System.Drawing.Point(120, 40)
        Me.editXDVStartZ.Name = "editXDVStartZ"
        Me.editXDVStartZ.Size = New System.Drawing.Size(48, 20)
        Me.editXDVStartZ.TabIndex = 80
        Me.editXDVStartZ.Text = "0"
        '
        'editXDVStartX
        '
        Me.editXDVStartX.Location = New System.Drawing.Point(120, 8)
        Me.editXDVStartX.Name = "editXDVStartX"
        Me.editXDVStartX.Size = New System.Drawing.Size(48, 20)
        Me.editXDVStartX.TabIndex = 79
        Me.editXDVStartX.Text = "0"
        '
        'Label266
        '
        Me.Label266.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label266.Location = New System.Drawing.Point(8, 40)
        Me.Label266.Name = "Label266"
        Me.Label266.Size = New System.Drawing.Size(104, 24)
        Me.Label266.TabIndex = 75
        Me.Label266.Text = "Start Z"
        '
        'Label267
        '
        Me.Label267.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label267.Location = New System.Drawing.Point(8, 8)
        Me.Label267.Name = "Label267"
        Me.Label267.Size = New System.Drawing.Size(104, 24)
        Me.Label267.TabIndex = 74
        Me.Label267.Text = "Start X"
        '
        'editXDVRackNum
        '
        Me.editXDVRackNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editXDVRackNum.Enabled = False
        Me.editXDVRackNum.Items.AddRange(New Object() {"Top of Rack", "Hanging"})
        Me.editXDVRackNum.Location = New System.Drawing.Point(120, 8)
        Me.editXDVRackNum.Name = "editXDVRackNum"
        Me.editXDVRackNum.Size = New System.Drawing.Size(104, 21)
        Me.editXDVRackNum.TabIndex = 92
        Me.editXDVRackNum.Visible = False
        '
        'Label262
        '
        Me.Label262.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label262.Location = New System.Drawing.Point(8, 8)
        Me.Label262.Name = "Label262"
        Me.Label262.Size = New System.Drawing.Size(104, 24)
        Me.Label262.TabIndex = 91
        Me.Label262.Text = "Rack Row"
        '
        'editXDVLoc
        '
        Me.editXDVLoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editXDVLoc.Items.AddRange(New Object() {"Top of Rack", "Hanging"})
        Me.editXDVLoc.Location = New System.Drawing.Point(120, 8)
        Me.editXDVLoc.Name = "editXDVLoc"
        Me.editXDVLoc.Size = New System.Drawing.Size(104, 21)
        Me.editXDVLoc.TabIndex = 89
        Me.editXDVLoc.Visible = False
        '
        'Label269
        '
        Me.Label269.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label269.Location = New System.Drawing.Point(8, 8)
        Me.Label269.Name = "Label269"
        Me.Label269.Size = New System.Drawing.Size(104, 24)
        Me.Label269.TabIndex = 88
        Me.Label269.Text = "Location"
        Me.Label269.Visible = False
        '
        'editSupDiffPanel
        '
        Me.editSupDiffPanel.Controls.Add(Me.editDiffStartYunit)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffStartY)
        Me.editSupDiffPanel.Controls.Add(Me.Label242)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffWidunit)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffWid)
        Me.editSupDiffPanel.Controls.Add(Me.Label241)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffLenunit)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffHghunit)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffHgh)
        Me.editSupDiffPanel.Controls.Add(Me.Label240)
        Me.editSupDiffPanel.Controls.Add(Me.Label253)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffStartZunit)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffStartZ)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffStartXunit)
        Me.editSupDiffPanel.Controls.Add(Me.Label270)
        Me.editSupDiffPanel.Controls.Add(Me.Label271)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffLen)
        Me.editSupDiffPanel.Controls.Add(Me.editDiffStartX)
        Me.editSupDiffPanel.Location = New System.Drawing.Point(0, 120)
        Me.editSupDiffPanel.Name = "editSupDiffPanel"
        Me.editSupDiffPanel.Size = New System.Drawing.Size(232, 232)
        Me.editSupDiffPanel.TabIndex = 58
        '
        'editDiffStartYunit
        '
        Me.editDiffStartYunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editDiffStartYunit.ItemHeight = 13
        Me.editDiffStartYunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editDiffStartYunit.Location = New System.Drawing.Point(176, 72)
        Me.editDiffStartYunit.Name = "editDiffStartYunit"
        Me.editDiffStartYunit.Size = New System.Drawing.Size(48, 21)
        Me.editDiffStartYunit.TabIndex = 95
        '
        'editDiffStartY
        '
        Me.editDiffStartY.Location = New System.Drawing.Point(120, 72)
        Me.editDiffStartY.Name = "editDiffStartY"
        Me.editDiffStartY.Size = New System.Drawing.Size(48, 20)
        Me.editDiffStartY.TabIndex = 94
        Me.editDiffStartY.Text = "6"
        '
        'Label242
        '
        Me.Label242.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label242.Location = New System.Drawing.Point(8, 72)
        Me.Label242.Name = "Label242"
        Me.Label242.Size = New System.Drawing.Size(104, 24)
        Me.Label242.TabIndex = 93
        Me.Label242.Text = "Start Y"
        '
        'editDiffWidunit
        '
        Me.editDiffWidunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editDiffWidunit.ItemHeight = 13
        Me.editDiffWidunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editDiffWidunit.Location = New System.Drawing.Point(176, 136)
        Me.editDiffWidunit.Name = "editDiffWidunit"
        Me.editDiffWidunit.Size = New System.Drawing.Size(48, 21)
        Me.editDiffWidunit.TabIndex = 92
        '
        'editDiffWid
        '
        Me.editDiffWid.Location = New System.Drawing.Point(120, 136)
        Me.editDiffWid.Name = "editDiffWid"
        Me.editDiffWid.Size = New System.Drawing.Size(48, 20)
        Me.editDiffWid.TabIndex = 91
        Me.editDiffWid.Text = "2"
        '
        'Label241
        '
        Me.Label241.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label241.Location = New System.Drawing.Point(8, 136)
        Me.Label241.Name = "Label241"
        Me.Label241.Size = New System.Drawing.Size(104, 24)
        Me.Label241.TabIndex = 90
        Me.Label241.Text = "Width  (Z)"
        '
        'editDiffLenunit
        '
        Me.editDiffLenunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editDiffLenunit.ItemHeight = 13
        Me.editDiffLenunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editDiffLenunit.Location = New System.Drawing.Point(176, 104)
        Me.editDiffLenunit.Name = "editDiffLenunit"
        Me.editDiffLenunit.Size = New System.Drawing.Size(48, 21)
        Me.editDiffLenunit.TabIndex = 89
        '
        'editDiffHghunit
        '
        Me.editDiffHghunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editDiffHghunit.ItemHeight = 13
        Me.editDiffHghunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editDiffHghunit.Location = New System.Drawing.Point(176, 168)
        Me.editDiffHghunit.Name = "editDiffHghunit"
        Me.editDiffHghunit.Size = New System.Drawing.Size(48, 21)
        Me.editDiffHghunit.TabIndex = 88
        '
        'editDiffHgh
        '
        Me.editDiffHgh.Location = New System.Drawing.Point(120, 168)
        Me.editDiffHgh.Name = "editDiffHgh"
        Me.editDiffHgh.Size = New System.Drawing.Size(48, 20)
        Me.editDiffHgh.TabIndex = 87
        Me.editDiffHgh.Text = "2"
        '
        'Label240
        '
        Me.Label240.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label240.Location = New System.Drawing.Point(8, 168)
        Me.Label240.Name = "Label240"
        Me.Label240.Size = New System.Drawing.Size(104, 24)
        Me.Label240.TabIndex = 78
        Me.Label240.Text = "Height  (Y)"
        '
        'Label253
        '
        Me.Label253.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label253.Location = New System.Drawing.Point(8, 8)
        Me.Label253.Name = "Label253"
        Me.Label253.Size = New System.Drawing.Size(104, 24)
        Me.Label253.TabIndex = 74
        Me.Label253.Text = "Start X"
        '
        'editDiffStartZunit
        '
        Me.editDiffStartZunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editDiffStartZunit.ItemHeight = 13
        Me.editDiffStartZunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editDiffStartZunit.Location = New System.Drawing.Point(176, 40)
        Me.editDiffStartZunit.Name = "editDiffStartZunit"
        Me.editDiffStartZunit.Size = New System.Drawing.Size(48, 21)
        Me.editDiffStartZunit.TabIndex = 84
        '
        'editDiffStartZ
        '
        Me.editDiffStartZ.Location = New System.Drawing.Point(120, 40)
        Me.editDiffStartZ.Name = "editDiffStartZ"
        Me.editDiffStartZ.Size = New System.Drawing.Size(48, 20)
        Me.editDiffStartZ.TabIndex = 80
        Me.editDiffStartZ.Text = "0"
        '
        'editDiffStartXunit
        '
        Me.editDiffStartXunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editDiffStartXunit.ItemHeight = 13
        Me.editDiffStartXunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editDiffStartXunit.Location = New System.Drawing.Point(176, 8)
        Me.editDiffStartXunit.Name = "editDiffStartXunit"
        Me.editDiffStartXunit.Size = New System.Drawing.Size(48, 21)
        Me.editDiffStartXunit.TabIndex = 83
        '
        'Label270
        '
        Me.Label270.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label270.Location = New System.Drawing.Point(8, 104)
        Me.Label270.Name = "Label270"
        Me.Label270.Size = New System.Drawing.Size(104, 22)
        Me.Label270.TabIndex = 76
        Me.Label270.Text = "Length  (X)"
        '
        'Label271
        '
        Me.Label271.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label271.Location = New System.Drawing.Point(8, 40)
        Me.Label271.Name = "Label271"
        Me.Label271.Size = New System.Drawing.Size(104, 24)
        Me.Label271.TabIndex = 75
        Me.Label271.Text = "Start Z"
        '
        'editDiffLen
        '
        Me.editDiffLen.Location = New System.Drawing.Point(120, 104)
        Me.editDiffLen.Name = "editDiffLen"
        Me.editDiffLen.Size = New System.Drawing.Size(48, 20)
        Me.editDiffLen.TabIndex = 81
        Me.editDiffLen.Text = "2"
        '
        'editDiffStartX
        '
        Me.editDiffStartX.Location = New System.Drawing.Point(120, 8)
        Me.editDiffStartX.Name = "editDiffStartX"
        Me.editDiffStartX.Size = New System.Drawing.Size(48, 20)
        Me.editDiffStartX.TabIndex = 79
        Me.editDiffStartX.Text = "0"
        '
        'editsupspec
        '
        Me.editsupspec.Controls.Add(Me.GroupBox29)
        Me.editsupspec.Controls.Add(Me.editSupFlowDir)
        Me.editsupspec.Controls.Add(Me.Label300)
        Me.editsupspec.Controls.Add(Me.GroupBox28)
        Me.editsupspec.Controls.Add(Me.editDummySupName)
        Me.editsupspec.Controls.Add(Me.Label261)
        Me.editsupspec.Location = New System.Drawing.Point(4, 22)
        Me.editsupspec.Name = "editsupspec"
        Me.editsupspec.Size = New System.Drawing.Size(232, 486)
        Me.editsupspec.TabIndex = 1
        Me.editsupspec.Text = "Specifications"
        Me.editsupspec.Visible = False
        '
        'GroupBox29
        '
        Me.GroupBox29.Controls.Add(Me.GroupBox38)
        Me.GroupBox29.Controls.Add(Me.editsupCoolFreq)
        Me.GroupBox29.Controls.Add(Me.Label303)
        Me.GroupBox29.Controls.Add(Me.editsupcoolFanNum)
        Me.GroupBox29.Controls.Add(Me.Label302)
        Me.GroupBox29.Controls.Add(Me.editSupFlowRateUnit)
        Me.GroupBox29.Controls.Add(Me.editSupFlowRate)
        Me.GroupBox29.Controls.Add(Me.Label260)
        Me.GroupBox29.Controls.Add(Me.editSupindNum)
        Me.GroupBox29.Controls.Add(Me.Label293)
        Me.GroupBox29.Controls.Add(Me.editSupinds)
        Me.GroupBox29.Controls.Add(Me.editsupcoolthermotempUnit)
        Me.GroupBox29.Controls.Add(Me.editsupcoolthermotemp)
        Me.GroupBox29.Controls.Add(Me.Label308)
        Me.GroupBox29.Controls.Add(Me.editsupcoolPerfPanel)
        Me.GroupBox29.Controls.Add(Me.editSupSupTempPanel)
        Me.GroupBox29.Controls.Add(Me.editSupCoolSpec)
        Me.GroupBox29.Controls.Add(Me.Label256)
        Me.GroupBox29.Controls.Add(Me.editSupCoolCapPanel)
        Me.GroupBox29.Controls.Add(Me.editSupTempDropPanel)
        Me.GroupBox29.Location = New System.Drawing.Point(0, 8)
        Me.GroupBox29.Name = "GroupBox29"
        Me.GroupBox29.Size = New System.Drawing.Size(232, 368)
        Me.GroupBox29.TabIndex = 48
        Me.GroupBox29.TabStop = False
        '
        'GroupBox38
        '
        Me.GroupBox38.Controls.Add(Me.editsupcoolCoilStatus)
        Me.GroupBox38.Controls.Add(Me.editsupcoolOn)
        Me.GroupBox38.Location = New System.Drawing.Point(8, 256)
        Me.GroupBox38.Name = "GroupBox38"
        Me.GroupBox38.Size = New System.Drawing.Size(216, 88)
        Me.GroupBox38.TabIndex = 91
        Me.GroupBox38.TabStop = False
        Me.GroupBox38.Text = "Status"
        '
        'editsupcoolCoilStatus
        '
        Me.editsupcoolCoilStatus.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editsupcoolCoilStatus.Checked = True
        Me.editsupcoolCoilStatus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editsupcoolCoilStatus.Location = New System.Drawing.Point(8, 56)
        Me.editsupcoolCoilStatus.Name = "editsupcoolCoilStatus"
        Me.editsupcoolCoilStatus.Size = New System.Drawing.Size(120, 16)
        Me.editsupcoolCoilStatus.TabIndex = 3
        Me.editsupcoolCoilStatus.Text = "Coil:   ON"
        '
        'editsupcoolOn
        '
        Me.editsupcoolOn.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editsupcoolOn.Checked = True
        Me.editsupcoolOn.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editsupcoolOn.Location = New System.Drawing.Point(8, 24)
        Me.editsupcoolOn.Name = "editsupcoolOn"
        Me.editsupcoolOn.Size = New System.Drawing.Size(120, 16)
        Me.editsupcoolOn.TabIndex = 2
        Me.editsupcoolOn.Text = "Fan:   ON"
        '
        'editsupCoolFreq
        '
        Me.editsupCoolFreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editsupCoolFreq.Items.AddRange(New Object() {"50 Hz", "60 Hz"})
        Me.editsupCoolFreq.Location = New System.Drawing.Point(128, 192)
        Me.editsupCoolFreq.Name = "editsupCoolFreq"
        Me.editsupCoolFreq.Size = New System.Drawing.Size(96, 21)
        Me.editsupCoolFreq.TabIndex = 76
        '
        'Label303
        '
        Me.Label303.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label303.Location = New System.Drawing.Point(8, 192)
        Me.Label303.Name = "Label303"
        Me.Label303.Size = New System.Drawing.Size(112, 24)
        Me.Label303.TabIndex = 75
        Me.Label303.Text = "Rated Frequency"
        '
        'editsupcoolFanNum
        '
        Me.editsupcoolFanNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editsupcoolFanNum.Items.AddRange(New Object() {"1", "2"})
        Me.editsupcoolFanNum.Location = New System.Drawing.Point(128, 160)
        Me.editsupcoolFanNum.Name = "editsupcoolFanNum"
        Me.editsupcoolFanNum.Size = New System.Drawing.Size(96, 21)
        Me.editsupcoolFanNum.TabIndex = 74
        '
        'Label302
        '
        Me.Label302.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label302.Location = New System.Drawing.Point(8, 160)
        Me.Label302.Name = "Label302"
        Me.Label302.Size = New System.Drawing.Size(112, 24)
        Me.Label302.TabIndex = 73
        Me.Label302.Text = "Number of Fans"
        '
        'editSupFlowRateUnit
        '
        Me.editSupFlowRateUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupFlowRateUnit.Items.AddRange(New Object() {"CFM", "m3/sec"})
        Me.editSupFlowRateUnit.Location = New System.Drawing.Point(176, 224)
        Me.editSupFlowRateUnit.Name = "editSupFlowRateUnit"
        Me.editSupFlowRateUnit.Size = New System.Drawing.Size(48, 21)
        Me.editSupFlowRateUnit.TabIndex = 71
        '
        'editSupFlowRate
        '
        Me.editSupFlowRate.Enabled = False
        Me.editSupFlowRate.Location = New System.Drawing.Point(128, 224)
        Me.editSupFlowRate.Name = "editSupFlowRate"
        Me.editSupFlowRate.Size = New System.Drawing.Size(40, 20)
        Me.editSupFlowRate.TabIndex = 70
        Me.editSupFlowRate.Text = "3200"
        '
        'Label260
        '
        Me.Label260.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label260.Location = New System.Drawing.Point(8, 224)
        Me.Label260.Name = "Label260"
        Me.Label260.Size = New System.Drawing.Size(112, 24)
        Me.Label260.TabIndex = 69
        Me.Label260.Text = "Flow Rate"
        '
        'editSupindNum
        '
        Me.editSupindNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupindNum.Enabled = False
        Me.editSupindNum.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7"})
        Me.editSupindNum.Location = New System.Drawing.Point(128, 40)
        Me.editSupindNum.Name = "editSupindNum"
        Me.editSupindNum.Size = New System.Drawing.Size(96, 21)
        Me.editSupindNum.TabIndex = 68
        '
        'Label293
        '
        Me.Label293.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label293.Enabled = False
        Me.Label293.Location = New System.Drawing.Point(8, 40)
        Me.Label293.Name = "Label293"
        Me.Label293.Size = New System.Drawing.Size(112, 24)
        Me.Label293.TabIndex = 67
        Me.Label293.Text = "Number"
        '
        'editSupinds
        '
        Me.editSupinds.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editSupinds.Location = New System.Drawing.Point(8, 8)
        Me.editSupinds.Name = "editSupinds"
        Me.editSupinds.Size = New System.Drawing.Size(168, 24)
        Me.editSupinds.TabIndex = 66
        Me.editSupinds.Text = "Individual Specification"
        '
        'editsupcoolthermotempUnit
        '
        Me.editsupcoolthermotempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editsupcoolthermotempUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editsupcoolthermotempUnit.Location = New System.Drawing.Point(176, 256)
        Me.editsupcoolthermotempUnit.Name = "editsupcoolthermotempUnit"
        Me.editsupcoolthermotempUnit.Size = New System.Drawing.Size(48, 21)
        Me.editsupcoolthermotempUnit.TabIndex = 94
        '
        'editsupcoolthermotemp
        '
        Me.editsupcoolthermotemp.Location = New System.Drawing.Point(128, 256)
        Me.editsupcoolthermotemp.Name = "editsupcoolthermotemp"
        Me.editsupcoolthermotemp.Size = New System.Drawing.Size(40, 20)
        Me.editsupcoolthermotemp.TabIndex = 93
        Me.editsupcoolthermotemp.Text = "75"
        '
        'Label308
        '
        Me.Label308.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label308.Location = New System.Drawing.Point(8, 256)
        Me.Label308.Name = "Label308"
        Me.Label308.Size = New System.Drawing.Size(112, 24)
        Me.Label308.TabIndex = 92
        Me.Label308.Text = "Thermo Stat Temp"
        '
        'editsupcoolPerfPanel
        '
        Me.editsupcoolPerfPanel.Controls.Add(Me.editSupCoolPerfBttn)
        Me.editsupcoolPerfPanel.Location = New System.Drawing.Point(8, 112)
        Me.editsupcoolPerfPanel.Name = "editsupcoolPerfPanel"
        Me.editsupcoolPerfPanel.Size = New System.Drawing.Size(216, 40)
        Me.editsupcoolPerfPanel.TabIndex = 72
        '
        'editSupCoolPerfBttn
        '
        Me.editSupCoolPerfBttn.Location = New System.Drawing.Point(0, 8)
        Me.editSupCoolPerfBttn.Name = "editSupCoolPerfBttn"
        Me.editSupCoolPerfBttn.Size = New System.Drawing.Size(216, 24)
        Me.editSupCoolPerfBttn.TabIndex = 42
        Me.editSupCoolPerfBttn.Text = "Performance Data"
        '
        'editSupSupTempPanel
        '
        Me.editSupSupTempPanel.Controls.Add(Me.editSupSupTempUnit)
        Me.editSupSupTempPanel.Controls.Add(Me.editSupSupTemp)
        Me.editSupSupTempPanel.Location = New System.Drawing.Point(8, 112)
        Me.editSupSupTempPanel.Name = "editSupSupTempPanel"
        Me.editSupSupTempPanel.Size = New System.Drawing.Size(216, 40)
        Me.editSupSupTempPanel.TabIndex = 49
        '
        'editSupSupTempUnit
        '
        Me.editSupSupTempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupSupTempUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editSupSupTempUnit.Location = New System.Drawing.Point(120, 8)
        Me.editSupSupTempUnit.Name = "editSupSupTempUnit"
        Me.editSupSupTempUnit.Size = New System.Drawing.Size(96, 21)
        Me.editSupSupTempUnit.TabIndex = 43
        '
        'editSupSupTemp
        '
        Me.editSupSupTemp.Location = New System.Drawing.Point(0, 8)
        Me.editSupSupTemp.Name = "editSupSupTemp"
        Me.editSupSupTemp.Size = New System.Drawing.Size(112, 20)
        Me.editSupSupTemp.TabIndex = 42
        Me.editSupSupTemp.Text = "60"
        '
        'editSupCoolSpec
        '
        Me.editSupCoolSpec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupCoolSpec.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.editSupCoolSpec.ItemHeight = 15
        Me.editSupCoolSpec.Items.AddRange(New Object() {"Cooling Capacity", "Temperature Drop", "Performance Data", "Supply Temperature"})
        Me.editSupCoolSpec.Location = New System.Drawing.Point(8, 88)
        Me.editSupCoolSpec.Name = "editSupCoolSpec"
        Me.editSupCoolSpec.Size = New System.Drawing.Size(216, 23)
        Me.editSupCoolSpec.TabIndex = 45
        '
        'Label256
        '
        Me.Label256.Location = New System.Drawing.Point(8, 72)
        Me.Label256.Name = "Label256"
        Me.Label256.Size = New System.Drawing.Size(200, 24)
        Me.Label256.TabIndex = 50
        Me.Label256.Text = "Cooling Specifications"
        '
        'editSupCoolCapPanel
        '
        Me.editSupCoolCapPanel.Controls.Add(Me.editSupCoolCapUnit)
        Me.editSupCoolCapPanel.Controls.Add(Me.editSupCoolCap)
        Me.editSupCoolCapPanel.Location = New System.Drawing.Point(8, 112)
        Me.editSupCoolCapPanel.Name = "editSupCoolCapPanel"
        Me.editSupCoolCapPanel.Size = New System.Drawing.Size(216, 40)
        Me.editSupCoolCapPanel.TabIndex = 48
        '
        'editSupCoolCapUnit
        '
        Me.editSupCoolCapUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupCoolCapUnit.Items.AddRange(New Object() {"kW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s", "Ton"})
        Me.editSupCoolCapUnit.Location = New System.Drawing.Point(128, 8)
        Me.editSupCoolCapUnit.Name = "editSupCoolCapUnit"
        Me.editSupCoolCapUnit.Size = New System.Drawing.Size(88, 21)
        Me.editSupCoolCapUnit.TabIndex = 43
        '
        'editSupCoolCap
        '
        Me.editSupCoolCap.Location = New System.Drawing.Point(0, 8)
        Me.editSupCoolCap.Name = "editSupCoolCap"
        Me.editSupCoolCap.Size = New System.Drawing.Size(104, 20)
        Me.editSupCoolCap.TabIndex = 42
        Me.editSupCoolCap.Text = "20"
        '
        'editSupTempDropPanel
        '
        Me.editSupTempDropPanel.Controls.Add(Me.editSupTempDropUnit)
        Me.editSupTempDropPanel.Controls.Add(Me.editSupTempDrop)
        Me.editSupTempDropPanel.Location = New System.Drawing.Point(8, 112)
        Me.editSupTempDropPanel.Name = "editSupTempDropPanel"
        Me.editSupTempDropPanel.Size = New System.Drawing.Size(216, 40)
        Me.editSupTempDropPanel.TabIndex = 47
        Me.editSupTempDropPanel.Visible = False
        '
        'editSupTempDropUnit
        '
        Me.editSupTempDropUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupTempDropUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editSupTempDropUnit.Location = New System.Drawing.Point(120, 8)
        Me.editSupTempDropUnit.Name = "editSupTempDropUnit"
        Me.editSupTempDropUnit.Size = New System.Drawing.Size(96, 21)
        Me.editSupTempDropUnit.TabIndex = 43
        '
        'editSupTempDrop
        '
        Me.editSupTempDrop.Location = New System.Drawing.Point(0, 8)
        Me.editSupTempDrop.Name = "editSupTempDrop"
        Me.editSupTempDrop.Size = New System.Drawing.Size(112, 20)
        Me.editSupTempDrop.TabIndex = 42
        Me.editSupTempDrop.Text = "20"
        '
        'editSupFlowDir
        '
        Me.editSupFlowDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupFlowDir.Items.AddRange(New Object() {"CFM", "m3/sec"})
        Me.editSupFlowDir.Location = New System.Drawing.Point(112, 48)
        Me.editSupFlowDir.Name = "editSupFlowDir"
        Me.editSupFlowDir.Size = New System.Drawing.Size(112, 21)
        Me.editSupFlowDir.TabIndex = 73
        '
        'Label300
        '
        Me.Label300.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label300.Location = New System.Drawing.Point(8, 48)
        Me.Label300.Name = "Label300"
        Me.Label300.Size = New System.Drawing.Size(96, 24)
        Me.Label300.TabIndex = 72
        Me.Label300.Text = "Flow Direction"
        '
        'GroupBox28
        '
        Me.GroupBox28.Controls.Add(Me.editSupThermoStatUnit)
        Me.GroupBox28.Controls.Add(Me.editSupThermoStat)
        Me.GroupBox28.Controls.Add(Me.Label255)
        Me.GroupBox28.Location = New System.Drawing.Point(0, 312)
        Me.GroupBox28.Name = "GroupBox28"
        Me.GroupBox28.Size = New System.Drawing.Size(232, 64)
        Me.GroupBox28.TabIndex = 49
        Me.GroupBox28.TabStop = False
        Me.GroupBox28.Visible = False
        '
        'editSupThermoStatUnit
        '
        Me.editSupThermoStatUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editSupThermoStatUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editSupThermoStatUnit.Location = New System.Drawing.Point(136, 0)
        Me.editSupThermoStatUnit.Name = "editSupThermoStatUnit"
        Me.editSupThermoStatUnit.Size = New System.Drawing.Size(80, 21)
        Me.editSupThermoStatUnit.TabIndex = 46
        '
        'editSupThermoStat
        '
        Me.editSupThermoStat.Location = New System.Drawing.Point(16, 0)
        Me.editSupThermoStat.Name = "editSupThermoStat"
        Me.editSupThermoStat.Size = New System.Drawing.Size(96, 20)
        Me.editSupThermoStat.TabIndex = 45
        Me.editSupThermoStat.Text = "75"
        '
        'Label255
        '
        Me.Label255.Location = New System.Drawing.Point(16, 14)
        Me.Label255.Name = "Label255"
        Me.Label255.Size = New System.Drawing.Size(200, 16)
        Me.Label255.TabIndex = 44
        Me.Label255.Text = "Thermostat Setting"
        '
        'editDummySupName
        '
        Me.editDummySupName.Location = New System.Drawing.Point(128, 16)
        Me.editDummySupName.Name = "editDummySupName"
        Me.editDummySupName.Size = New System.Drawing.Size(96, 20)
        Me.editDummySupName.TabIndex = 37
        Me.editDummySupName.Text = "Sup_Cool_0"
        '
        'Label261
        '
        Me.Label261.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label261.Location = New System.Drawing.Point(8, 16)
        Me.Label261.Name = "Label261"
        Me.Label261.Size = New System.Drawing.Size(112, 24)
        Me.Label261.TabIndex = 36
        Me.Label261.Text = "Name"
        '
        'editsupdisplay
        '
        Me.editsupdisplay.Controls.Add(Me.Panel41)
        Me.editsupdisplay.Controls.Add(Me.Panel42)
        Me.editsupdisplay.Controls.Add(Me.editSupColor)
        Me.editsupdisplay.Controls.Add(Me.Label263)
        Me.editsupdisplay.Location = New System.Drawing.Point(4, 22)
        Me.editsupdisplay.Name = "editsupdisplay"
        Me.editsupdisplay.Size = New System.Drawing.Size(232, 486)
        Me.editsupdisplay.TabIndex = 2
        Me.editsupdisplay.Text = "Display"
        Me.editsupdisplay.Visible = False
        '
        'Panel41
        '
        Me.Panel41.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel41.Controls.Add(Me.CheckBox5)
        Me.Panel41.Location = New System.Drawing.Point(8, 136)
        Me.Panel41.Name = "Panel41"
        Me.Panel41.Size = New System.Drawing.Size(216, 40)
        Me.Panel41.TabIndex = 19
        Me.Panel41.Visible = False
        '
        'CheckBox5
        '
        Me.CheckBox5.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox5.Checked = True
        Me.CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox5.Location = New System.Drawing.Point(32, 8)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(144, 24)
        Me.CheckBox5.TabIndex = 3
        Me.CheckBox5.Text = "Object Visibility"
        '
        'Panel42
        '
        Me.Panel42.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel42.Controls.Add(Me.CheckBox6)
        Me.Panel42.Location = New System.Drawing.Point(8, 80)
        Me.Panel42.Name = "Panel42"
        Me.Panel42.Size = New System.Drawing.Size(216, 40)
        Me.Panel42.TabIndex = 18
        Me.Panel42.Visible = False
        '
        'CheckBox6
        '
        Me.CheckBox6.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox6.Checked = True
        Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox6.Location = New System.Drawing.Point(32, 8)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(144, 24)
        Me.CheckBox6.TabIndex = 3
        Me.CheckBox6.Text = "Fill Object with Color"
        '
        'editSupColor
        '
        Me.editSupColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.editSupColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editSupColor.Location = New System.Drawing.Point(176, 24)
        Me.editSupColor.Name = "editSupColor"
        Me.editSupColor.Size = New System.Drawing.Size(48, 32)
        Me.editSupColor.TabIndex = 17
        '
        'Label263
        '
        Me.Label263.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label263.Location = New System.Drawing.Point(8, 24)
        Me.Label263.Name = "Label263"
        Me.Label263.Size = New System.Drawing.Size(160, 32)
        Me.Label263.TabIndex = 16
        Me.Label263.Text = "Select color by clicking on the color icon at right"
        Me.Label263.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'editGrilTabcontrol
        '
        Me.editGrilTabcontrol.Controls.Add(Me.editGrilGeometry)
        Me.editGrilTabcontrol.Controls.Add(Me.editGrilFlow)
        Me.editGrilTabcontrol.Controls.Add(Me.editGrilDisplay)
        Me.editGrilTabcontrol.Location = New System.Drawing.Point(-1, 112)
        Me.editGrilTabcontrol.Name = "editGrilTabcontrol"
        Me.editGrilTabcontrol.SelectedIndex = 0
        Me.editGrilTabcontrol.Size = New System.Drawing.Size(240, 512)
        Me.editGrilTabcontrol.TabIndex = 27
        Me.editGrilTabcontrol.Visible = False
        '
        'editGrilGeometry
        '
        Me.editGrilGeometry.Controls.Add(Me.editGrilwunit)
        Me.editGrilGeometry.Controls.Add(Me.editGrilWid)
        Me.editGrilGeometry.Controls.Add(Me.editGrilLen)
        Me.editGrilGeometry.Controls.Add(Me.Label232)
        Me.editGrilGeometry.Controls.Add(Me.Label233)
        Me.editGrilGeometry.Controls.Add(Me.editGrillunit)
        Me.editGrilGeometry.Controls.Add(Me.editgrilName)
        Me.editGrilGeometry.Controls.Add(Me.editGrilStartZunit)
        Me.editGrilGeometry.Controls.Add(Me.editGrilStartZ)
        Me.editGrilGeometry.Controls.Add(Me.editGrilStartX)
        Me.editGrilGeometry.Controls.Add(Me.Label224)
        Me.editGrilGeometry.Controls.Add(Me.Label225)
        Me.editGrilGeometry.Controls.Add(Me.editGrilStartXunit)
        Me.editGrilGeometry.Controls.Add(Me.Label227)
        Me.editGrilGeometry.Location = New System.Drawing.Point(4, 22)
        Me.editGrilGeometry.Name = "editGrilGeometry"
        Me.editGrilGeometry.Size = New System.Drawing.Size(232, 486)
        Me.editGrilGeometry.TabIndex = 0
        Me.editGrilGeometry.Text = "Geometry"
        '
        'editGrilwunit
        '
        Me.editGrilwunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editGrilwunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editGrilwunit.Location = New System.Drawing.Point(178, 144)
        Me.editGrilwunit.Name = "editGrilwunit"
        Me.editGrilwunit.Size = New System.Drawing.Size(48, 21)
        Me.editGrilwunit.TabIndex = 58
        '
        'editGrilWid
        '
        Me.editGrilWid.Location = New System.Drawing.Point(126, 144)
        Me.editGrilWid.Name = "editGrilWid"
        Me.editGrilWid.Size = New System.Drawing.Size(48, 20)
        Me.editGrilWid.TabIndex = 57
        Me.editGrilWid.Text = "2"
        '
        'editGrilLen
        '
        Me.editGrilLen.Location = New System.Drawing.Point(126, 112)
        Me.editGrilLen.Name = "editGrilLen"
        Me.editGrilLen.Size = New System.Drawing.Size(48, 20)
        Me.editGrilLen.TabIndex = 56
        Me.editGrilLen.Text = "4"
        '
        'Label232
        '
        Me.Label232.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label232.Location = New System.Drawing.Point(6, 144)
        Me.Label232.Name = "Label232"
        Me.Label232.Size = New System.Drawing.Size(112, 24)
        Me.Label232.TabIndex = 55
        Me.Label232.Text = "Width (Z)"
        '
        'Label233
        '
        Me.Label233.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label233.Location = New System.Drawing.Point(6, 112)
        Me.Label233.Name = "Label233"
        Me.Label233.Size = New System.Drawing.Size(112, 24)
        Me.Label233.TabIndex = 54
        Me.Label233.Text = "Length (X)"
        '
        'editGrillunit
        '
        Me.editGrillunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editGrillunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editGrillunit.Location = New System.Drawing.Point(178, 112)
        Me.editGrillunit.Name = "editGrillunit"
        Me.editGrillunit.Size = New System.Drawing.Size(48, 21)
        Me.editGrillunit.TabIndex = 53
        '
        'editgrilName
        '
        Me.editgrilName.Location = New System.Drawing.Point(128, 16)
        Me.editgrilName.Name = "editgrilName"
        Me.editgrilName.Size = New System.Drawing.Size(96, 20)
        Me.editgrilName.TabIndex = 42
        Me.editgrilName.Text = "GrilRow_0"
        '
        'editGrilStartZunit
        '
        Me.editGrilStartZunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editGrilStartZunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editGrilStartZunit.Location = New System.Drawing.Point(180, 80)
        Me.editGrilStartZunit.Name = "editGrilStartZunit"
        Me.editGrilStartZunit.Size = New System.Drawing.Size(48, 21)
        Me.editGrilStartZunit.TabIndex = 41
        '
        'editGrilStartZ
        '
        Me.editGrilStartZ.Location = New System.Drawing.Point(128, 80)
        Me.editGrilStartZ.Name = "editGrilStartZ"
        Me.editGrilStartZ.Size = New System.Drawing.Size(48, 20)
        Me.editGrilStartZ.TabIndex = 40
        Me.editGrilStartZ.Text = "0"
        '
        'editGrilStartX
        '
        Me.editGrilStartX.Location = New System.Drawing.Point(128, 48)
        Me.editGrilStartX.Name = "editGrilStartX"
        Me.editGrilStartX.Size = New System.Drawing.Size(48, 20)
        Me.editGrilStartX.TabIndex = 39
        Me.editGrilStartX.Text = "0"
        '
        'Label224
        '
        Me.Label224.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label224.Location = New System.Drawing.Point(8, 80)
        Me.Label224.Name = "Label224"
        Me.Label224.Size = New System.Drawing.Size(112, 24)
        Me.Label224.TabIndex = 38
        Me.Label224.Text = "Start Z"
        '
        'Label225
        '
        Me.Label225.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label225.Location = New System.Drawing.Point(8, 48)
        Me.Label225.Name = "Label225"
        Me.Label225.Size = New System.Drawing.Size(112, 24)
        Me.Label225.TabIndex = 37
        Me.Label225.Text = "Start X"
        '
        'editGrilStartXunit
        '
        Me.editGrilStartXunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editGrilStartXunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editGrilStartXunit.Location = New System.Drawing.Point(180, 48)
        Me.editGrilStartXunit.Name = "editGrilStartXunit"
        Me.editGrilStartXunit.Size = New System.Drawing.Size(48, 21)
        Me.editGrilStartXunit.TabIndex = 34
        '
        'Label227
        '
        Me.Label227.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label227.Location = New System.Drawing.Point(8, 16)
        Me.Label227.Name = "Label227"
        Me.Label227.Size = New System.Drawing.Size(112, 24)
        Me.Label227.TabIndex = 33
        Me.Label227.Text = "Grill Name"
        '
        'editGrilFlow
        '
        Me.editGrilFlow.Controls.Add(Me.editgrilperopenArea)
        Me.editGrilFlow.Controls.Add(Me.Label229)
        Me.editGrilFlow.Controls.Add(Me.editdummyGrilName)
        Me.editGrilFlow.Controls.Add(Me.Label230)
        Me.editGrilFlow.Location = New System.Drawing.Point(4, 22)
        Me.editGrilFlow.Name = "editGrilFlow"
        Me.editGrilFlow.Size = New System.Drawing.Size(232, 486)
        Me.editGrilFlow.TabIndex = 1
        Me.editGrilFlow.Text = "Specifications"
        Me.editGrilFlow.Visible = False
        '
        'editgrilperopenArea
        '
        Me.editgrilperopenArea.Location = New System.Drawing.Point(128, 16)
        Me.editgrilperopenArea.Name = "editgrilperopenArea"
        Me.editgrilperopenArea.Size = New System.Drawing.Size(96, 20)
        Me.editgrilperopenArea.TabIndex = 46
        Me.editgrilperopenArea.Text = "40"
        '
        'Label229
        '
        Me.Label229.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label229.Location = New System.Drawing.Point(8, 16)
        Me.Label229.Name = "Label229"
        Me.Label229.Size = New System.Drawing.Size(104, 24)
        Me.Label229.TabIndex = 45
        Me.Label229.Text = "% Open Area"
        '
        'editdummyGrilName
        '
        Me.editdummyGrilName.Location = New System.Drawing.Point(128, 16)
        Me.editdummyGrilName.Name = "editdummyGrilName"
        Me.editdummyGrilName.Size = New System.Drawing.Size(96, 20)
        Me.editdummyGrilName.TabIndex = 44
        Me.editdummyGrilName.Text = "GrilRow_0"
        '
        'Label230
        '
        Me.Label230.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label230.Location = New System.Drawing.Point(8, 16)
        Me.Label230.Name = "Label230"
        Me.Label230.Size = New System.Drawing.Size(104, 24)
        Me.Label230.TabIndex = 43
        Me.Label230.Text = "Grill Name"
        '
        'editGrilDisplay
        '
        Me.editGrilDisplay.Controls.Add(Me.Panel31)
        Me.editGrilDisplay.Controls.Add(Me.Panel33)
        Me.editGrilDisplay.Controls.Add(Me.editGrilColor)
        Me.editGrilDisplay.Controls.Add(Me.Label231)
        Me.editGrilDisplay.Location = New System.Drawing.Point(4, 22)
        Me.editGrilDisplay.Name = "editGrilDisplay"
        Me.editGrilDisplay.Size = New System.Drawing.Size(232, 486)
        Me.editGrilDisplay.TabIndex = 2
        Me.editGrilDisplay.Text = "Display"
        Me.editGrilDisplay.Visible = False
        '
        'Panel31
        '
        Me.Panel31.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel31.Controls.Add(Me.CheckBox2)
        Me.Panel31.Location = New System.Drawing.Point(8, 136)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(216, 40)
        Me.Panel31.TabIndex = 19
        Me.Panel31.Visible = False
        '
        'CheckBox2
        '
        Me.CheckBox2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Location = New System.Drawing.Point(32, 8)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(144, 24)
        Me.CheckBox2.TabIndex = 3
        Me.CheckBox2.Text = "Object Visibility"
        '
        'Panel33
        '
        Me.Panel33.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel33.Controls.Add(Me.CheckBox3)
        Me.Panel33.Location = New System.Drawing.Point(8, 80)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(216, 40)
        Me.Panel33.TabIndex = 18
        Me.Panel33.Visible = False
        '
        'CheckBox3
        '
        Me.CheckBox3.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Location = New System.Drawing.Point(32, 8)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(144, 24)
        Me.CheckBox3.TabIndex = 3
        Me.CheckBox3.Text = "Fill Object with Color"
        '
        'editGrilColor
        '
        Me.editGrilColor.BackColor = System.Drawing.Color.White
        Me.editGrilColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editGrilColor.Location = New System.Drawing.Point(176, 24)
        Me.editGrilColor.Name = "editGrilColor"
        Me.editGrilColor.Size = New System.Drawing.Size(48, 32)
        Me.editGrilColor.TabIndex = 17
        '
        'Label231
        '
        Me.Label231.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label231.Location = New System.Drawing.Point(8, 24)
        Me.Label231.Name = "Label231"
        Me.Label231.Size = New System.Drawing.Size(160, 32)
        Me.Label231.TabIndex = 16
        Me.Label231.Text = "Select color by clicking on the color icon at right"
    End Sub
End Class
