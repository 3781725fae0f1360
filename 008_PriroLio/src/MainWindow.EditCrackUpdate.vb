' Fills the crack edit dialog from the crackObject entry picked by the design surface's selected
' object, then sets which controls are shown and enabled. The manufacturer combo and model list
' depend on the floor type (raisedFloor or nonRaisedFloor) and the crack's FlowType. Model names
' are read from library folders: built-in ones under findDir(), user ones under
' getUserWorkingDir(). The crackObject array, Crac_id and the form's controls are shared with the
' rest of MainWindow. A graphic object must be selected before the call; its selection is cleared
' while controls are set and put back at the end.
Imports PriroLio.GraphicObjects
Imports PriroLio.Util
Imports System.Xml.XPath
Imports PriroLio.BasicStructures
Imports PriroLio.Serialization
Imports System.Drawing.Drawing2D
Imports PriroLio.Graphics
Imports System.Math
Imports System.IO
Imports System.Security.Permissions
Imports PriroLio.Tablebase
Imports PriroLio.FanDef
Imports System.Xml.Serialization


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Vane height box and its unit combo, filled and enabled by editCrackUpdate from the crack's
    ''' turning-vane setting.
    ''' </summary>
    Friend WithEvents cmbVaneHghUnit As System.Windows.Forms.ComboBox
    Friend WithEvents txtVaneHgh As System.Windows.Forms.TextBox

