Partial Class MainWindow
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart7()
        Me.Label156.Size = New System.Drawing.Size(106, 24)
        Me.Label156.TabIndex = 45
        Me.Label156.Text = "Width"
        '
        'editRackFlow
        '
        Me.editRackFlow.Controls.Add(Me.chkRackBuilder)
        Me.editRackFlow.Controls.Add(Me.btnRackBuilder)
        Me.editRackFlow.Controls.Add(Me.GroupBox15)
        Me.editRackFlow.Controls.Add(Me.GroupBox11)
        Me.editRackFlow.Controls.Add(Me.editRacktype)
        Me.editRackFlow.Controls.Add(Me.Label163)
        Me.editRackFlow.Controls.Add(Me.editRackAirflow)
        Me.editRackFlow.Controls.Add(Me.Label94)
        Me.editRackFlow.Controls.Add(Me.editdummyRackName)
        Me.editRackFlow.Controls.Add(Me.Label95)
        Me.editRackFlow.Controls.Add(Me.editRackTypeChat)
        Me.editRackFlow.Location = New System.Drawing.Point(4, 22)
        Me.editRackFlow.Name = "editRackFlow"
        Me.editRackFlow.Size = New System.Drawing.Size(232, 486)
        Me.editRackFlow.TabIndex = 1
        Me.editRackFlow.Text = "Specifications"
        Me.editRackFlow.Visible = False
        '
        'chkRackBuilder
        '
        Me.chkRackBuilder.AutoSize = True
        Me.chkRackBuilder.Location = New System.Drawing.Point(33, 398)
        Me.chkRackBuilder.Name = "chkRackBuilder"
        Me.chkRackBuilder.Size = New System.Drawing.Size(109, 17)
        Me.chkRackBuilder.TabIndex = 65
        Me.chkRackBuilder.Text = "Use Rack Builder"
        Me.chkRackBuilder.UseVisualStyleBackColor = True
        '
        'btnRackBuilder
        '
        Me.btnRackBuilder.Enabled = False
        Me.btnRackBuilder.Location = New System.Drawing.Point(30, 418)
        Me.btnRackBuilder.Name = "btnRackBuilder"
        Me.btnRackBuilder.Size = New System.Drawing.Size(170, 23)
        Me.btnRackBuilder.TabIndex = 64
        Me.btnRackBuilder.Text = "Rack Builder"
        Me.btnRackBuilder.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.cableUnderRack)
        Me.GroupBox15.Location = New System.Drawing.Point(0, 344)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(232, 48)
        Me.GroupBox15.TabIndex = 62
        Me.GroupBox15.TabStop = False
        '
        'cableUnderRack
        '
        Me.cableUnderRack.Location = New System.Drawing.Point(8, 16)
        Me.cableUnderRack.Name = "cableUnderRack"
        Me.cableUnderRack.Size = New System.Drawing.Size(216, 24)
        Me.cableUnderRack.TabIndex = 65
        Me.cableUnderRack.Text = "Cable Cutout Specifications"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label307)
        Me.GroupBox11.Controls.Add(Me.Panel37)
        Me.GroupBox11.Controls.Add(Me.Label92)
        Me.GroupBox11.Controls.Add(Me.editRackThermalCond)
        Me.GroupBox11.Controls.Add(Me.editRackAirFlowInput)
        Me.GroupBox11.Controls.Add(Me.editRackAirFlowUnit)
        Me.GroupBox11.Controls.Add(Me.Label93)
        Me.GroupBox11.Controls.Add(Me.editRackNumber)
        Me.GroupBox11.Controls.Add(Me.Label168)
        Me.GroupBox11.Controls.Add(Me.editindividualRack)
        Me.GroupBox11.Controls.Add(Me.editRackHeatLoadPanel)
        Me.GroupBox11.Controls.Add(Me.editRackTempRisePanel)
        Me.GroupBox11.Location = New System.Drawing.Point(0, 48)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(232, 288)
        Me.GroupBox11.TabIndex = 61
        Me.GroupBox11.TabStop = False
        '
        'Label307
        '
        Me.Label307.Location = New System.Drawing.Point(16, 152)
        Me.Label307.Name = "Label307"
        Me.Label307.Size = New System.Drawing.Size(104, 24)
        Me.Label307.TabIndex = 63
        Me.Label307.Text = "Estimate Flow Rate"
        '
        'Panel37
        '
        Me.Panel37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel37.Controls.Add(Me.Label306)
        Me.Panel37.Controls.Add(Me.editRackExpectRise)
        Me.Panel37.Controls.Add(Me.editRackExpectRiseUnit)
        Me.Panel37.Controls.Add(Me.estimateCFMforRack)
        Me.Panel37.Location = New System.Drawing.Point(8, 160)
        Me.Panel37.Name = "Panel37"
        Me.Panel37.Size = New System.Drawing.Size(216, 80)
        Me.Panel37.TabIndex = 70
        '
        'Label306
        '
        Me.Label306.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label306.Location = New System.Drawing.Point(8, 16)
        Me.Label306.Name = "Label306"
        Me.Label306.Size = New System.Drawing.Size(112, 24)
        Me.Label306.TabIndex = 57
        Me.Label306.Text = "Expected Temp Rise"
        '
        'editRackExpectRise
        '
        Me.editRackExpectRise.Location = New System.Drawing.Point(128, 16)
        Me.editRackExpectRise.Name = "editRackExpectRise"
        Me.editRackExpectRise.Size = New System.Drawing.Size(32, 20)
        Me.editRackExpectRise.TabIndex = 60
        Me.editRackExpectRise.Text = "20"
        '
        'editRackExpectRiseUnit
        '
        Me.editRackExpectRiseUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackExpectRiseUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editRackExpectRiseUnit.Location = New System.Drawing.Point(168, 16)
        Me.editRackExpectRiseUnit.Name = "editRackExpectRiseUnit"
        Me.editRackExpectRiseUnit.Size = New System.Drawing.Size(40, 21)
        Me.editRackExpectRiseUnit.TabIndex = 61
        '
        'estimateCFMforRack
        '
        Me.estimateCFMforRack.Location = New System.Drawing.Point(8, 48)
        Me.estimateCFMforRack.Name = "estimateCFMforRack"
        Me.estimateCFMforRack.Size = New System.Drawing.Size(200, 24)
        Me.estimateCFMforRack.TabIndex = 62
        Me.estimateCFMforRack.Text = "Estimate"
        '
        'Label92
        '
        Me.Label92.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label92.Location = New System.Drawing.Point(8, 74)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(112, 24)
        Me.Label92.TabIndex = 67
        Me.Label92.Text = "Thermal Specs"
        '
        'editRackThermalCond
        '
        Me.editRackThermalCond.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackThermalCond.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.editRackThermalCond.ItemHeight = 15
        Me.editRackThermalCond.Items.AddRange(New Object() {"Heat Load", "Temp Rise"})
        Me.editRackThermalCond.Location = New System.Drawing.Point(128, 72)
        Me.editRackThermalCond.Name = "editRackThermalCond"
        Me.editRackThermalCond.Size = New System.Drawing.Size(96, 23)
        Me.editRackThermalCond.TabIndex = 57
        '
        'editRackAirFlowInput
        '
        Me.editRackAirFlowInput.Location = New System.Drawing.Point(128, 248)
        Me.editRackAirFlowInput.Name = "editRackAirFlowInput"
        Me.editRackAirFlowInput.Size = New System.Drawing.Size(40, 20)
        Me.editRackAirFlowInput.TabIndex = 63
        Me.editRackAirFlowInput.Text = "1803"
        '
        'editRackAirFlowUnit
        '
        Me.editRackAirFlowUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackAirFlowUnit.Items.AddRange(New Object() {"CFM", "m3/sec"})
        Me.editRackAirFlowUnit.Location = New System.Drawing.Point(176, 248)
        Me.editRackAirFlowUnit.Name = "editRackAirFlowUnit"
        Me.editRackAirFlowUnit.Size = New System.Drawing.Size(48, 21)
        Me.editRackAirFlowUnit.TabIndex = 64
        '
        'Label93
        '
        Me.Label93.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label93.Location = New System.Drawing.Point(8, 248)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(112, 24)
        Me.Label93.TabIndex = 63
        Me.Label93.Text = "Flow Rate per Rack"
        '
        'editRackNumber
        '
        Me.editRackNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackNumber.Enabled = False
        Me.editRackNumber.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7"})
        Me.editRackNumber.Location = New System.Drawing.Point(128, 40)
        Me.editRackNumber.Name = "editRackNumber"
        Me.editRackNumber.Size = New System.Drawing.Size(96, 21)
        Me.editRackNumber.TabIndex = 56
        '
        'Label168
        '
        Me.Label168.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label168.Enabled = False
        Me.Label168.Location = New System.Drawing.Point(8, 40)
        Me.Label168.Name = "Label168"
        Me.Label168.Size = New System.Drawing.Size(112, 24)
        Me.Label168.TabIndex = 61
        Me.Label168.Text = "Rack Number"
        '
        'editindividualRack
        '
        Me.editindividualRack.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editindividualRack.Location = New System.Drawing.Point(8, 8)
        Me.editindividualRack.Name = "editindividualRack"
        Me.editindividualRack.Size = New System.Drawing.Size(168, 24)
        Me.editindividualRack.TabIndex = 55
        Me.editindividualRack.Text = "Individual Rack Specification"
        '
        'editRackHeatLoadPanel
        '
        Me.editRackHeatLoadPanel.Controls.Add(Me.Label91)
        Me.editRackHeatLoadPanel.Controls.Add(Me.editRackHeatLoadInput)
        Me.editRackHeatLoadPanel.Controls.Add(Me.editRackHeatLoadUnit)
        Me.editRackHeatLoadPanel.Location = New System.Drawing.Point(8, 108)
        Me.editRackHeatLoadPanel.Name = "editRackHeatLoadPanel"
        Me.editRackHeatLoadPanel.Size = New System.Drawing.Size(216, 40)
        Me.editRackHeatLoadPanel.TabIndex = 68
        '
        'Label91
        '
        Me.Label91.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label91.Location = New System.Drawing.Point(0, 8)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(112, 24)
        Me.Label91.TabIndex = 51
        Me.Label91.Text = "Heat Load per Rack"
        '
        'editRackHeatLoadInput
        '
        Me.editRackHeatLoadInput.Location = New System.Drawing.Point(120, 8)
        Me.editRackHeatLoadInput.Name = "editRackHeatLoadInput"
        Me.editRackHeatLoadInput.Size = New System.Drawing.Size(40, 20)
        Me.editRackHeatLoadInput.TabIndex = 58
        Me.editRackHeatLoadInput.Text = "12"
        '
        'editRackHeatLoadUnit
        '
        Me.editRackHeatLoadUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackHeatLoadUnit.Items.AddRange(New Object() {"kW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s"})
        Me.editRackHeatLoadUnit.Location = New System.Drawing.Point(168, 8)
        Me.editRackHeatLoadUnit.Name = "editRackHeatLoadUnit"
        Me.editRackHeatLoadUnit.Size = New System.Drawing.Size(48, 21)
        Me.editRackHeatLoadUnit.TabIndex = 59
        '
        'editRackTempRisePanel
        '
        Me.editRackTempRisePanel.Controls.Add(Me.Label90)
        Me.editRackTempRisePanel.Controls.Add(Me.editRackTempRiseInput)
        Me.editRackTempRisePanel.Controls.Add(Me.editRackTempRiseUnit)
        Me.editRackTempRisePanel.Location = New System.Drawing.Point(8, 108)
        Me.editRackTempRisePanel.Name = "editRackTempRisePanel"
        Me.editRackTempRisePanel.Size = New System.Drawing.Size(216, 40)
        Me.editRackTempRisePanel.TabIndex = 69
        '
        'Label90
        '
        Me.Label90.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label90.Location = New System.Drawing.Point(0, 8)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(112, 24)
        Me.Label90.TabIndex = 51
        Me.Label90.Text = "Temp Rise per Rack"
        '
        'editRackTempRiseInput
        '
        Me.editRackTempRiseInput.Location = New System.Drawing.Point(120, 8)
        Me.editRackTempRiseInput.Name = "editRackTempRiseInput"
        Me.editRackTempRiseInput.Size = New System.Drawing.Size(40, 20)
        Me.editRackTempRiseInput.TabIndex = 45
        Me.editRackTempRiseInput.Text = "20"
        '
        'editRackTempRiseUnit
        '
        Me.editRackTempRiseUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackTempRiseUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editRackTempRiseUnit.Location = New System.Drawing.Point(168, 8)
        Me.editRackTempRiseUnit.Name = "editRackTempRiseUnit"
        Me.editRackTempRiseUnit.Size = New System.Drawing.Size(48, 21)
        Me.editRackTempRiseUnit.TabIndex = 48
        '
        'editRacktype
        '
        Me.editRacktype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRacktype.Items.AddRange(New Object() {"F-R", "F-T", "F-R-T"})
        Me.editRacktype.Location = New System.Drawing.Point(128, 16)
        Me.editRacktype.Name = "editRacktype"
        Me.editRacktype.Size = New System.Drawing.Size(96, 21)
        Me.editRacktype.TabIndex = 54
        '
        'Label163
        '
        Me.Label163.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label163.Location = New System.Drawing.Point(8, 16)
        Me.Label163.Name = "Label163"
        Me.Label163.Size = New System.Drawing.Size(112, 24)
        Me.Label163.TabIndex = 53
        Me.Label163.Text = "Rack Type"
        '
        'editRackAirflow
        '
        Me.editRackAirflow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackAirflow.Items.AddRange(New Object() {"Positive Z", "Negative Z"})
        Me.editRackAirflow.Location = New System.Drawing.Point(128, 48)
        Me.editRackAirflow.Name = "editRackAirflow"
        Me.editRackAirflow.Size = New System.Drawing.Size(96, 21)
        Me.editRackAirflow.TabIndex = 36
        Me.editRackAirflow.Visible = False
        '
        'Label94
        '
        Me.Label94.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label94.Location = New System.Drawing.Point(8, 48)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(112, 24)
        Me.Label94.TabIndex = 35
        Me.Label94.Text = "Air flow Direction"
        Me.Label94.Visible = False
        '
        'editdummyRackName
        '
        Me.editdummyRackName.Location = New System.Drawing.Point(128, 16)
        Me.editdummyRackName.Name = "editdummyRackName"
        Me.editdummyRackName.Size = New System.Drawing.Size(96, 20)
        Me.editdummyRackName.TabIndex = 34
        Me.editdummyRackName.Text = "Rack.0"
        '
        'Label95
        '
        Me.Label95.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label95.Location = New System.Drawing.Point(8, 16)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(112, 24)
        Me.Label95.TabIndex = 33
        Me.Label95.Text = "Name"
        '
        'editRackTypeChat
        '
        Me.editRackTypeChat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editRackTypeChat.Items.AddRange(New Object() {"F-R", "F-R-T"})
        Me.editRackTypeChat.Location = New System.Drawing.Point(128, 16)
        Me.editRackTypeChat.Name = "editRackTypeChat"
        Me.editRackTypeChat.Size = New System.Drawing.Size(96, 21)
        Me.editRackTypeChat.TabIndex = 63
        Me.editRackTypeChat.Visible = False
        '
        'editRackDisplay
        '
        Me.editRackDisplay.Controls.Add(Me.Panel26)
        Me.editRackDisplay.Controls.Add(Me.Panel27)
        Me.editRackDisplay.Controls.Add(Me.editRackColor)
        Me.editRackDisplay.Controls.Add(Me.Label131)
        Me.editRackDisplay.Location = New System.Drawing.Point(4, 22)
        Me.editRackDisplay.Name = "editRackDisplay"
        Me.editRackDisplay.Size = New System.Drawing.Size(232, 486)
        Me.editRackDisplay.TabIndex = 2
        Me.editRackDisplay.Text = "Display"
        Me.editRackDisplay.Visible = False
        '
        'Panel26
        '
        Me.Panel26.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel26.Controls.Add(Me.editRackVisible)
        Me.Panel26.Location = New System.Drawing.Point(8, 136)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(216, 40)
        Me.Panel26.TabIndex = 19
        Me.Panel26.Visible = False
        '
        'editRackVisible
        '
        Me.editRackVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editRackVisible.Checked = True
        Me.editRackVisible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editRackVisible.Location = New System.Drawing.Point(32, 8)
        Me.editRackVisible.Name = "editRackVisible"
        Me.editRackVisible.Size = New System.Drawing.Size(144, 24)
        Me.editRackVisible.TabIndex = 3
        Me.editRackVisible.Text = "Object Visibility"
        '
        'Panel27
        '
        Me.Panel27.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel27.Controls.Add(Me.editRackFill)
        Me.Panel27.Location = New System.Drawing.Point(8, 80)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(216, 40)
        Me.Panel27.TabIndex = 18
        Me.Panel27.Visible = False
        '
        'editRackFill
        '
        Me.editRackFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editRackFill.Checked = True
        Me.editRackFill.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editRackFill.Location = New System.Drawing.Point(32, 8)
        Me.editRackFill.Name = "editRackFill"
        Me.editRackFill.Size = New System.Drawing.Size(144, 24)
        Me.editRackFill.TabIndex = 3
        Me.editRackFill.Text = "Fill Object with Color"
        '
        'editRackColor
        '
        Me.editRackColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.editRackColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editRackColor.Location = New System.Drawing.Point(176, 24)
        Me.editRackColor.Name = "editRackColor"
        Me.editRackColor.Size = New System.Drawing.Size(48, 32)
        Me.editRackColor.TabIndex = 17
        '
        'Label131
        '
        Me.Label131.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label131.Location = New System.Drawing.Point(8, 24)
        Me.Label131.Name = "Label131"
        Me.Label131.Size = New System.Drawing.Size(160, 32)
        Me.Label131.TabIndex = 16
        Me.Label131.Text = "Select color by clicking on the color icon at right"
        Me.Label131.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'editCrackTabControl
        '
        Me.editCrackTabControl.Controls.Add(Me.editcrackGeometry)
        Me.editCrackTabControl.Controls.Add(Me.editCrackFlow)
        Me.editCrackTabControl.Controls.Add(Me.editCrackDisplay)
        Me.editCrackTabControl.Location = New System.Drawing.Point(-2, 113)
        Me.editCrackTabControl.Name = "editCrackTabControl"
        Me.editCrackTabControl.SelectedIndex = 0
        Me.editCrackTabControl.Size = New System.Drawing.Size(240, 512)
        Me.editCrackTabControl.TabIndex = 30
        Me.editCrackTabControl.Visible = False
        '
        'editcrackGeometry
        '
        Me.editcrackGeometry.Controls.Add(Me.cmbCracManfForTF)
        Me.editcrackGeometry.Controls.Add(Me.cmbCrackManfForFF)
        Me.editcrackGeometry.Controls.Add(Me.cmbNonRaiseCracFlowType)
        Me.editcrackGeometry.Controls.Add(Me.CracFLowType)
        Me.editcrackGeometry.Controls.Add(Me.Label103)
        Me.editcrackGeometry.Controls.Add(Me.cracManf)
        Me.editcrackGeometry.Controls.Add(Me.Label208)
        Me.editcrackGeometry.Controls.Add(Me.editCrackHghUnit)
        Me.editcrackGeometry.Controls.Add(Me.editCrackHghInput)
        Me.editcrackGeometry.Controls.Add(Me.editCrackWidUnit)
        Me.editcrackGeometry.Controls.Add(Me.editCracklenUnit)
        Me.editcrackGeometry.Controls.Add(Me.editCrackYUnit)
        Me.editcrackGeometry.Controls.Add(Me.editCrackXUnit)
        Me.editcrackGeometry.Controls.Add(Me.editCrackWidInput)
        Me.editcrackGeometry.Controls.Add(Me.editCrackLenInput)
        Me.editcrackGeometry.Controls.Add(Me.editCrackYInput)
        Me.editcrackGeometry.Controls.Add(Me.editCrackXInput)
        Me.editcrackGeometry.Controls.Add(Me.Label104)
        Me.editcrackGeometry.Controls.Add(Me.Label105)
        Me.editcrackGeometry.Controls.Add(Me.Label106)
        Me.editcrackGeometry.Controls.Add(Me.Label107)
        Me.editcrackGeometry.Controls.Add(Me.Label108)
        Me.editcrackGeometry.Controls.Add(Me.editCrackName)
        Me.editcrackGeometry.Controls.Add(Me.cracType)
        Me.editcrackGeometry.Controls.Add(Me.Label109)
        Me.editcrackGeometry.Controls.Add(Me.Label206)
        Me.editcrackGeometry.Controls.Add(Me.GroupBox10)
        Me.editcrackGeometry.Controls.Add(Me.inOutSpecBttn)
        Me.editcrackGeometry.Controls.Add(Me.cracDeletefromLib)
        Me.editcrackGeometry.Controls.Add(Me.cracAddtoLib)
        Me.editcrackGeometry.Controls.Add(Me.GroupBox6)
        Me.editcrackGeometry.Controls.Add(Me.editCrackStatus)
        Me.editcrackGeometry.Controls.Add(Me.Label112)
        Me.editcrackGeometry.Controls.Add(Me.editfrontflow)
        Me.editcrackGeometry.Controls.Add(Me.editfrontflowdir)
        Me.editcrackGeometry.Location = New System.Drawing.Point(4, 22)
        Me.editcrackGeometry.Name = "editcrackGeometry"
        Me.editcrackGeometry.Size = New System.Drawing.Size(232, 486)
        Me.editcrackGeometry.TabIndex = 0
        Me.editcrackGeometry.Text = "Geometry"
        '
        'cmbCracManfForTF
        '
        Me.cmbCracManfForTF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCracManfForTF.Items.AddRange(New Object() {"Liebert", "User Defined"})
        Me.cmbCracManfForTF.Location = New System.Drawing.Point(120, 40)
        Me.cmbCracManfForTF.Name = "cmbCracManfForTF"
        Me.cmbCracManfForTF.Size = New System.Drawing.Size(104, 21)
        Me.cmbCracManfForTF.TabIndex = 142
        '
        'cmbCrackManfForFF
        '
        Me.cmbCrackManfForFF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCrackManfForFF.Items.AddRange(New Object() {"APC", "User Defined"})
        Me.cmbCrackManfForFF.Location = New System.Drawing.Point(120, 40)
        Me.cmbCrackManfForFF.Name = "cmbCrackManfForFF"
        Me.cmbCrackManfForFF.Size = New System.Drawing.Size(104, 21)
        Me.cmbCrackManfForFF.TabIndex = 141
        Me.cmbCrackManfForFF.Visible = False
        '
        'cmbNonRaiseCracFlowType
        '
        Me.cmbNonRaiseCracFlowType.FormattingEnabled = True
        Me.cmbNonRaiseCracFlowType.Items.AddRange(New Object() {"Frontflow", "Topflow"})
        Me.cmbNonRaiseCracFlowType.Location = New System.Drawing.Point(120, 9)
        Me.cmbNonRaiseCracFlowType.Name = "cmbNonRaiseCracFlowType"
        Me.cmbNonRaiseCracFlowType.Size = New System.Drawing.Size(103, 21)
        Me.cmbNonRaiseCracFlowType.TabIndex = 140
        Me.cmbNonRaiseCracFlowType.Visible = False
        '
        'CracFLowType
        '
        Me.CracFLowType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CracFLowType.Items.AddRange(New Object() {"Downflow", "Frontflow"})
        Me.CracFLowType.Location = New System.Drawing.Point(120, 8)
        Me.CracFLowType.Name = "CracFLowType"
        Me.CracFLowType.Size = New System.Drawing.Size(104, 21)
        Me.CracFLowType.TabIndex = 59
        '
        'Label103
        '
        Me.Label103.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label103.Location = New System.Drawing.Point(8, 8)
        Me.Label103.Name = "Label103"
        Me.Label103.Size = New System.Drawing.Size(104, 24)
        Me.Label103.TabIndex = 58
        Me.Label103.Text = "Flow Type"
        '
        'cracManf
        '
        Me.cracManf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cracManf.Items.AddRange(New Object() {"LIBERT-FH147C", "LIBERT-FH200C", "LIBERT-FH248C", "LIBERT-FH302C", "User Defined"})
        Me.cracManf.Location = New System.Drawing.Point(120, 40)
        Me.cracManf.Name = "cracManf"
        Me.cracManf.Size = New System.Drawing.Size(104, 21)
        Me.cracManf.TabIndex = 57
        '
        'Label208
        '
        Me.Label208.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label208.Location = New System.Drawing.Point(8, 40)
        Me.Label208.Name = "Label208"
        Me.Label208.Size = New System.Drawing.Size(104, 24)
        Me.Label208.TabIndex = 56
        Me.Label208.Text = "Select Make"
        '
        'editCrackHghUnit
        '
        Me.editCrackHghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCrackHghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editCrackHghUnit.Location = New System.Drawing.Point(176, 264)
        Me.editCrackHghUnit.Name = "editCrackHghUnit"
        Me.editCrackHghUnit.Size = New System.Drawing.Size(48, 21)
        Me.editCrackHghUnit.TabIndex = 37
        '
        'editCrackHghInput
        '
        Me.editCrackHghInput.Location = New System.Drawing.Point(120, 264)
        Me.editCrackHghInput.Name = "editCrackHghInput"
        Me.editCrackHghInput.Size = New System.Drawing.Size(48, 20)
        Me.editCrackHghInput.TabIndex = 36
        Me.editCrackHghInput.Text = "6"
        '
        'editCrackWidUnit
        '
        Me.editCrackWidUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCrackWidUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editCrackWidUnit.Location = New System.Drawing.Point(176, 232)
        Me.editCrackWidUnit.Name = "editCrackWidUnit"
        Me.editCrackWidUnit.Size = New System.Drawing.Size(48, 21)
        Me.editCrackWidUnit.TabIndex = 34
        '
        'editCracklenUnit
        '
        Me.editCracklenUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCracklenUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editCracklenUnit.Location = New System.Drawing.Point(176, 200)
        Me.editCracklenUnit.Name = "editCracklenUnit"
        Me.editCracklenUnit.Size = New System.Drawing.Size(48, 21)
        Me.editCracklenUnit.TabIndex = 33
        '
        'editCrackYUnit
        '
        Me.editCrackYUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCrackYUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editCrackYUnit.Location = New System.Drawing.Point(176, 168)
        Me.editCrackYUnit.Name = "editCrackYUnit"
        Me.editCrackYUnit.Size = New System.Drawing.Size(48, 21)
        Me.editCrackYUnit.TabIndex = 32
        '
        'editCrackXUnit
        '
        Me.editCrackXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCrackXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editCrackXUnit.Location = New System.Drawing.Point(176, 136)
        Me.editCrackXUnit.Name = "editCrackXUnit"
        Me.editCrackXUnit.Size = New System.Drawing.Size(48, 21)
        Me.editCrackXUnit.TabIndex = 31
        '
        'editCrackWidInput
        '
        Me.editCrackWidInput.Location = New System.Drawing.Point(120, 232)
        Me.editCrackWidInput.Name = "editCrackWidInput"
        Me.editCrackWidInput.Size = New System.Drawing.Size(48, 20)
        Me.editCrackWidInput.TabIndex = 30
        Me.editCrackWidInput.Text = "4"
        '
        'editCrackLenInput
        '
        Me.editCrackLenInput.Location = New System.Drawing.Point(120, 200)
        Me.editCrackLenInput.Name = "editCrackLenInput"
        Me.editCrackLenInput.Size = New System.Drawing.Size(48, 20)
        Me.editCrackLenInput.TabIndex = 29
        Me.editCrackLenInput.Text = "2"
        '
        'editCrackYInput
        '
        Me.editCrackYInput.Location = New System.Drawing.Point(120, 168)
        Me.editCrackYInput.Name = "editCrackYInput"
        Me.editCrackYInput.Size = New System.Drawing.Size(48, 20)
        Me.editCrackYInput.TabIndex = 28
        Me.editCrackYInput.Text = "0"
        '
        'editCrackXInput
        '
        Me.editCrackXInput.Location = New System.Drawing.Point(120, 136)
        Me.editCrackXInput.Name = "editCrackXInput"
        Me.editCrackXInput.Size = New System.Drawing.Size(48, 20)
        Me.editCrackXInput.TabIndex = 27
        Me.editCrackXInput.Text = "0"
        '
        'Label104
        '
        Me.Label104.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label104.Location = New System.Drawing.Point(8, 264)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(104, 24)
        Me.Label104.TabIndex = 26
        Me.Label104.Text = "Height  (Y)"
        '
        'Label105
        '
        Me.Label105.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label105.Location = New System.Drawing.Point(8, 232)
        Me.Label105.Name = "Label105"
        Me.Label105.Size = New System.Drawing.Size(104, 24)
        Me.Label105.TabIndex = 25
        Me.Label105.Text = "Width  (Z)"
        '
        'Label106
        '
        Me.Label106.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label106.Location = New System.Drawing.Point(8, 200)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(104, 22)
        Me.Label106.TabIndex = 24
        Me.Label106.Text = "Length  (X)"
        '
        'Label107
        '
        Me.Label107.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label107.Location = New System.Drawing.Point(8, 168)
        Me.Label107.Name = "Label107"
        Me.Label107.Size = New System.Drawing.Size(104, 24)
        Me.Label107.TabIndex = 23
        Me.Label107.Text = "Start Z"
        '
        'Label108
        '
        Me.Label108.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label108.Location = New System.Drawing.Point(8, 136)
        Me.Label108.Name = "Label108"
        Me.Label108.Size = New System.Drawing.Size(104, 24)
        Me.Label108.TabIndex = 22
        Me.Label108.Text = "Start X"
        '
        'editCrackName
        '
        Me.editCrackName.Location = New System.Drawing.Point(120, 104)
        Me.editCrackName.Name = "editCrackName"
        Me.editCrackName.Size = New System.Drawing.Size(104, 20)
        Me.editCrackName.TabIndex = 35
        Me.editCrackName.Text = "CRAC_0"
        '
        'cracType
        '
        Me.cracType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cracType.Items.AddRange(New Object() {"New"})
        Me.cracType.Location = New System.Drawing.Point(120, 72)
        Me.cracType.Name = "cracType"
        Me.cracType.Size = New System.Drawing.Size(104, 21)
        Me.cracType.TabIndex = 53
        '
        'Label109
        '
        Me.Label109.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label109.Location = New System.Drawing.Point(8, 104)
        Me.Label109.Name = "Label109"
        Me.Label109.Size = New System.Drawing.Size(104, 24)
        Me.Label109.TabIndex = 21
        Me.Label109.Text = "Name"
        '
        'Label206
        '
        Me.Label206.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label206.Location = New System.Drawing.Point(8, 72)
        Me.Label206.Name = "Label206"
        Me.Label206.Size = New System.Drawing.Size(104, 24)
        Me.Label206.TabIndex = 52
        Me.Label206.Text = "Select Model"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.cmbVaneHghUnit)
        Me.GroupBox10.Controls.Add(Me.txtVaneHgh)
        Me.GroupBox10.Controls.Add(Me.Label339)
        Me.GroupBox10.Controls.Add(Me.editcrackRemoveExt)
        Me.GroupBox10.Controls.Add(Me.editVaneCheck)
        Me.GroupBox10.Controls.Add(Me.editvanecurveflowlabel)
        Me.GroupBox10.Controls.Add(Me.editVaneCurveFlow)
        Me.GroupBox10.Location = New System.Drawing.Point(8, 319)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(216, 76)
        Me.GroupBox10.TabIndex = 43
        Me.GroupBox10.TabStop = False
        '
        'cmbVaneHghUnit
        '
        Me.cmbVaneHghUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVaneHghUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.cmbVaneHghUnit.Location = New System.Drawing.Point(161, 26)
        Me.cmbVaneHghUnit.Name = "cmbVaneHghUnit"
        Me.cmbVaneHghUnit.Size = New System.Drawing.Size(48, 21)
        Me.cmbVaneHghUnit.TabIndex = 40
        '
        'txtVaneHgh
        '
        Me.txtVaneHgh.Location = New System.Drawing.Point(105, 27)
        Me.txtVaneHgh.Name = "txtVaneHgh"
        Me.txtVaneHgh.Size = New System.Drawing.Size(48, 20)
        Me.txtVaneHgh.TabIndex = 39
        Me.txtVaneHgh.Text = "0"
        '
        'Label339
        '
        Me.Label339.Location = New System.Drawing.Point(10, 29)
        Me.Label339.Name = "Label339"
        Me.Label339.Size = New System.Drawing.Size(70, 20)
        Me.Label339.TabIndex = 38
        Me.Label339.Text = "Vane Height"
        '
        'editcrackRemoveExt
        '
        Me.editcrackRemoveExt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editcrackRemoveExt.Location = New System.Drawing.Point(8, 49)
        Me.editcrackRemoveExt.Name = "editcrackRemoveExt"
        Me.editcrackRemoveExt.Size = New System.Drawing.Size(170, 22)
        Me.editcrackRemoveExt.TabIndex = 37
        Me.editcrackRemoveExt.Text = "Remove Plenum Extension"
        '
        'editVaneCheck
        '
        Me.editVaneCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editVaneCheck.Location = New System.Drawing.Point(8, 8)
        Me.editVaneCheck.Name = "editVaneCheck"
        Me.editVaneCheck.Size = New System.Drawing.Size(110, 16)
        Me.editVaneCheck.TabIndex = 34
        Me.editVaneCheck.Text = "Turning Vane"
        '
        'editvanecurveflowlabel
        '
        Me.editvanecurveflowlabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editvanecurveflowlabel.Location = New System.Drawing.Point(8, 49)
        Me.editvanecurveflowlabel.Name = "editvanecurveflowlabel"
        Me.editvanecurveflowlabel.Size = New System.Drawing.Size(96, 20)
        Me.editvanecurveflowlabel.TabIndex = 36
        Me.editvanecurveflowlabel.Text = "Flow Direction"
        Me.editvanecurveflowlabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.editvanecurveflowlabel.Visible = False
        '
        'editVaneCurveFlow
        '
        Me.editVaneCurveFlow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editVaneCurveFlow.ItemHeight = 13
        Me.editVaneCurveFlow.Items.AddRange(New Object() {"+X", "-X", "+Z", "-Z"})
        Me.editVaneCurveFlow.Location = New System.Drawing.Point(56, 50)
        Me.editVaneCurveFlow.Name = "editVaneCurveFlow"
        Me.editVaneCurveFlow.Size = New System.Drawing.Size(96, 21)
        Me.editVaneCurveFlow.TabIndex = 35
        Me.editVaneCurveFlow.Visible = False
        '
        'inOutSpecBttn
        '
        Me.inOutSpecBttn.Location = New System.Drawing.Point(8, 293)
        Me.inOutSpecBttn.Name = "inOutSpecBttn"
        Me.inOutSpecBttn.Size = New System.Drawing.Size(216, 24)
        Me.inOutSpecBttn.TabIndex = 51
        Me.inOutSpecBttn.Text = "Return/Supply Dimensions"
        '
        'cracDeletefromLib
        '
        Me.cracDeletefromLib.Location = New System.Drawing.Point(120, 398)
        Me.cracDeletefromLib.Name = "cracDeletefromLib"
        Me.cracDeletefromLib.Size = New System.Drawing.Size(104, 24)
        Me.cracDeletefromLib.TabIndex = 55
        Me.cracDeletefromLib.Text = "Delete from Lib"
        '
        'cracAddtoLib
        '
        Me.cracAddtoLib.Location = New System.Drawing.Point(8, 398)
        Me.cracAddtoLib.Name = "cracAddtoLib"
        Me.cracAddtoLib.Size = New System.Drawing.Size(104, 24)
        Me.cracAddtoLib.TabIndex = 54
        Me.cracAddtoLib.Text = "Add to Lib"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.editCrackCoilStatus)
        Me.GroupBox6.Controls.Add(Me.editCrackStat)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 421)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(216, 60)
        Me.GroupBox6.TabIndex = 42
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Status"
        '
        'editCrackCoilStatus
        '
        Me.editCrackCoilStatus.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editCrackCoilStatus.Checked = True
        Me.editCrackCoilStatus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editCrackCoilStatus.Location = New System.Drawing.Point(8, 40)
        Me.editCrackCoilStatus.Name = "editCrackCoilStatus"
        Me.editCrackCoilStatus.Size = New System.Drawing.Size(104, 16)
        Me.editCrackCoilStatus.TabIndex = 44
        Me.editCrackCoilStatus.Text = "Coil:    ON"
        '
        'editCrackStat
        '
        Me.editCrackStat.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editCrackStat.Checked = True
        Me.editCrackStat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editCrackStat.Location = New System.Drawing.Point(8, 16)
        Me.editCrackStat.Name = "editCrackStat"
        Me.editCrackStat.Size = New System.Drawing.Size(104, 16)
        Me.editCrackStat.TabIndex = 2
        Me.editCrackStat.Text = "Fan:   ON"
        '
        'editCrackStatus
        '
        Me.editCrackStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCrackStatus.Items.AddRange(New Object() {"ON", "OFF"})
        Me.editCrackStatus.Location = New System.Drawing.Point(120, 400)
        Me.editCrackStatus.Name = "editCrackStatus"
        Me.editCrackStatus.Size = New System.Drawing.Size(104, 21)
        Me.editCrackStatus.TabIndex = 41
        '
        'Label112
        '
        Me.Label112.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label112.Location = New System.Drawing.Point(8, 400)
        Me.Label112.Name = "Label112"
        Me.Label112.Size = New System.Drawing.Size(104, 24)
        Me.Label112.TabIndex = 40
        Me.Label112.Text = "CRAC Status"
        '
        'editfrontflow
        '
        Me.editfrontflow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editfrontflow.Location = New System.Drawing.Point(16, 457)
        Me.editfrontflow.Name = "editfrontflow"
        Me.editfrontflow.Size = New System.Drawing.Size(96, 24)
        Me.editfrontflow.TabIndex = 62
        Me.editfrontflow.Text = "Flow Direction"
        Me.editfrontflow.Visible = False
        '
        'editfrontflowdir
        '
        Me.editfrontflowdir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editfrontflowdir.Items.AddRange(New Object() {"+X", "-X", "+Z", "-Z"})
        Me.editfrontflowdir.Location = New System.Drawing.Point(120, 457)
        Me.editfrontflowdir.Name = "editfrontflowdir"
        Me.editfrontflowdir.Size = New System.Drawing.Size(96, 21)
        Me.editfrontflowdir.TabIndex = 63
        Me.editfrontflowdir.Visible = False
        '
        'editCrackFlow
        '
        Me.editCrackFlow.Controls.Add(Me.editCrackairflowInput)
        Me.editCrackFlow.Controls.Add(Me.editCrackairflowUnit)
        Me.editCrackFlow.Controls.Add(Me.editthermoPanel)
        Me.editCrackFlow.Controls.Add(Me.GroupBox8)
        Me.editCrackFlow.Controls.Add(Me.Label113)
        Me.editCrackFlow.Controls.Add(Me.editdummycrackname)
        Me.editCrackFlow.Controls.Add(Me.Label129)
        Me.editCrackFlow.Location = New System.Drawing.Point(4, 22)
        Me.editCrackFlow.Name = "editCrackFlow"
        Me.editCrackFlow.Size = New System.Drawing.Size(232, 486)
        Me.editCrackFlow.TabIndex = 1
        Me.editCrackFlow.Text = "Specifications"
        Me.editCrackFlow.Visible = False
        '
        'editCrackairflowInput
        '
        Me.editCrackairflowInput.Location = New System.Drawing.Point(112, 16)
        Me.editCrackairflowInput.Name = "editCrackairflowInput"
        Me.editCrackairflowInput.Size = New System.Drawing.Size(56, 20)
        Me.editCrackairflowInput.TabIndex = 41
        Me.editCrackairflowInput.Text = "3200"
        '
        'editCrackairflowUnit
        '
        Me.editCrackairflowUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCrackairflowUnit.Items.AddRange(New Object() {"CFM", "m3/sec"})
        Me.editCrackairflowUnit.Location = New System.Drawing.Point(176, 16)
        Me.editCrackairflowUnit.Name = "editCrackairflowUnit"
        Me.editCrackairflowUnit.Size = New System.Drawing.Size(48, 21)
        Me.editCrackairflowUnit.TabIndex = 42
        '
        'editthermoPanel
        '
        Me.editthermoPanel.Controls.Add(Me.editthermotempUnit)
        Me.editthermoPanel.Controls.Add(Me.editthermotemp)
        Me.editthermoPanel.Controls.Add(Me.Label204)
        Me.editthermoPanel.Location = New System.Drawing.Point(0, 200)
        Me.editthermoPanel.Name = "editthermoPanel"
        Me.editthermoPanel.Size = New System.Drawing.Size(232, 72)
        Me.editthermoPanel.TabIndex = 49
        Me.editthermoPanel.TabStop = False
        Me.editthermoPanel.Visible = False
        '
        'editthermotempUnit
        '
        Me.editthermotempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editthermotempUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editthermotempUnit.Location = New System.Drawing.Point(136, 38)
        Me.editthermotempUnit.Name = "editthermotempUnit"
        Me.editthermotempUnit.Size = New System.Drawing.Size(80, 21)
        Me.editthermotempUnit.TabIndex = 46
        '
        'editthermotemp
        '
        Me.editthermotemp.Location = New System.Drawing.Point(16, 38)
        Me.editthermotemp.Name = "editthermotemp"
        Me.editthermotemp.Size = New System.Drawing.Size(96, 20)
        Me.editthermotemp.TabIndex = 45
        Me.editthermotemp.Text = "75"
        '
        'Label204
        '
        Me.Label204.Location = New System.Drawing.Point(16, 14)
        Me.Label204.Name = "Label204"
        Me.Label204.Size = New System.Drawing.Size(200, 16)
        Me.Label204.TabIndex = 44
        Me.Label204.Text = "Thermostat Setting"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label179)
        Me.GroupBox8.Controls.Add(Me.editCrackCCspec)
        Me.GroupBox8.Controls.Add(Me.editCracPerform)
        Me.GroupBox8.Controls.Add(Me.editCrackTempDropPanel)
        Me.GroupBox8.Controls.Add(Me.editCrackSupTempPanel)
        Me.GroupBox8.Controls.Add(Me.editCrackHeatRejecPanel)
        Me.GroupBox8.Location = New System.Drawing.Point(0, 48)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(232, 144)
        Me.GroupBox8.TabIndex = 48
        Me.GroupBox8.TabStop = False
        '
        'Label179
        '
        Me.Label179.Location = New System.Drawing.Point(16, 16)
        Me.Label179.Name = "Label179"
        Me.Label179.Size = New System.Drawing.Size(200, 24)
        Me.Label179.TabIndex = 50
        Me.Label179.Text = "Cooling Specifications"
        '
        'editCrackCCspec
        '
        Me.editCrackCCspec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCrackCCspec.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.editCrackCCspec.ItemHeight = 15
        Me.editCrackCCspec.Items.AddRange(New Object() {"Cooling Capacity", "Temperature Drop", "Performance Data", "Supply Temperature"})
        Me.editCrackCCspec.Location = New System.Drawing.Point(8, 40)
        Me.editCrackCCspec.Name = "editCrackCCspec"
        Me.editCrackCCspec.Size = New System.Drawing.Size(216, 23)
        Me.editCrackCCspec.TabIndex = 45
        '
        'editCracPerform
        '
        Me.editCracPerform.Controls.Add(Me.editCrackPerformBttn)
        Me.editCracPerform.Location = New System.Drawing.Point(8, 72)
        Me.editCracPerform.Name = "editCracPerform"
        Me.editCracPerform.Size = New System.Drawing.Size(216, 64)
        Me.editCracPerform.TabIndex = 51
        Me.editCracPerform.Visible = False
        '
        'editCrackPerformBttn
        '
        Me.editCrackPerformBttn.Location = New System.Drawing.Point(8, 16)
        Me.editCrackPerformBttn.Name = "editCrackPerformBttn"
        Me.editCrackPerformBttn.Size = New System.Drawing.Size(200, 24)
        Me.editCrackPerformBttn.TabIndex = 0
        Me.editCrackPerformBttn.Text = "Performance Data"
        '
        'editCrackTempDropPanel
        '
        Me.editCrackTempDropPanel.Controls.Add(Me.editCrackTempDropUnit)
        Me.editCrackTempDropPanel.Controls.Add(Me.editCrackTempDropInput)
        Me.editCrackTempDropPanel.Controls.Add(Me.Label115)
        Me.editCrackTempDropPanel.Location = New System.Drawing.Point(8, 72)
        Me.editCrackTempDropPanel.Name = "editCrackTempDropPanel"
        Me.editCrackTempDropPanel.Size = New System.Drawing.Size(216, 64)
        Me.editCrackTempDropPanel.TabIndex = 47
        Me.editCrackTempDropPanel.Visible = False
        '
        'editCrackTempDropUnit
        '
        Me.editCrackTempDropUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCrackTempDropUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editCrackTempDropUnit.Location = New System.Drawing.Point(120, 32)
        Me.editCrackTempDropUnit.Name = "editCrackTempDropUnit"
        Me.editCrackTempDropUnit.Size = New System.Drawing.Size(88, 21)
        Me.editCrackTempDropUnit.TabIndex = 43
        '
        'editCrackTempDropInput
        '
        Me.editCrackTempDropInput.Location = New System.Drawing.Point(8, 32)
        Me.editCrackTempDropInput.Name = "editCrackTempDropInput"
        Me.editCrackTempDropInput.Size = New System.Drawing.Size(88, 20)
        Me.editCrackTempDropInput.TabIndex = 42
        Me.editCrackTempDropInput.Text = "20"
        '
        'Label115
        '
        Me.Label115.Location = New System.Drawing.Point(8, 8)
        Me.Label115.Name = "Label115"
        Me.Label115.Size = New System.Drawing.Size(200, 16)
        Me.Label115.TabIndex = 41
        Me.Label115.Text = "Temperature Drop"
        '
        'editCrackSupTempPanel
        '
        Me.editCrackSupTempPanel.Controls.Add(Me.editCrackSupTempUnit)
        Me.editCrackSupTempPanel.Controls.Add(Me.editCrackSupTempInput)
        Me.editCrackSupTempPanel.Controls.Add(Me.Label114)
        Me.editCrackSupTempPanel.Location = New System.Drawing.Point(8, 72)
        Me.editCrackSupTempPanel.Name = "editCrackSupTempPanel"
        Me.editCrackSupTempPanel.Size = New System.Drawing.Size(216, 64)
        Me.editCrackSupTempPanel.TabIndex = 49
        '
        'editCrackSupTempUnit
        '
        Me.editCrackSupTempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCrackSupTempUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.editCrackSupTempUnit.Location = New System.Drawing.Point(120, 32)
        Me.editCrackSupTempUnit.Name = "editCrackSupTempUnit"
        Me.editCrackSupTempUnit.Size = New System.Drawing.Size(88, 21)
        Me.editCrackSupTempUnit.TabIndex = 43
        '
        'editCrackSupTempInput
        '
        Me.editCrackSupTempInput.Location = New System.Drawing.Point(8, 32)
        Me.editCrackSupTempInput.Name = "editCrackSupTempInput"
        Me.editCrackSupTempInput.Size = New System.Drawing.Size(88, 20)
        Me.editCrackSupTempInput.TabIndex = 42
        Me.editCrackSupTempInput.Text = "60"
        '
        'Label114
        '
        Me.Label114.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label114.Location = New System.Drawing.Point(8, 8)
        Me.Label114.Name = "Label114"
        Me.Label114.Size = New System.Drawing.Size(200, 16)
        Me.Label114.TabIndex = 41
        Me.Label114.Text = "Supply Temperature"
        '
        'editCrackHeatRejecPanel
        '
        Me.editCrackHeatRejecPanel.Controls.Add(Me.Label111)
        Me.editCrackHeatRejecPanel.Controls.Add(Me.editCrackHeatRejecInput)
        Me.editCrackHeatRejecPanel.Controls.Add(Me.editCrackHeatRejecUnit)
        Me.editCrackHeatRejecPanel.Location = New System.Drawing.Point(8, 72)
        Me.editCrackHeatRejecPanel.Name = "editCrackHeatRejecPanel"
        Me.editCrackHeatRejecPanel.Size = New System.Drawing.Size(216, 64)
        Me.editCrackHeatRejecPanel.TabIndex = 48
        '
        'Label111
        '
        Me.Label111.Location = New System.Drawing.Point(8, 8)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(200, 16)
        Me.Label111.TabIndex = 41
        Me.Label111.Text = "Cooling Capacity"
        '
        'editCrackHeatRejecInput
        '
        Me.editCrackHeatRejecInput.Location = New System.Drawing.Point(8, 32)
        Me.editCrackHeatRejecInput.Name = "editCrackHeatRejecInput"
        Me.editCrackHeatRejecInput.Size = New System.Drawing.Size(96, 20)
        Me.editCrackHeatRejecInput.TabIndex = 42
        Me.editCrackHeatRejecInput.Text = "20"
        '
        'editCrackHeatRejecUnit
        '
        Me.editCrackHeatRejecUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCrackHeatRejecUnit.Items.AddRange(New Object() {"kW", "W", "lbf-ft/sec", "hp", "Btu/h", "erg/s", "Ton"})
        Me.editCrackHeatRejecUnit.Location = New System.Drawing.Point(128, 32)
        Me.editCrackHeatRejecUnit.Name = "editCrackHeatRejecUnit"
        Me.editCrackHeatRejecUnit.Size = New System.Drawing.Size(80, 21)
        Me.editCrackHeatRejecUnit.TabIndex = 43
        '
        'Label113
        '
        Me.Label113.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label113.Location = New System.Drawing.Point(8, 16)
        Me.Label113.Name = "Label113"
        Me.Label113.Size = New System.Drawing.Size(96, 24)
        Me.Label113.TabIndex = 40
        Me.Label113.Text = "Air Flow Rate"
        '
        'editdummycrackname
        '
        Me.editdummycrackname.Location = New System.Drawing.Point(112, 16)
        Me.editdummycrackname.Name = "editdummycrackname"
        Me.editdummycrackname.Size = New System.Drawing.Size(112, 20)
        Me.editdummycrackname.TabIndex = 37
        Me.editdummycrackname.Text = "CRAC_0"
        Me.editdummycrackname.Visible = False
        '
        'Label129
        '
        Me.Label129.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label129.Location = New System.Drawing.Point(8, 16)
        Me.Label129.Name = "Label129"
        Me.Label129.Size = New System.Drawing.Size(96, 24)
        Me.Label129.TabIndex = 36
        Me.Label129.Text = "Name"
        '
        'editCrackDisplay
        '
        Me.editCrackDisplay.Controls.Add(Me.Panel22)
        Me.editCrackDisplay.Controls.Add(Me.Panel23)
        Me.editCrackDisplay.Controls.Add(Me.editCrackColor)
        Me.editCrackDisplay.Controls.Add(Me.Label329)
        Me.editCrackDisplay.Location = New System.Drawing.Point(4, 22)
        Me.editCrackDisplay.Name = "editCrackDisplay"
        Me.editCrackDisplay.Size = New System.Drawing.Size(232, 486)
        Me.editCrackDisplay.TabIndex = 2
        Me.editCrackDisplay.Text = "Display"
        Me.editCrackDisplay.Visible = False
        '
        'Panel22
        '
        Me.Panel22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel22.Controls.Add(Me.editCrackVisible)
        Me.Panel22.Location = New System.Drawing.Point(8, 136)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(216, 40)
        Me.Panel22.TabIndex = 19
        Me.Panel22.Visible = False
        '
        'editCrackVisible
        '
        Me.editCrackVisible.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editCrackVisible.Checked = True
        Me.editCrackVisible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editCrackVisible.Location = New System.Drawing.Point(32, 8)
        Me.editCrackVisible.Name = "editCrackVisible"
        Me.editCrackVisible.Size = New System.Drawing.Size(144, 24)
        Me.editCrackVisible.TabIndex = 3
        Me.editCrackVisible.Text = "Object Visibility"
        '
        'Panel23
        '
        Me.Panel23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel23.Controls.Add(Me.editCrackFill)
        Me.Panel23.Location = New System.Drawing.Point(8, 80)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(216, 40)
        Me.Panel23.TabIndex = 18
        Me.Panel23.Visible = False
        '
        'editCrackFill
        '
        Me.editCrackFill.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editCrackFill.Checked = True
        Me.editCrackFill.CheckState = System.Windows.Forms.CheckState.Checked
        Me.editCrackFill.Location = New System.Drawing.Point(32, 8)
        Me.editCrackFill.Name = "editCrackFill"
        Me.editCrackFill.Size = New System.Drawing.Size(144, 24)
        Me.editCrackFill.TabIndex = 3
        Me.editCrackFill.Text = "Fill Object with Color"
        '
        'editCrackColor
        '
        Me.editCrackColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.editCrackColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editCrackColor.Location = New System.Drawing.Point(176, 24)
        Me.editCrackColor.Name = "editCrackColor"
        Me.editCrackColor.Size = New System.Drawing.Size(48, 32)
        Me.editCrackColor.TabIndex = 17
        '
        'Label329
        '
        Me.Label329.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label329.Location = New System.Drawing.Point(8, 24)
        Me.Label329.Name = "Label329"
        Me.Label329.Size = New System.Drawing.Size(160, 32)
        Me.Label329.TabIndex = 16
        Me.Label329.Text = "Select color by clicking on the color icon at right"
        Me.Label329.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'editblockTabControl
        '
        Me.editblockTabControl.Controls.Add(Me.editblockGeometry)
        Me.editblockTabControl.Controls.Add(Me.editblockFlow)
        Me.editblockTabControl.Controls.Add(Me.editBlockDisplay)
        Me.editblockTabControl.Location = New System.Drawing.Point(-1, 111)
        Me.editblockTabControl.Name = "editblockTabControl"
        Me.editblockTabControl.SelectedIndex = 0
        Me.editblockTabControl.Size = New System.Drawing.Size(240, 512)
        Me.editblockTabControl.TabIndex = 18
        Me.editblockTabControl.Visible = False
        '
        'editblockGeometry
        '
        Me.editblockGeometry.Controls.Add(Me.cmbBlocklocNonRaised)
        Me.editblockGeometry.Controls.Add(Me.guideMeBlock)
        Me.editblockGeometry.Controls.Add(Me.editBlockType)
        Me.editblockGeometry.Controls.Add(Me.Label145)
        Me.editblockGeometry.Controls.Add(Me.Label76)
        Me.editblockGeometry.Controls.Add(Me.editBlockName)
        Me.editblockGeometry.Controls.Add(Me.Label82)
        Me.editblockGeometry.Controls.Add(Me.editblocklocnew2)
        Me.editblockGeometry.Controls.Add(Me.editblocklocnew)
        Me.editblockGeometry.Controls.Add(Me.editBlockLocation)
        Me.editblockGeometry.Controls.Add(Me.editBlockCylPanel)
        Me.editblockGeometry.Controls.Add(Me.polyPanel)
        Me.editblockGeometry.Controls.Add(Me.editblockCubPanel)
        Me.editblockGeometry.Location = New System.Drawing.Point(4, 22)
        Me.editblockGeometry.Name = "editblockGeometry"
        Me.editblockGeometry.Size = New System.Drawing.Size(232, 486)
        Me.editblockGeometry.TabIndex = 0
        Me.editblockGeometry.Text = "Geometry"
        '
        'cmbBlocklocNonRaised
        '
        Me.cmbBlocklocNonRaised.FormattingEnabled = True
        Me.cmbBlocklocNonRaised.Items.AddRange(New Object() {"In Room", "PDU", "Cable Tray-OH", "Column", "Beam"})
        Me.cmbBlocklocNonRaised.Location = New System.Drawing.Point(119, 49)
        Me.cmbBlocklocNonRaised.Name = "cmbBlocklocNonRaised"
        Me.cmbBlocklocNonRaised.Size = New System.Drawing.Size(105, 21)
        Me.cmbBlocklocNonRaised.TabIndex = 108
        Me.cmbBlocklocNonRaised.Visible = False
        '
        'guideMeBlock
        '
        Me.guideMeBlock.BackColor = System.Drawing.SystemColors.Info
        Me.guideMeBlock.Location = New System.Drawing.Point(8, 360)
        Me.guideMeBlock.Name = "guideMeBlock"
        Me.guideMeBlock.Size = New System.Drawing.Size(96, 24)
        Me.guideMeBlock.TabIndex = 138
        Me.guideMeBlock.Text = "Guide Me"
        Me.guideMeBlock.UseVisualStyleBackColor = False
        '
        'editBlockType
        '
        Me.editBlockType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockType.ItemHeight = 13
        Me.editBlockType.Items.AddRange(New Object() {"Rectangular", "Cylindrical", "Polygonal"})
        Me.editBlockType.Location = New System.Drawing.Point(120, 82)
        Me.editBlockType.Name = "editBlockType"
        Me.editBlockType.Size = New System.Drawing.Size(104, 21)
        Me.editBlockType.TabIndex = 45
        '
        'Label145
        '
        Me.Label145.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label145.Location = New System.Drawing.Point(8, 82)
        Me.Label145.Name = "Label145"
        Me.Label145.Size = New System.Drawing.Size(96, 24)
        Me.Label145.TabIndex = 58
        Me.Label145.Text = "Block Shape"
        '
        'Label76
        '
        Me.Label76.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label76.Location = New System.Drawing.Point(8, 49)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(96, 24)
        Me.Label76.TabIndex = 53
        Me.Label76.Text = "Block Location"
        '
        'editBlockName
        '
        Me.editBlockName.Location = New System.Drawing.Point(120, 16)
        Me.editBlockName.Name = "editBlockName"
        Me.editBlockName.Size = New System.Drawing.Size(104, 20)
        Me.editBlockName.TabIndex = 43
        Me.editBlockName.Text = "Block-0"
        '
        'Label82
        '
        Me.Label82.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label82.Location = New System.Drawing.Point(8, 16)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(96, 24)
        Me.Label82.TabIndex = 36
        Me.Label82.Text = "Block Name"
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'editblocklocnew2
        '
        Me.editblocklocnew2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editblocklocnew2.ItemHeight = 13
        Me.editblocklocnew2.Items.AddRange(New Object() {"In Room", "In Plenum", "PDU", "Pipe", "Cable Tray-UF", "Cable Tray-OH", "Column", "Beam"})
        Me.editblocklocnew2.Location = New System.Drawing.Point(120, 49)
        Me.editblocklocnew2.Name = "editblocklocnew2"
        Me.editblocklocnew2.Size = New System.Drawing.Size(104, 21)
        Me.editblocklocnew2.TabIndex = 44
        '
        'editblocklocnew
        '
        Me.editblocklocnew.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editblocklocnew.ItemHeight = 13
        Me.editblocklocnew.Items.AddRange(New Object() {"In Room", "In Plenum", "Column", "PDU", "Pipe", "Cable Tray-UF", "Cable Tray-OH", "Beam"})
        Me.editblocklocnew.Location = New System.Drawing.Point(120, 49)
        Me.editblocklocnew.Name = "editblocklocnew"
        Me.editblocklocnew.Size = New System.Drawing.Size(104, 21)
        Me.editblocklocnew.TabIndex = 66
        Me.editblocklocnew.Visible = False
        '
        'editBlockLocation
        '
        Me.editBlockLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editBlockLocation.ItemHeight = 13
        Me.editBlockLocation.Items.AddRange(New Object() {"In Room", "In Plenum", "Column", "PDU"})
        Me.editBlockLocation.Location = New System.Drawing.Point(120, 49)
        Me.editBlockLocation.Name = "editBlockLocation"
        Me.editBlockLocation.Size = New System.Drawing.Size(104, 21)
        Me.editBlockLocation.TabIndex = 57
        Me.editBlockLocation.Visible = False
        '
        'editBlockCylPanel
        '
        Me.editBlockCylPanel.Controls.Add(Me.Label209)
        Me.editBlockCylPanel.Controls.Add(Me.editblockplane)
        Me.editBlockCylPanel.Controls.Add(Me.editVertCyl)
        Me.editBlockCylPanel.Controls.Add(Me.editHorzCyl)
        Me.editBlockCylPanel.Controls.Add(Me.editcylyzpanel)
        Me.editBlockCylPanel.Controls.Add(Me.editcylxypanel)
        Me.editBlockCylPanel.Controls.Add(Me.editcyVertPanel)
        Me.editBlockCylPanel.Location = New System.Drawing.Point(0, 112)
        Me.editBlockCylPanel.Name = "editBlockCylPanel"
        Me.editBlockCylPanel.Size = New System.Drawing.Size(232, 240)
        Me.editBlockCylPanel.TabIndex = 63
        Me.editBlockCylPanel.Visible = False
        '
        'Label209
        '
        Me.Label209.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label209.Location = New System.Drawing.Point(8, 40)
        Me.Label209.Name = "Label209"
        Me.Label209.Size = New System.Drawing.Size(96, 24)
        Me.Label209.TabIndex = 0
        Me.Label209.Text = "Plane"
        '
        'editblockplane
        '
        Me.editblockplane.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editblockplane.Items.AddRange(New Object() {"x-y", "z-y"})
        Me.editblockplane.Location = New System.Drawing.Point(120, 40)
        Me.editblockplane.Name = "editblockplane"
        Me.editblockplane.Size = New System.Drawing.Size(104, 21)
        Me.editblockplane.TabIndex = 61
        '
        'editVertCyl
        '
        Me.editVertCyl.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editVertCyl.Checked = True
        Me.editVertCyl.Location = New System.Drawing.Point(16, 8)
        Me.editVertCyl.Name = "editVertCyl"
        Me.editVertCyl.Size = New System.Drawing.Size(80, 16)
        Me.editVertCyl.TabIndex = 59
        Me.editVertCyl.TabStop = True
        Me.editVertCyl.Text = "Vertical"
        '
        'editHorzCyl
        '
        Me.editHorzCyl.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.editHorzCyl.Location = New System.Drawing.Point(128, 8)
        Me.editHorzCyl.Name = "editHorzCyl"
        Me.editHorzCyl.Size = New System.Drawing.Size(80, 16)
        Me.editHorzCyl.TabIndex = 60
        Me.editHorzCyl.Text = "Horizontal"
        '
        'editcylyzpanel
        '
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplaneyinputNew)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplanerinputNew)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplaneyunit)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplaneyinput)
        Me.editcylyzpanel.Controls.Add(Me.Label215)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplanerunit)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplanerinput)
        Me.editcylyzpanel.Controls.Add(Me.Label216)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplanezunit)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplanezinput)
        Me.editcylyzpanel.Controls.Add(Me.Label217)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplanexunit)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplanexinput)
        Me.editcylyzpanel.Controls.Add(Me.Label218)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplanehunit)
        Me.editcylyzpanel.Controls.Add(Me.editcylyzplanehinput)
        Me.editcylyzpanel.Controls.Add(Me.Label219)
        Me.editcylyzpanel.Location = New System.Drawing.Point(0, 72)
        Me.editcylyzpanel.Name = "editcylyzpanel"
        Me.editcylyzpanel.Size = New System.Drawing.Size(232, 168)
        Me.editcylyzpanel.TabIndex = 0
        '
        'editcylyzplaneyinputNew
        '
        Me.editcylyzplaneyinputNew.Location = New System.Drawing.Point(120, 40)
        Me.editcylyzplaneyinputNew.Name = "editcylyzplaneyinputNew"
        Me.editcylyzplaneyinputNew.Size = New System.Drawing.Size(48, 20)
        Me.editcylyzplaneyinputNew.TabIndex = 110
        Me.editcylyzplaneyinputNew.Text = "2"
        '
        'editcylyzplanerinputNew
        '
        Me.editcylyzplanerinputNew.Location = New System.Drawing.Point(120, 8)
        Me.editcylyzplanerinputNew.Name = "editcylyzplanerinputNew"
        Me.editcylyzplanerinputNew.Size = New System.Drawing.Size(48, 20)
    End Sub

End Class
