Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form
	
#Region " Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart3()
		Me.RackZDistUnit.Location = New System.Drawing.Point(176, 152)
		Me.RackZDistUnit.Name = "RackZDistUnit"
		Me.RackZDistUnit.Size = New System.Drawing.Size(48, 21)
		Me.RackZDistUnit.TabIndex = 31
		Me.RackZDistInput.Location = New System.Drawing.Point(136, 152)
		Me.RackZDistInput.Name = "RackZDistInput"
		Me.RackZDistInput.Size = New System.Drawing.Size(32, 20)
		Me.RackZDistInput.TabIndex = 30
		Me.RackZDistInput.Text = "2"
		Me.RackXDistInput.Location = New System.Drawing.Point(136, 120)
		Me.RackXDistInput.Name = "RackXDistInput"
		Me.RackXDistInput.Size = New System.Drawing.Size(32, 20)
		Me.RackXDistInput.TabIndex = 29
		Me.RackXDistInput.Text = "2"
		Me.Label35.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label35.Location = New System.Drawing.Point(8, 152)
		Me.Label35.Name = "Label35"
		Me.Label35.Size = New System.Drawing.Size(112, 24)
		Me.Label35.TabIndex = 28
		Me.Label35.Text = "Distance from Z = 0"
		Me.Label39.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label39.Location = New System.Drawing.Point(8, 120)
		Me.Label39.Name = "Label39"
		Me.Label39.Size = New System.Drawing.Size(112, 24)
		Me.Label39.TabIndex = 27
		Me.Label39.Text = "Distance from X = 0"
		Me.Label51.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label51.Location = New System.Drawing.Point(8, 88)
		Me.Label51.Name = "Label51"
		Me.Label51.Size = New System.Drawing.Size(112, 24)
		Me.Label51.TabIndex = 25
		Me.Label51.Text = "Number of Racks"
		Me.RackXDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.RackXDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.RackXDistUnit.Location = New System.Drawing.Point(176, 120)
		Me.RackXDistUnit.Name = "RackXDistUnit"
		Me.RackXDistUnit.Size = New System.Drawing.Size(48, 21)
		Me.RackXDistUnit.TabIndex = 24
		Me.Label52.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label52.Location = New System.Drawing.Point(8, 16)
		Me.Label52.Name = "Label52"
		Me.Label52.Size = New System.Drawing.Size(112, 24)
		Me.Label52.TabIndex = 23
		Me.Label52.Text = "Name"
		Me.TabPage2.Controls.Add(Me.Label223)
		Me.TabPage2.Controls.Add(Me.createRackExpectRise)
		Me.TabPage2.Controls.Add(Me.createRackExpectRiseunit)
		Me.TabPage2.Controls.Add(Me.GroupBox12)
		Me.TabPage2.Controls.Add(Me.Racktype)
		Me.TabPage2.Controls.Add(Me.Label53)
		Me.TabPage2.Controls.Add(Me.Label54)
		Me.TabPage2.Controls.Add(Me.RackAirFlowInput)
		Me.TabPage2.Controls.Add(Me.RackThermalCond)
		Me.TabPage2.Controls.Add(Me.RackAirFlowUnit)
		Me.TabPage2.Controls.Add(Me.Label55)
		Me.TabPage2.Controls.Add(Me.RackAirflow)
		Me.TabPage2.Controls.Add(Me.Label125)
		Me.TabPage2.Controls.Add(Me.dummyRackName)
		Me.TabPage2.Controls.Add(Me.Label164)
		Me.TabPage2.Controls.Add(Me.rackheatloadPanel)
		Me.TabPage2.Controls.Add(Me.rackTempRisePanel)
		Me.TabPage2.Location = New System.Drawing.Point(4, 22)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Size = New System.Drawing.Size(232, 358)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Text = "Specifications"
		Me.TabPage2.Visible = False
		Me.Label223.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label223.Location = New System.Drawing.Point(8, 192)
		Me.Label223.Name = "Label223"
		Me.Label223.Size = New System.Drawing.Size(112, 24)
		Me.Label223.TabIndex = 65
		Me.Label223.Text = "Expect Rise"
		Me.createRackExpectRise.Location = New System.Drawing.Point(136, 192)
		Me.createRackExpectRise.Name = "createRackExpectRise"
		Me.createRackExpectRise.Size = New System.Drawing.Size(32, 20)
		Me.createRackExpectRise.TabIndex = 63
		Me.createRackExpectRise.Text = "20"
		Me.createRackExpectRiseunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createRackExpectRiseunit.Items.AddRange(New Object() {"F", "K", "C", "R"})
		Me.createRackExpectRiseunit.Location = New System.Drawing.Point(176, 192)
		Me.createRackExpectRiseunit.Name = "createRackExpectRiseunit"
		Me.createRackExpectRiseunit.Size = New System.Drawing.Size(48, 21)
		Me.createRackExpectRiseunit.TabIndex = 64
		Me.GroupBox12.Controls.Add(Me.createracknumber)
		Me.GroupBox12.Controls.Add(Me.Label169)
		Me.GroupBox12.Controls.Add(Me.createindividualRack)
		Me.GroupBox12.Location = New System.Drawing.Point(0, 272)
		Me.GroupBox12.Name = "GroupBox12"
		Me.GroupBox12.Size = New System.Drawing.Size(232, 80)
		Me.GroupBox12.TabIndex = 62
		Me.GroupBox12.TabStop = False
		Me.createracknumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createracknumber.Enabled = False
		Me.createracknumber.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7"})
		Me.createracknumber.Location = New System.Drawing.Point(128, 48)
		Me.createracknumber.Name = "createracknumber"
		Me.createracknumber.Size = New System.Drawing.Size(96, 21)
		Me.createracknumber.TabIndex = 62
		Me.Label169.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label169.Enabled = False
		Me.Label169.Location = New System.Drawing.Point(8, 48)
		Me.Label169.Name = "Label169"
		Me.Label169.Size = New System.Drawing.Size(104, 24)
		Me.Label169.TabIndex = 61
		Me.Label169.Text = "Rack Number"
		Me.createindividualRack.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createindividualRack.Location = New System.Drawing.Point(8, 8)
		Me.createindividualRack.Name = "createindividualRack"
		Me.createindividualRack.Size = New System.Drawing.Size(168, 32)
		Me.createindividualRack.TabIndex = 59
		Me.createindividualRack.Text = "Individual Rack Specification"
		Me.Racktype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Racktype.Items.AddRange(New Object() {"F-R", "F-T", "F-R-T"})
		Me.Racktype.Location = New System.Drawing.Point(136, 96)
		Me.Racktype.Name = "Racktype"
		Me.Racktype.Size = New System.Drawing.Size(88, 21)
		Me.Racktype.TabIndex = 54
		Me.Label53.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label53.Location = New System.Drawing.Point(8, 96)
		Me.Label53.Name = "Label53"
		Me.Label53.Size = New System.Drawing.Size(112, 24)
		Me.Label53.TabIndex = 53
		Me.Label53.Text = "Rack Type"
		Me.Label54.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label54.Location = New System.Drawing.Point(8, 160)
		Me.Label54.Name = "Label54"
		Me.Label54.Size = New System.Drawing.Size(112, 24)
		Me.Label54.TabIndex = 50
		Me.Label54.Text = "Thermal Condition"
		Me.RackAirFlowInput.Location = New System.Drawing.Point(136, 136)
		Me.RackAirFlowInput.Name = "RackAirFlowInput"
		Me.RackAirFlowInput.Size = New System.Drawing.Size(32, 20)
		Me.RackAirFlowInput.TabIndex = 47
		Me.RackAirFlowInput.Text = "1803"
		Me.RackThermalCond.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.RackThermalCond.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.RackThermalCond.ItemHeight = 15
		Me.RackThermalCond.Items.AddRange(New Object() {"Heat Load", "Temperature Rise"})
		Me.RackThermalCond.Location = New System.Drawing.Point(136, 160)
		Me.RackThermalCond.Name = "RackThermalCond"
		Me.RackThermalCond.Size = New System.Drawing.Size(88, 23)
		Me.RackThermalCond.TabIndex = 49
		Me.RackAirFlowUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.RackAirFlowUnit.Items.AddRange(New Object() {"CFM", "ft3/sec", "m3/sec", "cm3/sec"})
		Me.RackAirFlowUnit.Location = New System.Drawing.Point(176, 136)
		Me.RackAirFlowUnit.Name = "RackAirFlowUnit"
		Me.RackAirFlowUnit.Size = New System.Drawing.Size(48, 21)
		Me.RackAirFlowUnit.TabIndex = 46
		Me.Label55.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label55.Location = New System.Drawing.Point(8, 136)
		Me.Label55.Name = "Label55"
		Me.Label55.Size = New System.Drawing.Size(112, 24)
		Me.Label55.TabIndex = 37
		Me.Label55.Text = "Air flow Rate"
		Me.RackAirflow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.RackAirflow.Items.AddRange(New Object() {"Positive Z", "Negative Z"})
		Me.RackAirflow.Location = New System.Drawing.Point(136, 56)
		Me.RackAirflow.Name = "RackAirflow"
		Me.RackAirflow.Size = New System.Drawing.Size(88, 21)
		Me.RackAirflow.TabIndex = 36
		Me.Label125.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label125.Location = New System.Drawing.Point(8, 56)
		Me.Label125.Name = "Label125"
		Me.Label125.Size = New System.Drawing.Size(112, 24)
		Me.Label125.TabIndex = 35
		Me.Label125.Text = "Air flow Direction"
		Me.dummyRackName.Location = New System.Drawing.Point(136, 16)
		Me.dummyRackName.Name = "dummyRackName"
		Me.dummyRackName.Size = New System.Drawing.Size(88, 20)
		Me.dummyRackName.TabIndex = 34
		Me.dummyRackName.Text = "RackRow_0"
		Me.Label164.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label164.Location = New System.Drawing.Point(8, 16)
		Me.Label164.Name = "Label164"
		Me.Label164.Size = New System.Drawing.Size(112, 24)
		Me.Label164.TabIndex = 33
		Me.Label164.Text = "Name"
		Me.rackheatloadPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.rackheatloadPanel.Controls.Add(Me.Label166)
		Me.rackheatloadPanel.Controls.Add(Me.RackHeatLoadInput)
		Me.rackheatloadPanel.Controls.Add(Me.RackHeatLoadUnit)
		Me.rackheatloadPanel.Location = New System.Drawing.Point(0, 216)
		Me.rackheatloadPanel.Name = "rackheatloadPanel"
		Me.rackheatloadPanel.Size = New System.Drawing.Size(232, 48)
		Me.rackheatloadPanel.TabIndex = 51
		Me.Label166.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label166.Location = New System.Drawing.Point(8, 11)
		Me.Label166.Name = "Label166"
		Me.Label166.Size = New System.Drawing.Size(112, 24)
		Me.Label166.TabIndex = 51
		Me.Label166.Text = "Heat Load"
		Me.RackHeatLoadInput.Location = New System.Drawing.Point(136, 11)
		Me.RackHeatLoadInput.Name = "RackHeatLoadInput"
		Me.RackHeatLoadInput.Size = New System.Drawing.Size(32, 20)
		Me.RackHeatLoadInput.TabIndex = 45
		Me.RackHeatLoadInput.Text = "12"
		Me.RackHeatLoadUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.RackHeatLoadUnit.Items.AddRange(New Object() {"KW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s"})
		Me.RackHeatLoadUnit.Location = New System.Drawing.Point(176, 11)
		Me.RackHeatLoadUnit.Name = "RackHeatLoadUnit"
		Me.RackHeatLoadUnit.Size = New System.Drawing.Size(48, 21)
		Me.RackHeatLoadUnit.TabIndex = 48
		Me.rackTempRisePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.rackTempRisePanel.Controls.Add(Me.Label165)
		Me.rackTempRisePanel.Controls.Add(Me.RackTempRiseInput)
		Me.rackTempRisePanel.Controls.Add(Me.RackTempRiseUnit)
		Me.rackTempRisePanel.Location = New System.Drawing.Point(0, 216)
		Me.rackTempRisePanel.Name = "rackTempRisePanel"
		Me.rackTempRisePanel.Size = New System.Drawing.Size(232, 48)
		Me.rackTempRisePanel.TabIndex = 52
		Me.Label165.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label165.Location = New System.Drawing.Point(8, 11)
		Me.Label165.Name = "Label165"
		Me.Label165.Size = New System.Drawing.Size(112, 24)
		Me.Label165.TabIndex = 51
		Me.Label165.Text = "Temperature Rise"
		Me.RackTempRiseInput.Location = New System.Drawing.Point(136, 11)
		Me.RackTempRiseInput.Name = "RackTempRiseInput"
		Me.RackTempRiseInput.Size = New System.Drawing.Size(32, 20)
		Me.RackTempRiseInput.TabIndex = 45
		Me.RackTempRiseInput.Text = "18"
		Me.RackTempRiseUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.RackTempRiseUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
		Me.RackTempRiseUnit.Location = New System.Drawing.Point(176, 11)
		Me.RackTempRiseUnit.Name = "RackTempRiseUnit"
		Me.RackTempRiseUnit.Size = New System.Drawing.Size(48, 21)
		Me.RackTempRiseUnit.TabIndex = 48
		Me.TabPage3.Controls.Add(Me.Panel34)
		Me.TabPage3.Controls.Add(Me.Panel35)
		Me.TabPage3.Controls.Add(Me.RackColor)
		Me.TabPage3.Controls.Add(Me.Label167)
		Me.TabPage3.Location = New System.Drawing.Point(4, 22)
		Me.TabPage3.Name = "TabPage3"
		Me.TabPage3.Size = New System.Drawing.Size(232, 358)
		Me.TabPage3.TabIndex = 2
		Me.TabPage3.Text = "Display"
		Me.TabPage3.Visible = False
		Me.Panel34.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel34.Controls.Add(Me.RackVisible)
		Me.Panel34.Location = New System.Drawing.Point(8, 136)
		Me.Panel34.Name = "Panel34"
		Me.Panel34.Size = New System.Drawing.Size(216, 40)
		Me.Panel34.TabIndex = 19
		Me.Panel34.Visible = False
		Me.RackVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.RackVisible.Checked = True
		Me.RackVisible.CheckState = System.Windows.Forms.CheckState.Checked
		Me.RackVisible.Location = New System.Drawing.Point(32, 8)
		Me.RackVisible.Name = "RackVisible"
		Me.RackVisible.Size = New System.Drawing.Size(144, 24)
		Me.RackVisible.TabIndex = 3
		Me.RackVisible.Text = "Object Visibility"
		Me.Panel35.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel35.Controls.Add(Me.RackFill)
		Me.Panel35.Location = New System.Drawing.Point(8, 80)
		Me.Panel35.Name = "Panel35"
		Me.Panel35.Size = New System.Drawing.Size(216, 40)
		Me.Panel35.TabIndex = 18
		Me.Panel35.Visible = False
		Me.RackFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.RackFill.Checked = True
		Me.RackFill.CheckState = System.Windows.Forms.CheckState.Checked
		Me.RackFill.Location = New System.Drawing.Point(32, 8)
		Me.RackFill.Name = "RackFill"
		Me.RackFill.Size = New System.Drawing.Size(144, 24)
		Me.RackFill.TabIndex = 3
		Me.RackFill.Text = "Fill Object with Color"
		Me.RackColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.RackColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.RackColor.Location = New System.Drawing.Point(176, 24)
		Me.RackColor.Name = "RackColor"
		Me.RackColor.Size = New System.Drawing.Size(48, 32)
		Me.RackColor.TabIndex = 17
		Me.Label167.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label167.Location = New System.Drawing.Point(8, 24)
		Me.Label167.Name = "Label167"
		Me.Label167.Size = New System.Drawing.Size(160, 32)
		Me.Label167.TabIndex = 16
		Me.Label167.Text = "Select color by clicking on color icon"
		Me.Label167.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.Label119.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label119.Location = New System.Drawing.Point(8, 16)
		Me.Label119.Name = "Label119"
		Me.Label119.Size = New System.Drawing.Size(104, 24)
		Me.Label119.TabIndex = 13
		Me.Label119.Text = "Object Type"
		Me.bttnSaveasDef.Location = New System.Drawing.Point(136, 448)
		Me.bttnSaveasDef.Name = "bttnSaveasDef"
		Me.bttnSaveasDef.Size = New System.Drawing.Size(96, 24)
		Me.bttnSaveasDef.TabIndex = 5
		Me.bttnSaveasDef.Text = "Save As Default"
		Me.bttnSaveasDef.Visible = False
		Me.createobjBttn.Location = New System.Drawing.Point(16, 448)
		Me.createobjBttn.Name = "createobjBttn"
		Me.createobjBttn.Size = New System.Drawing.Size(96, 24)
		Me.createobjBttn.TabIndex = 3
		Me.createobjBttn.Text = "Create"
		Me.createobjBttn.Visible = False
		Me.objTypesCreate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.objTypesCreate.DropDownWidth = 70
		Me.objTypesCreate.Location = New System.Drawing.Point(120, 16)
		Me.objTypesCreate.Name = "objTypesCreate"
		Me.objTypesCreate.Size = New System.Drawing.Size(112, 21)
		Me.objTypesCreate.TabIndex = 0
		Me.cracktabcontrol.Controls.Add(Me.createcrackgeometry)
		Me.cracktabcontrol.Controls.Add(Me.createcrackflow)
		Me.cracktabcontrol.Controls.Add(Me.createcrackDisplay)
		Me.cracktabcontrol.Location = New System.Drawing.Point(-1, 56)
		Me.cracktabcontrol.Name = "cracktabcontrol"
		Me.cracktabcontrol.SelectedIndex = 0
		Me.cracktabcontrol.Size = New System.Drawing.Size(240, 408)
		Me.cracktabcontrol.TabIndex = 7
		Me.cracktabcontrol.Visible = False
		Me.createcrackgeometry.Controls.Add(Me.createFrontflowDir)
		Me.createcrackgeometry.Controls.Add(Me.createCRACflowType)
		Me.createcrackgeometry.Controls.Add(Me.createcrackCoilstatus)
		Me.createcrackgeometry.Controls.Add(Me.GroupBox5)
		Me.createcrackgeometry.Controls.Add(Me.crackStatus)
		Me.createcrackgeometry.Controls.Add(Me.Label42)
		Me.createcrackgeometry.Controls.Add(Me.vaneSelectionPanel)
		Me.createcrackgeometry.Controls.Add(Me.crackHghUnit)
		Me.createcrackgeometry.Controls.Add(Me.crackHeight)
		Me.createcrackgeometry.Controls.Add(Me.crackName)
		Me.createcrackgeometry.Controls.Add(Me.crackWidUnit)
		Me.createcrackgeometry.Controls.Add(Me.crackLenUnit)
		Me.createcrackgeometry.Controls.Add(Me.CrackYUnit)
		Me.createcrackgeometry.Controls.Add(Me.crackXUnit)
		Me.createcrackgeometry.Controls.Add(Me.crackWidth)
		Me.createcrackgeometry.Controls.Add(Me.crackLength)
		Me.createcrackgeometry.Controls.Add(Me.crackY)
		Me.createcrackgeometry.Controls.Add(Me.crackX)
		Me.createcrackgeometry.Controls.Add(Me.Label12)
		Me.createcrackgeometry.Controls.Add(Me.Label7)
		Me.createcrackgeometry.Controls.Add(Me.Label8)
		Me.createcrackgeometry.Controls.Add(Me.Label9)
		Me.createcrackgeometry.Controls.Add(Me.Label10)
		Me.createcrackgeometry.Controls.Add(Me.label11)
		Me.createcrackgeometry.Location = New System.Drawing.Point(4, 22)
		Me.createcrackgeometry.Name = "createcrackgeometry"
		Me.createcrackgeometry.Size = New System.Drawing.Size(232, 382)
		Me.createcrackgeometry.TabIndex = 0
		Me.createcrackgeometry.Text = "Geometry"
		Me.createFrontflowDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createFrontflowDir.ItemHeight = 13
		Me.createFrontflowDir.Items.AddRange(New Object() {"+Z", "+X", "-Z", "-X"})
		Me.createFrontflowDir.Location = New System.Drawing.Point(120, 352)
		Me.createFrontflowDir.Name = "createFrontflowDir"
		Me.createFrontflowDir.Size = New System.Drawing.Size(104, 21)
		Me.createFrontflowDir.TabIndex = 45
		Me.createCRACflowType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createCRACflowType.ItemHeight = 13
		Me.createCRACflowType.Items.AddRange(New Object() {"Downflow", "Frontflow"})
		Me.createCRACflowType.Location = New System.Drawing.Point(8, 352)
		Me.createCRACflowType.Name = "createCRACflowType"
		Me.createCRACflowType.Size = New System.Drawing.Size(104, 21)
		Me.createCRACflowType.TabIndex = 44
		Me.createcrackCoilstatus.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createcrackCoilstatus.Checked = True
		Me.createcrackCoilstatus.CheckState = System.Windows.Forms.CheckState.Checked
		Me.createcrackCoilstatus.Location = New System.Drawing.Point(64, 352)
		Me.createcrackCoilstatus.Name = "createcrackCoilstatus"
		Me.createcrackCoilstatus.Size = New System.Drawing.Size(104, 24)
		Me.createcrackCoilstatus.TabIndex = 43
		Me.createcrackCoilstatus.Text = "coil status"
		Me.GroupBox5.Location = New System.Drawing.Point(8, 240)
		Me.GroupBox5.Name = "GroupBox5"
		Me.GroupBox5.Size = New System.Drawing.Size(216, 8)
		Me.GroupBox5.TabIndex = 42
		Me.GroupBox5.TabStop = False
		Me.crackStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.crackStatus.ItemHeight = 13
		Me.crackStatus.Items.AddRange(New Object() {"ON", "OFF"})
		Me.crackStatus.Location = New System.Drawing.Point(120, 212)
		Me.crackStatus.Name = "crackStatus"
		Me.crackStatus.Size = New System.Drawing.Size(104, 21)
		Me.crackStatus.TabIndex = 41
		Me.Label42.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label42.Location = New System.Drawing.Point(8, 212)
		Me.Label42.Name = "Label42"
		Me.Label42.Size = New System.Drawing.Size(104, 24)
		Me.Label42.TabIndex = 40
		Me.Label42.Text = "Crack Status"
		Me.vaneSelectionPanel.Controls.Add(Me.Panel30)
		Me.vaneSelectionPanel.Controls.Add(Me.vaneCurveFlowLabel)
		Me.vaneSelectionPanel.Controls.Add(Me.curvedDirInput)
		Me.vaneSelectionPanel.Location = New System.Drawing.Point(0, 256)
		Me.vaneSelectionPanel.Name = "vaneSelectionPanel"
		Me.vaneSelectionPanel.Size = New System.Drawing.Size(232, 88)
		Me.vaneSelectionPanel.TabIndex = 38
		Me.vaneSelectionPanel.Visible = False
		Me.Panel30.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel30.Controls.Add(Me.createCrackRemoveExt)
		Me.Panel30.Controls.Add(Me.VaneselectionBttn)
		Me.Panel30.Location = New System.Drawing.Point(8, 8)
		Me.Panel30.Name = "Panel30"
		Me.Panel30.Size = New System.Drawing.Size(216, 32)
		Me.Panel30.TabIndex = 30
		Me.createCrackRemoveExt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createCrackRemoveExt.Location = New System.Drawing.Point(120, 8)
		Me.createCrackRemoveExt.Name = "createCrackRemoveExt"
		Me.createCrackRemoveExt.Size = New System.Drawing.Size(96, 16)
		Me.createCrackRemoveExt.TabIndex = 38
		Me.createCrackRemoveExt.Text = "Remove Ext."
		Me.VaneselectionBttn.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.VaneselectionBttn.Location = New System.Drawing.Point(8, 4)
		Me.VaneselectionBttn.Name = "VaneselectionBttn"
		Me.VaneselectionBttn.Size = New System.Drawing.Size(104, 24)
		Me.VaneselectionBttn.TabIndex = 24
		Me.VaneselectionBttn.Text = "Turning Vane"
		Me.vaneCurveFlowLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.vaneCurveFlowLabel.Location = New System.Drawing.Point(8, 56)
		Me.vaneCurveFlowLabel.Name = "vaneCurveFlowLabel"
		Me.vaneCurveFlowLabel.Size = New System.Drawing.Size(104, 24)
		Me.vaneCurveFlowLabel.TabIndex = 33
		Me.vaneCurveFlowLabel.Text = "Flow Direction"
		Me.vaneCurveFlowLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.vaneCurveFlowLabel.Visible = False
		Me.curvedDirInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.curvedDirInput.ItemHeight = 13
		Me.curvedDirInput.Items.AddRange(New Object() {"+X", "-X", "+Z", "-Z"})
		Me.curvedDirInput.Location = New System.Drawing.Point(120, 56)
		Me.curvedDirInput.Name = "curvedDirInput"
		Me.curvedDirInput.Size = New System.Drawing.Size(104, 21)
		Me.curvedDirInput.TabIndex = 25
		Me.curvedDirInput.Visible = False
		Me.crackHghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.crackHghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.crackHghUnit.Location = New System.Drawing.Point(176, 179)
		Me.crackHghUnit.Name = "crackHghUnit"
		Me.crackHghUnit.Size = New System.Drawing.Size(48, 21)
		Me.crackHghUnit.TabIndex = 37
		Me.crackHeight.Location = New System.Drawing.Point(120, 179)
		Me.crackHeight.Name = "crackHeight"
		Me.crackHeight.Size = New System.Drawing.Size(48, 20)
		Me.crackHeight.TabIndex = 36
		Me.crackHeight.Text = "6"
		Me.crackName.Location = New System.Drawing.Point(120, 16)
		Me.crackName.Name = "crackName"
		Me.crackName.Size = New System.Drawing.Size(104, 20)
		Me.crackName.TabIndex = 35
		Me.crackName.Text = "CRAC_0"
		Me.crackWidUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.crackWidUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.crackWidUnit.Location = New System.Drawing.Point(176, 146)
		Me.crackWidUnit.Name = "crackWidUnit"
		Me.crackWidUnit.Size = New System.Drawing.Size(48, 21)
		Me.crackWidUnit.TabIndex = 34
		Me.crackLenUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.crackLenUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.crackLenUnit.Location = New System.Drawing.Point(176, 115)
		Me.crackLenUnit.Name = "crackLenUnit"
		Me.crackLenUnit.Size = New System.Drawing.Size(48, 21)
		Me.crackLenUnit.TabIndex = 33
		Me.CrackYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CrackYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.CrackYUnit.Location = New System.Drawing.Point(176, 82)
		Me.CrackYUnit.Name = "CrackYUnit"
		Me.CrackYUnit.Size = New System.Drawing.Size(48, 21)
		Me.CrackYUnit.TabIndex = 32
		Me.crackXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.crackXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.crackXUnit.Location = New System.Drawing.Point(176, 49)
		Me.crackXUnit.Name = "crackXUnit"
		Me.crackXUnit.Size = New System.Drawing.Size(48, 21)
		Me.crackXUnit.TabIndex = 31
		Me.crackWidth.Location = New System.Drawing.Point(120, 146)
		Me.crackWidth.Name = "crackWidth"
		Me.crackWidth.Size = New System.Drawing.Size(48, 20)
		Me.crackWidth.TabIndex = 30
		Me.crackWidth.Text = "4"
		Me.crackLength.Location = New System.Drawing.Point(120, 115)
		Me.crackLength.Name = "crackLength"
		Me.crackLength.Size = New System.Drawing.Size(48, 20)
		Me.crackLength.TabIndex = 29
		Me.crackLength.Text = "2"
		Me.crackY.Location = New System.Drawing.Point(120, 82)
		Me.crackY.Name = "crackY"
		Me.crackY.Size = New System.Drawing.Size(48, 20)
		Me.crackY.TabIndex = 28
		Me.crackY.Text = "0"
		Me.crackX.Location = New System.Drawing.Point(120, 49)
		Me.crackX.Name = "crackX"
		Me.crackX.Size = New System.Drawing.Size(48, 20)
		Me.crackX.TabIndex = 27
		Me.crackX.Text = "0"
		Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label12.Location = New System.Drawing.Point(8, 179)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(104, 24)
		Me.Label12.TabIndex = 26
		Me.Label12.Text = "Height"
		Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label7.Location = New System.Drawing.Point(8, 146)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(104, 24)
		Me.Label7.TabIndex = 25
		Me.Label7.Text = "Width"
		Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label8.Location = New System.Drawing.Point(8, 115)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(104, 22)
		Me.Label8.TabIndex = 24
		Me.Label8.Text = "Length"
		Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label9.Location = New System.Drawing.Point(8, 82)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(104, 24)
		Me.Label9.TabIndex = 23
		Me.Label9.Text = "Z - Position"
		Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label10.Location = New System.Drawing.Point(8, 49)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(104, 24)
		Me.Label10.TabIndex = 22
		Me.Label10.Text = "X - Position"
		Me.label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.label11.Location = New System.Drawing.Point(8, 16)
		Me.label11.Name = "label11"
		Me.label11.Size = New System.Drawing.Size(104, 24)
		Me.label11.TabIndex = 21
		Me.label11.Text = "Name"
		Me.createcrackflow.Controls.Add(Me.createthermopanel)
		Me.createcrackflow.Controls.Add(Me.createCrackspec)
		Me.createcrackflow.Controls.Add(Me.GroupBox7)
		Me.createcrackflow.Controls.Add(Me.crackccSpecificInput)
		Me.createcrackflow.Controls.Add(Me.Label44)
		Me.createcrackflow.Controls.Add(Me.crackaflowUnit)
		Me.createcrackflow.Controls.Add(Me.crackaflowInput)
		Me.createcrackflow.Controls.Add(Me.Label43)
		Me.createcrackflow.Controls.Add(Me.dummyCrackName)
		Me.createcrackflow.Controls.Add(Me.Label41)
		Me.createcrackflow.Controls.Add(Me.tempdropPanel)
		Me.createcrackflow.Controls.Add(Me.suptempPanel)
		Me.createcrackflow.Controls.Add(Me.heatrejecPanel)
		Me.createcrackflow.Location = New System.Drawing.Point(4, 22)
		Me.createcrackflow.Name = "createcrackflow"
		Me.createcrackflow.Size = New System.Drawing.Size(232, 382)
		Me.createcrackflow.TabIndex = 1
		Me.createcrackflow.Text = "Flow Parameter"
		Me.createcrackflow.Visible = False
		Me.createthermopanel.Controls.Add(Me.createthermotempUnit)
		Me.createthermopanel.Controls.Add(Me.createthermotemp)
		Me.createthermopanel.Controls.Add(Me.Label205)
		Me.createthermopanel.Location = New System.Drawing.Point(0, 264)
		Me.createthermopanel.Name = "createthermopanel"
		Me.createthermopanel.Size = New System.Drawing.Size(232, 72)
		Me.createthermopanel.TabIndex = 50
		Me.createthermopanel.TabStop = False
		Me.createthermopanel.Visible = False
		Me.createthermotempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createthermotempUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
		Me.createthermotempUnit.Location = New System.Drawing.Point(136, 38)
		Me.createthermotempUnit.Name = "createthermotempUnit"
		Me.createthermotempUnit.Size = New System.Drawing.Size(80, 21)
		Me.createthermotempUnit.TabIndex = 46
		Me.createthermotemp.Location = New System.Drawing.Point(16, 38)
		Me.createthermotemp.Name = "createthermotemp"
		Me.createthermotemp.Size = New System.Drawing.Size(96, 20)
		Me.createthermotemp.TabIndex = 45
		Me.createthermotemp.Text = "75"
		Me.Label205.Location = New System.Drawing.Point(16, 14)
		Me.Label205.Name = "Label205"
		Me.Label205.Size = New System.Drawing.Size(200, 16)
		Me.Label205.TabIndex = 44
		Me.Label205.Text = "Thermostat Setting"
		Me.createCrackspec.Location = New System.Drawing.Point(8, 232)
		Me.createCrackspec.Name = "createCrackspec"
		Me.createCrackspec.Size = New System.Drawing.Size(216, 24)
		Me.createCrackspec.TabIndex = 49
		Me.createCrackspec.Text = "Inlet/Outlet Specifications"
		Me.GroupBox7.Location = New System.Drawing.Point(8, 90)
		Me.GroupBox7.Name = "GroupBox7"
		Me.GroupBox7.Size = New System.Drawing.Size(216, 8)
		Me.GroupBox7.TabIndex = 48
		Me.GroupBox7.TabStop = False
		Me.crackccSpecificInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.crackccSpecificInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.crackccSpecificInput.ItemHeight = 15
		Me.crackccSpecificInput.Items.AddRange(New Object() {"Cooling Capacity", "Temperature Drop", "Performance Curve", "Supply Temperature"})
		Me.crackccSpecificInput.Location = New System.Drawing.Point(128, 120)
		Me.crackccSpecificInput.Name = "crackccSpecificInput"
		Me.crackccSpecificInput.Size = New System.Drawing.Size(96, 23)
		Me.crackccSpecificInput.TabIndex = 44
		Me.Label44.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label44.Location = New System.Drawing.Point(8, 120)
		Me.Label44.Name = "Label44"
		Me.Label44.Size = New System.Drawing.Size(112, 32)
		Me.Label44.TabIndex = 43
		Me.Label44.Text = "Cooling Capacity Specification"
		Me.crackaflowUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.crackaflowUnit.Items.AddRange(New Object() {"CFM", "ft3/sec", "m3/sec", "cm3/sec"})
		Me.crackaflowUnit.Location = New System.Drawing.Point(176, 53)
		Me.crackaflowUnit.Name = "crackaflowUnit"
		Me.crackaflowUnit.Size = New System.Drawing.Size(48, 21)
		Me.crackaflowUnit.TabIndex = 42
		Me.crackaflowInput.Location = New System.Drawing.Point(128, 53)
		Me.crackaflowInput.Name = "crackaflowInput"
		Me.crackaflowInput.Size = New System.Drawing.Size(40, 20)
		Me.crackaflowInput.TabIndex = 41
		Me.crackaflowInput.Text = "3200"
		Me.Label43.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label43.Location = New System.Drawing.Point(8, 53)
		Me.Label43.Name = "Label43"
		Me.Label43.Size = New System.Drawing.Size(112, 24)
		Me.Label43.TabIndex = 40
		Me.Label43.Text = "Air Flow Rate"
		Me.dummyCrackName.Location = New System.Drawing.Point(128, 16)
		Me.dummyCrackName.Name = "dummyCrackName"
		Me.dummyCrackName.Size = New System.Drawing.Size(96, 20)
		Me.dummyCrackName.TabIndex = 37
		Me.dummyCrackName.Text = "CRAC_0"
		Me.Label41.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label41.Location = New System.Drawing.Point(8, 16)
		Me.Label41.Name = "Label41"
		Me.Label41.Size = New System.Drawing.Size(112, 24)
		Me.Label41.TabIndex = 36
		Me.Label41.Text = "Name"
		Me.tempdropPanel.Controls.Add(Me.tempdropUnit)
		Me.tempdropPanel.Controls.Add(Me.temdropInput)
		Me.tempdropPanel.Controls.Add(Me.Label46)
		Me.tempdropPanel.Location = New System.Drawing.Point(0, 168)
		Me.tempdropPanel.Name = "tempdropPanel"
		Me.tempdropPanel.Size = New System.Drawing.Size(232, 56)
		Me.tempdropPanel.TabIndex = 46
		Me.tempdropUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.tempdropUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
		Me.tempdropUnit.Location = New System.Drawing.Point(176, 8)
		Me.tempdropUnit.Name = "tempdropUnit"
		Me.tempdropUnit.Size = New System.Drawing.Size(48, 21)
		Me.tempdropUnit.TabIndex = 43
		Me.temdropInput.Location = New System.Drawing.Point(128, 8)
		Me.temdropInput.Name = "temdropInput"
		Me.temdropInput.Size = New System.Drawing.Size(40, 20)
		Me.temdropInput.TabIndex = 42
		Me.temdropInput.Text = "20"
		Me.Label46.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label46.Location = New System.Drawing.Point(8, 8)
		Me.Label46.Name = "Label46"
		Me.Label46.Size = New System.Drawing.Size(112, 24)
		Me.Label46.TabIndex = 41
		Me.Label46.Text = "Temperature Drop"
		Me.suptempPanel.Controls.Add(Me.supTempUnit)
		Me.suptempPanel.Controls.Add(Me.supTempInput)
		Me.suptempPanel.Controls.Add(Me.Label47)
		Me.suptempPanel.Location = New System.Drawing.Point(0, 168)
		Me.suptempPanel.Name = "suptempPanel"
		Me.suptempPanel.Size = New System.Drawing.Size(232, 56)
		Me.suptempPanel.TabIndex = 47
		Me.supTempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.supTempUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
		Me.supTempUnit.Location = New System.Drawing.Point(176, 8)
		Me.supTempUnit.Name = "supTempUnit"
		Me.supTempUnit.Size = New System.Drawing.Size(48, 21)
		Me.supTempUnit.TabIndex = 43
		Me.supTempInput.Location = New System.Drawing.Point(128, 8)
		Me.supTempInput.Name = "supTempInput"
		Me.supTempInput.Size = New System.Drawing.Size(40, 20)
		Me.supTempInput.TabIndex = 42
		Me.supTempInput.Text = "60"
		Me.Label47.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label47.Location = New System.Drawing.Point(8, 8)
		Me.Label47.Name = "Label47"
		Me.Label47.Size = New System.Drawing.Size(112, 24)
		Me.Label47.TabIndex = 41
		Me.Label47.Text = "Supply Temperature"
		Me.heatrejecPanel.Controls.Add(Me.heatrejecUnit)
		Me.heatrejecPanel.Controls.Add(Me.heatrejecInput)
		Me.heatrejecPanel.Controls.Add(Me.Label45)
		Me.heatrejecPanel.Location = New System.Drawing.Point(0, 168)
		Me.heatrejecPanel.Name = "heatrejecPanel"
		Me.heatrejecPanel.Size = New System.Drawing.Size(232, 56)
		Me.heatrejecPanel.TabIndex = 45
		Me.heatrejecUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.heatrejecUnit.Items.AddRange(New Object() {"KW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s", "Tons"})
		Me.heatrejecUnit.Location = New System.Drawing.Point(176, 8)
		Me.heatrejecUnit.Name = "heatrejecUnit"
		Me.heatrejecUnit.Size = New System.Drawing.Size(48, 21)
		Me.heatrejecUnit.TabIndex = 43
		Me.heatrejecInput.Location = New System.Drawing.Point(128, 8)
		Me.heatrejecInput.Name = "heatrejecInput"
		Me.heatrejecInput.Size = New System.Drawing.Size(40, 20)
		Me.heatrejecInput.TabIndex = 42
		Me.heatrejecInput.Text = "5.686"
		Me.Label45.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label45.Location = New System.Drawing.Point(8, 8)
		Me.Label45.Name = "Label45"
		Me.Label45.Size = New System.Drawing.Size(112, 24)
		Me.Label45.TabIndex = 41
		Me.Label45.Text = "Heat Rejection"
		Me.createcrackDisplay.Controls.Add(Me.Panel5)
		Me.createcrackDisplay.Controls.Add(Me.Panel17)
		Me.createcrackDisplay.Controls.Add(Me.createCrackColor)
		Me.createcrackDisplay.Controls.Add(Me.Label122)
		Me.createcrackDisplay.Location = New System.Drawing.Point(4, 22)
		Me.createcrackDisplay.Name = "createcrackDisplay"
		Me.createcrackDisplay.Size = New System.Drawing.Size(232, 382)
		Me.createcrackDisplay.TabIndex = 2
		Me.createcrackDisplay.Text = "Display"
		Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel5.Controls.Add(Me.createCracVisible)
		Me.Panel5.Location = New System.Drawing.Point(8, 136)
		Me.Panel5.Name = "Panel5"
		Me.Panel5.Size = New System.Drawing.Size(216, 40)
		Me.Panel5.TabIndex = 19
		Me.createCracVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createCracVisible.Checked = True
		Me.createCracVisible.CheckState = System.Windows.Forms.CheckState.Checked
		Me.createCracVisible.Location = New System.Drawing.Point(32, 8)
		Me.createCracVisible.Name = "createCracVisible"
		Me.createCracVisible.Size = New System.Drawing.Size(144, 24)
		Me.createCracVisible.TabIndex = 3
		Me.createCracVisible.Text = "Object Visibility"
		Me.Panel17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel17.Controls.Add(Me.createCrackFill)
		Me.Panel17.Location = New System.Drawing.Point(8, 80)
		Me.Panel17.Name = "Panel17"
		Me.Panel17.Size = New System.Drawing.Size(216, 40)
		Me.Panel17.TabIndex = 18
		Me.createCrackFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createCrackFill.Location = New System.Drawing.Point(32, 8)
		Me.createCrackFill.Name = "createCrackFill"
		Me.createCrackFill.Size = New System.Drawing.Size(144, 24)
		Me.createCrackFill.TabIndex = 3
		Me.createCrackFill.Text = "Fill Object with Color"
		Me.createCrackColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.createCrackColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.createCrackColor.Location = New System.Drawing.Point(176, 24)
		Me.createCrackColor.Name = "createCrackColor"
		Me.createCrackColor.Size = New System.Drawing.Size(48, 32)
		Me.createCrackColor.TabIndex = 17
		Me.Label122.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label122.Location = New System.Drawing.Point(8, 24)
		Me.Label122.Name = "Label122"
		Me.Label122.Size = New System.Drawing.Size(160, 32)
		Me.Label122.TabIndex = 16
		Me.Label122.Text = "Select color by clicking on color icon"
		Me.Label122.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.roomTabcontrol.Controls.Add(Me.roomflowParameter)
		Me.roomTabcontrol.Controls.Add(Me.createRoomDisplay)
		Me.roomTabcontrol.Controls.Add(Me.roomgeometry)
		Me.roomTabcontrol.Location = New System.Drawing.Point(0, 56)
		Me.roomTabcontrol.Name = "roomTabcontrol"
		Me.roomTabcontrol.SelectedIndex = 0
		Me.roomTabcontrol.Size = New System.Drawing.Size(240, 376)
		Me.roomTabcontrol.TabIndex = 6
		Me.roomTabcontrol.Visible = False
		Me.roomflowParameter.Controls.Add(Me.dummyRoomName)
		Me.roomflowParameter.Controls.Add(Me.Label36)
		Me.roomflowParameter.Location = New System.Drawing.Point(4, 22)
		Me.roomflowParameter.Name = "roomflowParameter"
		Me.roomflowParameter.Size = New System.Drawing.Size(232, 350)
		Me.roomflowParameter.TabIndex = 1
		Me.roomflowParameter.Text = "Flow Parameter"
		Me.dummyRoomName.Location = New System.Drawing.Point(120, 16)
		Me.dummyRoomName.Name = "dummyRoomName"
		Me.dummyRoomName.Size = New System.Drawing.Size(104, 20)
		Me.dummyRoomName.TabIndex = 17
		Me.dummyRoomName.Text = "Room_0"
		Me.Label36.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label36.Location = New System.Drawing.Point(8, 16)
		Me.Label36.Name = "Label36"
		Me.Label36.Size = New System.Drawing.Size(104, 24)
		Me.Label36.TabIndex = 16
		Me.Label36.Text = "Name"
		Me.createRoomDisplay.Controls.Add(Me.Panel7)
		Me.createRoomDisplay.Controls.Add(Me.Panel6)
		Me.createRoomDisplay.Controls.Add(Me.createroomColor)
		Me.createRoomDisplay.Controls.Add(Me.Label121)
		Me.createRoomDisplay.Location = New System.Drawing.Point(4, 22)
		Me.createRoomDisplay.Name = "createRoomDisplay"
		Me.createRoomDisplay.Size = New System.Drawing.Size(232, 350)
		Me.createRoomDisplay.TabIndex = 2
		Me.createRoomDisplay.Text = "Display"
		Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel7.Controls.Add(Me.createRoomVisible)
		Me.Panel7.Location = New System.Drawing.Point(8, 136)
		Me.Panel7.Name = "Panel7"
		Me.Panel7.Size = New System.Drawing.Size(216, 40)
		Me.Panel7.TabIndex = 7
		Me.createRoomVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createRoomVisible.Checked = True
		Me.createRoomVisible.CheckState = System.Windows.Forms.CheckState.Checked
		Me.createRoomVisible.Location = New System.Drawing.Point(32, 8)
		Me.createRoomVisible.Name = "createRoomVisible"
		Me.createRoomVisible.Size = New System.Drawing.Size(144, 24)
		Me.createRoomVisible.TabIndex = 3
		Me.createRoomVisible.Text = "Object Visibility"
		Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel6.Controls.Add(Me.createRoomFill)
		Me.Panel6.Location = New System.Drawing.Point(8, 80)
		Me.Panel6.Name = "Panel6"
		Me.Panel6.Size = New System.Drawing.Size(216, 40)
		Me.Panel6.TabIndex = 6
		Me.createRoomFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.createRoomFill.Location = New System.Drawing.Point(32, 8)
		Me.createRoomFill.Name = "createRoomFill"
		Me.createRoomFill.Size = New System.Drawing.Size(144, 24)
		Me.createRoomFill.TabIndex = 3
		Me.createRoomFill.Text = "Fill Object with Color"
		Me.createroomColor.BackColor = System.Drawing.Color.LightSkyBlue
		Me.createroomColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.createroomColor.Location = New System.Drawing.Point(176, 24)
		Me.createroomColor.Name = "createroomColor"
		Me.createroomColor.Size = New System.Drawing.Size(48, 32)
		Me.createroomColor.TabIndex = 5
		Me.Label121.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label121.Location = New System.Drawing.Point(8, 24)
		Me.Label121.Name = "Label121"
		Me.Label121.Size = New System.Drawing.Size(160, 32)
		Me.Label121.TabIndex = 4
		Me.Label121.Text = "Select color by clicking on color icon"
		Me.Label121.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.roomgeometry.Controls.Add(Me.createGridLayout)
		Me.roomgeometry.Controls.Add(Me.Label314)
		Me.roomgeometry.Controls.Add(Me.GroupBox3)
		Me.roomgeometry.Controls.Add(Me.roomptUnit)
		Me.roomgeometry.Controls.Add(Me.roomhghUnit)
		Me.roomgeometry.Controls.Add(Me.roomwidUnit)
		Me.roomgeometry.Controls.Add(Me.roomlenUnit)
		Me.roomgeometry.Controls.Add(Me.roomplenThick)
		Me.roomgeometry.Controls.Add(Me.roomHeight)
		Me.roomgeometry.Controls.Add(Me.roomWidth)
		Me.roomgeometry.Controls.Add(Me.roomLength)
		Me.roomgeometry.Controls.Add(Me.Label5)
		Me.roomgeometry.Controls.Add(Me.Label4)
		Me.roomgeometry.Controls.Add(Me.Label3)
		Me.roomgeometry.Controls.Add(Me.Label2)
		Me.roomgeometry.Controls.Add(Me.roomName)
		Me.roomgeometry.Controls.Add(Me.Label1)
		Me.roomgeometry.Location = New System.Drawing.Point(4, 22)
		Me.roomgeometry.Name = "roomgeometry"
		Me.roomgeometry.Size = New System.Drawing.Size(232, 350)
		Me.roomgeometry.TabIndex = 0
		Me.roomgeometry.Text = "Geometry"
		Me.createGridLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.createGridLayout.Items.AddRange(New Object() {"Central", "North-East", "South-East", "North-West", "South-West"})
		Me.createGridLayout.Location = New System.Drawing.Point(120, 216)
		Me.createGridLayout.Name = "createGridLayout"
		Me.createGridLayout.Size = New System.Drawing.Size(104, 21)
		Me.createGridLayout.TabIndex = 41
		Me.createGridLayout.Visible = False
		Me.Label314.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label314.Location = New System.Drawing.Point(8, 216)
		Me.Label314.Name = "Label314"
		Me.Label314.Size = New System.Drawing.Size(104, 24)
		Me.Label314.TabIndex = 40
		Me.Label314.Text = "Grid Layout"
		Me.Label314.Visible = False
		Me.GroupBox3.Location = New System.Drawing.Point(8, 160)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(216, 8)
		Me.GroupBox3.TabIndex = 28
		Me.GroupBox3.TabStop = False
		Me.roomptUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.roomptUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.roomptUnit.Location = New System.Drawing.Point(176, 184)
		Me.roomptUnit.Name = "roomptUnit"
		Me.roomptUnit.Size = New System.Drawing.Size(48, 21)
		Me.roomptUnit.TabIndex = 27
		Me.roomhghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.roomhghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.roomhghUnit.Location = New System.Drawing.Point(176, 129)
		Me.roomhghUnit.Name = "roomhghUnit"
		Me.roomhghUnit.Size = New System.Drawing.Size(48, 21)
		Me.roomhghUnit.TabIndex = 26
		Me.roomwidUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.roomwidUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.roomwidUnit.Location = New System.Drawing.Point(176, 91)
		Me.roomwidUnit.Name = "roomwidUnit"
		Me.roomwidUnit.Size = New System.Drawing.Size(48, 21)
		Me.roomwidUnit.TabIndex = 25
		Me.roomlenUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.roomlenUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.roomlenUnit.Location = New System.Drawing.Point(176, 53)
		Me.roomlenUnit.Name = "roomlenUnit"
		Me.roomlenUnit.Size = New System.Drawing.Size(48, 21)
		Me.roomlenUnit.TabIndex = 24
		Me.roomplenThick.Location = New System.Drawing.Point(120, 184)
		Me.roomplenThick.Name = "roomplenThick"
		Me.roomplenThick.Size = New System.Drawing.Size(48, 20)
		Me.roomplenThick.TabIndex = 23
		Me.roomplenThick.Text = "1.5"
		Me.roomHeight.Location = New System.Drawing.Point(120, 130)
		Me.roomHeight.Name = "roomHeight"
		Me.roomHeight.Size = New System.Drawing.Size(48, 20)
		Me.roomHeight.TabIndex = 22
		Me.roomHeight.Text = "10"
		Me.roomWidth.Location = New System.Drawing.Point(120, 92)
		Me.roomWidth.Name = "roomWidth"
		Me.roomWidth.Size = New System.Drawing.Size(48, 20)
		Me.roomWidth.TabIndex = 21
		Me.roomWidth.Text = "20"
		Me.roomLength.Location = New System.Drawing.Point(120, 54)
		Me.roomLength.Name = "roomLength"
		Me.roomLength.Size = New System.Drawing.Size(48, 20)
		Me.roomLength.TabIndex = 20
		Me.roomLength.Text = "30"
		Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label5.Location = New System.Drawing.Point(8, 184)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(104, 24)
		Me.Label5.TabIndex = 19
		Me.Label5.Text = "Plenum Height"
		Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label4.Location = New System.Drawing.Point(8, 130)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(104, 22)
		Me.Label4.TabIndex = 18
		Me.Label4.Text = "Height"
		Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label3.Location = New System.Drawing.Point(8, 92)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(104, 24)
		Me.Label3.TabIndex = 17
		Me.Label3.Text = "Width"
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label2.Location = New System.Drawing.Point(8, 54)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(104, 24)
		Me.Label2.TabIndex = 16
		Me.Label2.Text = "Length"
		Me.roomName.Location = New System.Drawing.Point(120, 16)
		Me.roomName.Name = "roomName"
		Me.roomName.Size = New System.Drawing.Size(104, 20)
		Me.roomName.TabIndex = 15
		Me.roomName.Text = "Room_0"
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label1.Location = New System.Drawing.Point(8, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(104, 24)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "Name"
		Me.baffletabcontrol.Controls.Add(Me.baffleGeometry)
		Me.baffletabcontrol.Controls.Add(Me.baffleflowparameter)
		Me.baffletabcontrol.Controls.Add(Me.createbaffleDisplay)
		Me.baffletabcontrol.Location = New System.Drawing.Point(-1, 56)
		Me.baffletabcontrol.Name = "baffletabcontrol"
		Me.baffletabcontrol.SelectedIndex = 0
		Me.baffletabcontrol.Size = New System.Drawing.Size(240, 376)
		Me.baffletabcontrol.TabIndex = 11
		Me.baffletabcontrol.Visible = False
		Me.baffleGeometry.Controls.Add(Me.baffleEndZUnit)
		Me.baffleGeometry.Controls.Add(Me.baffleEndZ)
		Me.baffleGeometry.Controls.Add(Me.Label139)
		Me.baffleGeometry.Controls.Add(Me.Label138)
		Me.baffleGeometry.Controls.Add(Me.Label137)
		Me.baffleGeometry.Controls.Add(Me.Label136)
		Me.baffleGeometry.Controls.Add(Me.Label135)
		Me.baffleGeometry.Controls.Add(Me.Label134)
		Me.baffleGeometry.Controls.Add(Me.baffleLocation)
		Me.baffleGeometry.Controls.Add(Me.bafflePlane)
		Me.baffleGeometry.Controls.Add(Me.Label30)
		Me.baffleGeometry.Controls.Add(Me.Label27)
		Me.baffleGeometry.Controls.Add(Me.bafflestartZUnit)
		Me.baffleGeometry.Controls.Add(Me.baffleEndYUnit)
		Me.baffleGeometry.Controls.Add(Me.bafflestartYUnit)
		Me.baffleGeometry.Controls.Add(Me.bafflestartZ)
		Me.baffleGeometry.Controls.Add(Me.baffleEndY)
		Me.baffleGeometry.Controls.Add(Me.bafflestartY)
		Me.baffleGeometry.Controls.Add(Me.baffleName)
		Me.baffleGeometry.Controls.Add(Me.baffleEndXUnit)
		Me.baffleGeometry.Controls.Add(Me.baffleEndX)
		Me.baffleGeometry.Controls.Add(Me.bafflestartX)
		Me.baffleGeometry.Controls.Add(Me.bafflestartXUnit)
		Me.baffleGeometry.Controls.Add(Me.Label33)
		Me.baffleGeometry.Location = New System.Drawing.Point(4, 22)
		Me.baffleGeometry.Name = "baffleGeometry"
		Me.baffleGeometry.Size = New System.Drawing.Size(232, 350)
		Me.baffleGeometry.TabIndex = 0
		Me.baffleGeometry.Text = "Geometry"
		Me.baffleEndZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.baffleEndZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.baffleEndZUnit.Location = New System.Drawing.Point(176, 280)
		Me.baffleEndZUnit.Name = "baffleEndZUnit"
		Me.baffleEndZUnit.Size = New System.Drawing.Size(48, 21)
		Me.baffleEndZUnit.TabIndex = 67
		Me.baffleEndZ.Location = New System.Drawing.Point(136, 280)
		Me.baffleEndZ.Name = "baffleEndZ"
		Me.baffleEndZ.Size = New System.Drawing.Size(32, 20)
		Me.baffleEndZ.TabIndex = 66
		Me.baffleEndZ.Text = "3"
		Me.Label139.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label139.Location = New System.Drawing.Point(8, 248)
		Me.Label139.Name = "Label139"
		Me.Label139.Size = New System.Drawing.Size(112, 24)
		Me.Label139.TabIndex = 65
		Me.Label139.Text = "Start Z"
		Me.Label138.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label138.Location = New System.Drawing.Point(8, 280)
		Me.Label138.Name = "Label138"
		Me.Label138.Size = New System.Drawing.Size(112, 24)
		Me.Label138.TabIndex = 64
		Me.Label138.Text = "End Z"
		Me.Label137.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label137.Location = New System.Drawing.Point(8, 216)
		Me.Label137.Name = "Label137"
		Me.Label137.Size = New System.Drawing.Size(112, 24)
		Me.Label137.TabIndex = 63
		Me.Label137.Text = "End Y"
		Me.Label136.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label136.Location = New System.Drawing.Point(8, 184)
		Me.Label136.Name = "Label136"
		Me.Label136.Size = New System.Drawing.Size(112, 24)
		Me.Label136.TabIndex = 62
		Me.Label136.Text = "Start Y"
		Me.Label135.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label135.Location = New System.Drawing.Point(8, 152)
		Me.Label135.Name = "Label135"
		Me.Label135.Size = New System.Drawing.Size(112, 24)
		Me.Label135.TabIndex = 61
		Me.Label135.Text = "End X"
		Me.Label134.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label134.Location = New System.Drawing.Point(8, 120)
		Me.Label134.Name = "Label134"
		Me.Label134.Size = New System.Drawing.Size(112, 24)
		Me.Label134.TabIndex = 60
		Me.Label134.Text = "Start X"
		Me.baffleLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.baffleLocation.Items.AddRange(New Object() {"In Room", "In Plenum"})
		Me.baffleLocation.Location = New System.Drawing.Point(136, 50)
		Me.baffleLocation.Name = "baffleLocation"
		Me.baffleLocation.Size = New System.Drawing.Size(88, 21)
		Me.baffleLocation.TabIndex = 59
		Me.bafflePlane.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.bafflePlane.Items.AddRange(New Object() {"X-Y", "Z-Y"})
		Me.bafflePlane.Location = New System.Drawing.Point(136, 85)
		Me.bafflePlane.Name = "bafflePlane"
		Me.bafflePlane.Size = New System.Drawing.Size(88, 21)
		Me.bafflePlane.TabIndex = 58
		Me.Label30.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label30.Location = New System.Drawing.Point(8, 86)
		Me.Label30.Name = "Label30"
		Me.Label30.Size = New System.Drawing.Size(112, 24)
		Me.Label30.TabIndex = 57
		Me.Label30.Text = "Baffle Plane"
		Me.Label27.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label27.Location = New System.Drawing.Point(8, 51)
		Me.Label27.Name = "Label27"
		Me.Label27.Size = New System.Drawing.Size(112, 24)
		Me.Label27.TabIndex = 54
		Me.Label27.Text = "Baffle Location"
		Me.bafflestartZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.bafflestartZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.bafflestartZUnit.Location = New System.Drawing.Point(176, 248)
		Me.bafflestartZUnit.Name = "bafflestartZUnit"
		Me.bafflestartZUnit.Size = New System.Drawing.Size(48, 21)
		Me.bafflestartZUnit.TabIndex = 53
		Me.baffleEndYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.baffleEndYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
		Me.baffleEndYUnit.Location = New System.Drawing.Point(176, 216)
		Me.baffleEndYUnit.Name = "baffleEndYUnit"
		Me.baffleEndYUnit.Size = New System.Drawing.Size(48, 21)
	End Sub
#End Region
End Class
