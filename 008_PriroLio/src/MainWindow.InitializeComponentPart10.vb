#Region "Imports Statements"
Imports System.Data.OleDb
Imports System
Imports System.Diagnostics
Imports System.Security.Cryptography
Imports Microsoft.Win32.Registry
Imports System.Data.Odbc
Imports System.Net.Mail
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.DataTable
Imports PriroLio.Validations
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math
#End Region
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart10()
        Me.Label231.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.editCableTabcontrol.Controls.Add(Me.editcableGeometry)
        Me.editCableTabcontrol.Controls.Add(Me.editcableFlow)
        Me.editCableTabcontrol.Controls.Add(Me.editcableDisplay)
        Me.editCableTabcontrol.Location = New System.Drawing.Point(0, 112)
        Me.editCableTabcontrol.Name = "editCableTabcontrol"
        Me.editCableTabcontrol.SelectedIndex = 0
        Me.editCableTabcontrol.Size = New System.Drawing.Size(240, 512)
        Me.editCableTabcontrol.TabIndex = 25
        Me.editCableTabcontrol.Visible = False
        '
        'editcableGeometry
        '
        Me.editcableGeometry.Controls.Add(Me.editCableWidunit)
        Me.editcableGeometry.Controls.Add(Me.editCableWid)
        Me.editcableGeometry.Controls.Add(Me.editCableLen)
        Me.editcableGeometry.Controls.Add(Me.Label180)
        Me.editcableGeometry.Controls.Add(Me.Label181)
        Me.editcableGeometry.Controls.Add(Me.editCableLenunit)
        Me.editcableGeometry.Controls.Add(Me.editCableName)
        Me.editcableGeometry.Controls.Add(Me.editCableZUnit)
        Me.editcableGeometry.Controls.Add(Me.editCableZDist)
        Me.editcableGeometry.Controls.Add(Me.editCableXDist)
        Me.editcableGeometry.Controls.Add(Me.Label182)
        Me.editcableGeometry.Controls.Add(Me.Label183)
        Me.editcableGeometry.Controls.Add(Me.editCableXUnit)
        Me.editcableGeometry.Controls.Add(Me.Label184)
        Me.editcableGeometry.Location = New System.Drawing.Point(4, 22)
        Me.editcableGeometry.Name = "editcableGeometry"
        Me.editcableGeometry.Size = New System.Drawing.Size(232, 486)
        Me.editcableGeometry.TabIndex = 0
        Me.editcableGeometry.Text = "Geometry"
        '
        'editCableWidunit
        '
        Me.editCableWidunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCableWidunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editCableWidunit.Location = New System.Drawing.Point(168, 176)
        Me.editCableWidunit.Name = "editCableWidunit"
        Me.editCableWidunit.Size = New System.Drawing.Size(56, 21)
        Me.editCableWidunit.TabIndex = 50
        '
        'editCableWid
        '
        Me.editCableWid.Location = New System.Drawing.Point(112, 176)
        Me.editCableWid.Name = "editCableWid"
        Me.editCableWid.Size = New System.Drawing.Size(48, 20)
        Me.editCableWid.TabIndex = 49
        Me.editCableWid.Text = "1"
        '
        'editCableLen
        '
        Me.editCableLen.Location = New System.Drawing.Point(112, 136)
        Me.editCableLen.Name = "editCableLen"
        Me.editCableLen.Size = New System.Drawing.Size(48, 20)
        Me.editCableLen.TabIndex = 47
        Me.editCableLen.Text = "1"
        '
        'Label180
        '
        Me.Label180.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label180.Location = New System.Drawing.Point(8, 176)
        Me.Label180.Name = "Label180"
        Me.Label180.Size = New System.Drawing.Size(88, 24)
        Me.Label180.TabIndex = 45
        Me.Label180.Text = "Width  (Z)"
        '
        'Label181
        '
        Me.Label181.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label181.Location = New System.Drawing.Point(8, 136)
        Me.Label181.Name = "Label181"
        Me.Label181.Size = New System.Drawing.Size(88, 24)
        Me.Label181.TabIndex = 44
        Me.Label181.Text = "Length  (X)"
        '
        'editCableLenunit
        '
        Me.editCableLenunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCableLenunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editCableLenunit.Location = New System.Drawing.Point(168, 136)
        Me.editCableLenunit.Name = "editCableLenunit"
        Me.editCableLenunit.Size = New System.Drawing.Size(56, 21)
        Me.editCableLenunit.TabIndex = 48
        '
        'editCableName
        '
        Me.editCableName.Location = New System.Drawing.Point(112, 16)
        Me.editCableName.Name = "editCableName"
        Me.editCableName.Size = New System.Drawing.Size(112, 20)
        Me.editCableName.TabIndex = 42
        Me.editCableName.Text = "Cable-0"
        '
        'editCableZUnit
        '
        Me.editCableZUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCableZUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editCableZUnit.Location = New System.Drawing.Point(168, 96)
        Me.editCableZUnit.Name = "editCableZUnit"
        Me.editCableZUnit.Size = New System.Drawing.Size(56, 21)
        Me.editCableZUnit.TabIndex = 46
        '
        'editCableZDist
        '
        Me.editCableZDist.Location = New System.Drawing.Point(112, 96)
        Me.editCableZDist.Name = "editCableZDist"
        Me.editCableZDist.Size = New System.Drawing.Size(48, 20)
        Me.editCableZDist.TabIndex = 45
        Me.editCableZDist.Text = "0"
        '
        'editCableXDist
        '
        Me.editCableXDist.Location = New System.Drawing.Point(112, 56)
        Me.editCableXDist.Name = "editCableXDist"
        Me.editCableXDist.Size = New System.Drawing.Size(48, 20)
        Me.editCableXDist.TabIndex = 43
        Me.editCableXDist.Text = "0"
        '
        'Label182
        '
        Me.Label182.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label182.Location = New System.Drawing.Point(8, 96)
        Me.Label182.Name = "Label182"
        Me.Label182.Size = New System.Drawing.Size(88, 24)
        Me.Label182.TabIndex = 38
        Me.Label182.Text = "Start Z"
        '
        'Label183
        '
        Me.Label183.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label183.Location = New System.Drawing.Point(8, 56)
        Me.Label183.Name = "Label183"
        Me.Label183.Size = New System.Drawing.Size(88, 24)
        Me.Label183.TabIndex = 37
        Me.Label183.Text = "Start X"
        '
        'editCableXUnit
        '
        Me.editCableXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCableXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.editCableXUnit.Location = New System.Drawing.Point(168, 56)
        Me.editCableXUnit.Name = "editCableXUnit"
        Me.editCableXUnit.Size = New System.Drawing.Size(56, 21)
        Me.editCableXUnit.TabIndex = 44
        '
        'Label184
        '
        Me.Label184.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label184.Location = New System.Drawing.Point(8, 16)
        Me.Label184.Name = "Label184"
        Me.Label184.Size = New System.Drawing.Size(88, 24)
        Me.Label184.TabIndex = 33
        Me.Label184.Text = "Cable Name"
        '
        'editcableFlow
        '
        Me.editcableFlow.Controls.Add(Me.editCableOpen)
        Me.editcableFlow.Controls.Add(Me.Label185)
        Me.editcableFlow.Controls.Add(Me.editCableOpenunit)
        Me.editcableFlow.Controls.Add(Me.Label194)
        Me.editcableFlow.Controls.Add(Me.dummyCableName)
        Me.editcableFlow.Location = New System.Drawing.Point(4, 22)
        Me.editcableFlow.Name = "editcableFlow"
        Me.editcableFlow.Size = New System.Drawing.Size(232, 486)
        Me.editcableFlow.TabIndex = 1
        Me.editcableFlow.Text = "Specifications"
        Me.editcableFlow.Visible = False
        '
        'editCableOpen
        '
        Me.editCableOpen.Location = New System.Drawing.Point(136, 16)
        Me.editCableOpen.Name = "editCableOpen"
        Me.editCableOpen.Size = New System.Drawing.Size(88, 20)
        Me.editCableOpen.TabIndex = 46
        Me.editCableOpen.Text = "40"
        '
        'Label185
        '
        Me.Label185.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label185.Location = New System.Drawing.Point(8, 16)
        Me.Label185.Name = "Label185"
        Me.Label185.Size = New System.Drawing.Size(104, 24)
        Me.Label185.TabIndex = 45
        Me.Label185.Text = "% Open Area"
        '
        'editCableOpenunit
        '
        Me.editCableOpenunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editCableOpenunit.Items.AddRange(New Object() {"%"})
        Me.editCableOpenunit.Location = New System.Drawing.Point(160, 16)
        Me.editCableOpenunit.Name = "editCableOpenunit"
        Me.editCableOpenunit.Size = New System.Drawing.Size(64, 21)
        Me.editCableOpenunit.TabIndex = 47
        Me.editCableOpenunit.Visible = False
        '
        'Label194
        '
        Me.Label194.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label194.Location = New System.Drawing.Point(8, 16)
        Me.Label194.Name = "Label194"
        Me.Label194.Size = New System.Drawing.Size(104, 24)
        Me.Label194.TabIndex = 48
        Me.Label194.Text = "Cable Name"
        '
        'dummyCableName
        '
        Me.dummyCableName.Location = New System.Drawing.Point(136, 16)
        Me.dummyCableName.Name = "dummyCableName"
        Me.dummyCableName.Size = New System.Drawing.Size(88, 20)
        Me.dummyCableName.TabIndex = 49
        Me.dummyCableName.Text = "Cable-0"
        '
        'editcableDisplay
        '
        Me.editcableDisplay.Controls.Add(Me.editCableColor)
        Me.editcableDisplay.Controls.Add(Me.Label186)
        Me.editcableDisplay.Location = New System.Drawing.Point(4, 22)
        Me.editcableDisplay.Name = "editcableDisplay"
        Me.editcableDisplay.Size = New System.Drawing.Size(232, 486)
        Me.editcableDisplay.TabIndex = 2
        Me.editcableDisplay.Text = "Display"
        Me.editcableDisplay.Visible = False
        '
        'editCableColor
        '
        Me.editCableColor.BackColor = System.Drawing.Color.Moccasin
        Me.editCableColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.editCableColor.Location = New System.Drawing.Point(176, 16)
        Me.editCableColor.Name = "editCableColor"
        Me.editCableColor.Size = New System.Drawing.Size(48, 32)
        Me.editCableColor.TabIndex = 19
        '
        'Label186
        '
        Me.Label186.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label186.Location = New System.Drawing.Point(8, 16)
        Me.Label186.Name = "Label186"
        Me.Label186.Size = New System.Drawing.Size(160, 32)
        Me.Label186.TabIndex = 18
        Me.Label186.Text = "Select color by clicking on the color icon at right"
        Me.Label186.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label70
        '
        Me.Label70.Location = New System.Drawing.Point(8, 40)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(224, 32)
        Me.Label70.TabIndex = 24
        '
        'editSaveasDefBttn
        '
        Me.editSaveasDefBttn.Location = New System.Drawing.Point(136, 632)
        Me.editSaveasDefBttn.Name = "editSaveasDefBttn"
        Me.editSaveasDefBttn.Size = New System.Drawing.Size(96, 24)
        Me.editSaveasDefBttn.TabIndex = 15
        Me.editSaveasDefBttn.Text = "Save As Default"
        '
        'updateBttn
        '
        Me.updateBttn.Location = New System.Drawing.Point(8, 632)
        Me.updateBttn.Name = "updateBttn"
        Me.updateBttn.Size = New System.Drawing.Size(96, 24)
        Me.updateBttn.TabIndex = 71
        Me.updateBttn.Text = "Update"
        '
        'editsubobjInput
        '
        Me.editsubobjInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editsubobjInput.Location = New System.Drawing.Point(112, 80)
        Me.editsubobjInput.Name = "editsubobjInput"
        Me.editsubobjInput.Size = New System.Drawing.Size(120, 21)
        Me.editsubobjInput.TabIndex = 8
        '
        'Label58
        '
        Me.Label58.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label58.Location = New System.Drawing.Point(8, 80)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(88, 21)
        Me.Label58.TabIndex = 7
        Me.Label58.Text = "Objects"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'editobjTypeInput
        '
        Me.editobjTypeInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.editobjTypeInput.Location = New System.Drawing.Point(112, 8)
        Me.editobjTypeInput.Name = "editobjTypeInput"
        Me.editobjTypeInput.Size = New System.Drawing.Size(120, 21)
        Me.editobjTypeInput.TabIndex = 6
        '
        'Label59
        '
        Me.Label59.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label59.Location = New System.Drawing.Point(8, 8)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(88, 21)
        Me.Label59.TabIndex = 5
        Me.Label59.Text = "Component"
        '
        'editCopy
        '
        Me.editCopy.Location = New System.Drawing.Point(136, 632)
        Me.editCopy.Name = "editCopy"
        Me.editCopy.Size = New System.Drawing.Size(96, 24)
        Me.editCopy.TabIndex = 23
        Me.editCopy.Text = "Copy"
        '
        'editDeleteBttn
        '
        Me.editDeleteBttn.Location = New System.Drawing.Point(8, 632)
        Me.editDeleteBttn.Name = "editDeleteBttn"
        Me.editDeleteBttn.Size = New System.Drawing.Size(96, 24)
        Me.editDeleteBttn.TabIndex = 22
        Me.editDeleteBttn.Text = "Delete"
        '
        'runPanel
        '
        Me.runPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.runPanel.Controls.Add(Me.Panel11)
        Me.runPanel.Controls.Add(Me.runrsfBttn)
        Me.runPanel.Controls.Add(Me.rsfPasswdInput)
        Me.runPanel.Controls.Add(Me.rsfnameInput)
        Me.runPanel.Controls.Add(Me.Label56)
        Me.runPanel.Controls.Add(Me.Label57)
        Me.runPanel.Location = New System.Drawing.Point(0, 32)
        Me.runPanel.Name = "runPanel"
        Me.runPanel.Size = New System.Drawing.Size(240, 672)
        Me.runPanel.TabIndex = 16
        Me.runPanel.Visible = False
        '
        'Panel11
        '
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.Button11)
        Me.Panel11.Controls.Add(Me.Button10)
        Me.Panel11.Controls.Add(Me.Button3)
        Me.Panel11.Location = New System.Drawing.Point(8, 176)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(224, 168)
        Me.Panel11.TabIndex = 11
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(8, 112)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(200, 32)
        Me.Button11.TabIndex = 2
        Me.Button11.Text = "View Report"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(8, 64)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(200, 32)
        Me.Button10.TabIndex = 1
        Me.Button10.Text = "Retrieve Files"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(8, 16)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(200, 32)
        Me.Button3.TabIndex = 0
        Me.Button3.Text = "Check Status"
        '
        'runrsfBttn
        '
        Me.runrsfBttn.Location = New System.Drawing.Point(72, 120)
        Me.runrsfBttn.Name = "runrsfBttn"
        Me.runrsfBttn.Size = New System.Drawing.Size(96, 24)
        Me.runrsfBttn.TabIndex = 10
        Me.runrsfBttn.Text = "Run"
        '
        'rsfPasswdInput
        '
        Me.rsfPasswdInput.Location = New System.Drawing.Point(112, 72)
        Me.rsfPasswdInput.Name = "rsfPasswdInput"
        Me.rsfPasswdInput.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.rsfPasswdInput.Size = New System.Drawing.Size(120, 20)
        Me.rsfPasswdInput.TabIndex = 9
        '
        'rsfnameInput
        '
        Me.rsfnameInput.Location = New System.Drawing.Point(112, 24)
        Me.rsfnameInput.Name = "rsfnameInput"
        Me.rsfnameInput.Size = New System.Drawing.Size(120, 20)
        Me.rsfnameInput.TabIndex = 8
        Me.rsfnameInput.Text = "rsfadmin"
        '
        'Label56
        '
        Me.Label56.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label56.Location = New System.Drawing.Point(8, 72)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(96, 20)
        Me.Label56.TabIndex = 7
        Me.Label56.Text = "RSF Password"
        '
        'Label57
        '
        Me.Label57.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label57.Location = New System.Drawing.Point(8, 24)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(96, 20)
        Me.Label57.TabIndex = 6
        Me.Label57.Text = "RSF UserName"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.exitBttn)
        Me.GroupBox9.Controls.Add(Me.viewStatBttn)
        Me.GroupBox9.Controls.Add(Me.checkModel)
        Me.GroupBox9.Controls.Add(Me.runModel)
        Me.GroupBox9.Location = New System.Drawing.Point(0, 712)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(240, 8)
        Me.GroupBox9.TabIndex = 17
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Visible = False
        '
        'exitBttn
        '
        Me.exitBttn.Location = New System.Drawing.Point(136, 48)
        Me.exitBttn.Name = "exitBttn"
        Me.exitBttn.Size = New System.Drawing.Size(96, 24)
        Me.exitBttn.TabIndex = 3
        Me.exitBttn.Text = "Exit"
        '
        'viewStatBttn
        '
        Me.viewStatBttn.Location = New System.Drawing.Point(8, 48)
        Me.viewStatBttn.Name = "viewStatBttn"
        Me.viewStatBttn.Size = New System.Drawing.Size(96, 24)
        Me.viewStatBttn.TabIndex = 2
        Me.viewStatBttn.Text = "View Status"
        '
        'checkModel
        '
        Me.checkModel.Location = New System.Drawing.Point(136, 16)
        Me.checkModel.Name = "checkModel"
        Me.checkModel.Size = New System.Drawing.Size(96, 24)
        Me.checkModel.TabIndex = 1
        Me.checkModel.Text = "Check Model"
        '
        'runModel
        '
        Me.runModel.Location = New System.Drawing.Point(8, 16)
        Me.runModel.Name = "runModel"
        Me.runModel.Size = New System.Drawing.Size(96, 24)
        Me.runModel.TabIndex = 0
        Me.runModel.Text = "Run"
        '
        'refreshBttn
        '
        Me.refreshBttn.Enabled = False
        Me.refreshBttn.Location = New System.Drawing.Point(0, 712)
        Me.refreshBttn.Name = "refreshBttn"
        Me.refreshBttn.Size = New System.Drawing.Size(240, 24)
        Me.refreshBttn.TabIndex = 18
        Me.refreshBttn.Text = "Refresh"
        Me.refreshBttn.Visible = False
        '
        'postPanel
        '
        Me.postPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.postPanel.Controls.Add(Me.cmbParaSimForCV)
        Me.postPanel.Controls.Add(Me.lblParaSim)
        Me.postPanel.Controls.Add(Me.labelCrac)
        Me.postPanel.Controls.Add(Me.Label197)
        Me.postPanel.Controls.Add(Me.postObj)
        Me.postPanel.Controls.Add(Me.postTile)
        Me.postPanel.Controls.Add(Me.postRack)
        Me.postPanel.Controls.Add(Me.POSTCABLE)
        Me.postPanel.Controls.Add(Me.postCRAC)
        Me.postPanel.Controls.Add(Me.postDiff)
        Me.postPanel.Controls.Add(Me.postXDO)
        Me.postPanel.Controls.Add(Me.postXDV)
        Me.postPanel.Controls.Add(Me.postGrill)
        Me.postPanel.Location = New System.Drawing.Point(0, 32)
        Me.postPanel.Name = "postPanel"
        Me.postPanel.Size = New System.Drawing.Size(240, 672)
        Me.postPanel.TabIndex = 20
        Me.postPanel.Visible = False
        '
        'cmbParaSimForCV
        '
        Me.cmbParaSimForCV.FormattingEnabled = True
        Me.cmbParaSimForCV.Location = New System.Drawing.Point(112, 16)
        Me.cmbParaSimForCV.Name = "cmbParaSimForCV"
        Me.cmbParaSimForCV.Size = New System.Drawing.Size(119, 21)
        Me.cmbParaSimForCV.TabIndex = 35
        Me.cmbParaSimForCV.Visible = False
        '
        'lblParaSim
        '
        Me.lblParaSim.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblParaSim.Location = New System.Drawing.Point(7, 18)
        Me.lblParaSim.Name = "lblParaSim"
        Me.lblParaSim.Size = New System.Drawing.Size(88, 21)
        Me.lblParaSim.TabIndex = 34
        Me.lblParaSim.Text = "Select Trial"
        Me.lblParaSim.Visible = False
        '
        'labelCrac
        '
        Me.labelCrac.Controls.Add(Me.cdl9)
        Me.labelCrac.Controls.Add(Me.clr1)
        Me.labelCrac.Controls.Add(Me.clr2)
        Me.labelCrac.Controls.Add(Me.clr3)
        Me.labelCrac.Controls.Add(Me.clr4)
        Me.labelCrac.Controls.Add(Me.clr5)
        Me.labelCrac.Controls.Add(Me.clr6)
        Me.labelCrac.Controls.Add(Me.clr7)
        Me.labelCrac.Controls.Add(Me.clr8)
        Me.labelCrac.Controls.Add(Me.clr9)
        Me.labelCrac.Controls.Add(Me.clr10)
        Me.labelCrac.Controls.Add(Me.clr11)
        Me.labelCrac.Controls.Add(Me.clr12)
        Me.labelCrac.Controls.Add(Me.clr13)
        Me.labelCrac.Controls.Add(Me.clr14)
        Me.labelCrac.Controls.Add(Me.cdl1)
        Me.labelCrac.Controls.Add(Me.cdl2)
        Me.labelCrac.Controls.Add(Me.cdl3)
        Me.labelCrac.Controls.Add(Me.cdl4)
        Me.labelCrac.Controls.Add(Me.cdl5)
        Me.labelCrac.Controls.Add(Me.cdl6)
        Me.labelCrac.Controls.Add(Me.cdl7)
        Me.labelCrac.Controls.Add(Me.cdl8)
        Me.labelCrac.Controls.Add(Me.cracLbText)
        Me.labelCrac.Controls.Add(Me.clr15)
        Me.labelCrac.Controls.Add(Me.clr16)
        Me.labelCrac.Controls.Add(Me.clr17)
        Me.labelCrac.Controls.Add(Me.clr18)
        Me.labelCrac.Controls.Add(Me.clr19)
        Me.labelCrac.Controls.Add(Me.clr20)
        Me.labelCrac.Controls.Add(Me.clr21)
        Me.labelCrac.Controls.Add(Me.clr22)
        Me.labelCrac.Controls.Add(Me.clr23)
        Me.labelCrac.Controls.Add(Me.clr24)
        Me.labelCrac.Location = New System.Drawing.Point(8, 339)
        Me.labelCrac.Name = "labelCrac"
        Me.labelCrac.Size = New System.Drawing.Size(224, 264)
        Me.labelCrac.TabIndex = 12
        Me.labelCrac.TabStop = False
        Me.labelCrac.Text = "Legend"
        Me.labelCrac.Visible = False
        '
        'cdl9
        '
        Me.cdl9.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdl9.Location = New System.Drawing.Point(104, 56)
        Me.cdl9.Name = "cdl9"
        Me.cdl9.Size = New System.Drawing.Size(56, 16)
        Me.cdl9.TabIndex = 50
        '
        'clr1
        '
        Me.clr1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr1.Location = New System.Drawing.Point(56, 240)
        Me.clr1.Name = "clr1"
        Me.clr1.Size = New System.Drawing.Size(40, 8)
        Me.clr1.TabIndex = 49
        Me.clr1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr2
        '
        Me.clr2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr2.Location = New System.Drawing.Point(56, 232)
        Me.clr2.Name = "clr2"
        Me.clr2.Size = New System.Drawing.Size(40, 16)
        Me.clr2.TabIndex = 48
        Me.clr2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr3
        '
        Me.clr3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr3.Location = New System.Drawing.Point(56, 224)
        Me.clr3.Name = "clr3"
        Me.clr3.Size = New System.Drawing.Size(40, 16)
        Me.clr3.TabIndex = 47
        Me.clr3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr4
        '
        Me.clr4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr4.Location = New System.Drawing.Point(56, 216)
        Me.clr4.Name = "clr4"
        Me.clr4.Size = New System.Drawing.Size(40, 16)
        Me.clr4.TabIndex = 46
        Me.clr4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr5
        '
        Me.clr5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr5.Location = New System.Drawing.Point(56, 208)
        Me.clr5.Name = "clr5"
        Me.clr5.Size = New System.Drawing.Size(40, 16)
        Me.clr5.TabIndex = 45
        Me.clr5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr6
        '
        Me.clr6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr6.Location = New System.Drawing.Point(56, 200)
        Me.clr6.Name = "clr6"
        Me.clr6.Size = New System.Drawing.Size(40, 16)
        Me.clr6.TabIndex = 44
        Me.clr6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr7
        '
        Me.clr7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr7.Location = New System.Drawing.Point(56, 192)
        Me.clr7.Name = "clr7"
        Me.clr7.Size = New System.Drawing.Size(40, 16)
        Me.clr7.TabIndex = 43
        Me.clr7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr8
        '
        Me.clr8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr8.Location = New System.Drawing.Point(56, 184)
        Me.clr8.Name = "clr8"
        Me.clr8.Size = New System.Drawing.Size(40, 16)
        Me.clr8.TabIndex = 42
        Me.clr8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr9
        '
        Me.clr9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr9.Location = New System.Drawing.Point(56, 176)
        Me.clr9.Name = "clr9"
        Me.clr9.Size = New System.Drawing.Size(40, 16)
        Me.clr9.TabIndex = 41
        Me.clr9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr10
        '
        Me.clr10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr10.Location = New System.Drawing.Point(56, 168)
        Me.clr10.Name = "clr10"
        Me.clr10.Size = New System.Drawing.Size(40, 16)
        Me.clr10.TabIndex = 40
        Me.clr10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr11
        '
        Me.clr11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr11.Location = New System.Drawing.Point(56, 160)
        Me.clr11.Name = "clr11"
        Me.clr11.Size = New System.Drawing.Size(40, 16)
        Me.clr11.TabIndex = 39
        Me.clr11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr12
        '
        Me.clr12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr12.Location = New System.Drawing.Point(56, 152)
        Me.clr12.Name = "clr12"
        Me.clr12.Size = New System.Drawing.Size(40, 16)
        Me.clr12.TabIndex = 38
        Me.clr12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr13
        '
        Me.clr13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr13.Location = New System.Drawing.Point(56, 144)
        Me.clr13.Name = "clr13"
        Me.clr13.Size = New System.Drawing.Size(40, 16)
        Me.clr13.TabIndex = 37
        Me.clr13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr14
        '
        Me.clr14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr14.Location = New System.Drawing.Point(56, 136)
        Me.clr14.Name = "clr14"
        Me.clr14.Size = New System.Drawing.Size(40, 16)
        Me.clr14.TabIndex = 36
        Me.clr14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdl1
        '
        Me.cdl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdl1.Location = New System.Drawing.Point(104, 232)
        Me.cdl1.Name = "cdl1"
        Me.cdl1.Size = New System.Drawing.Size(56, 24)
        Me.cdl1.TabIndex = 33
        Me.cdl1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdl2
        '
        Me.cdl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdl2.Location = New System.Drawing.Point(104, 216)
        Me.cdl2.Name = "cdl2"
        Me.cdl2.Size = New System.Drawing.Size(56, 16)
        Me.cdl2.TabIndex = 35
        Me.cdl2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdl3
        '
        Me.cdl3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdl3.Location = New System.Drawing.Point(104, 192)
        Me.cdl3.Name = "cdl3"
        Me.cdl3.Size = New System.Drawing.Size(56, 16)
        Me.cdl3.TabIndex = 32
        Me.cdl3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdl4
        '
        Me.cdl4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdl4.Location = New System.Drawing.Point(104, 168)
        Me.cdl4.Name = "cdl4"
        Me.cdl4.Size = New System.Drawing.Size(56, 16)
        Me.cdl4.TabIndex = 31
        Me.cdl4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdl5
        '
        Me.cdl5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdl5.Location = New System.Drawing.Point(104, 144)
        Me.cdl5.Name = "cdl5"
        Me.cdl5.Size = New System.Drawing.Size(56, 16)
        Me.cdl5.TabIndex = 30
        Me.cdl5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdl6
        '
        Me.cdl6.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdl6.Location = New System.Drawing.Point(104, 120)
        Me.cdl6.Name = "cdl6"
        Me.cdl6.Size = New System.Drawing.Size(56, 16)
        Me.cdl6.TabIndex = 34
        Me.cdl6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdl7
        '
        Me.cdl7.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdl7.Location = New System.Drawing.Point(104, 96)
        Me.cdl7.Name = "cdl7"
        Me.cdl7.Size = New System.Drawing.Size(56, 16)
        Me.cdl7.TabIndex = 29
        Me.cdl7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdl8
        '
        Me.cdl8.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdl8.Location = New System.Drawing.Point(104, 72)
        Me.cdl8.Name = "cdl8"
        Me.cdl8.Size = New System.Drawing.Size(56, 16)
        Me.cdl8.TabIndex = 28
        Me.cdl8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cracLbText
        '
        Me.cracLbText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cracLbText.Location = New System.Drawing.Point(16, 16)
        Me.cracLbText.Name = "cracLbText"
        Me.cracLbText.Size = New System.Drawing.Size(192, 24)
        Me.cracLbText.TabIndex = 25
        Me.cracLbText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr15
        '
        Me.clr15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr15.Location = New System.Drawing.Point(56, 128)
        Me.clr15.Name = "clr15"
        Me.clr15.Size = New System.Drawing.Size(40, 16)
        Me.clr15.TabIndex = 24
        Me.clr15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr16
        '
        Me.clr16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr16.Location = New System.Drawing.Point(56, 120)
        Me.clr16.Name = "clr16"
        Me.clr16.Size = New System.Drawing.Size(40, 16)
        Me.clr16.TabIndex = 23
        Me.clr16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr17
        '
        Me.clr17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr17.Location = New System.Drawing.Point(56, 112)
        Me.clr17.Name = "clr17"
        Me.clr17.Size = New System.Drawing.Size(40, 16)
        Me.clr17.TabIndex = 22
        Me.clr17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr18
        '
        Me.clr18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr18.Location = New System.Drawing.Point(56, 104)
        Me.clr18.Name = "clr18"
        Me.clr18.Size = New System.Drawing.Size(40, 16)
        Me.clr18.TabIndex = 21
        Me.clr18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr19
        '
        Me.clr19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr19.Location = New System.Drawing.Point(56, 96)
        Me.clr19.Name = "clr19"
        Me.clr19.Size = New System.Drawing.Size(40, 16)
        Me.clr19.TabIndex = 20
        Me.clr19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr20
        '
        Me.clr20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr20.Location = New System.Drawing.Point(56, 88)
        Me.clr20.Name = "clr20"
        Me.clr20.Size = New System.Drawing.Size(40, 16)
        Me.clr20.TabIndex = 19
        Me.clr20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr21
        '
        Me.clr21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr21.Location = New System.Drawing.Point(56, 80)
        Me.clr21.Name = "clr21"
        Me.clr21.Size = New System.Drawing.Size(40, 16)
        Me.clr21.TabIndex = 18
        Me.clr21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr22
        '
        Me.clr22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr22.Location = New System.Drawing.Point(56, 72)
        Me.clr22.Name = "clr22"
        Me.clr22.Size = New System.Drawing.Size(40, 16)
        Me.clr22.TabIndex = 17
        Me.clr22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr23
        '
        Me.clr23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr23.Location = New System.Drawing.Point(56, 64)
        Me.clr23.Name = "clr23"
        Me.clr23.Size = New System.Drawing.Size(40, 16)
        Me.clr23.TabIndex = 16
        Me.clr23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clr24
        '
        Me.clr24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clr24.Location = New System.Drawing.Point(56, 56)
        Me.clr24.Name = "clr24"
        Me.clr24.Size = New System.Drawing.Size(40, 16)
        Me.clr24.TabIndex = 15
        Me.clr24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label197
        '
        Me.Label197.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label197.Location = New System.Drawing.Point(8, 56)
        Me.Label197.Name = "Label197"
        Me.Label197.Size = New System.Drawing.Size(88, 21)
        Me.Label197.TabIndex = 5
        Me.Label197.Text = "Component"
        '
        'postObj
        '
        Me.postObj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.postObj.Items.AddRange(New Object() {"CRAC", "ROW OF RACK", "VENT TILES"})
        Me.postObj.Location = New System.Drawing.Point(112, 56)
        Me.postObj.Name = "postObj"
        Me.postObj.Size = New System.Drawing.Size(120, 21)
        Me.postObj.TabIndex = 6
        '
        'postTile
        '
        Me.postTile.Controls.Add(Me.minTileunit)
        Me.postTile.Controls.Add(Me.maxTileunit)
        Me.postTile.Controls.Add(Me.disTile)
        Me.postTile.Controls.Add(Me.GroupBox20)
        Me.postTile.Controls.Add(Me.maxTile)
        Me.postTile.Controls.Add(Me.mintile)
        Me.postTile.Controls.Add(Me.Label201)
        Me.postTile.Controls.Add(Me.Label202)
        Me.postTile.Controls.Add(Me.postEntityTile)
        Me.postTile.Controls.Add(Me.Label203)
        Me.postTile.Location = New System.Drawing.Point(7, 89)
        Me.postTile.Name = "postTile"
        Me.postTile.Size = New System.Drawing.Size(224, 240)
        Me.postTile.TabIndex = 11
        Me.postTile.TabStop = False
        '
        'minTileunit
        '
        Me.minTileunit.Location = New System.Drawing.Point(160, 160)
        Me.minTileunit.Name = "minTileunit"
        Me.minTileunit.Size = New System.Drawing.Size(56, 24)
        Me.minTileunit.TabIndex = 23
        Me.minTileunit.Text = "CFM"
        Me.minTileunit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'maxTileunit
        '
        Me.maxTileunit.Location = New System.Drawing.Point(160, 120)
        Me.maxTileunit.Name = "maxTileunit"
        Me.maxTileunit.Size = New System.Drawing.Size(56, 24)
        Me.maxTileunit.TabIndex = 22
        Me.maxTileunit.Text = "CFM"
        Me.maxTileunit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'disTile
        '
        Me.disTile.Location = New System.Drawing.Point(8, 200)
        Me.disTile.Name = "disTile"
        Me.disTile.Size = New System.Drawing.Size(208, 24)
        Me.disTile.TabIndex = 18
        Me.disTile.Text = "Display"
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.tileClip)
        Me.GroupBox20.Controls.Add(Me.tileLoc)
        Me.GroupBox20.Controls.Add(Me.tileGlob)
        Me.GroupBox20.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(208, 48)
        Me.GroupBox20.TabIndex = 17
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Range"
        '
        'tileClip
        '
        Me.tileClip.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tileClip.Location = New System.Drawing.Point(152, 16)
        Me.tileClip.Name = "tileClip"
        Me.tileClip.Size = New System.Drawing.Size(48, 24)
        Me.tileClip.TabIndex = 17
        Me.tileClip.Text = "Clip"
        '
        'tileLoc
        '
        Me.tileLoc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tileLoc.Location = New System.Drawing.Point(72, 16)
        Me.tileLoc.Name = "tileLoc"
        Me.tileLoc.Size = New System.Drawing.Size(72, 24)
        Me.tileLoc.TabIndex = 14
        Me.tileLoc.Text = "Specified"
        '
        'tileGlob
        '
        Me.tileGlob.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tileGlob.Checked = True
        Me.tileGlob.Location = New System.Drawing.Point(8, 16)
        Me.tileGlob.Name = "tileGlob"
        Me.tileGlob.Size = New System.Drawing.Size(56, 24)
        Me.tileGlob.TabIndex = 13
        Me.tileGlob.TabStop = True
        Me.tileGlob.Text = "Global"
        '
        'maxTile
        '
        Me.maxTile.Location = New System.Drawing.Point(96, 160)
        Me.maxTile.Name = "maxTile"
        Me.maxTile.Size = New System.Drawing.Size(56, 20)
        Me.maxTile.TabIndex = 16
        Me.maxTile.Text = "0"
        '
        'mintile
        '
        Me.mintile.Location = New System.Drawing.Point(96, 120)
        Me.mintile.Name = "mintile"
        Me.mintile.Size = New System.Drawing.Size(56, 20)
        Me.mintile.TabIndex = 15
        Me.mintile.Text = "0"
        '
        'Label201
        '
        Me.Label201.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label201.Location = New System.Drawing.Point(8, 160)
        Me.Label201.Name = "Label201"
        Me.Label201.Size = New System.Drawing.Size(72, 21)
        Me.Label201.TabIndex = 14
        Me.Label201.Text = "Maximum"
        Me.Label201.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label202
        '
        Me.Label202.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label202.Location = New System.Drawing.Point(8, 120)
        Me.Label202.Name = "Label202"
        Me.Label202.Size = New System.Drawing.Size(72, 24)
        Me.Label202.TabIndex = 13
        Me.Label202.Text = "Minimum"
        Me.Label202.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postEntityTile
        '
        Me.postEntityTile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.postEntityTile.Items.AddRange(New Object() {"CFM"})
        Me.postEntityTile.Location = New System.Drawing.Point(104, 16)
        Me.postEntityTile.Name = "postEntityTile"
        Me.postEntityTile.Size = New System.Drawing.Size(112, 21)
        Me.postEntityTile.TabIndex = 10
        '
        'Label203
        '
        Me.Label203.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label203.Location = New System.Drawing.Point(8, 16)
        Me.Label203.Name = "Label203"
        Me.Label203.Size = New System.Drawing.Size(80, 21)
        Me.Label203.TabIndex = 9
        Me.Label203.Text = "Entity"
        Me.Label203.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postRack
        '
        Me.postRack.Controls.Add(Me.minRackUnit)
        Me.postRack.Controls.Add(Me.maxRackUnit)
        Me.postRack.Controls.Add(Me.disRack)
        Me.postRack.Controls.Add(Me.GroupBox19)
        Me.postRack.Controls.Add(Me.maxRack)
        Me.postRack.Controls.Add(Me.minRack)
        Me.postRack.Controls.Add(Me.Label198)
        Me.postRack.Controls.Add(Me.Label199)
        Me.postRack.Controls.Add(Me.postEntityRack)
        Me.postRack.Controls.Add(Me.Label200)
        Me.postRack.Location = New System.Drawing.Point(7, 89)
        Me.postRack.Name = "postRack"
        Me.postRack.Size = New System.Drawing.Size(224, 240)
        Me.postRack.TabIndex = 10
        Me.postRack.TabStop = False
        '
        'minRackUnit
        '
        Me.minRackUnit.Location = New System.Drawing.Point(176, 160)
        Me.minRackUnit.Name = "minRackUnit"
        Me.minRackUnit.Size = New System.Drawing.Size(40, 24)
        Me.minRackUnit.TabIndex = 22
        Me.minRackUnit.Text = "F"
        Me.minRackUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'maxRackUnit
        '
        Me.maxRackUnit.Location = New System.Drawing.Point(176, 120)
        Me.maxRackUnit.Name = "maxRackUnit"
        Me.maxRackUnit.Size = New System.Drawing.Size(40, 24)
        Me.maxRackUnit.TabIndex = 21
        Me.maxRackUnit.Text = "F"
        Me.maxRackUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'disRack
        '
        Me.disRack.Location = New System.Drawing.Point(8, 200)
        Me.disRack.Name = "disRack"
        Me.disRack.Size = New System.Drawing.Size(208, 24)
        Me.disRack.TabIndex = 18
        Me.disRack.Text = "Display"
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.rackLoc)
        Me.GroupBox19.Controls.Add(Me.rackClip)
        Me.GroupBox19.Controls.Add(Me.rackGlob)
        Me.GroupBox19.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(208, 48)
        Me.GroupBox19.TabIndex = 17
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Range"
        '
        'rackLoc
        '
        Me.rackLoc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rackLoc.Location = New System.Drawing.Point(72, 16)
        Me.rackLoc.Name = "rackLoc"
        Me.rackLoc.Size = New System.Drawing.Size(72, 24)
        Me.rackLoc.TabIndex = 20
        Me.rackLoc.Text = "Specified"
        '
        'rackClip
        '
        Me.rackClip.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rackClip.Location = New System.Drawing.Point(152, 16)
        Me.rackClip.Name = "rackClip"
        Me.rackClip.Size = New System.Drawing.Size(48, 24)
        Me.rackClip.TabIndex = 19
        Me.rackClip.Text = "Clip"
        '
        'rackGlob
        '
        Me.rackGlob.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rackGlob.Location = New System.Drawing.Point(8, 16)
        Me.rackGlob.Name = "rackGlob"
        Me.rackGlob.Size = New System.Drawing.Size(56, 24)
        Me.rackGlob.TabIndex = 17
        Me.rackGlob.Text = "Global"
        '
        'maxRack
        '
        Me.maxRack.Location = New System.Drawing.Point(112, 160)
        Me.maxRack.Name = "maxRack"
        Me.maxRack.Size = New System.Drawing.Size(56, 20)
        Me.maxRack.TabIndex = 16
        Me.maxRack.Text = "0"
        '
        'minRack
        '
        Me.minRack.Location = New System.Drawing.Point(112, 120)
        Me.minRack.Name = "minRack"
        Me.minRack.Size = New System.Drawing.Size(56, 20)
        Me.minRack.TabIndex = 15
        Me.minRack.Text = "0"
        '
        'Label198
        '
        Me.Label198.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label198.Location = New System.Drawing.Point(8, 160)
        Me.Label198.Name = "Label198"
        Me.Label198.Size = New System.Drawing.Size(80, 21)
        Me.Label198.TabIndex = 14
        Me.Label198.Text = "Maximum"
        Me.Label198.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label199
        '
        Me.Label199.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label199.Location = New System.Drawing.Point(8, 120)
        Me.Label199.Name = "Label199"
        Me.Label199.Size = New System.Drawing.Size(80, 24)
        Me.Label199.TabIndex = 13
        Me.Label199.Text = "Minimum"
        Me.Label199.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postEntityRack
        '
        Me.postEntityRack.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.postEntityRack.Items.AddRange(New Object() {"Min Inlet Temp", "Max Inlet Temp", "Avg Inlet Temp", "Exit Temp", "Power"})
        Me.postEntityRack.Location = New System.Drawing.Point(104, 16)
        Me.postEntityRack.Name = "postEntityRack"
        Me.postEntityRack.Size = New System.Drawing.Size(112, 21)
        Me.postEntityRack.TabIndex = 10
        '
        'Label200
        '
        Me.Label200.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label200.Location = New System.Drawing.Point(8, 16)
        Me.Label200.Name = "Label200"
        Me.Label200.Size = New System.Drawing.Size(80, 21)
        Me.Label200.TabIndex = 9
        Me.Label200.Text = "Entity"
        Me.Label200.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'POSTCABLE
        '
        Me.POSTCABLE.Controls.Add(Me.maxcableunit)
        Me.POSTCABLE.Controls.Add(Me.mincableunit)
        Me.POSTCABLE.Controls.Add(Me.cabledisplay)
        Me.POSTCABLE.Controls.Add(Me.GroupBox39)
        Me.POSTCABLE.Controls.Add(Me.maxcable)
        Me.POSTCABLE.Controls.Add(Me.mincable)
        Me.POSTCABLE.Controls.Add(Me.Label334)
        Me.POSTCABLE.Controls.Add(Me.Label335)
        Me.POSTCABLE.Controls.Add(Me.postentitycable)
        Me.POSTCABLE.Controls.Add(Me.Label336)
        Me.POSTCABLE.Location = New System.Drawing.Point(7, 90)
        Me.POSTCABLE.Name = "POSTCABLE"
        Me.POSTCABLE.Size = New System.Drawing.Size(224, 240)
        Me.POSTCABLE.TabIndex = 33
        Me.POSTCABLE.TabStop = False
        '
        'maxcableunit
        '
        Me.maxcableunit.Location = New System.Drawing.Point(160, 160)
        Me.maxcableunit.Name = "maxcableunit"
        Me.maxcableunit.Size = New System.Drawing.Size(48, 24)
        Me.maxcableunit.TabIndex = 23
        Me.maxcableunit.Text = "CFM"
        Me.maxcableunit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mincableunit
        '
        Me.mincableunit.Location = New System.Drawing.Point(160, 120)
        Me.mincableunit.Name = "mincableunit"
        Me.mincableunit.Size = New System.Drawing.Size(48, 24)
        Me.mincableunit.TabIndex = 22
        Me.mincableunit.Text = "CFM"
        Me.mincableunit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cabledisplay
        '
        Me.cabledisplay.Location = New System.Drawing.Point(8, 200)
        Me.cabledisplay.Name = "cabledisplay"
        Me.cabledisplay.Size = New System.Drawing.Size(208, 24)
        Me.cabledisplay.TabIndex = 18
        Me.cabledisplay.Text = "Display"
        '
        'GroupBox39
        '
        Me.GroupBox39.Controls.Add(Me.cableclip)
        Me.GroupBox39.Controls.Add(Me.cableloc)
        Me.GroupBox39.Controls.Add(Me.cableglob)
        Me.GroupBox39.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox39.Name = "GroupBox39"
        Me.GroupBox39.Size = New System.Drawing.Size(208, 48)
        Me.GroupBox39.TabIndex = 17
        Me.GroupBox39.TabStop = False
        Me.GroupBox39.Text = "Range"
        '
        'cableclip
        '
        Me.cableclip.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cableclip.Location = New System.Drawing.Point(152, 16)
        Me.cableclip.Name = "cableclip"
        Me.cableclip.Size = New System.Drawing.Size(48, 24)
        Me.cableclip.TabIndex = 17
        Me.cableclip.Text = "Clip"
        '
        'cableloc
        '
        Me.cableloc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cableloc.Location = New System.Drawing.Point(72, 16)
        Me.cableloc.Name = "cableloc"
        Me.cableloc.Size = New System.Drawing.Size(72, 24)
        Me.cableloc.TabIndex = 14
        Me.cableloc.Text = "Specified"
        '
        'cableglob
        '
        Me.cableglob.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cableglob.Checked = True
        Me.cableglob.Location = New System.Drawing.Point(8, 16)
        Me.cableglob.Name = "cableglob"
        Me.cableglob.Size = New System.Drawing.Size(56, 24)
        Me.cableglob.TabIndex = 13
        Me.cableglob.TabStop = True
        Me.cableglob.Text = "Global"
        '
        'maxcable
        '
        Me.maxcable.Location = New System.Drawing.Point(104, 160)
        Me.maxcable.Name = "maxcable"
        Me.maxcable.Size = New System.Drawing.Size(48, 20)
        Me.maxcable.TabIndex = 16
        Me.maxcable.Text = "0"
        '
        'mincable
        '
        Me.mincable.Location = New System.Drawing.Point(104, 120)
        Me.mincable.Name = "mincable"
        Me.mincable.Size = New System.Drawing.Size(48, 20)
        Me.mincable.TabIndex = 15
        Me.mincable.Text = "0"
        '
        'Label334
        '
        Me.Label334.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label334.Location = New System.Drawing.Point(8, 160)
        Me.Label334.Name = "Label334"
        Me.Label334.Size = New System.Drawing.Size(80, 21)
        Me.Label334.TabIndex = 14
        Me.Label334.Text = "Maximum"
        Me.Label334.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label335
        '
        Me.Label335.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label335.Location = New System.Drawing.Point(8, 120)
        Me.Label335.Name = "Label335"
        Me.Label335.Size = New System.Drawing.Size(80, 24)
        Me.Label335.TabIndex = 13
        Me.Label335.Text = "Minimum"
        Me.Label335.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postentitycable
        '
        Me.postentitycable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.postentitycable.Items.AddRange(New Object() {"CFM"})
        Me.postentitycable.Location = New System.Drawing.Point(104, 16)
        Me.postentitycable.Name = "postentitycable"
        Me.postentitycable.Size = New System.Drawing.Size(112, 21)
        Me.postentitycable.TabIndex = 10
        '
        'Label336
        '
        Me.Label336.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label336.Location = New System.Drawing.Point(8, 16)
        Me.Label336.Name = "Label336"
        Me.Label336.Size = New System.Drawing.Size(80, 21)
        Me.Label336.TabIndex = 9
        Me.Label336.Text = "Entity"
        Me.Label336.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postCRAC
        '
        Me.postCRAC.Controls.Add(Me.GroupBox17)
        Me.postCRAC.Controls.Add(Me.maxCracUnit)
        Me.postCRAC.Controls.Add(Me.minCracUnit)
        Me.postCRAC.Controls.Add(Me.cracDis)
        Me.postCRAC.Controls.Add(Me.maxCrac)
        Me.postCRAC.Controls.Add(Me.minCrac)
        Me.postCRAC.Controls.Add(Me.Label195)
        Me.postCRAC.Controls.Add(Me.Label118)
        Me.postCRAC.Controls.Add(Me.postEntityCrac)
        Me.postCRAC.Controls.Add(Me.textb)
        Me.postCRAC.Location = New System.Drawing.Point(8, 90)
        Me.postCRAC.Name = "postCRAC"
        Me.postCRAC.Size = New System.Drawing.Size(224, 240)
        Me.postCRAC.TabIndex = 9
        Me.postCRAC.TabStop = False
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.cracGlob1)
        Me.GroupBox17.Controls.Add(Me.cracLoc)
        Me.GroupBox17.Controls.Add(Me.cracClip)
        Me.GroupBox17.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(208, 48)
        Me.GroupBox17.TabIndex = 31
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Range"
        '
        'cracGlob1
        '
        Me.cracGlob1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cracGlob1.Checked = True
        Me.cracGlob1.Location = New System.Drawing.Point(8, 16)
        Me.cracGlob1.Name = "cracGlob1"
        Me.cracGlob1.Size = New System.Drawing.Size(64, 24)
        Me.cracGlob1.TabIndex = 34
        Me.cracGlob1.TabStop = True
        Me.cracGlob1.Text = "Global"
        '
        'cracLoc
        '
        Me.cracLoc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cracLoc.Location = New System.Drawing.Point(72, 16)
        Me.cracLoc.Name = "cracLoc"
        Me.cracLoc.Size = New System.Drawing.Size(80, 24)
        Me.cracLoc.TabIndex = 33
        Me.cracLoc.Text = "Specified"
        '
        'cracClip
        '
        Me.cracClip.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cracClip.Location = New System.Drawing.Point(152, 16)
        Me.cracClip.Name = "cracClip"
        Me.cracClip.Size = New System.Drawing.Size(48, 24)
        Me.cracClip.TabIndex = 32
        Me.cracClip.Text = "Clip"
        '
        'maxCracUnit
        '
        Me.maxCracUnit.Location = New System.Drawing.Point(176, 160)
        Me.maxCracUnit.Name = "maxCracUnit"
        Me.maxCracUnit.Size = New System.Drawing.Size(40, 24)
        Me.maxCracUnit.TabIndex = 20
        Me.maxCracUnit.Text = "F"
        Me.maxCracUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'minCracUnit
        '
        Me.minCracUnit.Location = New System.Drawing.Point(176, 120)
        Me.minCracUnit.Name = "minCracUnit"
        Me.minCracUnit.Size = New System.Drawing.Size(40, 24)
        Me.minCracUnit.TabIndex = 19
        Me.minCracUnit.Text = "F"
        Me.minCracUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cracDis
        '
        Me.cracDis.Location = New System.Drawing.Point(8, 200)
        Me.cracDis.Name = "cracDis"
        Me.cracDis.Size = New System.Drawing.Size(208, 24)
        Me.cracDis.TabIndex = 18
        Me.cracDis.Text = "Display"
        '
        'maxCrac
        '
        Me.maxCrac.Location = New System.Drawing.Point(112, 160)
        Me.maxCrac.Name = "maxCrac"
        Me.maxCrac.Size = New System.Drawing.Size(56, 20)
        Me.maxCrac.TabIndex = 16
        Me.maxCrac.Text = "0"
        '
        'minCrac
        '
        Me.minCrac.Location = New System.Drawing.Point(112, 120)
        Me.minCrac.Name = "minCrac"
        Me.minCrac.Size = New System.Drawing.Size(56, 20)
        Me.minCrac.TabIndex = 15
        Me.minCrac.Text = "0"
        '
        'Label195
        '
        Me.Label195.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label195.Location = New System.Drawing.Point(8, 160)
        Me.Label195.Name = "Label195"
        Me.Label195.Size = New System.Drawing.Size(80, 21)
        Me.Label195.TabIndex = 14
        Me.Label195.Text = "Maximum"
        Me.Label195.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label118
        '
        Me.Label118.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label118.Location = New System.Drawing.Point(8, 120)
        Me.Label118.Name = "Label118"
        Me.Label118.Size = New System.Drawing.Size(80, 24)
        Me.Label118.TabIndex = 13
        Me.Label118.Text = "Minimum"
        Me.Label118.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postEntityCrac
        '
        Me.postEntityCrac.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.postEntityCrac.Items.AddRange(New Object() {"Avg Return Temp", "Supply Temp", "Cooling Capacity"})
        Me.postEntityCrac.Location = New System.Drawing.Point(104, 16)
        Me.postEntityCrac.Name = "postEntityCrac"
        Me.postEntityCrac.Size = New System.Drawing.Size(112, 21)
        Me.postEntityCrac.TabIndex = 10
        '
        'textb
        '
        Me.textb.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.textb.Location = New System.Drawing.Point(8, 16)
        Me.textb.Name = "textb"
        Me.textb.Size = New System.Drawing.Size(80, 21)
        Me.textb.TabIndex = 9
        Me.textb.Text = "Contours of"
        Me.textb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postDiff
        '
        Me.postDiff.Controls.Add(Me.Label318)
        Me.postDiff.Controls.Add(Me.Label319)
        Me.postDiff.Controls.Add(Me.disDiff)
        Me.postDiff.Controls.Add(Me.GroupBox30)
        Me.postDiff.Controls.Add(Me.maxDiff)
        Me.postDiff.Controls.Add(Me.minDiff)
        Me.postDiff.Controls.Add(Me.Label320)
        Me.postDiff.Controls.Add(Me.Label321)
        Me.postDiff.Controls.Add(Me.postEntityDiff)
        Me.postDiff.Controls.Add(Me.Label322)
        Me.postDiff.Location = New System.Drawing.Point(7, 90)
        Me.postDiff.Name = "postDiff"
        Me.postDiff.Size = New System.Drawing.Size(224, 240)
        Me.postDiff.TabIndex = 17
        Me.postDiff.TabStop = False
        '
        'Label318
        '
        Me.Label318.Location = New System.Drawing.Point(176, 160)
        Me.Label318.Name = "Label318"
        Me.Label318.Size = New System.Drawing.Size(32, 24)
        Me.Label318.TabIndex = 23
        Me.Label318.Text = "CFM"
        Me.Label318.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label319
        '
        Me.Label319.Location = New System.Drawing.Point(176, 120)
        Me.Label319.Name = "Label319"
        Me.Label319.Size = New System.Drawing.Size(32, 24)
        Me.Label319.TabIndex = 22
        Me.Label319.Text = "CFM"
        Me.Label319.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'disDiff
        '
        Me.disDiff.Location = New System.Drawing.Point(8, 200)
        Me.disDiff.Name = "disDiff"
        Me.disDiff.Size = New System.Drawing.Size(208, 24)
        Me.disDiff.TabIndex = 18
        Me.disDiff.Text = "Display"
        '
        'GroupBox30
        '
        Me.GroupBox30.Controls.Add(Me.DiffClip)
        Me.GroupBox30.Controls.Add(Me.DiffLoc)
        Me.GroupBox30.Controls.Add(Me.DiffGlob)
        Me.GroupBox30.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox30.Name = "GroupBox30"
        Me.GroupBox30.Size = New System.Drawing.Size(208, 48)
        Me.GroupBox30.TabIndex = 17
        Me.GroupBox30.TabStop = False
        Me.GroupBox30.Text = "Range"
        '
        'DiffClip
        '
        Me.DiffClip.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DiffClip.Location = New System.Drawing.Point(152, 16)
        Me.DiffClip.Name = "DiffClip"
        Me.DiffClip.Size = New System.Drawing.Size(48, 24)
        Me.DiffClip.TabIndex = 17
        Me.DiffClip.Text = "Clip"
        '
        'DiffLoc
        '
        Me.DiffLoc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DiffLoc.Location = New System.Drawing.Point(72, 16)
        Me.DiffLoc.Name = "DiffLoc"
        Me.DiffLoc.Size = New System.Drawing.Size(72, 24)
        Me.DiffLoc.TabIndex = 14
        Me.DiffLoc.Text = "Specified"
        '
        'DiffGlob
        '
        Me.DiffGlob.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DiffGlob.Checked = True
        Me.DiffGlob.Location = New System.Drawing.Point(8, 16)
        Me.DiffGlob.Name = "DiffGlob"
        Me.DiffGlob.Size = New System.Drawing.Size(56, 24)
        Me.DiffGlob.TabIndex = 13
        Me.DiffGlob.TabStop = True
        Me.DiffGlob.Text = "Global"
        '
        'maxDiff
        '
        Me.maxDiff.Location = New System.Drawing.Point(112, 160)
        Me.maxDiff.Name = "maxDiff"
        Me.maxDiff.Size = New System.Drawing.Size(56, 20)
        Me.maxDiff.TabIndex = 16
        Me.maxDiff.Text = "0"
        '
        'minDiff
        '
        Me.minDiff.Location = New System.Drawing.Point(112, 120)
        Me.minDiff.Name = "minDiff"
        Me.minDiff.Size = New System.Drawing.Size(56, 20)
        Me.minDiff.TabIndex = 15
        Me.minDiff.Text = "0"
        '
        'Label320
        '
        Me.Label320.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label320.Location = New System.Drawing.Point(8, 160)
        Me.Label320.Name = "Label320"
        Me.Label320.Size = New System.Drawing.Size(80, 21)
        Me.Label320.TabIndex = 14
        Me.Label320.Text = "Maximum"
        Me.Label320.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label321
        '
        Me.Label321.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label321.Location = New System.Drawing.Point(8, 120)
        Me.Label321.Name = "Label321"
        Me.Label321.Size = New System.Drawing.Size(80, 24)
        Me.Label321.TabIndex = 13
        Me.Label321.Text = "Minimum"
        Me.Label321.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postEntityDiff
        '
        Me.postEntityDiff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.postEntityDiff.Items.AddRange(New Object() {"CFM"})
        Me.postEntityDiff.Location = New System.Drawing.Point(104, 16)
        Me.postEntityDiff.Name = "postEntityDiff"
        Me.postEntityDiff.Size = New System.Drawing.Size(112, 21)
        Me.postEntityDiff.TabIndex = 10
        '
        'Label322
        '
        Me.Label322.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label322.Location = New System.Drawing.Point(8, 16)
        Me.Label322.Name = "Label322"
        Me.Label322.Size = New System.Drawing.Size(80, 21)
        Me.Label322.TabIndex = 9
        Me.Label322.Text = "Entity"
        Me.Label322.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postXDO
        '
        Me.postXDO.Controls.Add(Me.maxXDOunit)
        Me.postXDO.Controls.Add(Me.minXDOunit)
        Me.postXDO.Controls.Add(Me.disXDO)
        Me.postXDO.Controls.Add(Me.GroupBox27)
        Me.postXDO.Controls.Add(Me.maxXDO)
        Me.postXDO.Controls.Add(Me.minXDO)
        Me.postXDO.Controls.Add(Me.Label315)
        Me.postXDO.Controls.Add(Me.Label316)
        Me.postXDO.Controls.Add(Me.postEntityXDO)
        Me.postXDO.Controls.Add(Me.Label317)
        Me.postXDO.Location = New System.Drawing.Point(7, 90)
        Me.postXDO.Name = "postXDO"
        Me.postXDO.Size = New System.Drawing.Size(224, 240)
        Me.postXDO.TabIndex = 16
        Me.postXDO.TabStop = False
        '
        'maxXDOunit
        '
        Me.maxXDOunit.Location = New System.Drawing.Point(176, 160)
        Me.maxXDOunit.Name = "maxXDOunit"
        Me.maxXDOunit.Size = New System.Drawing.Size(32, 24)
        Me.maxXDOunit.TabIndex = 23
        Me.maxXDOunit.Text = "F"
        Me.maxXDOunit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'minXDOunit
        '
        Me.minXDOunit.Location = New System.Drawing.Point(176, 120)
        Me.minXDOunit.Name = "minXDOunit"
        Me.minXDOunit.Size = New System.Drawing.Size(32, 24)
        Me.minXDOunit.TabIndex = 22
        Me.minXDOunit.Text = "F"
        Me.minXDOunit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'disXDO
        '
        Me.disXDO.Location = New System.Drawing.Point(8, 200)
        Me.disXDO.Name = "disXDO"
        Me.disXDO.Size = New System.Drawing.Size(208, 24)
        Me.disXDO.TabIndex = 18
        Me.disXDO.Text = "Display"
    End Sub

#End Region
End Class
