Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
      Me.tileZDist.Location = New System.Drawing.Point(140, 156)
      Me.tileZDist.Name = "tileZDist"
      Me.tileZDist.Size = New System.Drawing.Size(32, 20)
      Me.tileZDist.TabIndex = 40
      Me.tileZDist.Text = "2"
      '
      'tileXDist
      '
      Me.tileXDist.Location = New System.Drawing.Point(140, 112)
      Me.tileXDist.Name = "tileXDist"
      Me.tileXDist.Size = New System.Drawing.Size(32, 20)
      Me.tileXDist.TabIndex = 39
      Me.tileXDist.Text = "2"
      '
      'Label16
      '
      Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label16.Location = New System.Drawing.Point(0, 156)
      Me.Label16.Name = "Label16"
      Me.Label16.Size = New System.Drawing.Size(112, 24)
      Me.Label16.TabIndex = 38
      Me.Label16.Text = "Distance from Z= 0"
      '
      'Label17
      '
      Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label17.Location = New System.Drawing.Point(0, 112)
      Me.Label17.Name = "Label17"
      Me.Label17.Size = New System.Drawing.Size(112, 24)
      Me.Label17.TabIndex = 37
      Me.Label17.Text = "Distance from X = 0"
      '
      'Label19
      '
      Me.Label19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label19.Location = New System.Drawing.Point(0, 68)
      Me.Label19.Name = "Label19"
      Me.Label19.Size = New System.Drawing.Size(112, 24)
      Me.Label19.TabIndex = 35
      Me.Label19.Text = "Number of Vent Tiles"
      '
      'tileXUnit
      '
      Me.tileXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.tileXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.tileXUnit.Location = New System.Drawing.Point(180, 112)
      Me.tileXUnit.Name = "tileXUnit"
      Me.tileXUnit.Size = New System.Drawing.Size(48, 21)
      Me.tileXUnit.TabIndex = 34
      '
      'labelTile
      '
      Me.labelTile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.labelTile.Location = New System.Drawing.Point(0, 24)
      Me.labelTile.Name = "labelTile"
      Me.labelTile.Size = New System.Drawing.Size(112, 24)
      Me.labelTile.TabIndex = 33
      Me.labelTile.Text = "Tile Row Name"
      '
      'creteTileFlow
      '
      Me.creteTileFlow.Controls.Add(Me.createTileModel)
      Me.creteTileFlow.Controls.Add(Me.Label258)
      Me.creteTileFlow.Controls.Add(Me.createTileMake)
      Me.creteTileFlow.Controls.Add(Me.Label257)
      Me.creteTileFlow.Controls.Add(Me.createTileNumber)
      Me.creteTileFlow.Controls.Add(Me.Label120)
      Me.creteTileFlow.Controls.Add(Me.Panel32)
      Me.creteTileFlow.Controls.Add(Me.createTilePOAunit)
      Me.creteTileFlow.Controls.Add(Me.createTilePOA)
      Me.creteTileFlow.Controls.Add(Me.Label50)
      Me.creteTileFlow.Controls.Add(Me.dummytileName)
      Me.creteTileFlow.Controls.Add(Me.Label40)
      Me.creteTileFlow.Location = New System.Drawing.Point(4, 22)
      Me.creteTileFlow.Name = "creteTileFlow"
      Me.creteTileFlow.Size = New System.Drawing.Size(232, 350)
      Me.creteTileFlow.TabIndex = 1
      Me.creteTileFlow.Text = "Flow Parameter"
      Me.creteTileFlow.Visible = False
      '
      'createTileModel
      '
      Me.createTileModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createTileModel.Enabled = False
      Me.createTileModel.Location = New System.Drawing.Point(136, 248)
      Me.createTileModel.Name = "createTileModel"
      Me.createTileModel.Size = New System.Drawing.Size(88, 21)
      Me.createTileModel.TabIndex = 55
      '
      'Label258
      '
      Me.Label258.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label258.Enabled = False
      Me.Label258.Location = New System.Drawing.Point(8, 248)
      Me.Label258.Name = "Label258"
      Me.Label258.Size = New System.Drawing.Size(112, 24)
      Me.Label258.TabIndex = 54
      Me.Label258.Text = "Select Model"
      '
      'createTileMake
      '
      Me.createTileMake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createTileMake.Enabled = False
      Me.createTileMake.Items.AddRange(New Object() {"Tate", "User Defined"})
      Me.createTileMake.Location = New System.Drawing.Point(136, 208)
      Me.createTileMake.Name = "createTileMake"
      Me.createTileMake.Size = New System.Drawing.Size(88, 21)
      Me.createTileMake.TabIndex = 53
      '
      'Label257
      '
      Me.Label257.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label257.Enabled = False
      Me.Label257.Location = New System.Drawing.Point(8, 208)
      Me.Label257.Name = "Label257"
      Me.Label257.Size = New System.Drawing.Size(112, 24)
      Me.Label257.TabIndex = 52
      Me.Label257.Text = "Select Make"
      '
      'createTileNumber
      '
      Me.createTileNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createTileNumber.Enabled = False
      Me.createTileNumber.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7"})
      Me.createTileNumber.Location = New System.Drawing.Point(136, 112)
      Me.createTileNumber.Name = "createTileNumber"
      Me.createTileNumber.Size = New System.Drawing.Size(88, 21)
      Me.createTileNumber.TabIndex = 51
      '
      'Label120
      '
      Me.Label120.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label120.Enabled = False
      Me.Label120.Location = New System.Drawing.Point(8, 112)
      Me.Label120.Name = "Label120"
      Me.Label120.Size = New System.Drawing.Size(112, 24)
      Me.Label120.TabIndex = 50
      Me.Label120.Text = "Tile Number"
      '
      'Panel32
      '
      Me.Panel32.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.Panel32.Controls.Add(Me.createindividualtile)
      Me.Panel32.Location = New System.Drawing.Point(8, 64)
      Me.Panel32.Name = "Panel32"
      Me.Panel32.Size = New System.Drawing.Size(216, 32)
      Me.Panel32.TabIndex = 49
      '
      'createindividualtile
      '
      Me.createindividualtile.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.createindividualtile.Location = New System.Drawing.Point(4, 0)
      Me.createindividualtile.Name = "createindividualtile"
      Me.createindividualtile.Size = New System.Drawing.Size(208, 32)
      Me.createindividualtile.TabIndex = 49
      Me.createindividualtile.Text = "Individual Tile Specification"
      Me.createindividualtile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      '
      'createTilePOAunit
      '
      Me.createTilePOAunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createTilePOAunit.Items.AddRange(New Object() {"%", "f"})
      Me.createTilePOAunit.Location = New System.Drawing.Point(176, 152)
      Me.createTilePOAunit.Name = "createTilePOAunit"
      Me.createTilePOAunit.Size = New System.Drawing.Size(48, 21)
      Me.createTilePOAunit.TabIndex = 47
      '
      'createTilePOA
      '
      Me.createTilePOA.Location = New System.Drawing.Point(136, 152)
      Me.createTilePOA.Name = "createTilePOA"
      Me.createTilePOA.Size = New System.Drawing.Size(32, 20)
      Me.createTilePOA.TabIndex = 46
      Me.createTilePOA.Text = "40"
      '
      'Label50
      '
      Me.Label50.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label50.Location = New System.Drawing.Point(8, 152)
      Me.Label50.Name = "Label50"
      Me.Label50.Size = New System.Drawing.Size(112, 24)
      Me.Label50.TabIndex = 45
      Me.Label50.Text = "% Open Area"
      '
      'dummytileName
      '
      Me.dummytileName.Location = New System.Drawing.Point(136, 24)
      Me.dummytileName.Name = "dummytileName"
      Me.dummytileName.Size = New System.Drawing.Size(88, 20)
      Me.dummytileName.TabIndex = 44
      Me.dummytileName.Text = "TileRow_0"
      '
      'Label40
      '
      Me.Label40.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label40.Location = New System.Drawing.Point(8, 24)
      Me.Label40.Name = "Label40"
      Me.Label40.Size = New System.Drawing.Size(112, 24)
      Me.Label40.TabIndex = 43
      Me.Label40.Text = "Tile Row Name"
      '
      'createTileDisplay
      '
      Me.createTileDisplay.Controls.Add(Me.Panel15)
      Me.createTileDisplay.Controls.Add(Me.Panel16)
      Me.createTileDisplay.Controls.Add(Me.createTileColor)
      Me.createTileDisplay.Controls.Add(Me.Label126)
      Me.createTileDisplay.Location = New System.Drawing.Point(4, 22)
      Me.createTileDisplay.Name = "createTileDisplay"
      Me.createTileDisplay.Size = New System.Drawing.Size(232, 350)
      Me.createTileDisplay.TabIndex = 2
      Me.createTileDisplay.Text = "Display"
      '
      'Panel15
      '
      Me.Panel15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.Panel15.Controls.Add(Me.createTileVisible)
      Me.Panel15.Location = New System.Drawing.Point(8, 136)
      Me.Panel15.Name = "Panel15"
      Me.Panel15.Size = New System.Drawing.Size(216, 40)
      Me.Panel15.TabIndex = 15
      '
      'createTileVisible
      '
      Me.createTileVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.createTileVisible.Checked = True
      Me.createTileVisible.CheckState = System.Windows.Forms.CheckState.Checked
      Me.createTileVisible.Location = New System.Drawing.Point(32, 8)
      Me.createTileVisible.Name = "createTileVisible"
      Me.createTileVisible.Size = New System.Drawing.Size(144, 24)
      Me.createTileVisible.TabIndex = 3
      Me.createTileVisible.Text = "Object Visibility"
      '
      'Panel16
      '
      Me.Panel16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.Panel16.Controls.Add(Me.createTileFill)
      Me.Panel16.Location = New System.Drawing.Point(8, 80)
      Me.Panel16.Name = "Panel16"
      Me.Panel16.Size = New System.Drawing.Size(216, 40)
      Me.Panel16.TabIndex = 14
      '
      'createTileFill
      '
      Me.createTileFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.createTileFill.Location = New System.Drawing.Point(32, 8)
      Me.createTileFill.Name = "createTileFill"
      Me.createTileFill.Size = New System.Drawing.Size(144, 24)
      Me.createTileFill.TabIndex = 3
      Me.createTileFill.Text = "Fill Object with Color"
      '
      'createTileColor
      '
      Me.createTileColor.BackColor = System.Drawing.Color.White
      Me.createTileColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.createTileColor.Location = New System.Drawing.Point(176, 24)
      Me.createTileColor.Name = "createTileColor"
      Me.createTileColor.Size = New System.Drawing.Size(48, 32)
      Me.createTileColor.TabIndex = 13
      '
      'Label126
      '
      Me.Label126.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label126.Location = New System.Drawing.Point(8, 24)
      Me.Label126.Name = "Label126"
      Me.Label126.Size = New System.Drawing.Size(160, 32)
      Me.Label126.TabIndex = 12
      Me.Label126.Text = "Select color by clicking on color icon"
      Me.Label126.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      '
      'createXDVSupPanel
      '
      Me.createXDVSupPanel.Controls.Add(Me.createSupGeometry)
      Me.createXDVSupPanel.Controls.Add(Me.createSupSpec)
      Me.createXDVSupPanel.Controls.Add(Me.createSupDisp)
      Me.createXDVSupPanel.Location = New System.Drawing.Point(-1, 56)
      Me.createXDVSupPanel.Name = "createXDVSupPanel"
      Me.createXDVSupPanel.SelectedIndex = 0
      Me.createXDVSupPanel.Size = New System.Drawing.Size(240, 408)
      Me.createXDVSupPanel.TabIndex = 30
      Me.createXDVSupPanel.Visible = False
      '
      'createSupGeometry
      '
      Me.createSupGeometry.Controls.Add(Me.createSupNum)
      Me.createSupGeometry.Controls.Add(Me.Label297)
      Me.createSupGeometry.Controls.Add(Me.createSupAlign)
      Me.createSupGeometry.Controls.Add(Me.Label296)
      Me.createSupGeometry.Controls.Add(Me.createSupMake)
      Me.createSupGeometry.Controls.Add(Me.Label250)
      Me.createSupGeometry.Controls.Add(Me.createSupName)
      Me.createSupGeometry.Controls.Add(Me.createSupModel)
      Me.createSupGeometry.Controls.Add(Me.Label254)
      Me.createSupGeometry.Controls.Add(Me.Label272)
      Me.createSupGeometry.Controls.Add(Me.Panel44)
      Me.createSupGeometry.Controls.Add(Me.Panel45)
      Me.createSupGeometry.Controls.Add(Me.Panel43)
      Me.createSupGeometry.Location = New System.Drawing.Point(4, 22)
      Me.createSupGeometry.Name = "createSupGeometry"
      Me.createSupGeometry.Size = New System.Drawing.Size(232, 382)
      Me.createSupGeometry.TabIndex = 0
      Me.createSupGeometry.Text = "Geometry"
      '
      'createSupNum
      '
      Me.createSupNum.Location = New System.Drawing.Point(120, 128)
      Me.createSupNum.Name = "createSupNum"
      Me.createSupNum.Size = New System.Drawing.Size(104, 20)
      Me.createSupNum.TabIndex = 64
      Me.createSupNum.Text = "5"
      '
      'Label297
      '
      Me.Label297.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label297.Location = New System.Drawing.Point(8, 128)
      Me.Label297.Name = "Label297"
      Me.Label297.Size = New System.Drawing.Size(104, 24)
      Me.Label297.TabIndex = 63
      Me.Label297.Text = "Number"
      '
      'createSupAlign
      '
      Me.createSupAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupAlign.Items.AddRange(New Object() {"X", "Z"})
      Me.createSupAlign.Location = New System.Drawing.Point(120, 96)
      Me.createSupAlign.Name = "createSupAlign"
      Me.createSupAlign.Size = New System.Drawing.Size(104, 21)
      Me.createSupAlign.TabIndex = 62
      '
      'Label296
      '
      Me.Label296.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label296.Location = New System.Drawing.Point(8, 96)
      Me.Label296.Name = "Label296"
      Me.Label296.Size = New System.Drawing.Size(104, 24)
      Me.Label296.TabIndex = 61
      Me.Label296.Text = "Align"
      '
      'createSupMake
      '
      Me.createSupMake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupMake.Items.AddRange(New Object() {"Liebert-XDV", "Liebert-XDO", "User Defined"})
      Me.createSupMake.Location = New System.Drawing.Point(120, 8)
      Me.createSupMake.Name = "createSupMake"
      Me.createSupMake.Size = New System.Drawing.Size(104, 21)
      Me.createSupMake.TabIndex = 57
      '
      'Label250
      '
      Me.Label250.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label250.Location = New System.Drawing.Point(8, 8)
      Me.Label250.Name = "Label250"
      Me.Label250.Size = New System.Drawing.Size(104, 24)
      Me.Label250.TabIndex = 56
      Me.Label250.Text = "Select Make"
      '
      'createSupName
      '
      Me.createSupName.Location = New System.Drawing.Point(120, 67)
      Me.createSupName.Name = "createSupName"
      Me.createSupName.Size = New System.Drawing.Size(104, 20)
      Me.createSupName.TabIndex = 35
      Me.createSupName.Text = "Sup_Cool_0"
      '
      'createSupModel
      '
      Me.createSupModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupModel.Items.AddRange(New Object() {"New"})
      Me.createSupModel.Location = New System.Drawing.Point(120, 36)
      Me.createSupModel.Name = "createSupModel"
      Me.createSupModel.Size = New System.Drawing.Size(104, 21)
      Me.createSupModel.TabIndex = 53
      '
      'Label254
      '
      Me.Label254.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label254.Location = New System.Drawing.Point(8, 67)
      Me.Label254.Name = "Label254"
      Me.Label254.Size = New System.Drawing.Size(104, 24)
      Me.Label254.TabIndex = 21
      Me.Label254.Text = "Name"
      '
      'Label272
      '
      Me.Label272.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label272.Location = New System.Drawing.Point(8, 36)
      Me.Label272.Name = "Label272"
      Me.Label272.Size = New System.Drawing.Size(104, 24)
      Me.Label272.TabIndex = 52
      Me.Label272.Text = "Select Model"
      '
      'Panel44
      '
      Me.Panel44.Controls.Add(Me.createDiffStartYunit)
      Me.Panel44.Controls.Add(Me.createDiffStartY)
      Me.Panel44.Controls.Add(Me.Label277)
      Me.Panel44.Controls.Add(Me.createDiffWidunit)
      Me.Panel44.Controls.Add(Me.createDiffWid)
      Me.Panel44.Controls.Add(Me.Label278)
      Me.Panel44.Controls.Add(Me.createDiffLenunit)
      Me.Panel44.Controls.Add(Me.createDiffHghunit)
      Me.Panel44.Controls.Add(Me.createDiffHgh)
      Me.Panel44.Controls.Add(Me.Label279)
      Me.Panel44.Controls.Add(Me.Label280)
      Me.Panel44.Controls.Add(Me.createDiffStartZunit)
      Me.Panel44.Controls.Add(Me.createDiffStartZ)
      Me.Panel44.Controls.Add(Me.createDiffStartXunit)
      Me.Panel44.Controls.Add(Me.Label281)
      Me.Panel44.Controls.Add(Me.Label282)
      Me.Panel44.Controls.Add(Me.createDiffLen)
      Me.Panel44.Controls.Add(Me.createDiffStartX)
      Me.Panel44.Location = New System.Drawing.Point(0, 160)
      Me.Panel44.Name = "Panel44"
      Me.Panel44.Size = New System.Drawing.Size(232, 232)
      Me.Panel44.TabIndex = 58
      '
      'createDiffStartYunit
      '
      Me.createDiffStartYunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createDiffStartYunit.ItemHeight = 13
      Me.createDiffStartYunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createDiffStartYunit.Location = New System.Drawing.Point(176, 72)
      Me.createDiffStartYunit.Name = "createDiffStartYunit"
      Me.createDiffStartYunit.Size = New System.Drawing.Size(48, 21)
      Me.createDiffStartYunit.TabIndex = 95
      '
      'createDiffStartY
      '
      Me.createDiffStartY.Location = New System.Drawing.Point(120, 72)
      Me.createDiffStartY.Name = "createDiffStartY"
      Me.createDiffStartY.Size = New System.Drawing.Size(48, 20)
      Me.createDiffStartY.TabIndex = 94
      Me.createDiffStartY.Text = "06"
      '
      'Label277
      '
      Me.Label277.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label277.Location = New System.Drawing.Point(8, 72)
      Me.Label277.Name = "Label277"
      Me.Label277.Size = New System.Drawing.Size(104, 24)
      Me.Label277.TabIndex = 93
      Me.Label277.Text = "Start Y"
      '
      'createDiffWidunit
      '
      Me.createDiffWidunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createDiffWidunit.ItemHeight = 13
      Me.createDiffWidunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createDiffWidunit.Location = New System.Drawing.Point(176, 136)
      Me.createDiffWidunit.Name = "createDiffWidunit"
      Me.createDiffWidunit.Size = New System.Drawing.Size(48, 21)
      Me.createDiffWidunit.TabIndex = 92
      '
      'createDiffWid
      '
      Me.createDiffWid.Location = New System.Drawing.Point(120, 136)
      Me.createDiffWid.Name = "createDiffWid"
      Me.createDiffWid.Size = New System.Drawing.Size(48, 20)
      Me.createDiffWid.TabIndex = 91
      Me.createDiffWid.Text = "2"
      '
      'Label278
      '
      Me.Label278.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label278.Location = New System.Drawing.Point(8, 136)
      Me.Label278.Name = "Label278"
      Me.Label278.Size = New System.Drawing.Size(104, 24)
      Me.Label278.TabIndex = 90
      Me.Label278.Text = "Width  (Z)"
      '
      'createDiffLenunit
      '
      Me.createDiffLenunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createDiffLenunit.ItemHeight = 13
      Me.createDiffLenunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createDiffLenunit.Location = New System.Drawing.Point(176, 104)
      Me.createDiffLenunit.Name = "createDiffLenunit"
      Me.createDiffLenunit.Size = New System.Drawing.Size(48, 21)
      Me.createDiffLenunit.TabIndex = 89
      '
      'createDiffHghunit
      '
      Me.createDiffHghunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createDiffHghunit.ItemHeight = 13
      Me.createDiffHghunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createDiffHghunit.Location = New System.Drawing.Point(176, 168)
      Me.createDiffHghunit.Name = "createDiffHghunit"
      Me.createDiffHghunit.Size = New System.Drawing.Size(48, 21)
      Me.createDiffHghunit.TabIndex = 88
      '
      'createDiffHgh
      '
      Me.createDiffHgh.Location = New System.Drawing.Point(120, 168)
      Me.createDiffHgh.Name = "createDiffHgh"
      Me.createDiffHgh.Size = New System.Drawing.Size(48, 20)
      Me.createDiffHgh.TabIndex = 87
      Me.createDiffHgh.Text = "2"
      '
      'Label279
      '
      Me.Label279.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label279.Location = New System.Drawing.Point(8, 168)
      Me.Label279.Name = "Label279"
      Me.Label279.Size = New System.Drawing.Size(104, 24)
      Me.Label279.TabIndex = 78
      Me.Label279.Text = "Height  (Y)"
      '
      'Label280
      '
      Me.Label280.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label280.Location = New System.Drawing.Point(8, 8)
      Me.Label280.Name = "Label280"
      Me.Label280.Size = New System.Drawing.Size(104, 24)
      Me.Label280.TabIndex = 74
      Me.Label280.Text = "Start X"
      '
      'createDiffStartZunit
      '
      Me.createDiffStartZunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createDiffStartZunit.ItemHeight = 13
      Me.createDiffStartZunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createDiffStartZunit.Location = New System.Drawing.Point(176, 40)
      Me.createDiffStartZunit.Name = "createDiffStartZunit"
      Me.createDiffStartZunit.Size = New System.Drawing.Size(48, 21)
      Me.createDiffStartZunit.TabIndex = 84
      '
      'createDiffStartZ
      '
      Me.createDiffStartZ.Location = New System.Drawing.Point(120, 40)
      Me.createDiffStartZ.Name = "createDiffStartZ"
      Me.createDiffStartZ.Size = New System.Drawing.Size(48, 20)
      Me.createDiffStartZ.TabIndex = 80
      Me.createDiffStartZ.Text = "0"
      '
      'createDiffStartXunit
      '
      Me.createDiffStartXunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createDiffStartXunit.ItemHeight = 13
      Me.createDiffStartXunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createDiffStartXunit.Location = New System.Drawing.Point(176, 8)
      Me.createDiffStartXunit.Name = "createDiffStartXunit"
      Me.createDiffStartXunit.Size = New System.Drawing.Size(48, 21)
      Me.createDiffStartXunit.TabIndex = 83
      '
      'Label281
      '
      Me.Label281.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label281.Location = New System.Drawing.Point(8, 104)
      Me.Label281.Name = "Label281"
      Me.Label281.Size = New System.Drawing.Size(104, 22)
      Me.Label281.TabIndex = 76
      Me.Label281.Text = "Length  (X)"
      '
      'Label282
      '
      Me.Label282.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label282.Location = New System.Drawing.Point(8, 40)
      Me.Label282.Name = "Label282"
      Me.Label282.Size = New System.Drawing.Size(104, 24)
      Me.Label282.TabIndex = 75
      Me.Label282.Text = "Start Z"
      '
      'createDiffLen
      '
      Me.createDiffLen.Location = New System.Drawing.Point(120, 104)
      Me.createDiffLen.Name = "createDiffLen"
      Me.createDiffLen.Size = New System.Drawing.Size(48, 20)
      Me.createDiffLen.TabIndex = 81
      Me.createDiffLen.Text = "2"
      '
      'createDiffStartX
      '
      Me.createDiffStartX.Location = New System.Drawing.Point(120, 8)
      Me.createDiffStartX.Name = "createDiffStartX"
      Me.createDiffStartX.Size = New System.Drawing.Size(48, 20)
      Me.createDiffStartX.TabIndex = 79
      Me.createDiffStartX.Text = "0"
      '
      'Panel45
      '
      Me.Panel45.Controls.Add(Me.createXDOStartYunit)
      Me.Panel45.Controls.Add(Me.createXDOStartY)
      Me.Panel45.Controls.Add(Me.Label283)
      Me.Panel45.Controls.Add(Me.createXDOStartZunit)
      Me.Panel45.Controls.Add(Me.createXDOStartXunit)
      Me.Panel45.Controls.Add(Me.createXDOStartZ)
      Me.Panel45.Controls.Add(Me.createXDOStartX)
      Me.Panel45.Controls.Add(Me.Label284)
      Me.Panel45.Controls.Add(Me.Label285)
      Me.Panel45.Location = New System.Drawing.Point(0, 160)
      Me.Panel45.Name = "Panel45"
      Me.Panel45.Size = New System.Drawing.Size(232, 232)
      Me.Panel45.TabIndex = 60
      '
      'createXDOStartYunit
      '
      Me.createXDOStartYunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createXDOStartYunit.ItemHeight = 13
      Me.createXDOStartYunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createXDOStartYunit.Location = New System.Drawing.Point(176, 72)
      Me.createXDOStartYunit.Name = "createXDOStartYunit"
      Me.createXDOStartYunit.Size = New System.Drawing.Size(48, 21)
      Me.createXDOStartYunit.TabIndex = 87
      '
      'createXDOStartY
      '
      Me.createXDOStartY.Location = New System.Drawing.Point(120, 72)
      Me.createXDOStartY.Name = "createXDOStartY"
      Me.createXDOStartY.Size = New System.Drawing.Size(48, 20)
      Me.createXDOStartY.TabIndex = 86
      Me.createXDOStartY.Text = "0"
      '
      'Label283
      '
      Me.Label283.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label283.Location = New System.Drawing.Point(8, 72)
      Me.Label283.Name = "Label283"
      Me.Label283.Size = New System.Drawing.Size(100, 24)
      Me.Label283.TabIndex = 85
      Me.Label283.Text = "Start Y"
      '
      'createXDOStartZunit
      '
      Me.createXDOStartZunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createXDOStartZunit.ItemHeight = 13
      Me.createXDOStartZunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createXDOStartZunit.Location = New System.Drawing.Point(176, 40)
      Me.createXDOStartZunit.Name = "createXDOStartZunit"
      Me.createXDOStartZunit.Size = New System.Drawing.Size(48, 21)
      Me.createXDOStartZunit.TabIndex = 84
      '
      'createXDOStartXunit
      '
      Me.createXDOStartXunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createXDOStartXunit.ItemHeight = 13
      Me.createXDOStartXunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createXDOStartXunit.Location = New System.Drawing.Point(176, 8)
      Me.createXDOStartXunit.Name = "createXDOStartXunit"
      Me.createXDOStartXunit.Size = New System.Drawing.Size(48, 21)
      Me.createXDOStartXunit.TabIndex = 83
      '
      'createXDOStartZ
      '
      Me.createXDOStartZ.Location = New System.Drawing.Point(120, 40)
      Me.createXDOStartZ.Name = "createXDOStartZ"
      Me.createXDOStartZ.Size = New System.Drawing.Size(48, 20)
      Me.createXDOStartZ.TabIndex = 80
      Me.createXDOStartZ.Text = "0"
      '
      'createXDOStartX
      '
      Me.createXDOStartX.Location = New System.Drawing.Point(120, 8)
      Me.createXDOStartX.Name = "createXDOStartX"
      Me.createXDOStartX.Size = New System.Drawing.Size(48, 20)
      Me.createXDOStartX.TabIndex = 79
      Me.createXDOStartX.Text = "0"
      '
      'Label284
      '
      Me.Label284.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label284.Location = New System.Drawing.Point(8, 40)
      Me.Label284.Name = "Label284"
      Me.Label284.Size = New System.Drawing.Size(104, 24)
      Me.Label284.TabIndex = 75
      Me.Label284.Text = "Start Z"
      '
      'Label285
      '
      Me.Label285.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label285.Location = New System.Drawing.Point(8, 8)
      Me.Label285.Name = "Label285"
      Me.Label285.Size = New System.Drawing.Size(104, 24)
      Me.Label285.TabIndex = 74
      Me.Label285.Text = "Start X"
      '
      'Panel43
      '
      Me.Panel43.Controls.Add(Me.createXDVRackNum)
      Me.Panel43.Controls.Add(Me.Label295)
      Me.Panel43.Controls.Add(Me.createXDVLoc)
      Me.Panel43.Controls.Add(Me.Label273)
      Me.Panel43.Controls.Add(Me.createXDVStartYunit)
      Me.Panel43.Controls.Add(Me.createXDVStartY)
      Me.Panel43.Controls.Add(Me.Label274)
      Me.Panel43.Controls.Add(Me.createXDVStartZunit)
      Me.Panel43.Controls.Add(Me.createXDVStartXunit)
      Me.Panel43.Controls.Add(Me.createXDVStartZ)
      Me.Panel43.Controls.Add(Me.createXDVStartX)
      Me.Panel43.Controls.Add(Me.Label275)
      Me.Panel43.Controls.Add(Me.Label276)
      Me.Panel43.Controls.Add(Me.GroupBox37)
      Me.Panel43.Location = New System.Drawing.Point(0, 160)
      Me.Panel43.Name = "Panel43"
      Me.Panel43.Size = New System.Drawing.Size(232, 224)
      Me.Panel43.TabIndex = 59
      '
      'createXDVRackNum
      '
      Me.createXDVRackNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createXDVRackNum.Items.AddRange(New Object() {"0"})
      Me.createXDVRackNum.Location = New System.Drawing.Point(120, 40)
      Me.createXDVRackNum.Name = "createXDVRackNum"
      Me.createXDVRackNum.Size = New System.Drawing.Size(104, 21)
      Me.createXDVRackNum.TabIndex = 92
      '
      'Label295
      '
      Me.Label295.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label295.Location = New System.Drawing.Point(8, 40)
      Me.Label295.Name = "Label295"
      Me.Label295.Size = New System.Drawing.Size(104, 24)
      Me.Label295.TabIndex = 91
      Me.Label295.Text = "Rack Number"
      '
      'createXDVLoc
      '
      Me.createXDVLoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createXDVLoc.Items.AddRange(New Object() {"Top of Rack", "Hanging"})
      Me.createXDVLoc.Location = New System.Drawing.Point(120, 8)
      Me.createXDVLoc.Name = "createXDVLoc"
      Me.createXDVLoc.Size = New System.Drawing.Size(104, 21)
      Me.createXDVLoc.TabIndex = 89
      '
      'Label273
      '
      Me.Label273.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label273.Location = New System.Drawing.Point(8, 8)
      Me.Label273.Name = "Label273"
      Me.Label273.Size = New System.Drawing.Size(104, 24)
      Me.Label273.TabIndex = 88
      Me.Label273.Text = "Location"
      '
      'createXDVStartYunit
      '
      Me.createXDVStartYunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createXDVStartYunit.ItemHeight = 13
      Me.createXDVStartYunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createXDVStartYunit.Location = New System.Drawing.Point(176, 136)
      Me.createXDVStartYunit.Name = "createXDVStartYunit"
      Me.createXDVStartYunit.Size = New System.Drawing.Size(48, 21)
      Me.createXDVStartYunit.TabIndex = 87
      '
      'createXDVStartY
      '
      Me.createXDVStartY.Location = New System.Drawing.Point(120, 136)
      Me.createXDVStartY.Name = "createXDVStartY"
      Me.createXDVStartY.Size = New System.Drawing.Size(48, 20)
      Me.createXDVStartY.TabIndex = 86
      Me.createXDVStartY.Text = "6"
      '
      'Label274
      '
      Me.Label274.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label274.Location = New System.Drawing.Point(8, 136)
      Me.Label274.Name = "Label274"
      Me.Label274.Size = New System.Drawing.Size(104, 24)
      Me.Label274.TabIndex = 85
      Me.Label274.Text = "Start Y"
      '
      'createXDVStartZunit
      '
      Me.createXDVStartZunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createXDVStartZunit.ItemHeight = 13
      Me.createXDVStartZunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createXDVStartZunit.Location = New System.Drawing.Point(176, 104)
      Me.createXDVStartZunit.Name = "createXDVStartZunit"
      Me.createXDVStartZunit.Size = New System.Drawing.Size(48, 21)
      Me.createXDVStartZunit.TabIndex = 84
      '
      'createXDVStartXunit
      '
      Me.createXDVStartXunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createXDVStartXunit.ItemHeight = 13
      Me.createXDVStartXunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
      Me.createXDVStartXunit.Location = New System.Drawing.Point(176, 72)
      Me.createXDVStartXunit.Name = "createXDVStartXunit"
      Me.createXDVStartXunit.Size = New System.Drawing.Size(48, 21)
      Me.createXDVStartXunit.TabIndex = 83
      '
      'createXDVStartZ
      '
      Me.createXDVStartZ.Location = New System.Drawing.Point(120, 104)
      Me.createXDVStartZ.Name = "createXDVStartZ"
      Me.createXDVStartZ.Size = New System.Drawing.Size(48, 20)
      Me.createXDVStartZ.TabIndex = 80
      Me.createXDVStartZ.Text = "0"
      '
      'createXDVStartX
      '
      Me.createXDVStartX.Location = New System.Drawing.Point(120, 72)
      Me.createXDVStartX.Name = "createXDVStartX"
      Me.createXDVStartX.Size = New System.Drawing.Size(48, 20)
      Me.createXDVStartX.TabIndex = 79
      Me.createXDVStartX.Text = "0"
      '
      'Label275
      '
      Me.Label275.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label275.Location = New System.Drawing.Point(8, 104)
      Me.Label275.Name = "Label275"
      Me.Label275.Size = New System.Drawing.Size(104, 24)
      Me.Label275.TabIndex = 75
      Me.Label275.Text = "Start Z"
      '
      'Label276
      '
      Me.Label276.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label276.Location = New System.Drawing.Point(8, 72)
      Me.Label276.Name = "Label276"
      Me.Label276.Size = New System.Drawing.Size(104, 24)
      Me.Label276.TabIndex = 74
      Me.Label276.Text = "Start X"
      '
      'GroupBox37
      '
      Me.GroupBox37.Controls.Add(Me.createXDVstacked)
      Me.GroupBox37.Location = New System.Drawing.Point(8, 96)
      Me.GroupBox37.Name = "GroupBox37"
      Me.GroupBox37.Size = New System.Drawing.Size(216, 32)
      Me.GroupBox37.TabIndex = 94
      Me.GroupBox37.TabStop = False
      '
      'createXDVstacked
      '
      Me.createXDVstacked.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.createXDVstacked.Location = New System.Drawing.Point(8, 8)
      Me.createXDVstacked.Name = "createXDVstacked"
      Me.createXDVstacked.Size = New System.Drawing.Size(120, 16)
      Me.createXDVstacked.TabIndex = 2
      Me.createXDVstacked.Text = "Stacked"
      '
      'createSupSpec
      '
      Me.createSupSpec.Controls.Add(Me.createsupcoolthermotempUnit)
      Me.createSupSpec.Controls.Add(Me.createsupcoolthermotemp)
      Me.createSupSpec.Controls.Add(Me.Label309)
      Me.createSupSpec.Controls.Add(Me.createsupcoolOn1)
      Me.createSupSpec.Controls.Add(Me.GroupBox34)
      Me.createSupSpec.Controls.Add(Me.createSupInds)
      Me.createSupSpec.Controls.Add(Me.createSupFlowDir)
      Me.createSupSpec.Controls.Add(Me.Label292)
      Me.createSupSpec.Controls.Add(Me.GroupBox33)
      Me.createSupSpec.Controls.Add(Me.createSupFlowRateunit)
      Me.createSupSpec.Controls.Add(Me.createSupFlowRate)
      Me.createSupSpec.Controls.Add(Me.Label291)
      Me.createSupSpec.Location = New System.Drawing.Point(4, 22)
      Me.createSupSpec.Name = "createSupSpec"
      Me.createSupSpec.Size = New System.Drawing.Size(232, 382)
      Me.createSupSpec.TabIndex = 1
      Me.createSupSpec.Text = "Specifications"
      Me.createSupSpec.Visible = False
      '
      'createsupcoolthermotempUnit
      '
      Me.createsupcoolthermotempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createsupcoolthermotempUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
      Me.createsupcoolthermotempUnit.Location = New System.Drawing.Point(176, 40)
      Me.createsupcoolthermotempUnit.Name = "createsupcoolthermotempUnit"
      Me.createsupcoolthermotempUnit.Size = New System.Drawing.Size(48, 21)
      Me.createsupcoolthermotempUnit.TabIndex = 92
      '
      'createsupcoolthermotemp
      '
      Me.createsupcoolthermotemp.Location = New System.Drawing.Point(112, 40)
      Me.createsupcoolthermotemp.Name = "createsupcoolthermotemp"
      Me.createsupcoolthermotemp.Size = New System.Drawing.Size(56, 20)
      Me.createsupcoolthermotemp.TabIndex = 91
      Me.createsupcoolthermotemp.Text = "75"
      '
      'Label309
      '
      Me.Label309.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label309.Location = New System.Drawing.Point(8, 40)
      Me.Label309.Name = "Label309"
      Me.Label309.Size = New System.Drawing.Size(96, 24)
      Me.Label309.TabIndex = 90
      Me.Label309.Text = "Air Flow Rate"
      '
      'createsupcoolOn1
      '
      Me.createsupcoolOn1.Controls.Add(Me.createsupcoolCoilStatus)
      Me.createsupcoolOn1.Controls.Add(Me.createsupcoolFanStatus)
      Me.createsupcoolOn1.Controls.Add(Me.createsupcoolon)
      Me.createsupcoolOn1.Location = New System.Drawing.Point(8, 72)
      Me.createsupcoolOn1.Name = "createsupcoolOn1"
      Me.createsupcoolOn1.Size = New System.Drawing.Size(216, 112)
      Me.createsupcoolOn1.TabIndex = 89
      Me.createsupcoolOn1.TabStop = False
      Me.createsupcoolOn1.Visible = False
      '
      'createsupcoolCoilStatus
      '
      Me.createsupcoolCoilStatus.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.createsupcoolCoilStatus.Checked = True
      Me.createsupcoolCoilStatus.CheckState = System.Windows.Forms.CheckState.Checked
      Me.createsupcoolCoilStatus.Location = New System.Drawing.Point(8, 32)
      Me.createsupcoolCoilStatus.Name = "createsupcoolCoilStatus"
      Me.createsupcoolCoilStatus.Size = New System.Drawing.Size(120, 16)
      Me.createsupcoolCoilStatus.TabIndex = 4
      Me.createsupcoolCoilStatus.Text = "Status:  Coil ON/OFF"
      '
      'createsupcoolFanStatus
      '
      Me.createsupcoolFanStatus.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.createsupcoolFanStatus.Checked = True
      Me.createsupcoolFanStatus.CheckState = System.Windows.Forms.CheckState.Checked
      Me.createsupcoolFanStatus.Location = New System.Drawing.Point(8, 56)
      Me.createsupcoolFanStatus.Name = "createsupcoolFanStatus"
      Me.createsupcoolFanStatus.Size = New System.Drawing.Size(120, 16)
      Me.createsupcoolFanStatus.TabIndex = 3
      Me.createsupcoolFanStatus.Text = "Status:  Fan  ON/OFF"
      '
      'createsupcoolon
      '
      Me.createsupcoolon.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.createsupcoolon.Checked = True
      Me.createsupcoolon.CheckState = System.Windows.Forms.CheckState.Checked
      Me.createsupcoolon.Location = New System.Drawing.Point(8, 8)
      Me.createsupcoolon.Name = "createsupcoolon"
      Me.createsupcoolon.Size = New System.Drawing.Size(120, 16)
      Me.createsupcoolon.TabIndex = 2
      Me.createsupcoolon.Text = "Status:   ON/OFF"
      '
      'GroupBox34
      '
      Me.GroupBox34.Controls.Add(Me.createSupcoolFreq)
      Me.GroupBox34.Controls.Add(Me.Label304)
      Me.GroupBox34.Controls.Add(Me.createSupCoolFanNum)
      Me.GroupBox34.Controls.Add(Me.Label305)
      Me.GroupBox34.Controls.Add(Me.Label287)
      Me.GroupBox34.Controls.Add(Me.createSupCoolSpec)
      Me.GroupBox34.Controls.Add(Me.Panel49)
      Me.GroupBox34.Controls.Add(Me.Panel47)
      Me.GroupBox34.Controls.Add(Me.Panel48)
      Me.GroupBox34.Location = New System.Drawing.Point(0, 88)
      Me.GroupBox34.Name = "GroupBox34"
      Me.GroupBox34.Size = New System.Drawing.Size(232, 216)
      Me.GroupBox34.TabIndex = 48
      Me.GroupBox34.TabStop = False
      '
      'createSupcoolFreq
      '
      Me.createSupcoolFreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupcoolFreq.Items.AddRange(New Object() {"50 Hz", "60 Hz"})
      Me.createSupcoolFreq.Location = New System.Drawing.Point(136, 184)
      Me.createSupcoolFreq.Name = "createSupcoolFreq"
      Me.createSupcoolFreq.Size = New System.Drawing.Size(88, 21)
      Me.createSupcoolFreq.TabIndex = 80
      '
      'Label304
      '
      Me.Label304.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label304.Location = New System.Drawing.Point(8, 184)
      Me.Label304.Name = "Label304"
      Me.Label304.Size = New System.Drawing.Size(112, 24)
      Me.Label304.TabIndex = 79
      Me.Label304.Text = "Rated Frequency"
      '
      'createSupCoolFanNum
      '
      Me.createSupCoolFanNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupCoolFanNum.Items.AddRange(New Object() {"1", "2"})
      Me.createSupCoolFanNum.Location = New System.Drawing.Point(136, 152)
      Me.createSupCoolFanNum.Name = "createSupCoolFanNum"
      Me.createSupCoolFanNum.Size = New System.Drawing.Size(88, 21)
      Me.createSupCoolFanNum.TabIndex = 78
      '
      'Label305
      '
      Me.Label305.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label305.Location = New System.Drawing.Point(8, 152)
      Me.Label305.Name = "Label305"
      Me.Label305.Size = New System.Drawing.Size(112, 24)
      Me.Label305.TabIndex = 77
      Me.Label305.Text = "Number of Fans"
      '
      'Label287
      '
      Me.Label287.Location = New System.Drawing.Point(16, 16)
      Me.Label287.Name = "Label287"
      Me.Label287.Size = New System.Drawing.Size(200, 24)
      Me.Label287.TabIndex = 50
      Me.Label287.Text = "Cooling Specifications"
      '
      'createSupCoolSpec
      '
      Me.createSupCoolSpec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupCoolSpec.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.createSupCoolSpec.ItemHeight = 15
      Me.createSupCoolSpec.Items.AddRange(New Object() {"Cooling Capacity", "Temperature Drop", "Performance Data", "Supply Temperature"})
      Me.createSupCoolSpec.Location = New System.Drawing.Point(8, 40)
      Me.createSupCoolSpec.Name = "createSupCoolSpec"
      Me.createSupCoolSpec.Size = New System.Drawing.Size(216, 23)
      Me.createSupCoolSpec.TabIndex = 45
      '
      'Panel49
      '
      Me.Panel49.Controls.Add(Me.createSupCoolCapUnit)
      Me.Panel49.Controls.Add(Me.createSupCoolCap)
      Me.Panel49.Controls.Add(Me.Label290)
      Me.Panel49.Location = New System.Drawing.Point(8, 72)
      Me.Panel49.Name = "Panel49"
      Me.Panel49.Size = New System.Drawing.Size(216, 64)
      Me.Panel49.TabIndex = 48
      '
      'createSupCoolCapUnit
      '
      Me.createSupCoolCapUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupCoolCapUnit.Items.AddRange(New Object() {"kW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s", "Ton"})
      Me.createSupCoolCapUnit.Location = New System.Drawing.Point(128, 32)
      Me.createSupCoolCapUnit.Name = "createSupCoolCapUnit"
      Me.createSupCoolCapUnit.Size = New System.Drawing.Size(80, 21)
      Me.createSupCoolCapUnit.TabIndex = 43
      '
      'createSupCoolCap
      '
      Me.createSupCoolCap.Location = New System.Drawing.Point(8, 32)
      Me.createSupCoolCap.Name = "createSupCoolCap"
      Me.createSupCoolCap.Size = New System.Drawing.Size(96, 20)
      Me.createSupCoolCap.TabIndex = 42
      Me.createSupCoolCap.Text = "5"
      '
      'Label290
      '
      Me.Label290.Location = New System.Drawing.Point(8, 8)
      Me.Label290.Name = "Label290"
      Me.Label290.Size = New System.Drawing.Size(200, 16)
      Me.Label290.TabIndex = 41
      Me.Label290.Text = "Cooling Capacity"
      '
      'Panel47
      '
      Me.Panel47.Controls.Add(Me.createSupTempDropUnit)
      Me.Panel47.Controls.Add(Me.createSupTempDrop)
      Me.Panel47.Controls.Add(Me.Label288)
      Me.Panel47.Location = New System.Drawing.Point(8, 72)
      Me.Panel47.Name = "Panel47"
      Me.Panel47.Size = New System.Drawing.Size(216, 64)
      Me.Panel47.TabIndex = 47
      Me.Panel47.Visible = False
      '
      'createSupTempDropUnit
      '
      Me.createSupTempDropUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupTempDropUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
      Me.createSupTempDropUnit.Location = New System.Drawing.Point(120, 32)
      Me.createSupTempDropUnit.Name = "createSupTempDropUnit"
      Me.createSupTempDropUnit.Size = New System.Drawing.Size(88, 21)
      Me.createSupTempDropUnit.TabIndex = 43
      '
      'createSupTempDrop
      '
      Me.createSupTempDrop.Location = New System.Drawing.Point(8, 32)
      Me.createSupTempDrop.Name = "createSupTempDrop"
      Me.createSupTempDrop.Size = New System.Drawing.Size(88, 20)
      Me.createSupTempDrop.TabIndex = 42
      Me.createSupTempDrop.Text = "20"
      '
      'Label288
      '
      Me.Label288.Location = New System.Drawing.Point(8, 8)
      Me.Label288.Name = "Label288"
      Me.Label288.Size = New System.Drawing.Size(200, 16)
      Me.Label288.TabIndex = 41
      Me.Label288.Text = "Temperature Drop"
      '
      'Panel48
      '
      Me.Panel48.Controls.Add(Me.createSupSupTempUnit)
      Me.Panel48.Controls.Add(Me.createSupSupTemp)
      Me.Panel48.Controls.Add(Me.Label289)
      Me.Panel48.Location = New System.Drawing.Point(8, 72)
      Me.Panel48.Name = "Panel48"
      Me.Panel48.Size = New System.Drawing.Size(216, 64)
      Me.Panel48.TabIndex = 49
      '
      'createSupSupTempUnit
      '
      Me.createSupSupTempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupSupTempUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
      Me.createSupSupTempUnit.Location = New System.Drawing.Point(120, 32)
      Me.createSupSupTempUnit.Name = "createSupSupTempUnit"
      Me.createSupSupTempUnit.Size = New System.Drawing.Size(88, 21)
      Me.createSupSupTempUnit.TabIndex = 43
      '
      'createSupSupTemp
      '
      Me.createSupSupTemp.Location = New System.Drawing.Point(8, 32)
      Me.createSupSupTemp.Name = "createSupSupTemp"
      Me.createSupSupTemp.Size = New System.Drawing.Size(88, 20)
      Me.createSupSupTemp.TabIndex = 42
      Me.createSupSupTemp.Text = "60"
      '
      'Label289
      '
      Me.Label289.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label289.Location = New System.Drawing.Point(8, 8)
      Me.Label289.Name = "Label289"
      Me.Label289.Size = New System.Drawing.Size(200, 16)
      Me.Label289.TabIndex = 41
      Me.Label289.Text = "Supply Temperature"
      '
      'createSupInds
      '
      Me.createSupInds.Location = New System.Drawing.Point(16, 328)
      Me.createSupInds.Name = "createSupInds"
      Me.createSupInds.Size = New System.Drawing.Size(176, 32)
      Me.createSupInds.TabIndex = 52
      Me.createSupInds.Text = "Individual Sup"
      '
      'createSupFlowDir
      '
      Me.createSupFlowDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupFlowDir.Items.AddRange(New Object() {"+z", "-z"})
      Me.createSupFlowDir.Location = New System.Drawing.Point(112, 80)
      Me.createSupFlowDir.Name = "createSupFlowDir"
      Me.createSupFlowDir.Size = New System.Drawing.Size(112, 21)
      Me.createSupFlowDir.TabIndex = 51
      '
      'Label292
      '
      Me.Label292.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label292.Location = New System.Drawing.Point(8, 80)
      Me.Label292.Name = "Label292"
      Me.Label292.Size = New System.Drawing.Size(96, 24)
      Me.Label292.TabIndex = 50
      Me.Label292.Text = "Flow Direction"
      '
      'GroupBox33
      '
      Me.GroupBox33.Controls.Add(Me.createSupThermoStatUnit)
      Me.GroupBox33.Controls.Add(Me.createSupThermoStat)
      Me.GroupBox33.Controls.Add(Me.Label286)
      Me.GroupBox33.Location = New System.Drawing.Point(0, 232)
      Me.GroupBox33.Name = "GroupBox33"
      Me.GroupBox33.Size = New System.Drawing.Size(232, 72)
      Me.GroupBox33.TabIndex = 49
      Me.GroupBox33.TabStop = False
      Me.GroupBox33.Visible = False
      '
      'createSupThermoStatUnit
      '
      Me.createSupThermoStatUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupThermoStatUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
      Me.createSupThermoStatUnit.Location = New System.Drawing.Point(136, 38)
      Me.createSupThermoStatUnit.Name = "createSupThermoStatUnit"
      Me.createSupThermoStatUnit.Size = New System.Drawing.Size(80, 21)
      Me.createSupThermoStatUnit.TabIndex = 46
      '
      'createSupThermoStat
      '
      Me.createSupThermoStat.Location = New System.Drawing.Point(16, 38)
      Me.createSupThermoStat.Name = "createSupThermoStat"
      Me.createSupThermoStat.Size = New System.Drawing.Size(96, 20)
      Me.createSupThermoStat.TabIndex = 45
      Me.createSupThermoStat.Text = "75"
      '
      'Label286
      '
      Me.Label286.Location = New System.Drawing.Point(16, 14)
      Me.Label286.Name = "Label286"
      Me.Label286.Size = New System.Drawing.Size(200, 16)
      Me.Label286.TabIndex = 44
      Me.Label286.Text = "Thermostat Setting"
      '
      'createSupFlowRateunit
      '
      Me.createSupFlowRateunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.createSupFlowRateunit.Items.AddRange(New Object() {"CFM", "m3/sec"})
      Me.createSupFlowRateunit.Location = New System.Drawing.Point(176, 16)
      Me.createSupFlowRateunit.Name = "createSupFlowRateunit"
      Me.createSupFlowRateunit.Size = New System.Drawing.Size(48, 21)
      Me.createSupFlowRateunit.TabIndex = 42
      '
      'createSupFlowRate
      '
      Me.createSupFlowRate.Location = New System.Drawing.Point(112, 16)
      Me.createSupFlowRate.Name = "createSupFlowRate"
      Me.createSupFlowRate.Size = New System.Drawing.Size(56, 20)
      Me.createSupFlowRate.TabIndex = 41
      Me.createSupFlowRate.Text = "3200"
      '
      'Label291
      '
      Me.Label291.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label291.Location = New System.Drawing.Point(8, 16)
      Me.Label291.Name = "Label291"
      Me.Label291.Size = New System.Drawing.Size(96, 24)
      Me.Label291.TabIndex = 40
      Me.Label291.Text = "Air Flow Rate"
      '
      'createSupDisp
      '
      Me.createSupDisp.Controls.Add(Me.Panel50)
      Me.createSupDisp.Controls.Add(Me.Panel51)
      Me.createSupDisp.Controls.Add(Me.createSupColor)
      Me.createSupDisp.Controls.Add(Me.Label294)
      Me.createSupDisp.Location = New System.Drawing.Point(4, 22)
      Me.createSupDisp.Name = "createSupDisp"
      Me.createSupDisp.Size = New System.Drawing.Size(232, 382)
      Me.createSupDisp.TabIndex = 2
      Me.createSupDisp.Text = "Display"
      Me.createSupDisp.Visible = False
      '
      'Panel50
      '
      Me.Panel50.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.Panel50.Controls.Add(Me.CheckBox1)
      Me.Panel50.Location = New System.Drawing.Point(8, 136)
      Me.Panel50.Name = "Panel50"
      Me.Panel50.Size = New System.Drawing.Size(216, 40)
      Me.Panel50.TabIndex = 19
      Me.Panel50.Visible = False
      '
      'CheckBox1
      '
      Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.CheckBox1.Checked = True
      Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
      Me.CheckBox1.Location = New System.Drawing.Point(32, 8)
      Me.CheckBox1.Name = "CheckBox1"
      Me.CheckBox1.Size = New System.Drawing.Size(144, 24)
      Me.CheckBox1.TabIndex = 3
      Me.CheckBox1.Text = "Object Visibility"
      '
      'Panel51
      '
      Me.Panel51.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.Panel51.Controls.Add(Me.CheckBox4)
      Me.Panel51.Location = New System.Drawing.Point(8, 80)
      Me.Panel51.Name = "Panel51"
      Me.Panel51.Size = New System.Drawing.Size(216, 40)
      Me.Panel51.TabIndex = 18
      Me.Panel51.Visible = False
      '
      'CheckBox4
      '
      Me.CheckBox4.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.CheckBox4.Checked = True
      Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
      Me.CheckBox4.Location = New System.Drawing.Point(32, 8)
      Me.CheckBox4.Name = "CheckBox4"
      Me.CheckBox4.Size = New System.Drawing.Size(144, 24)
      Me.CheckBox4.TabIndex = 3
      Me.CheckBox4.Text = "Fill Object with Color"
      '
      'createSupColor
      '
      Me.createSupColor.BackColor = System.Drawing.Color.SteelBlue
      Me.createSupColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.createSupColor.Location = New System.Drawing.Point(176, 24)
      Me.createSupColor.Name = "createSupColor"
      Me.createSupColor.Size = New System.Drawing.Size(48, 32)
      Me.createSupColor.TabIndex = 17
      '
      'Label294
      '
      Me.Label294.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Label294.Location = New System.Drawing.Point(8, 24)
      Me.Label294.Name = "Label294"
      Me.Label294.Size = New System.Drawing.Size(160, 32)
      Me.Label294.TabIndex = 16
      Me.Label294.Text = "Select color by clicking on color icon"
      Me.Label294.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      '
      'Panel1
      '
      Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Panel1.Controls.Add(Me.gotoColRow)
      Me.Panel1.Controls.Add(Me.widnowZoom)
      Me.Panel1.Controls.Add(Me.CheckModelBttn)
      Me.Panel1.Controls.Add(Me.editUndoIcon)
      Me.Panel1.Controls.Add(Me.GroupSelect)
      Me.Panel1.Controls.Add(Me.checkDataCenter)
      Me.Panel1.Controls.Add(Me.fileHelp)
      Me.Panel1.Controls.Add(Me.revFlow)
      Me.Panel1.Controls.Add(Me.PlotMode)
      Me.Panel1.Controls.Add(Me.showIcon)
      Me.Panel1.Controls.Add(Me.statIcon)
      Me.Panel1.Controls.Add(Me.runIcon)
      Me.Panel1.Controls.Add(Me.ModelDescript)
      Me.Panel1.Controls.Add(Me.returnPanBttn)
      Me.Panel1.Controls.Add(Me.panButton)
      Me.Panel1.Controls.Add(Me.copyBttn)
      Me.Panel1.Controls.Add(Me.HalfX)
      Me.Panel1.Controls.Add(Me.DoubleX)
      Me.Panel1.Controls.Add(Me.fitToScreen)
      Me.Panel1.Controls.Add(Me.alignZBttn)
      Me.Panel1.Controls.Add(Me.alignXBttn)
      Me.Panel1.Controls.Add(Me.deleteBttn)
      Me.Panel1.Controls.Add(Me.editupdatebttn)
      Me.Panel1.Controls.Add(Me.fileNew)
      Me.Panel1.Controls.Add(Me.fileSaveBttn)
      Me.Panel1.Controls.Add(Me.fileOpenBttn)
      Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
      Me.Panel1.Location = New System.Drawing.Point(0, 0)
      Me.Panel1.Name = "Panel1"
      Me.Panel1.Size = New System.Drawing.Size(1028, 32)
      Me.Panel1.TabIndex = 4
      '
      'gotoColRow
      '
      Me.gotoColRow.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.gotoColRow.ForeColor = System.Drawing.SystemColors.ActiveCaption
      Me.gotoColRow.Location = New System.Drawing.Point(664, 0)
      Me.gotoColRow.Name = "gotoColRow"
      Me.gotoColRow.Size = New System.Drawing.Size(32, 28)
      Me.gotoColRow.TabIndex = 616
      Me.gotoColRow.Text = "Go"
      '
      'widnowZoom
      '
      Me.widnowZoom.Image = CType(resources.GetObject("widnowZoom.Image"), System.Drawing.Image)
      Me.widnowZoom.Location = New System.Drawing.Point(632, 0)
      Me.widnowZoom.Name = "widnowZoom"
      Me.widnowZoom.Size = New System.Drawing.Size(32, 28)
      Me.widnowZoom.TabIndex = 615
      Me.widnowZoom.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'CheckModelBttn
      '
      Me.CheckModelBttn.Image = CType(resources.GetObject("CheckModelBttn.Image"), System.Drawing.Image)
      Me.CheckModelBttn.Location = New System.Drawing.Point(416, 0)
      Me.CheckModelBttn.Name = "CheckModelBttn"
      Me.CheckModelBttn.Size = New System.Drawing.Size(32, 28)
      Me.CheckModelBttn.TabIndex = 609
      '
      'editUndoIcon
      '
      Me.editUndoIcon.Image = CType(resources.GetObject("editUndoIcon.Image"), System.Drawing.Image)
      Me.editUndoIcon.Location = New System.Drawing.Point(448, 0)
      Me.editUndoIcon.Name = "editUndoIcon"
      Me.editUndoIcon.Size = New System.Drawing.Size(32, 28)
      Me.editUndoIcon.TabIndex = 610
      Me.editUndoIcon.TabStop = False
      '
      'GroupSelect
      '
      Me.GroupSelect.Image = CType(resources.GetObject("GroupSelect.Image"), System.Drawing.Image)
      Me.GroupSelect.Location = New System.Drawing.Point(120, 0)
      Me.GroupSelect.Name = "GroupSelect"
      Me.GroupSelect.Size = New System.Drawing.Size(32, 28)
      Me.GroupSelect.TabIndex = 153
      Me.GroupSelect.TabStop = False
      Me.GroupSelect.Visible = False
      '
      'checkDataCenter
      '
      Me.checkDataCenter.Image = CType(resources.GetObject("checkDataCenter.Image"), System.Drawing.Image)
      Me.checkDataCenter.Location = New System.Drawing.Point(816, 0)
      Me.checkDataCenter.Name = "checkDataCenter"
      Me.checkDataCenter.Size = New System.Drawing.Size(32, 28)
      Me.checkDataCenter.TabIndex = 620
      '
      'fileHelp
      '
      Me.fileHelp.Image = CType(resources.GetObject("fileHelp.Image"), System.Drawing.Image)
      Me.fileHelp.Location = New System.Drawing.Point(1000, 0)
      Me.fileHelp.Name = "fileHelp"
      Me.fileHelp.Size = New System.Drawing.Size(32, 28)
      Me.fileHelp.TabIndex = 625
      '
      'revFlow
      '
      Me.revFlow.Image = CType(resources.GetObject("revFlow.Image"), System.Drawing.Image)
      Me.revFlow.Location = New System.Drawing.Point(352, 0)
      Me.revFlow.Name = "revFlow"
      Me.revFlow.Size = New System.Drawing.Size(32, 28)
      Me.revFlow.TabIndex = 607
      '
      'PlotMode
      '
      Me.PlotMode.Image = CType(resources.GetObject("PlotMode.Image"), System.Drawing.Image)
      Me.PlotMode.Location = New System.Drawing.Point(912, 0)
      Me.PlotMode.Name = "PlotMode"
      Me.PlotMode.Size = New System.Drawing.Size(32, 28)
      Me.PlotMode.TabIndex = 623
      '
      'showIcon
      '
      Me.showIcon.Image = CType(resources.GetObject("showIcon.Image"), System.Drawing.Image)
      Me.showIcon.Location = New System.Drawing.Point(944, 0)
      Me.showIcon.Name = "showIcon"
      Me.showIcon.Size = New System.Drawing.Size(32, 28)
      Me.showIcon.TabIndex = 624
      '
      'statIcon
      '
      Me.statIcon.Image = CType(resources.GetObject("statIcon.Image"), System.Drawing.Image)
      Me.statIcon.Location = New System.Drawing.Point(880, 0)
      Me.statIcon.Name = "statIcon"
      Me.statIcon.Size = New System.Drawing.Size(32, 28)
      Me.statIcon.TabIndex = 622
      '
      'runIcon
      '
      Me.runIcon.Image = CType(resources.GetObject("runIcon.Image"), System.Drawing.Image)
      Me.runIcon.Location = New System.Drawing.Point(848, 0)
      Me.runIcon.Name = "runIcon"
      Me.runIcon.Size = New System.Drawing.Size(32, 28)
      Me.runIcon.TabIndex = 621
      '
      'ModelDescript
      '
      Me.ModelDescript.Image = CType(resources.GetObject("ModelDescript.Image"), System.Drawing.Image)
      Me.ModelDescript.Location = New System.Drawing.Point(488, 0)
      Me.ModelDescript.Name = "ModelDescript"
      Me.ModelDescript.Size = New System.Drawing.Size(32, 28)
      Me.ModelDescript.TabIndex = 611
      '
      'returnPanBttn
      '
      Me.returnPanBttn.Image = CType(resources.GetObject("returnPanBttn.Image"), System.Drawing.Image)
      Me.returnPanBttn.Location = New System.Drawing.Point(728, 0)
      Me.returnPanBttn.Name = "returnPanBttn"
      Me.returnPanBttn.Size = New System.Drawing.Size(32, 28)
      Me.returnPanBttn.TabIndex = 618
      Me.returnPanBttn.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'panButton
      '
      Me.panButton.Image = CType(resources.GetObject("panButton.Image"), System.Drawing.Image)
      Me.panButton.Location = New System.Drawing.Point(696, 0)
      Me.panButton.Name = "panButton"
      Me.panButton.Size = New System.Drawing.Size(32, 28)
      Me.panButton.TabIndex = 617
      Me.panButton.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'copyBttn
      '
      Me.copyBttn.Image = CType(resources.GetObject("copyBttn.Image"), System.Drawing.Image)
      Me.copyBttn.Location = New System.Drawing.Point(256, 0)
      Me.copyBttn.Name = "copyBttn"
      Me.copyBttn.Size = New System.Drawing.Size(32, 28)
      Me.copyBttn.TabIndex = 604
      '
      'HalfX
      '
      Me.HalfX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.HalfX.Image = CType(resources.GetObject("HalfX.Image"), System.Drawing.Image)
      Me.HalfX.Location = New System.Drawing.Point(600, 0)
      Me.HalfX.Name = "HalfX"
      Me.HalfX.Size = New System.Drawing.Size(32, 28)
      Me.HalfX.TabIndex = 614
      Me.HalfX.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'DoubleX
      '
      Me.DoubleX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.DoubleX.Image = CType(resources.GetObject("DoubleX.Image"), System.Drawing.Image)
      Me.DoubleX.Location = New System.Drawing.Point(568, 0)
      Me.DoubleX.Name = "DoubleX"
      Me.DoubleX.Size = New System.Drawing.Size(32, 28)
      Me.DoubleX.TabIndex = 613
      Me.DoubleX.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'fitToScreen
      '
      Me.fitToScreen.Image = CType(resources.GetObject("fitToScreen.Image"), System.Drawing.Image)
      Me.fitToScreen.Location = New System.Drawing.Point(536, 0)
      Me.fitToScreen.Name = "fitToScreen"
      Me.fitToScreen.Size = New System.Drawing.Size(32, 28)
      Me.fitToScreen.TabIndex = 612
      Me.fitToScreen.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'alignZBttn
      '
      Me.alignZBttn.Image = CType(resources.GetObject("alignZBttn.Image"), System.Drawing.Image)
      Me.alignZBttn.Location = New System.Drawing.Point(320, 0)
      Me.alignZBttn.Name = "alignZBttn"
      Me.alignZBttn.Size = New System.Drawing.Size(32, 28)
      Me.alignZBttn.TabIndex = 606
      '
      'alignXBttn
      '
      Me.alignXBttn.Image = CType(resources.GetObject("alignXBttn.Image"), System.Drawing.Image)
      Me.alignXBttn.Location = New System.Drawing.Point(288, 0)
      Me.alignXBttn.Name = "alignXBttn"
      Me.alignXBttn.Size = New System.Drawing.Size(32, 28)
      Me.alignXBttn.TabIndex = 605
      '
      'deleteBttn
      '
      Me.deleteBttn.Image = CType(resources.GetObject("deleteBttn.Image"), System.Drawing.Image)
      Me.deleteBttn.Location = New System.Drawing.Point(384, 0)
      Me.deleteBttn.Name = "deleteBttn"
      Me.deleteBttn.Size = New System.Drawing.Size(32, 28)
      Me.deleteBttn.TabIndex = 608
      '
      'editupdatebttn
      '
      Me.editupdatebttn.Image = CType(resources.GetObject("editupdatebttn.Image"), System.Drawing.Image)
      Me.editupdatebttn.Location = New System.Drawing.Point(408, 0)
      Me.editupdatebttn.Name = "editupdatebttn"
  End Sub

End Class