#Region "Edit crack function"

    '***************************************************************************************
    'Type: sub
    'Function: on the crack edit dialog, obtain the crack object info passed from mainmenu and display it  
    '***************************************************************************************
    Dim VaneHghIndex As Integer
    Public Sub editCrackUpdate()

        ' The sub-object list is rebuilt on each call. Only cracks whose flag and visiblility are
        ' both True and that have a name are listed, so a hidden crack's name cannot be picked at
        ' the end.
        editsubobjInput.Items.Clear()
        'If there are more than one crack on the surface and the first selected object is a crack, 
        'add the first one and rest cracks to the combo list
        Dim count As Integer

        For count = 0 To crack_count - 1
            If (crackObject(count).flag = True) Then
                If (crackObject(count).visiblility = True) Then
                    If (crackObject(count).name IsNot Nothing) Then

                        editsubobjInput.Items.Add(crackObject(count).name)
                    End If
                End If
            End If
        Next count

        ' The selected object's Count is used as the crackObject index, so SelectedObject must not
        ' be Nothing here. count keeps this same value for the rest of the method, so
        ' crackObject(count) and crackObject(Crac_id) read the same element below.
        count = DesignSurface1.SelectedObject.Count
        Crac_id = count


        Dim SelObj As GraphicObject = DesignSurface1.SelectedObject
        DesignSurface1.SelectedObject = Nothing


        'Fill the visible dialog with data

        'Please don't change the order of 'name' and 'manufacture',
        'otherwise visualbasic won't give the correct sequence
        editCrackName.Text = crackObject(Crac_id).name
        editdummycrackname.Text = crackObject(Crac_id).name
        cracManf.SelectedItem = crackObject(Crac_id).cracLibType


        ' On a raised floor, FlowType 0 or 1 becomes the flow-type combo index directly. FlowType
        ' 2 is never copied, so the combo keeps its earlier index.
        If raisedFloor.Checked = True Then
            If crackObject(Crac_id).FlowType <> 2 Then
                CracFLowType.SelectedIndex = crackObject(Crac_id).FlowType
            End If
        End If

        If crackObject(Crac_id).FlowType = 1 Or crackObject(Crac_id).FlowType = 2 Then
            editfrontflowdir.SelectedItem = crackObject(Crac_id).Frontflowdir


            ' Opening the dialog changes the model: for FlowType 1 or 2, remove_ext is forced to
            ' True, and the plenum block below shows that value.
            crackObject(Crac_id).remove_ext = True
        End If
        ' frontflow chooses the branch below. On a raised floor it is the combo index. On a
        ' non-raised floor it is 1 or 2 from FlowType, and for FlowType 0 it keeps its default of
        ' 0. For example, a non-raised crack with FlowType 2 gives frontflow 2 and non-raised
        ' combo index 1.
        Dim manufacturer As String
        Dim frontflow As Integer
        If (raisedFloor.Checked) Then
            manufacturer = CStr(cracManf.SelectedItem)
            frontflow = CracFLowType.SelectedIndex
        End If
        If (nonRaisedFloor.Checked) Then
            If (crackObject(Crac_id).FlowType) = 1 Then
                manufacturer = CStr(cracManf.SelectedItem)
                frontflow = 1
                cmbNonRaiseCracFlowType.SelectedIndex = 0


            End If
            If (crackObject(Crac_id).FlowType) = 2 Then
                frontflow = 2
                cmbNonRaiseCracFlowType.SelectedIndex = 1

            End If
        End If
        ' Each branch shows one manufacturer combo, takes manufacturer from it, and fills cracType
        ' with the models found for that manufacturer.
        Select Case frontflow
            Case 0 ''''to select intake/exhaust
                cracManf.Visible = True
                cmbCrackManfForFF.Visible = False
                cmbCracManfForTF.Visible = False
                cracManf.Enabled = True
                cracType.Enabled = True
                cracAddtoLib.Enabled = True
                cracManf.SelectedItem = crackObject(Crac_id).cracLibType
                manufacturer = CStr(cracManf.SelectedItem)

                If (raisedFloor.Checked) Then
                    editVaneCheck.Enabled = True
                End If
                editfrontflowdir.Enabled = False

                editfrontflowdir.Enabled = False
                ' Built-in manufacturers lock the inputs and disable deleting from the library.
                ' Only "User Defined" can unlock them.
                Select Case manufacturer

                    Case "Liebert"
                        enableInputsforCRAC(False)

                        cracDeletefromLib.Enabled = False
                        Dim libDir, userlibDir As String
                        Dim myfiles() As String
                        Dim i As System.Int32 = 0

                        userlibDir = findDir()
                        ' Built-in models come from a fixed subfolder of the findDir() directory.
                        ' If the folder is missing, cracType keeps whatever items it already had.
                        libDir = userlibDir + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\Liebert\"
                        If Directory.Exists(libDir) Then
                            myfiles = Directory.GetFiles(libDir)
                            Array.Sort(myfiles)
                            cracType.Items.Clear()
                            For i = 0 To myfiles.Length - 1
                                ' Drops everything up to the last backslash, leaving the file
                                ' name. When there is no backslash, LastIndexOf gives -1 and
                                ' Remove(0, 0) changes nothing.
                                myfiles(i) = myfiles(i).Remove(0, myfiles(i).LastIndexOf("\") + 1)
                                ' The extension after the last dot is dropped, e.g. "<dir>\Model1.xml"
                                ' becomes "Model1.xml" and then "Model1". A name with no dot is kept.
                                myfiles(i) = System.IO.Path.GetFileNameWithoutExtension(myfiles(i))
                                cracType.Items.Add(myfiles(i))
                            Next i
                        End If
                        ' Selects the model stored on the crack; the names listed are file names
                        ' without their extensions.
                        cracType.SelectedItem = crackObject(Crac_id).cracLib

                    Case "DataAire"
                        enableInputsforCRAC(False)

                        cracDeletefromLib.Enabled = False
                        Dim libDir, userlibDir As String
                        Dim myfiles() As String
                        Dim i As System.Int32 = 0

                        userlibDir = findDir()
                        libDir = userlibDir + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\DataAire\"
                        If Directory.Exists(libDir) Then
                            myfiles = Directory.GetFiles(libDir)
                            Array.Sort(myfiles)
                            cracType.Items.Clear()
                            For i = 0 To myfiles.Length - 1
                                myfiles(i) = myfiles(i).Remove(0, myfiles(i).LastIndexOf("\") + 1)
                                myfiles(i) = System.IO.Path.GetFileNameWithoutExtension(myfiles(i))
                                cracType.Items.Add(myfiles(i))
                            Next i

                        End If
                        cracType.SelectedItem = crackObject(Crac_id).cracLib

                    Case "User Defined"
                        Dim libDir, userlibDir As String
                        Dim myfiles() As String
                        Dim i As System.Int32 = 0
                        userlibDir = findDir()


                        Dim filetype As Integer
                        ' User models live under the user's working directory, not under
                        ' findDir(), and all flow types share one folder.
                        libDir = getUserWorkingDir() + "\CoolSim_Files\User_Lib\CRAC_Lib\"
                        If Directory.Exists(libDir) Then
                            myfiles = Directory.GetFiles(libDir)
                            Array.Sort(myfiles)

                            cracType.Items.Clear()
                            ' "New" is always the first entry, so whenever the folder exists the
                            ' count check below holds.
                            cracType.Items.Add("New")

                            For i = 0 To myfiles.Length - 1
                                ' ParseUserLib reads the full path, before it is shortened, and
                                ' returns a flow type. A file is listed only when that value
                                ' matches the crack's FlowType and its name is not "New-Lib". For
                                ' example, with FlowType 0, the files A (type 0), B (type 1) and
                                ' New-Lib give the list "New", "A".
                                filetype = ParseUserLib(myfiles(i), crackObject(Crac_id).FlowType)

                                myfiles(i) = myfiles(i).Remove(0, myfiles(i).LastIndexOf("\") + 1)
                                myfiles(i) = System.IO.Path.GetFileNameWithoutExtension(myfiles(i))
                                If (myfiles(i) <> "New-Lib") And (filetype = crackObject(Crac_id).FlowType) Then
                                    cracType.Items.Add(myfiles(i))
                                End If
                            Next i
                        End If
                        If (cracType.Items.Count > 0) Then
                            cracType.SelectedItem = crackObject(Crac_id).cracLib
                            ' The list was cleared above. When no listed name matches cracLib,
                            ' nothing is selected, so the crack falls back to "New" and its stored
                            ' cracLib is rewritten.
                            If (cracType.SelectedItem Is Nothing) Then
                                cracType.SelectedItem = "New"
                                crackObject(Crac_id).cracLib = "New"
                            End If
                            ' "New" unlocks the inputs so a new model can be typed in, and nothing
                            ' can be deleted. A saved model locks the inputs and can be deleted.
                            If cracType.SelectedItem = "New" Then
                                cracDeletefromLib.Enabled = False
                                enableInputsforCRAC(True)
                            Else
                                enableInputsforCRAC(False)
                                cracDeletefromLib.Enabled = True
                            End If
                        End If
                End Select

            ' Front flow: the turning-vane option is turned off and the front-flow combo is used.
            ' cracManf is still set, because the plenum block below reads it.
            Case 1 ''''to select frontflow
                cracManf.Visible = False
                cmbCrackManfForFF.Visible = True
                cmbCracManfForTF.Visible = False
                editVaneCheck.Enabled = False
                cracManf.SelectedItem = crackObject(Crac_id).cracLibType
                cmbCrackManfForFF.SelectedItem = crackObject(Crac_id).cracLibType
                ' manufacturer comes from the front-flow combo only when the flow-type combo's
                ' text is "frontflow", in any letter case. On a non-raised floor with any other
                ' text, manufacturer stays as it was set above.
                If raisedFloor.Checked Then
                    If CracFLowType.SelectedItem.ToString.ToLower = "frontflow" Then
                        manufacturer = CStr(cmbCrackManfForFF.SelectedItem)

                    Else
                        manufacturer = CStr(cracManf.SelectedItem)
                    End If
                Else
                    If cmbNonRaiseCracFlowType.SelectedItem.ToString.ToLower = "frontflow" Then
                        manufacturer = cmbCrackManfForFF.SelectedItem

                    End If
                End If

                ' cracType is disabled here but turned on again at 548 whatever the branch.
                cracManf.Enabled = False

                cracType.Enabled = False

                editfrontflowdir.Enabled = True
                editfrontflowdir.Enabled = True
                Select Case manufacturer

                    ' APC models come from their own folder; otherwise this mirrors the Liebert
                    ' case of branch 0.
                    Case "APC"
                        enableInputsforCRAC(False)


                        cracDeletefromLib.Enabled = False
                        Dim libDir, userlibDir As String
                        Dim myfiles() As String
                        Dim i As System.Int32 = 0

                        userlibDir = findDir()
                        libDir = userlibDir + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\APC\"

                        If Directory.Exists(libDir) Then
                            myfiles = Directory.GetFiles(libDir)
                            Array.Sort(myfiles)
                            cracType.Items.Clear()
                            For i = 0 To myfiles.Length - 1

                                myfiles(i) = myfiles(i).Remove(0, myfiles(i).LastIndexOf("\") + 1)
                                myfiles(i) = System.IO.Path.GetFileNameWithoutExtension(myfiles(i))
                                cracType.Items.Add(myfiles(i))
                            Next i

                        End If
                        cracType.SelectedItem = crackObject(Crac_id).cracLib
                    ' Same user-library listing and fallback to "New" as in branch 0.
                    Case "User Defined"

                        Dim libDir, userlibDir As String
                        Dim myfiles() As String
                        Dim i As System.Int32 = 0
                        userlibDir = findDir()

                        Dim filetype As Integer
                        libDir = getUserWorkingDir() + "\CoolSim_Files\User_Lib\CRAC_Lib\"
                        If Directory.Exists(libDir) Then
                            myfiles = Directory.GetFiles(libDir)
                            Array.Sort(myfiles)

                            cracType.Items.Clear()
                            cracType.Items.Add("New")

                            For i = 0 To myfiles.Length - 1
                                filetype = ParseUserLib(myfiles(i), crackObject(Crac_id).FlowType)

                                myfiles(i) = myfiles(i).Remove(0, myfiles(i).LastIndexOf("\") + 1)
                                myfiles(i) = System.IO.Path.GetFileNameWithoutExtension(myfiles(i))
                                If (myfiles(i) <> "New-Lib") And (filetype = crackObject(Crac_id).FlowType) Then
                                    cracType.Items.Add(myfiles(i))
                                End If
                            Next i
                        End If
                        If (cracType.Items.Count > 0) Then
                            cracType.SelectedItem = crackObject(Crac_id).cracLib
                            If (cracType.SelectedItem Is Nothing) Then
                                cracType.SelectedItem = "New"
                                crackObject(Crac_id).cracLib = "New"
                            End If
                            If cracType.SelectedItem = "New" Then
                                cracDeletefromLib.Enabled = False
                                enableInputsforCRAC(True)
                            Else
                                enableInputsforCRAC(False)
                                cracDeletefromLib.Enabled = True
                            End If
                        End If
                End Select
            ' Top flow uses its own manufacturer combo. Liebert models here come from the
            ' TopFlow_Liebert folder, not the Liebert one.
            Case 2
                cracManf.Visible = False
                cmbCrackManfForFF.Visible = False
                cmbCracManfForTF.Visible = True
                cracManf.SelectedItem = crackObject(Crac_id).cracLibType
                cmbCracManfForTF.SelectedItem = crackObject(Crac_id).cracLibType

                ' manufacturer is taken only when the non-raised flow combo's text is "topflow";
                ' otherwise the Select below matches none of its cases.
                If (cmbNonRaiseCracFlowType.SelectedItem.ToString.ToLower = "topflow") Then
                    manufacturer = cmbCracManfForTF.SelectedItem

                End If

                editfrontflowdir.Enabled = False

                editfrontflowdir.Enabled = False
                Select Case manufacturer

                    Case "Liebert"
                        enableInputsforCRAC(False)

                        cracDeletefromLib.Enabled = False
                        Dim libDir, userlibDir As String
                        Dim myfiles() As String
                        Dim i As System.Int32 = 0
                        userlibDir = findDir()
                        libDir = userlibDir + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\TopFlow_Liebert\"
                        If Directory.Exists(libDir) Then
                            myfiles = Directory.GetFiles(libDir)
                            Array.Sort(myfiles)
                            cracType.Items.Clear()
                            For i = 0 To myfiles.Length - 1
                                myfiles(i) = myfiles(i).Remove(0, myfiles(i).LastIndexOf("\") + 1)
                                myfiles(i) = System.IO.Path.GetFileNameWithoutExtension(myfiles(i))
                                cracType.Items.Add(myfiles(i))
                            Next i
                        End If

                        cracType.SelectedItem = crackObject(Crac_id).cracLib

                    Case "User Defined"
                        Dim libDir, userlibDir As String
                        Dim myfiles() As String
                        Dim i As System.Int32 = 0
                        userlibDir = findDir()

                        Dim filetype As Integer
                        libDir = getUserWorkingDir() + "\CoolSim_Files\User_Lib\CRAC_Lib\"
                        If Directory.Exists(libDir) Then
                            myfiles = Directory.GetFiles(libDir)
                            Array.Sort(myfiles)
                            cracType.Items.Clear()
                            cracType.Items.Add("New")

                            For i = 0 To myfiles.Length - 1
                                filetype = ParseUserLib(myfiles(i), crackObject(Crac_id).FlowType)

                                myfiles(i) = myfiles(i).Remove(0, myfiles(i).LastIndexOf("\") + 1)
                                myfiles(i) = System.IO.Path.GetFileNameWithoutExtension(myfiles(i))
                                If (myfiles(i) <> "New-Lib") And (filetype = crackObject(Crac_id).FlowType) Then
                                    cracType.Items.Add(myfiles(i))
                                End If
                            Next i
                        End If
                        If (cracType.Items.Count > 0) Then
                            cracType.SelectedItem = crackObject(Crac_id).cracLib
                            If (cracType.SelectedItem Is Nothing) Then
                                cracType.SelectedItem = "New"
                                crackObject(Crac_id).cracLib = "New"
                            End If
                            If cracType.SelectedItem = "New" Then
                                cracDeletefromLib.Enabled = False
                                enableInputsforCRAC(True)
                            Else
                                enableInputsforCRAC(False)
                                cracDeletefromLib.Enabled = True
                            End If
                        End If
                End Select
        End Select
        ' With a return plenum on a raised floor, remove-extension can be edited except for
        ' FlowType 1, and its box shows the stored remove_ext.
        If (objRoom.Retplenum = True) Then
            If (raisedFloor.Checked) Then
                If (crackObject(Crac_id).FlowType <> 1) Then
                    editcrackRemoveExt.Enabled = True

                Else
                    editcrackRemoveExt.Enabled = False
                End If
                editcrackRemoveExt.Checked = crackObject(count).remove_ext
            End If
            ' manufacturer is read again from cracManf, which every branch set to cracLibType. For
            ' Liebert and DataAire the height controls are not changed here. For other
            ' manufacturers, height can be edited only while remove-extension is checked.
            manufacturer = CStr(cracManf.SelectedItem)
            If manufacturer <> "Liebert" And manufacturer <> "DataAire" Then
                If (editcrackRemoveExt.Checked = True) Then

                    editCrackHghInput.Enabled = True
                    editCrackHghUnit.Enabled = True
                Else
                    editCrackHghInput.Enabled = False
                    editCrackHghUnit.Enabled = False

                End If
            End If
        Else
            ' Without a return plenum, remove-extension is disabled, and height can be edited for
            ' any manufacturer other than Liebert and DataAire.
            editcrackRemoveExt.Enabled = False
            manufacturer = CStr(cracManf.SelectedItem)
            If manufacturer <> "Liebert" And manufacturer <> "DataAire" Then
                editCrackHghInput.Enabled = True
                editCrackHghUnit.Enabled = True
            End If
        End If

        ' The stored unit indices are applied before the values, so each value is shown next to
        ' its own unit.
        editCrackXUnit.SelectedIndex = crackObject(Crac_id).Xunit
        editCrackYUnit.SelectedIndex = crackObject(Crac_id).Yunit
        editCracklenUnit.SelectedIndex = crackObject(Crac_id).lenUnit
        editCrackWidUnit.SelectedIndex = crackObject(Crac_id).widUnit
        editCrackHghUnit.SelectedIndex = crackObject(Crac_id).hghUnit


        editCrackXInput.Text = Math.Round(crackObject(Crac_id).XPos, 2)
        editCrackYInput.Text = Math.Round(crackObject(Crac_id).YPos, 2)
        ' Length and width are stored in graph units. They are divided by convertGraphLength and
        ' converted to the crack's unit by returnUsingUnit. For example, Len 240 with
        ' convertGraphLength 24 gives 10 before the unit conversion, then it is rounded to 2
        ' places.
        editCrackLenInput.Text = Math.Round(returnUsingUnit(crackObject(count).Len / convertGraphLength, crackObject(Crac_id).lenUnit), 2)
        editCrackWidInput.Text = Math.Round(returnUsingUnit(crackObject(count).Wid / convertGraphLength, crackObject(Crac_id).widUnit), 2)
        ' Height is shown exactly as stored, with no graph-length conversion and no rounding,
        ' unlike length and width.
        editCrackHghInput.Text = crackObject(count).Hgh
        ' X and Y are set again with 4 decimals, which replaces the 2-decimal text set just above.
        editCrackXInput.Text = Math.Round(crackObject(Crac_id).XPos, 4)
        editCrackYInput.Text = Math.Round(crackObject(Crac_id).YPos, 4)
        editCracklenUnit.SelectedIndex = crackObject(count).lenUnit
        editCrackWidUnit.SelectedIndex = crackObject(count).widUnit
        editCrackHghUnit.SelectedIndex = crackObject(count).hghUnit
        editCrackStatus.SelectedIndex = crackObject(count).CrackStatus
        ' Status index 0 checks editCrackStat and index 1 clears it. Any other index leaves the
        ' box as it was, and the coil-status box is enabled only while editCrackStat is checked.
        If editCrackStatus.SelectedIndex = 0 Then
            editCrackStat.Checked = True
        End If
        If editCrackStatus.SelectedIndex = 1 Then
            editCrackStat.Checked = False
        End If

        If editCrackStat.Checked = True Then
            editCrackCoilStatus.Enabled = True
        Else
            editCrackCoilStatus.Enabled = False
        End If
        editCrackCoilStatus.Checked = crackObject(count).coilstat
        editVaneCheck.Checked = crackObject(count).turningVane
        ' With a turning vane, the vane height and its unit come from the crack, and the allowed
        ' flow directions depend on the crack's footprint.
        If editVaneCheck.Checked = True Then
            editvanecurveflowlabel.Visible = True
            editVaneCurveFlow.Visible = True
            txtVaneHgh.Enabled = True
            cmbVaneHghUnit.Enabled = True
            cmbVaneHghUnit.SelectedIndex = crackObject(count).TurninhVaneHghUnit
            txtVaneHgh.Text = crackObject(count).TurningVaneHgh
            ' Both sides are brought to one unit by returntofeetindex before comparing. A length
            ' longer than the width allows only ±z, a wider crack allows only ±x, and a square one
            ' allows all four. For example, length 6 and width 3 in the same unit give "+z" and
            ' "-z".
            If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) > returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then

                editVaneCurveFlow.Items.Clear()
                editVaneCurveFlow.Items.Add("+z")
                editVaneCurveFlow.Items.Add("-z")


            End If
            If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) < returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then

                editVaneCurveFlow.Items.Clear()
                editVaneCurveFlow.Items.Add("+x")
                editVaneCurveFlow.Items.Add("-x")

            End If
            If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) = returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then

                editVaneCurveFlow.Items.Clear()
                editVaneCurveFlow.Items.Add("+x")
                editVaneCurveFlow.Items.Add("-x")
                editVaneCurveFlow.Items.Add("+z")
                editVaneCurveFlow.Items.Add("-z")

            End If
            ' Selects the stored direction. A direction not offered for the current footprint does
            ' not appear in the list.
            editVaneCurveFlow.SelectedItem = crackObject(count).FlowDirection

        Else
            ' Without a turning vane, the direction controls are hidden and the height controls
            ' are disabled but still filled.
            editvanecurveflowlabel.Visible = False
            editVaneCurveFlow.Visible = False

            txtVaneHgh.Enabled = False
            cmbVaneHghUnit.Enabled = False
            ' The text comes from editroompt. The unit index is first set from editroomptUnit and
            ' then replaced by UnitModule.ldUnit, which VaneHghIndex keeps.
            cmbVaneHghUnit.SelectedIndex = editroomptUnit.SelectedIndex
            txtVaneHgh.Text = editroompt.Text
            cmbVaneHghUnit.SelectedIndex = UnitModule.ldUnit
            VaneHghIndex = cmbVaneHghUnit.SelectedIndex

        End If


        ' Airflow is rounded to 3 places. Heat rejection, temperature drop and supply temperature
        ' get the same rounding below.
        editCrackairflowInput.Text = Math.Round(crackObject(count).airFlow, 3)
        editCrackairflowUnit.SelectedIndex = crackObject(count).airFlowUnit
        editCrackCCspec.SelectedIndex = crackObject(count).ccSpec

        ' ccSpec only chooses which panel is made visible: 0 heat rejection, 1 temperature drop, 2
        ' performance, 3 supply temperature. All four cases fill the same fields. Panels are not
        ' hidden here, and a ccSpec outside 0 to 3 shows none and fills nothing.
        Select Case editCrackCCspec.SelectedIndex
            Case 0
                editCrackHeatRejecPanel.Visible = True
                editCrackHeatRejecInput.Text = Math.Round(crackObject(count).heatRejec, 3)
                editCrackHeatRejecUnit.SelectedIndex = crackObject(count).heatRejecUnit
                editCrackTempDropInput.Text = Math.Round(crackObject(count).tempDrop, 3)
                editCrackTempDropUnit.SelectedIndex = crackObject(count).tempDropUnit
                editCrackSupTempInput.Text = Math.Round(crackObject(count).supTemp, 3)
                editCrackSupTempUnit.SelectedIndex = crackObject(count).supTempUnit
                editthermotemp.Text = crackObject(count).thermoStat
                editthermotempUnit.SelectedIndex = crackObject(count).thermoStatUnit
            Case 1
                editCrackTempDropPanel.Visible = True
                editCrackHeatRejecInput.Text = Math.Round(crackObject(count).heatRejec, 3)
                editCrackHeatRejecUnit.SelectedIndex = crackObject(count).heatRejecUnit
                editCrackTempDropInput.Text = Math.Round(crackObject(count).tempDrop, 3)
                editCrackTempDropUnit.SelectedIndex = crackObject(count).tempDropUnit

                editCrackSupTempInput.Text = Math.Round(crackObject(count).supTemp, 3)
                editCrackSupTempUnit.SelectedIndex = crackObject(count).supTempUnit
                editthermotemp.Text = crackObject(count).thermoStat
                editthermotempUnit.SelectedIndex = crackObject(count).thermoStatUnit
            Case 2
                editCracPerform.Visible = True
                editCrackHeatRejecInput.Text = Math.Round(crackObject(count).heatRejec, 3)
                editCrackHeatRejecUnit.SelectedIndex = crackObject(count).heatRejecUnit
                editCrackTempDropInput.Text = Math.Round(crackObject(count).tempDrop, 3)
                editCrackTempDropUnit.SelectedIndex = crackObject(count).tempDropUnit

                editCrackSupTempInput.Text = Math.Round(crackObject(count).supTemp, 3)
                editCrackSupTempUnit.SelectedIndex = crackObject(count).supTempUnit
                editthermotemp.Text = crackObject(count).thermoStat
                editthermotempUnit.SelectedIndex = crackObject(count).thermoStatUnit
            Case 3
                editCrackSupTempPanel.Visible = True
                editCrackHeatRejecInput.Text = Math.Round(crackObject(count).heatRejec, 3)
                editCrackHeatRejecUnit.SelectedIndex = crackObject(count).heatRejecUnit
                editCrackTempDropInput.Text = Math.Round(crackObject(count).tempDrop, 3)
                editCrackTempDropUnit.SelectedIndex = crackObject(count).tempDropUnit

                editCrackSupTempInput.Text = Math.Round(crackObject(count).supTemp, 3)
                editCrackSupTempUnit.SelectedIndex = crackObject(count).supTempUnit
                editthermotemp.Text = crackObject(count).thermoStat
                editthermotempUnit.SelectedIndex = crackObject(count).thermoStatUnit
        End Select
        editCrackColor.BackColor = crackObject(count).color
        editCrackFill.Checked = crackObject(count).Fill
        editCrackVisible.Checked = crackObject(count).Visible

        ' Selects this crack in the list built at the top. A crack that was left out there,
        ' because it is hidden, unflagged or unnamed, ends with no selection.
        editsubobjInput.SelectedItem = crackObject(count).name

        ' The texts set above are parsed again and rounded to 4 places. Values that already have 4
        ' or fewer decimals come back the same, so 12.35 stays 12.35.
        editCrackXInput.Text = Math.Round(CDbl(editCrackXInput.Text), 4)
        editCrackYInput.Text = Math.Round(CDbl(editCrackYInput.Text), 4)
        editCrackLenInput.Text = Math.Round(CDbl(editCrackLenInput.Text), 4)
        editCrackWidInput.Text = Math.Round(CDbl(editCrackWidInput.Text), 4)
        ' cracType is turned back on after branch 1 disabled it. On a non-raised floor, the
        ' general manufacturer combo stays locked.
        cracType.Enabled = True
        If nonRaisedFloor.Checked = True Then
            cracManf.Enabled = False

        End If

        ' The selection cleared at the start is restored now that every control holds this crack's
        ' data.
        DesignSurface1.SelectedObject = SelObj

    End Sub

#End Region
End Class
