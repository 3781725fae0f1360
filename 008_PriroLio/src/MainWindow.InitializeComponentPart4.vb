Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
		Me.baffleEndYUnit.TabIndex = 52
		Me.bafflestartYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.bafflestartYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.bafflestartYUnit.Location = New System.Drawing.Point(176, 184)
		Me.bafflestartYUnit.Name = "bafflestartYUnit"
		Me.bafflestartYUnit.Size = New System.Drawing.Size(48, 21)
		Me.bafflestartYUnit.TabIndex = 51
		Me.bafflestartZ.Location = New System.Drawing.Point(136, 248)
		Me.bafflestartZ.Name = "bafflestartZ"
		Me.bafflestartZ.Size = New System.Drawing.Size(32, 20)
		Me.bafflestartZ.TabIndex = 50
		Me.bafflestartZ.Text = "0"
		Me.baffleEndY.Location = New System.Drawing.Point(136, 216)
		Me.baffleEndY.Name = "baffleEndY"
		Me.baffleEndY.Size = New System.Drawing.Size(32, 20)
		Me.baffleEndY.TabIndex = 49
		Me.baffleEndY.Text = "6"
		Me.bafflestartY.Location = New System.Drawing.Point(136, 184)
		Me.bafflestartY.Name = "bafflestartY"
		Me.bafflestartY.Size = New System.Drawing.Size(32, 20)
		Me.bafflestartY.TabIndex = 48
		Me.bafflestartY.Text = "0"
		Me.baffleName.Location = New System.Drawing.Point(136, 16)
		Me.baffleName.Name = "baffleName"
		Me.baffleName.Size = New System.Drawing.Size(88, 20)
		Me.baffleName.TabIndex = 44
		Me.baffleName.Text = "Baffle_0"
		Me.baffleEndXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.baffleEndXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.baffleEndXUnit.Location = New System.Drawing.Point(176, 152)
		Me.baffleEndXUnit.Name = "baffleEndXUnit"
		Me.baffleEndXUnit.Size = New System.Drawing.Size(48, 21)
		Me.baffleEndXUnit.TabIndex = 43
		Me.baffleEndX.Location = New System.Drawing.Point(136, 152)
		Me.baffleEndX.Name = "baffleEndX"
		Me.baffleEndX.Size = New System.Drawing.Size(32, 20)
		Me.baffleEndX.TabIndex = 42
		Me.baffleEndX.Text = "3"
		Me.bafflestartX.Location = New System.Drawing.Point(136, 120)
		Me.bafflestartX.Name = "bafflestartX"
		Me.bafflestartX.Size = New System.Drawing.Size(32, 20)
		Me.bafflestartX.TabIndex = 41
		Me.bafflestartX.Text = "0"
		Me.bafflestartXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.bafflestartXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.bafflestartXUnit.Location = New System.Drawing.Point(176, 120)
		Me.bafflestartXUnit.Name = "bafflestartXUnit"
		Me.bafflestartXUnit.Size = New System.Drawing.Size(48, 21)
		Me.bafflestartXUnit.TabIndex = 38
		Me.Label33.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label33.Location = New System.Drawing.Point(8, 16)
		Me.Label33.Name = "Label33"
		Me.Label33.Size = New System.Drawing.Size(112, 24)
		Me.Label33.TabIndex = 37
		Me.Label33.Text = "Baffle Name"
		Me.baffleflowparameter.Controls.Add(Me.bafflePerOpenAreaPanel)
		Me.baffleflowparameter.Controls.Add(Me.Panel4)
		Me.baffleflowparameter.Controls.Add(Me.baffleThermcondInput)
		Me.baffleflowparameter.Controls.Add(Me.Label48)
		Me.baffleflowparameter.Controls.Add(Me.dummybaffleName)
		Me.baffleflowparameter.Controls.Add(Me.Label37)
		Me.baffleflowparameter.Location = New System.Drawing.Point(4, 22)
		Me.baffleflowparameter.Name = "baffleflowparameter"
		Me.baffleflowparameter.Size = New System.Drawing.Size(232, 350)
		Me.baffleflowparameter.TabIndex = 1
		Me.baffleflowparameter.Text = "Flow Parameter"
		Me.baffleflowparameter.Visible = False
		Me.bafflePerOpenAreaPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.bafflePerOpenAreaPanel.Controls.Add(Me.baffleOpenAreaUnit)
		Me.bafflePerOpenAreaPanel.Controls.Add(Me.baffleOpenAreaInput)
		Me.bafflePerOpenAreaPanel.Controls.Add(Me.Label116)
		Me.bafflePerOpenAreaPanel.Location = New System.Drawing.Point(0, 168)
		Me.bafflePerOpenAreaPanel.Name = "bafflePerOpenAreaPanel"
		Me.bafflePerOpenAreaPanel.Size = New System.Drawing.Size(232, 40)
		Me.bafflePerOpenAreaPanel.TabIndex = 51
		Me.bafflePerOpenAreaPanel.Visible = False
		Me.baffleOpenAreaUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.baffleOpenAreaUnit.Items.AddRange(New Object() {"%", "f"})
		Me.baffleOpenAreaUnit.Location = New System.Drawing.Point(176, 8)
		Me.baffleOpenAreaUnit.Name = "baffleOpenAreaUnit"
		Me.baffleOpenAreaUnit.Size = New System.Drawing.Size(48, 21)
		Me.baffleOpenAreaUnit.TabIndex = 50
		Me.baffleOpenAreaInput.Location = New System.Drawing.Point(128, 8)
		Me.baffleOpenAreaInput.Name = "baffleOpenAreaInput"
		Me.baffleOpenAreaInput.Size = New System.Drawing.Size(41, 20)
		Me.baffleOpenAreaInput.TabIndex = 49
		Me.baffleOpenAreaInput.Text = "40"
		Me.Label116.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label116.Location = New System.Drawing.Point(8, 8)
		Me.Label116.Name = "Label116"
		Me.Label116.Size = New System.Drawing.Size(112, 24)
		Me.Label116.TabIndex = 48
		Me.Label116.Text = "Percent Open Area"
		Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel4.Controls.Add(Me.baffleAllowFlowInput)
		Me.Panel4.Location = New System.Drawing.Point(0, 112)
		Me.Panel4.Name = "Panel4"
		Me.Panel4.Size = New System.Drawing.Size(232, 40)
		Me.Panel4.TabIndex = 50
		Me.baffleAllowFlowInput.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.baffleAllowFlowInput.Location = New System.Drawing.Point(16, 8)
		Me.baffleAllowFlowInput.Name = "baffleAllowFlowInput"
		Me.baffleAllowFlowInput.Size = New System.Drawing.Size(168, 24)
		Me.baffleAllowFlowInput.TabIndex = 50
		Me.baffleAllowFlowInput.Text = "Allow Flow through Baffle"
		Me.baffleAllowFlowInput.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.baffleThermcondInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.baffleThermcondInput.Enabled = False
		Me.baffleThermcondInput.Items.AddRange(New Object() {"Adiabatic", "Planar Conduction"})
		Me.baffleThermcondInput.Location = New System.Drawing.Point(136, 56)
		Me.baffleThermcondInput.Name = "baffleThermcondInput"
		Me.baffleThermcondInput.Size = New System.Drawing.Size(88, 21)
		Me.baffleThermcondInput.TabIndex = 48
		Me.Label48.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label48.Enabled = False
		Me.Label48.Location = New System.Drawing.Point(8, 56)
		Me.Label48.Name = "Label48"
		Me.Label48.Size = New System.Drawing.Size(112, 24)
		Me.Label48.TabIndex = 47
		Me.Label48.Text = "Thermal Condition"
		Me.dummybaffleName.Location = New System.Drawing.Point(136, 16)
		Me.dummybaffleName.Name = "dummybaffleName"
		Me.dummybaffleName.Size = New System.Drawing.Size(88, 20)
		Me.dummybaffleName.TabIndex = 46
		Me.dummybaffleName.Text = "Baffle_0"
		Me.Label37.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label37.Location = New System.Drawing.Point(8, 16)
		Me.Label37.Name = "Label37"
		Me.Label37.Size = New System.Drawing.Size(112, 24)
		Me.Label37.TabIndex = 45
		Me.Label37.Text = "Baffle Name"
		Me.createbaffleDisplay.Controls.Add(Me.Panel8)
		Me.createbaffleDisplay.Controls.Add(Me.Panel9)
		Me.createbaffleDisplay.Controls.Add(Me.createBaffleColor)
		Me.createbaffleDisplay.Controls.Add(Me.Label123)
		Me.createbaffleDisplay.Location = New System.Drawing.Point(4, 22)
		Me.createbaffleDisplay.Name = "createbaffleDisplay"
		Me.createbaffleDisplay.Size = New System.Drawing.Size(232, 350)
		Me.createbaffleDisplay.TabIndex = 2
		Me.createbaffleDisplay.Text = "Display"
		Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel8.Controls.Add(Me.createBaffleVisible)
		Me.Panel8.Location = New System.Drawing.Point(8, 136)
		Me.Panel8.Name = "Panel8"
		Me.Panel8.Size = New System.Drawing.Size(216, 40)
		Me.Panel8.TabIndex = 11
		Me.createBaffleVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createBaffleVisible.Checked = True
		Me.createBaffleVisible.CheckState = System.Windows.Forms.CheckState.Checked
		Me.createBaffleVisible.Location = New System.Drawing.Point(32, 8)
		Me.createBaffleVisible.Name = "createBaffleVisible"
		Me.createBaffleVisible.Size = New System.Drawing.Size(144, 24)
		Me.createBaffleVisible.TabIndex = 3
		Me.createBaffleVisible.Text = "Object Visibility"
		Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel9.Controls.Add(Me.CreateBaffleFilled)
		Me.Panel9.Location = New System.Drawing.Point(8, 80)
		Me.Panel9.Name = "Panel9"
		Me.Panel9.Size = New System.Drawing.Size(216, 40)
		Me.Panel9.TabIndex = 10
		Me.CreateBaffleFilled.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.CreateBaffleFilled.Location = New System.Drawing.Point(32, 8)
		Me.CreateBaffleFilled.Name = "CreateBaffleFilled"
		Me.CreateBaffleFilled.Size = New System.Drawing.Size(144, 24)
		Me.CreateBaffleFilled.TabIndex = 3
		Me.CreateBaffleFilled.Text = "Fill Object with Color"
		Me.createBaffleColor.BackColor = System.Drawing.Color.Olive
		Me.createBaffleColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.createBaffleColor.Location = New System.Drawing.Point(176, 24)
		Me.createBaffleColor.Name = "createBaffleColor"
		Me.createBaffleColor.Size = New System.Drawing.Size(48, 32)
		Me.createBaffleColor.TabIndex = 9
		Me.Label123.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label123.Location = New System.Drawing.Point(8, 24)
		Me.Label123.Name = "Label123"
		Me.Label123.Size = New System.Drawing.Size(160, 32)
		Me.Label123.TabIndex = 8
		Me.Label123.Text = "Select color by clicking on color icon"
		Me.Label123.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.createCableTabcontrol.Controls.Add(Me.createcableGeometry)
		Me.createCableTabcontrol.Controls.Add(Me.createcableFlow)
		Me.createCableTabcontrol.Controls.Add(Me.createcableDisplay)
		Me.createCableTabcontrol.Location = New System.Drawing.Point(0, 56)
		Me.createCableTabcontrol.Name = "createCableTabcontrol"
		Me.createCableTabcontrol.SelectedIndex = 0
		Me.createCableTabcontrol.Size = New System.Drawing.Size(240, 432)
		Me.createCableTabcontrol.TabIndex = 27
		Me.createCableTabcontrol.Visible = False
		Me.createcableGeometry.Controls.Add(Me.createCabelWidunit)
		Me.createcableGeometry.Controls.Add(Me.createCabelWid)
		Me.createcableGeometry.Controls.Add(Me.createCabelLen)
		Me.createcableGeometry.Controls.Add(Me.Label187)
		Me.createcableGeometry.Controls.Add(Me.Label188)
		Me.createcableGeometry.Controls.Add(Me.createCabelLenunit)
		Me.createcableGeometry.Controls.Add(Me.createCableName)
		Me.createcableGeometry.Controls.Add(Me.createCableZUnit)
		Me.createcableGeometry.Controls.Add(Me.createCableZDist)
		Me.createcableGeometry.Controls.Add(Me.CreateCabelXDist)
		Me.createcableGeometry.Controls.Add(Me.Label189)
		Me.createcableGeometry.Controls.Add(Me.Label190)
		Me.createcableGeometry.Controls.Add(Me.createCabeXUnit)
		Me.createcableGeometry.Controls.Add(Me.Label191)
		Me.createcableGeometry.Location = New System.Drawing.Point(4, 22)
		Me.createcableGeometry.Name = "createcableGeometry"
		Me.createcableGeometry.Size = New System.Drawing.Size(232, 406)
		Me.createcableGeometry.TabIndex = 0
		Me.createcableGeometry.Text = "Geometry"
		Me.createCabelWidunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createCabelWidunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.createCabelWidunit.Location = New System.Drawing.Point(168, 176)
		Me.createCabelWidunit.Name = "createCabelWidunit"
		Me.createCabelWidunit.Size = New System.Drawing.Size(56, 21)
		Me.createCabelWidunit.TabIndex = 48
		Me.createCabelWid.Location = New System.Drawing.Point(112, 176)
		Me.createCabelWid.Name = "createCabelWid"
		Me.createCabelWid.Size = New System.Drawing.Size(48, 20)
		Me.createCabelWid.TabIndex = 47
		Me.createCabelWid.Text = "1"
		Me.createCabelLen.Location = New System.Drawing.Point(112, 136)
		Me.createCabelLen.Name = "createCabelLen"
		Me.createCabelLen.Size = New System.Drawing.Size(48, 20)
		Me.createCabelLen.TabIndex = 46
		Me.createCabelLen.Text = "1"
		Me.Label187.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label187.Location = New System.Drawing.Point(8, 176)
		Me.Label187.Name = "Label187"
		Me.Label187.Size = New System.Drawing.Size(88, 24)
		Me.Label187.TabIndex = 45
		Me.Label187.Text = "Width  (Z)"
		Me.Label188.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label188.Location = New System.Drawing.Point(8, 136)
		Me.Label188.Name = "Label188"
		Me.Label188.Size = New System.Drawing.Size(88, 24)
		Me.Label188.TabIndex = 44
		Me.Label188.Text = "Length  (X)"
		Me.createCabelLenunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createCabelLenunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.createCabelLenunit.Location = New System.Drawing.Point(168, 136)
		Me.createCabelLenunit.Name = "createCabelLenunit"
		Me.createCabelLenunit.Size = New System.Drawing.Size(56, 21)
		Me.createCabelLenunit.TabIndex = 43
		Me.createCableName.Location = New System.Drawing.Point(112, 16)
		Me.createCableName.Name = "createCableName"
		Me.createCableName.Size = New System.Drawing.Size(104, 20)
		Me.createCableName.TabIndex = 42
		Me.createCableName.Text = "Cable_0"
		Me.createCableZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createCableZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.createCableZUnit.Location = New System.Drawing.Point(168, 96)
		Me.createCableZUnit.Name = "createCableZUnit"
		Me.createCableZUnit.Size = New System.Drawing.Size(56, 21)
		Me.createCableZUnit.TabIndex = 41
		Me.createCableZDist.Location = New System.Drawing.Point(112, 96)
		Me.createCableZDist.Name = "createCableZDist"
		Me.createCableZDist.Size = New System.Drawing.Size(48, 20)
		Me.createCableZDist.TabIndex = 40
		Me.createCableZDist.Text = "0"
		Me.CreateCabelXDist.Location = New System.Drawing.Point(112, 56)
		Me.CreateCabelXDist.Name = "CreateCabelXDist"
		Me.CreateCabelXDist.Size = New System.Drawing.Size(48, 20)
		Me.CreateCabelXDist.TabIndex = 39
		Me.CreateCabelXDist.Text = "0"
		Me.Label189.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label189.Location = New System.Drawing.Point(8, 96)
		Me.Label189.Name = "Label189"
		Me.Label189.Size = New System.Drawing.Size(88, 24)
		Me.Label189.TabIndex = 38
		Me.Label189.Text = "Start Z"
		Me.Label190.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label190.Location = New System.Drawing.Point(8, 56)
		Me.Label190.Name = "Label190"
		Me.Label190.Size = New System.Drawing.Size(88, 24)
		Me.Label190.TabIndex = 37
		Me.Label190.Text = "Start X"
		Me.createCabeXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createCabeXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.createCabeXUnit.Location = New System.Drawing.Point(168, 56)
		Me.createCabeXUnit.Name = "createCabeXUnit"
		Me.createCabeXUnit.Size = New System.Drawing.Size(56, 21)
		Me.createCabeXUnit.TabIndex = 34
		Me.Label191.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label191.Location = New System.Drawing.Point(8, 16)
		Me.Label191.Name = "Label191"
		Me.Label191.Size = New System.Drawing.Size(88, 24)
		Me.Label191.TabIndex = 33
		Me.Label191.Text = "Cable Name"
		Me.createcableFlow.Controls.Add(Me.createCableOpenunit)
		Me.createcableFlow.Controls.Add(Me.createCableOpen)
		Me.createcableFlow.Controls.Add(Me.Label192)
		Me.createcableFlow.Location = New System.Drawing.Point(4, 22)
		Me.createcableFlow.Name = "createcableFlow"
		Me.createcableFlow.Size = New System.Drawing.Size(232, 406)
		Me.createcableFlow.TabIndex = 1
		Me.createcableFlow.Text = "Specifications"
		Me.createcableFlow.Visible = False
		Me.createCableOpenunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createCableOpenunit.Items.AddRange(New Object() {"%", "f"})
		Me.createCableOpenunit.Location = New System.Drawing.Point(168, 16)
		Me.createCableOpenunit.Name = "createCableOpenunit"
		Me.createCableOpenunit.Size = New System.Drawing.Size(56, 21)
		Me.createCableOpenunit.TabIndex = 47
		Me.createCableOpen.Location = New System.Drawing.Point(112, 16)
		Me.createCableOpen.Name = "createCableOpen"
		Me.createCableOpen.Size = New System.Drawing.Size(44, 20)
		Me.createCableOpen.TabIndex = 46
		Me.createCableOpen.Text = "40"
		Me.Label192.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label192.Location = New System.Drawing.Point(8, 16)
		Me.Label192.Name = "Label192"
		Me.Label192.Size = New System.Drawing.Size(88, 24)
		Me.Label192.TabIndex = 45
		Me.Label192.Text = "% Open Area"
		Me.createcableDisplay.Controls.Add(Me.createCableColor)
		Me.createcableDisplay.Controls.Add(Me.Label193)
		Me.createcableDisplay.Location = New System.Drawing.Point(4, 22)
		Me.createcableDisplay.Name = "createcableDisplay"
		Me.createcableDisplay.Size = New System.Drawing.Size(232, 406)
		Me.createcableDisplay.TabIndex = 2
		Me.createcableDisplay.Text = "Display"
		Me.createcableDisplay.Visible = False
		Me.createCableColor.BackColor = System.Drawing.Color.Moccasin
		Me.createCableColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.createCableColor.Location = New System.Drawing.Point(176, 16)
		Me.createCableColor.Name = "createCableColor"
		Me.createCableColor.Size = New System.Drawing.Size(48, 32)
		Me.createCableColor.TabIndex = 19
		Me.Label193.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label193.Location = New System.Drawing.Point(8, 16)
		Me.Label193.Name = "Label193"
		Me.Label193.Size = New System.Drawing.Size(160, 32)
		Me.Label193.TabIndex = 18
		Me.Label193.Text = "Select color by clicking on color icon"
		Me.Label193.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.obstructtabcontrol.Controls.Add(Me.createBlockGeometry)
		Me.obstructtabcontrol.Controls.Add(Me.createBlockFlow)
		Me.obstructtabcontrol.Controls.Add(Me.createBlockDisplay)
		Me.obstructtabcontrol.Location = New System.Drawing.Point(-1, 56)
		Me.obstructtabcontrol.Name = "obstructtabcontrol"
		Me.obstructtabcontrol.SelectedIndex = 0
		Me.obstructtabcontrol.Size = New System.Drawing.Size(240, 376)
		Me.obstructtabcontrol.TabIndex = 10
		Me.obstructtabcontrol.Visible = False
		Me.createBlockGeometry.Controls.Add(Me.blockType)
		Me.createBlockGeometry.Controls.Add(Me.Label71)
		Me.createBlockGeometry.Controls.Add(Me.blockLocation)
		Me.createBlockGeometry.Controls.Add(Me.Label26)
		Me.createBlockGeometry.Controls.Add(Me.blockName)
		Me.createBlockGeometry.Controls.Add(Me.Label23)
		Me.createBlockGeometry.Controls.Add(Me.createpolyPanel)
		Me.createBlockGeometry.Controls.Add(Me.blockCubPanel)
		Me.createBlockGeometry.Controls.Add(Me.blockCylPanel)
		Me.createBlockGeometry.Location = New System.Drawing.Point(4, 22)
		Me.createBlockGeometry.Name = "createBlockGeometry"
		Me.createBlockGeometry.Size = New System.Drawing.Size(232, 350)
		Me.createBlockGeometry.TabIndex = 0
		Me.createBlockGeometry.Text = "Geometry"
		Me.blockType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockType.ItemHeight = 13
		Me.blockType.Items.AddRange(New Object() {"Cuboidal", "Cylindrical", "Polygonal"})
		Me.blockType.Location = New System.Drawing.Point(136, 89)
		Me.blockType.Name = "blockType"
		Me.blockType.Size = New System.Drawing.Size(88, 21)
		Me.blockType.TabIndex = 59
		Me.Label71.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label71.Location = New System.Drawing.Point(8, 88)
		Me.Label71.Name = "Label71"
		Me.Label71.Size = New System.Drawing.Size(112, 24)
		Me.Label71.TabIndex = 58
		Me.Label71.Text = "Block Type"
		Me.blockLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockLocation.ItemHeight = 13
		Me.blockLocation.Items.AddRange(New Object() {"In Room", "In Plenum", "Column", "PDU"})
		Me.blockLocation.Location = New System.Drawing.Point(136, 52)
		Me.blockLocation.Name = "blockLocation"
		Me.blockLocation.Size = New System.Drawing.Size(88, 21)
		Me.blockLocation.TabIndex = 57
		Me.Label26.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label26.Location = New System.Drawing.Point(8, 52)
		Me.Label26.Name = "Label26"
		Me.Label26.Size = New System.Drawing.Size(112, 24)
		Me.Label26.TabIndex = 53
		Me.Label26.Text = "Block Location"
		Me.blockName.Location = New System.Drawing.Point(136, 16)
		Me.blockName.Name = "blockName"
		Me.blockName.Size = New System.Drawing.Size(88, 20)
		Me.blockName.TabIndex = 43
		Me.blockName.Text = "Block_0"
		Me.Label23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label23.Location = New System.Drawing.Point(8, 16)
		Me.Label23.Name = "Label23"
		Me.Label23.Size = New System.Drawing.Size(112, 24)
		Me.Label23.TabIndex = 36
		Me.Label23.Text = "Block Name"
		Me.createpolyPanel.Controls.Add(Me.GroupBox13)
		Me.createpolyPanel.Controls.Add(Me.Panel3)
		Me.createpolyPanel.Controls.Add(Me.Panel13)
		Me.createpolyPanel.Location = New System.Drawing.Point(0, 120)
		Me.createpolyPanel.Name = "createpolyPanel"
		Me.createpolyPanel.Size = New System.Drawing.Size(232, 240)
		Me.createpolyPanel.TabIndex = 76
		Me.createpolyPanel.Visible = False
		Me.GroupBox13.Controls.Add(Me.createirregularPoly)
		Me.GroupBox13.Controls.Add(Me.createregularPoly)
		Me.GroupBox13.Location = New System.Drawing.Point(8, 0)
		Me.GroupBox13.Name = "GroupBox13"
		Me.GroupBox13.Size = New System.Drawing.Size(216, 40)
		Me.GroupBox13.TabIndex = 0
		Me.GroupBox13.TabStop = False
		Me.createirregularPoly.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createirregularPoly.Location = New System.Drawing.Point(136, 16)
		Me.createirregularPoly.Name = "createirregularPoly"
		Me.createirregularPoly.Size = New System.Drawing.Size(72, 16)
		Me.createirregularPoly.TabIndex = 1
		Me.createirregularPoly.Text = "Irregular"
		Me.createregularPoly.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createregularPoly.Checked = True
		Me.createregularPoly.Location = New System.Drawing.Point(8, 16)
		Me.createregularPoly.Name = "createregularPoly"
		Me.createregularPoly.Size = New System.Drawing.Size(72, 16)
		Me.createregularPoly.TabIndex = 0
		Me.createregularPoly.TabStop = True
		Me.createregularPoly.Text = "Regular"
		Me.Panel3.Controls.Add(Me.blockreglenunit)
		Me.Panel3.Controls.Add(Me.blockreglen)
		Me.Panel3.Controls.Add(Me.Label110)
		Me.Panel3.Controls.Add(Me.BlockHghregUnit)
		Me.Panel3.Controls.Add(Me.BlockSZUnit)
		Me.Panel3.Controls.Add(Me.BlockSYUnit)
		Me.Panel3.Controls.Add(Me.BlockSXUnit)
		Me.Panel3.Controls.Add(Me.blockReghgh)
		Me.Panel3.Controls.Add(Me.BlockstartZ)
		Me.Panel3.Controls.Add(Me.BlockstartY)
		Me.Panel3.Controls.Add(Me.blockstartX)
		Me.Panel3.Controls.Add(Me.BlocknumSides)
		Me.Panel3.Controls.Add(Me.Label170)
		Me.Panel3.Controls.Add(Me.Label171)
		Me.Panel3.Controls.Add(Me.Label172)
		Me.Panel3.Controls.Add(Me.Label173)
		Me.Panel3.Controls.Add(Me.Label174)
		Me.Panel3.Location = New System.Drawing.Point(0, 40)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(232, 208)
		Me.Panel3.TabIndex = 1
		Me.blockreglenunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockreglenunit.ItemHeight = 13
		Me.blockreglenunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockreglenunit.Location = New System.Drawing.Point(176, 168)
		Me.blockreglenunit.Name = "blockreglenunit"
		Me.blockreglenunit.Size = New System.Drawing.Size(48, 21)
		Me.blockreglenunit.TabIndex = 77
		Me.blockreglen.Location = New System.Drawing.Point(120, 168)
		Me.blockreglen.Name = "blockreglen"
		Me.blockreglen.Size = New System.Drawing.Size(48, 20)
		Me.blockreglen.TabIndex = 76
		Me.blockreglen.Text = "2"
		Me.Label110.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label110.Location = New System.Drawing.Point(8, 168)
		Me.Label110.Name = "Label110"
		Me.Label110.Size = New System.Drawing.Size(96, 24)
		Me.Label110.TabIndex = 75
		Me.Label110.Text = "Length"
		Me.BlockHghregUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.BlockHghregUnit.ItemHeight = 13
		Me.BlockHghregUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.BlockHghregUnit.Location = New System.Drawing.Point(176, 136)
		Me.BlockHghregUnit.Name = "BlockHghregUnit"
		Me.BlockHghregUnit.Size = New System.Drawing.Size(48, 21)
		Me.BlockHghregUnit.TabIndex = 74
		Me.BlockSZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.BlockSZUnit.ItemHeight = 13
		Me.BlockSZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.BlockSZUnit.Location = New System.Drawing.Point(176, 104)
		Me.BlockSZUnit.Name = "BlockSZUnit"
		Me.BlockSZUnit.Size = New System.Drawing.Size(48, 21)
		Me.BlockSZUnit.TabIndex = 73
		Me.BlockSYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.BlockSYUnit.ItemHeight = 13
		Me.BlockSYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.BlockSYUnit.Location = New System.Drawing.Point(176, 72)
		Me.BlockSYUnit.Name = "BlockSYUnit"
		Me.BlockSYUnit.Size = New System.Drawing.Size(48, 21)
		Me.BlockSYUnit.TabIndex = 72
		Me.BlockSXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.BlockSXUnit.ItemHeight = 13
		Me.BlockSXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.BlockSXUnit.Location = New System.Drawing.Point(176, 40)
		Me.BlockSXUnit.Name = "BlockSXUnit"
		Me.BlockSXUnit.Size = New System.Drawing.Size(48, 21)
		Me.BlockSXUnit.TabIndex = 71
		Me.blockReghgh.Location = New System.Drawing.Point(120, 136)
		Me.blockReghgh.Name = "blockReghgh"
		Me.blockReghgh.Size = New System.Drawing.Size(48, 20)
		Me.blockReghgh.TabIndex = 48
		Me.blockReghgh.Text = "3"
		Me.BlockstartZ.Location = New System.Drawing.Point(120, 104)
		Me.BlockstartZ.Name = "BlockstartZ"
		Me.BlockstartZ.Size = New System.Drawing.Size(48, 20)
		Me.BlockstartZ.TabIndex = 47
		Me.BlockstartZ.Text = "3"
		Me.BlockstartY.Location = New System.Drawing.Point(120, 72)
		Me.BlockstartY.Name = "BlockstartY"
		Me.BlockstartY.Size = New System.Drawing.Size(48, 20)
		Me.BlockstartY.TabIndex = 46
		Me.BlockstartY.Text = "3"
		Me.blockstartX.Location = New System.Drawing.Point(120, 40)
		Me.blockstartX.Name = "blockstartX"
		Me.blockstartX.Size = New System.Drawing.Size(48, 20)
		Me.blockstartX.TabIndex = 45
		Me.blockstartX.Text = "3"
		Me.BlocknumSides.Location = New System.Drawing.Point(120, 8)
		Me.BlocknumSides.Name = "BlocknumSides"
		Me.BlocknumSides.Size = New System.Drawing.Size(104, 20)
		Me.BlocknumSides.TabIndex = 44
		Me.BlocknumSides.Text = "5"
		Me.Label170.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label170.Location = New System.Drawing.Point(8, 136)
		Me.Label170.Name = "Label170"
		Me.Label170.Size = New System.Drawing.Size(96, 24)
		Me.Label170.TabIndex = 41
		Me.Label170.Text = "Height"
		Me.Label171.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label171.Location = New System.Drawing.Point(8, 104)
		Me.Label171.Name = "Label171"
		Me.Label171.Size = New System.Drawing.Size(96, 24)
		Me.Label171.TabIndex = 40
		Me.Label171.Text = "Start Z"
		Me.Label172.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label172.Location = New System.Drawing.Point(8, 72)
		Me.Label172.Name = "Label172"
		Me.Label172.Size = New System.Drawing.Size(96, 24)
		Me.Label172.TabIndex = 39
		Me.Label172.Text = "Start Y"
		Me.Label173.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label173.Location = New System.Drawing.Point(8, 40)
		Me.Label173.Name = "Label173"
		Me.Label173.Size = New System.Drawing.Size(96, 24)
		Me.Label173.TabIndex = 38
		Me.Label173.Text = "Start X"
		Me.Label174.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label174.Location = New System.Drawing.Point(8, 8)
		Me.Label174.Name = "Label174"
		Me.Label174.Size = New System.Drawing.Size(96, 24)
		Me.Label174.TabIndex = 37
		Me.Label174.Text = "No. of Sides"
		Me.Panel13.Controls.Add(Me.Button1)
		Me.Panel13.Controls.Add(Me.Button2)
		Me.Panel13.Controls.Add(Me.createirregList)
		Me.Panel13.Controls.Add(Me.BlockIrregZUnit)
		Me.Panel13.Controls.Add(Me.BlockIrregZ)
		Me.Panel13.Controls.Add(Me.BlockIrregYUnit)
		Me.Panel13.Controls.Add(Me.BlockIrregY)
		Me.Panel13.Controls.Add(Me.BlockIrregXUnit)
		Me.Panel13.Controls.Add(Me.BlockIrregX)
		Me.Panel13.Controls.Add(Me.BlockIrregHghUnit)
		Me.Panel13.Controls.Add(Me.BlockIrregHgh)
		Me.Panel13.Controls.Add(Me.Label175)
		Me.Panel13.Controls.Add(Me.Label176)
		Me.Panel13.Controls.Add(Me.Label177)
		Me.Panel13.Controls.Add(Me.Label178)
		Me.Panel13.Location = New System.Drawing.Point(0, 40)
		Me.Panel13.Name = "Panel13"
		Me.Panel13.Size = New System.Drawing.Size(232, 216)
		Me.Panel13.TabIndex = 2
		Me.Panel13.Visible = False
		Me.Button1.Location = New System.Drawing.Point(120, 96)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(104, 24)
		Me.Button1.TabIndex = 83
		Me.Button1.Text = "Remove Vertex"
		Me.Button2.Location = New System.Drawing.Point(8, 96)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(96, 24)
		Me.Button2.TabIndex = 82
		Me.Button2.Text = "Add Vertex"
		Me.createirregList.BackColor = System.Drawing.SystemColors.Control
		Me.createirregList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.createirregList.IntegralHeight = False
		Me.createirregList.Items.AddRange(New Object() {"Vertex.1", "Vertex.2", "Vertex.3"})
		Me.createirregList.Location = New System.Drawing.Point(8, 40)
		Me.createirregList.Name = "createirregList"
		Me.createirregList.ScrollAlwaysVisible = True
		Me.createirregList.Size = New System.Drawing.Size(216, 48)
		Me.createirregList.TabIndex = 81
		Me.BlockIrregZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.BlockIrregZUnit.ItemHeight = 13
		Me.BlockIrregZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.BlockIrregZUnit.Location = New System.Drawing.Point(176, 176)
		Me.BlockIrregZUnit.Name = "BlockIrregZUnit"
		Me.BlockIrregZUnit.Size = New System.Drawing.Size(48, 21)
		Me.BlockIrregZUnit.TabIndex = 80
		Me.BlockIrregZ.Location = New System.Drawing.Point(120, 176)
		Me.BlockIrregZ.Name = "BlockIrregZ"
		Me.BlockIrregZ.Size = New System.Drawing.Size(48, 20)
		Me.BlockIrregZ.TabIndex = 79
		Me.BlockIrregZ.Text = "3"
		Me.BlockIrregYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.BlockIrregYUnit.ItemHeight = 13
		Me.BlockIrregYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.BlockIrregYUnit.Location = New System.Drawing.Point(176, 152)
		Me.BlockIrregYUnit.Name = "BlockIrregYUnit"
		Me.BlockIrregYUnit.Size = New System.Drawing.Size(48, 21)
		Me.BlockIrregYUnit.TabIndex = 78
		Me.BlockIrregY.Location = New System.Drawing.Point(120, 152)
		Me.BlockIrregY.Name = "BlockIrregY"
		Me.BlockIrregY.Size = New System.Drawing.Size(48, 20)
		Me.BlockIrregY.TabIndex = 77
		Me.BlockIrregY.Text = "3"
		Me.BlockIrregXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.BlockIrregXUnit.ItemHeight = 13
		Me.BlockIrregXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.BlockIrregXUnit.Location = New System.Drawing.Point(176, 128)
		Me.BlockIrregXUnit.Name = "BlockIrregXUnit"
		Me.BlockIrregXUnit.Size = New System.Drawing.Size(48, 21)
		Me.BlockIrregXUnit.TabIndex = 76
		Me.BlockIrregX.Location = New System.Drawing.Point(120, 128)
		Me.BlockIrregX.Name = "BlockIrregX"
		Me.BlockIrregX.Size = New System.Drawing.Size(48, 20)
		Me.BlockIrregX.TabIndex = 75
		Me.BlockIrregX.Text = "3"
		Me.BlockIrregHghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.BlockIrregHghUnit.ItemHeight = 13
		Me.BlockIrregHghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.BlockIrregHghUnit.Location = New System.Drawing.Point(176, 8)
		Me.BlockIrregHghUnit.Name = "BlockIrregHghUnit"
		Me.BlockIrregHghUnit.Size = New System.Drawing.Size(48, 21)
		Me.BlockIrregHghUnit.TabIndex = 73
		Me.BlockIrregHgh.Location = New System.Drawing.Point(120, 8)
		Me.BlockIrregHgh.Name = "BlockIrregHgh"
		Me.BlockIrregHgh.Size = New System.Drawing.Size(48, 20)
		Me.BlockIrregHgh.TabIndex = 72
		Me.BlockIrregHgh.Text = "3"
		Me.Label175.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label175.Location = New System.Drawing.Point(8, 8)
		Me.Label175.Name = "Label175"
		Me.Label175.Size = New System.Drawing.Size(96, 24)
		Me.Label175.TabIndex = 64
		Me.Label175.Text = "Height"
		Me.Label176.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label176.Location = New System.Drawing.Point(8, 176)
		Me.Label176.Name = "Label176"
		Me.Label176.Size = New System.Drawing.Size(96, 16)
		Me.Label176.TabIndex = 63
		Me.Label176.Text = "Z"
		Me.Label177.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label177.Location = New System.Drawing.Point(8, 152)
		Me.Label177.Name = "Label177"
		Me.Label177.Size = New System.Drawing.Size(96, 16)
		Me.Label177.TabIndex = 62
		Me.Label177.Text = "Y"
		Me.Label178.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label178.Location = New System.Drawing.Point(8, 128)
		Me.Label178.Name = "Label178"
		Me.Label178.Size = New System.Drawing.Size(96, 16)
		Me.Label178.TabIndex = 61
		Me.Label178.Text = "X"
		Me.blockCubPanel.Controls.Add(Me.blockYUnit)
		Me.blockCubPanel.Controls.Add(Me.blockYDist)
		Me.blockCubPanel.Controls.Add(Me.Label144)
		Me.blockCubPanel.Controls.Add(Me.blockZUnit)
		Me.blockCubPanel.Controls.Add(Me.blockXUnit)
		Me.blockCubPanel.Controls.Add(Me.blockHghUnit)
		Me.blockCubPanel.Controls.Add(Me.blockZDist)
		Me.blockCubPanel.Controls.Add(Me.blockXDist)
		Me.blockCubPanel.Controls.Add(Me.blockHgh)
		Me.blockCubPanel.Controls.Add(Me.Label25)
		Me.blockCubPanel.Controls.Add(Me.Label24)
		Me.blockCubPanel.Controls.Add(Me.Label22)
		Me.blockCubPanel.Controls.Add(Me.blockWidUnit)
		Me.blockCubPanel.Controls.Add(Me.blockWid)
		Me.blockCubPanel.Controls.Add(Me.blockLen)
		Me.blockCubPanel.Controls.Add(Me.Label20)
		Me.blockCubPanel.Controls.Add(Me.Label21)
		Me.blockCubPanel.Controls.Add(Me.blockLenUnit)
		Me.blockCubPanel.Location = New System.Drawing.Point(0, 112)
		Me.blockCubPanel.Name = "blockCubPanel"
		Me.blockCubPanel.Size = New System.Drawing.Size(240, 232)
		Me.blockCubPanel.TabIndex = 75
		Me.blockYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockYUnit.ItemHeight = 13
		Me.blockYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockYUnit.Location = New System.Drawing.Point(176, 152)
		Me.blockYUnit.Name = "blockYUnit"
		Me.blockYUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockYUnit.TabIndex = 81
		Me.blockYDist.Location = New System.Drawing.Point(136, 152)
		Me.blockYDist.Name = "blockYDist"
		Me.blockYDist.Size = New System.Drawing.Size(32, 20)
		Me.blockYDist.TabIndex = 80
		Me.blockYDist.Text = "1"
		Me.Label144.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label144.Location = New System.Drawing.Point(8, 152)
		Me.Label144.Name = "Label144"
		Me.Label144.Size = New System.Drawing.Size(112, 24)
		Me.Label144.TabIndex = 79
		Me.Label144.Text = "Distance from Y = 0"
		Me.blockZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockZUnit.ItemHeight = 13
		Me.blockZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockZUnit.Location = New System.Drawing.Point(176, 184)
		Me.blockZUnit.Name = "blockZUnit"
		Me.blockZUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockZUnit.TabIndex = 78
		Me.blockXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockXUnit.ItemHeight = 13
		Me.blockXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockXUnit.Location = New System.Drawing.Point(176, 112)
		Me.blockXUnit.Name = "blockXUnit"
		Me.blockXUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockXUnit.TabIndex = 77
		Me.blockHghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockHghUnit.ItemHeight = 13
		Me.blockHghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockHghUnit.Location = New System.Drawing.Point(176, 80)
		Me.blockHghUnit.Name = "blockHghUnit"
		Me.blockHghUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockHghUnit.TabIndex = 76
		Me.blockZDist.Location = New System.Drawing.Point(136, 184)
		Me.blockZDist.Name = "blockZDist"
		Me.blockZDist.Size = New System.Drawing.Size(32, 20)
		Me.blockZDist.TabIndex = 75
		Me.blockZDist.Text = "0"
		Me.blockXDist.Location = New System.Drawing.Point(136, 112)
		Me.blockXDist.Name = "blockXDist"
		Me.blockXDist.Size = New System.Drawing.Size(32, 20)
		Me.blockXDist.TabIndex = 74
		Me.blockXDist.Text = "0"
		Me.blockHgh.Location = New System.Drawing.Point(136, 80)
		Me.blockHgh.Name = "blockHgh"
		Me.blockHgh.Size = New System.Drawing.Size(32, 20)
		Me.blockHgh.TabIndex = 73
		Me.blockHgh.Text = "6"
		Me.Label25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label25.Location = New System.Drawing.Point(8, 184)
		Me.Label25.Name = "Label25"
		Me.Label25.Size = New System.Drawing.Size(112, 24)
		Me.Label25.TabIndex = 72
		Me.Label25.Text = "Distance from Z = 0"
		Me.Label24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label24.Location = New System.Drawing.Point(8, 112)
		Me.Label24.Name = "Label24"
		Me.Label24.Size = New System.Drawing.Size(112, 24)
		Me.Label24.TabIndex = 71
		Me.Label24.Text = "Distance from X = 0"
		Me.Label22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label22.Location = New System.Drawing.Point(8, 80)
		Me.Label22.Name = "Label22"
		Me.Label22.Size = New System.Drawing.Size(112, 24)
		Me.Label22.TabIndex = 70
		Me.Label22.Text = "Height"
		Me.blockWidUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockWidUnit.ItemHeight = 13
		Me.blockWidUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockWidUnit.Location = New System.Drawing.Point(176, 40)
		Me.blockWidUnit.Name = "blockWidUnit"
		Me.blockWidUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockWidUnit.TabIndex = 69
		Me.blockWid.Location = New System.Drawing.Point(136, 40)
		Me.blockWid.Name = "blockWid"
		Me.blockWid.Size = New System.Drawing.Size(32, 20)
		Me.blockWid.TabIndex = 68
		Me.blockWid.Text = "3"
		Me.blockLen.Location = New System.Drawing.Point(136, 8)
		Me.blockLen.Name = "blockLen"
		Me.blockLen.Size = New System.Drawing.Size(32, 20)
		Me.blockLen.TabIndex = 67
		Me.blockLen.Text = "2"
		Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label20.Location = New System.Drawing.Point(8, 40)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(112, 24)
		Me.Label20.TabIndex = 66
		Me.Label20.Text = "Width"
		Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label21.Location = New System.Drawing.Point(8, 8)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(112, 24)
		Me.Label21.TabIndex = 65
		Me.Label21.Text = "Length"
		Me.blockLenUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockLenUnit.ItemHeight = 13
		Me.blockLenUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockLenUnit.Location = New System.Drawing.Point(176, 8)
		Me.blockLenUnit.Name = "blockLenUnit"
		Me.blockLenUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockLenUnit.TabIndex = 64
		Me.blockCylPanel.Controls.Add(Me.blockYCentUnit)
		Me.blockCylPanel.Controls.Add(Me.blockYcent)
		Me.blockCylPanel.Controls.Add(Me.Label143)
		Me.blockCylPanel.Controls.Add(Me.blockRadUnit)
		Me.blockCylPanel.Controls.Add(Me.blockRad)
		Me.blockCylPanel.Controls.Add(Me.Label142)
		Me.blockCylPanel.Controls.Add(Me.blockZCentUnit)
		Me.blockCylPanel.Controls.Add(Me.blockZCent)
		Me.blockCylPanel.Controls.Add(Me.Label141)
		Me.blockCylPanel.Controls.Add(Me.blockXcentUnit)
		Me.blockCylPanel.Controls.Add(Me.blockXCent)
		Me.blockCylPanel.Controls.Add(Me.Label140)
		Me.blockCylPanel.Controls.Add(Me.blockCylHghUnit)
		Me.blockCylPanel.Controls.Add(Me.blockCylHgh)
		Me.blockCylPanel.Controls.Add(Me.Label72)
		Me.blockCylPanel.Location = New System.Drawing.Point(0, 112)
		Me.blockCylPanel.Name = "blockCylPanel"
		Me.blockCylPanel.Size = New System.Drawing.Size(232, 240)
		Me.blockCylPanel.TabIndex = 60
		Me.blockCylPanel.Visible = False
		Me.blockYCentUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockYCentUnit.ItemHeight = 13
		Me.blockYCentUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockYCentUnit.Location = New System.Drawing.Point(176, 128)
		Me.blockYCentUnit.Name = "blockYCentUnit"
		Me.blockYCentUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockYCentUnit.TabIndex = 73
		Me.blockYcent.Location = New System.Drawing.Point(136, 128)
		Me.blockYcent.Name = "blockYcent"
		Me.blockYcent.Size = New System.Drawing.Size(32, 20)
		Me.blockYcent.TabIndex = 72
		Me.blockYcent.Text = "2"
		Me.Label143.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label143.Location = New System.Drawing.Point(8, 128)
		Me.Label143.Name = "Label143"
		Me.Label143.Size = New System.Drawing.Size(112, 24)
		Me.Label143.TabIndex = 71
		Me.Label143.Text = "Y Center"
		Me.blockRadUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockRadUnit.ItemHeight = 13
		Me.blockRadUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockRadUnit.Location = New System.Drawing.Point(176, 8)
		Me.blockRadUnit.Name = "blockRadUnit"
		Me.blockRadUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockRadUnit.TabIndex = 70
		Me.blockRad.Location = New System.Drawing.Point(136, 8)
		Me.blockRad.Name = "blockRad"
		Me.blockRad.Size = New System.Drawing.Size(32, 20)
		Me.blockRad.TabIndex = 69
		Me.blockRad.Text = "1"
		Me.Label142.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label142.Location = New System.Drawing.Point(8, 8)
		Me.Label142.Name = "Label142"
		Me.Label142.Size = New System.Drawing.Size(112, 24)
		Me.Label142.TabIndex = 68
		Me.Label142.Text = "Radius"
		Me.blockZCentUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockZCentUnit.ItemHeight = 13
		Me.blockZCentUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockZCentUnit.Location = New System.Drawing.Point(176, 168)
		Me.blockZCentUnit.Name = "blockZCentUnit"
		Me.blockZCentUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockZCentUnit.TabIndex = 67
		Me.blockZCent.Location = New System.Drawing.Point(136, 168)
		Me.blockZCent.Name = "blockZCent"
		Me.blockZCent.Size = New System.Drawing.Size(32, 20)
		Me.blockZCent.TabIndex = 66
		Me.blockZCent.Text = "2"
		Me.Label141.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label141.Location = New System.Drawing.Point(8, 168)
		Me.Label141.Name = "Label141"
		Me.Label141.Size = New System.Drawing.Size(112, 24)
		Me.Label141.TabIndex = 65
		Me.Label141.Text = "Z Center"
		Me.blockXcentUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockXcentUnit.ItemHeight = 13
		Me.blockXcentUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockXcentUnit.Location = New System.Drawing.Point(176, 88)
		Me.blockXcentUnit.Name = "blockXcentUnit"
		Me.blockXcentUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockXcentUnit.TabIndex = 64
		Me.blockXCent.Location = New System.Drawing.Point(136, 88)
		Me.blockXCent.Name = "blockXCent"
		Me.blockXCent.Size = New System.Drawing.Size(32, 20)
		Me.blockXCent.TabIndex = 63
		Me.blockXCent.Text = "2"
		Me.Label140.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label140.Location = New System.Drawing.Point(8, 88)
		Me.Label140.Name = "Label140"
		Me.Label140.Size = New System.Drawing.Size(112, 24)
		Me.Label140.TabIndex = 62
		Me.Label140.Text = "X Center"
		Me.blockCylHghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockCylHghUnit.ItemHeight = 13
		Me.blockCylHghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.blockCylHghUnit.Location = New System.Drawing.Point(176, 48)
		Me.blockCylHghUnit.Name = "blockCylHghUnit"
		Me.blockCylHghUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockCylHghUnit.TabIndex = 61
		Me.blockCylHgh.Location = New System.Drawing.Point(136, 48)
		Me.blockCylHgh.Name = "blockCylHgh"
		Me.blockCylHgh.Size = New System.Drawing.Size(32, 20)
		Me.blockCylHgh.TabIndex = 60
		Me.blockCylHgh.Text = "2"
		Me.Label72.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label72.Location = New System.Drawing.Point(8, 48)
		Me.Label72.Name = "Label72"
		Me.Label72.Size = New System.Drawing.Size(112, 24)
		Me.Label72.TabIndex = 59
		Me.Label72.Text = "Height"
		Me.createBlockFlow.Controls.Add(Me.createblockflowRateUnit)
		Me.createBlockFlow.Controls.Add(Me.createblockflowRate)
		Me.createBlockFlow.Controls.Add(Me.Label328)
		Me.createBlockFlow.Controls.Add(Me.blockheatgenUnit)
		Me.createBlockFlow.Controls.Add(Me.blockheatgenInput)
		Me.createBlockFlow.Controls.Add(Me.Label49)
		Me.createBlockFlow.Controls.Add(Me.dummyBlockName)
		Me.createBlockFlow.Controls.Add(Me.Label38)
		Me.createBlockFlow.Location = New System.Drawing.Point(4, 22)
		Me.createBlockFlow.Name = "createBlockFlow"
		Me.createBlockFlow.Size = New System.Drawing.Size(232, 350)
		Me.createBlockFlow.TabIndex = 1
		Me.createBlockFlow.Text = "Flow Parameter"
		Me.createBlockFlow.Visible = False
		Me.createblockflowRateUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createblockflowRateUnit.Items.AddRange(New Object() {"CFM", "m3/sec"})
		Me.createblockflowRateUnit.Location = New System.Drawing.Point(176, 88)
		Me.createblockflowRateUnit.Name = "createblockflowRateUnit"
		Me.createblockflowRateUnit.Size = New System.Drawing.Size(48, 21)
		Me.createblockflowRateUnit.TabIndex = 54
		Me.createblockflowRate.Enabled = False
		Me.createblockflowRate.Location = New System.Drawing.Point(112, 88)
		Me.createblockflowRate.Name = "createblockflowRate"
		Me.createblockflowRate.Size = New System.Drawing.Size(56, 20)
		Me.createblockflowRate.TabIndex = 53
		Me.createblockflowRate.Text = "0"
		Me.Label328.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label328.Location = New System.Drawing.Point(8, 88)
		Me.Label328.Name = "Label328"
		Me.Label328.Size = New System.Drawing.Size(96, 24)
		Me.Label328.TabIndex = 52
		Me.Label328.Text = "Flow Rate"
		Me.blockheatgenUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.blockheatgenUnit.Items.AddRange(New Object() {"KW", "W", "lbf-ft/s", "hp", "Btu/h", "erg/s"})
		Me.blockheatgenUnit.Location = New System.Drawing.Point(176, 56)
		Me.blockheatgenUnit.Name = "blockheatgenUnit"
		Me.blockheatgenUnit.Size = New System.Drawing.Size(48, 21)
		Me.blockheatgenUnit.TabIndex = 48
		Me.blockheatgenInput.Location = New System.Drawing.Point(128, 56)
		Me.blockheatgenInput.Name = "blockheatgenInput"
		Me.blockheatgenInput.Size = New System.Drawing.Size(40, 20)
		Me.blockheatgenInput.TabIndex = 47
		Me.blockheatgenInput.Text = "0"
		Me.Label49.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label49.Location = New System.Drawing.Point(8, 56)
		Me.Label49.Name = "Label49"
		Me.Label49.Size = New System.Drawing.Size(112, 24)
		Me.Label49.TabIndex = 46
		Me.Label49.Text = "Heat Generation"
		Me.dummyBlockName.Location = New System.Drawing.Point(128, 16)
		Me.dummyBlockName.Name = "dummyBlockName"
		Me.dummyBlockName.Size = New System.Drawing.Size(96, 20)
		Me.dummyBlockName.TabIndex = 45
		Me.dummyBlockName.Text = "Block_0"
		Me.Label38.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label38.Location = New System.Drawing.Point(8, 16)
		Me.Label38.Name = "Label38"
		Me.Label38.Size = New System.Drawing.Size(112, 24)
		Me.Label38.TabIndex = 44
		Me.Label38.Text = "Block Name"
		Me.createBlockDisplay.Controls.Add(Me.Panel10)
		Me.createBlockDisplay.Controls.Add(Me.Panel12)
		Me.createBlockDisplay.Controls.Add(Me.createBlockColor)
		Me.createBlockDisplay.Controls.Add(Me.Label124)
		Me.createBlockDisplay.Location = New System.Drawing.Point(4, 22)
		Me.createBlockDisplay.Name = "createBlockDisplay"
		Me.createBlockDisplay.Size = New System.Drawing.Size(232, 350)
		Me.createBlockDisplay.TabIndex = 2
		Me.createBlockDisplay.Text = "Display"
		Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel10.Controls.Add(Me.createBlockVisible)
		Me.Panel10.Location = New System.Drawing.Point(8, 136)
		Me.Panel10.Name = "Panel10"
		Me.Panel10.Size = New System.Drawing.Size(216, 40)
		Me.Panel10.TabIndex = 11
		Me.createBlockVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createBlockVisible.Checked = True
		Me.createBlockVisible.CheckState = System.Windows.Forms.CheckState.Checked
		Me.createBlockVisible.Location = New System.Drawing.Point(32, 8)
		Me.createBlockVisible.Name = "createBlockVisible"
		Me.createBlockVisible.Size = New System.Drawing.Size(144, 24)
		Me.createBlockVisible.TabIndex = 3
		Me.createBlockVisible.Text = "Object Visibility"
		Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel12.Controls.Add(Me.createBlockFill)
		Me.Panel12.Location = New System.Drawing.Point(8, 80)
		Me.Panel12.Name = "Panel12"
		Me.Panel12.Size = New System.Drawing.Size(216, 40)
		Me.Panel12.TabIndex = 10
		Me.createBlockFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createBlockFill.Location = New System.Drawing.Point(32, 8)
		Me.createBlockFill.Name = "createBlockFill"
		Me.createBlockFill.Size = New System.Drawing.Size(144, 24)
		Me.createBlockFill.TabIndex = 3
		Me.createBlockFill.Text = "Fill Object with Color"
		Me.createBlockColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.createBlockColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.createBlockColor.Location = New System.Drawing.Point(176, 24)
		Me.createBlockColor.Name = "createBlockColor"
		Me.createBlockColor.Size = New System.Drawing.Size(48, 32)
		Me.createBlockColor.TabIndex = 9
		Me.Label124.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label124.Location = New System.Drawing.Point(8, 24)
		Me.Label124.Name = "Label124"
		Me.Label124.Size = New System.Drawing.Size(160, 32)
		Me.Label124.TabIndex = 8
		Me.Label124.Text = "Select color by clicking on color icon"
		Me.Label124.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.Tilestabcontrol.Controls.Add(Me.createTileGeometry)
		Me.Tilestabcontrol.Controls.Add(Me.creteTileFlow)
		Me.Tilestabcontrol.Controls.Add(Me.createTileDisplay)
		Me.Tilestabcontrol.Location = New System.Drawing.Point(-1, 92)
		Me.Tilestabcontrol.Name = "Tilestabcontrol"
		Me.Tilestabcontrol.SelectedIndex = 0
		Me.Tilestabcontrol.Size = New System.Drawing.Size(240, 376)
		Me.Tilestabcontrol.TabIndex = 9
		Me.Tilestabcontrol.Visible = False
		Me.createTileGeometry.Controls.Add(Me.alignVent)
		Me.createTileGeometry.Controls.Add(Me.Label34)
		Me.createTileGeometry.Controls.Add(Me.tilesNum)
		Me.createTileGeometry.Controls.Add(Me.tileName)
		Me.createTileGeometry.Controls.Add(Me.tileZUnit)
		Me.createTileGeometry.Controls.Add(Me.tileZDist)
		Me.createTileGeometry.Controls.Add(Me.tileXDist)
		Me.createTileGeometry.Controls.Add(Me.Label16)
		Me.createTileGeometry.Controls.Add(Me.Label17)
		Me.createTileGeometry.Controls.Add(Me.Label19)
		Me.createTileGeometry.Controls.Add(Me.tileXUnit)
		Me.createTileGeometry.Controls.Add(Me.labelTile)
		Me.createTileGeometry.Location = New System.Drawing.Point(4, 22)
		Me.createTileGeometry.Name = "createTileGeometry"
		Me.createTileGeometry.Size = New System.Drawing.Size(232, 350)
		Me.createTileGeometry.TabIndex = 0
		Me.createTileGeometry.Text = "Geometry"
		Me.alignVent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.alignVent.Items.AddRange(New Object() {"Parallel to X axis", "Parallel to Z axis"})
		Me.alignVent.Location = New System.Drawing.Point(140, 200)
		Me.alignVent.Name = "alignVent"
		Me.alignVent.Size = New System.Drawing.Size(88, 21)
		Me.alignVent.TabIndex = 45
		Me.Label34.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label34.Location = New System.Drawing.Point(0, 200)
		Me.Label34.Name = "Label34"
		Me.Label34.Size = New System.Drawing.Size(112, 24)
		Me.Label34.TabIndex = 44
		Me.Label34.Text = "Tile Alignment"
		Me.tilesNum.Location = New System.Drawing.Point(140, 69)
		Me.tilesNum.Name = "tilesNum"
		Me.tilesNum.Size = New System.Drawing.Size(88, 20)
		Me.tilesNum.TabIndex = 43
		Me.tilesNum.Text = "5"
		Me.tileName.Location = New System.Drawing.Point(140, 24)
		Me.tileName.Name = "tileName"
		Me.tileName.Size = New System.Drawing.Size(88, 20)
		Me.tileName.TabIndex = 42
		Me.tileName.Text = "TileRow_0"
		Me.tileZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.tileZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.tileZUnit.Location = New System.Drawing.Point(180, 156)
		Me.tileZUnit.Name = "tileZUnit"
		Me.tileZUnit.Size = New System.Drawing.Size(48, 21)
		Me.tileZUnit.TabIndex = 41
	End Sub
End Class
