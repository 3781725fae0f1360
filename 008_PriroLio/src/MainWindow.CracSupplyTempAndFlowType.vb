' Handles two edits to one crack in crackObject(Crac_id): committing its supply temperature with
' Enter, and switching its flow type. The Enter handler turns the selected object's position into
' model units and checks the supply and thermostat boxes. It then removes the crack's four
' attached drawings from DesignSurface1 and passes the position to recentCrackUpdate.
' ModeModule.dis_mode1 and dis_mode2 decide whether this runs directly, after a save prompt, or
' not at all. The flow-type handler resets the editing controls to per-type defaults; for index 1
' on a CRAC it also refills cracType from the user CRAC library folder and rebuilds a 13-point
' pCurve before editCrackUpdate. Every step reads and writes crackObject(Crac_id), so Crac_id must
' index the crack being edited whenever these handlers run.
Imports PriroLio.GraphicObjects


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    'crackObject is used for editing physical properties of every crack

    Friend WithEvents cmbCrackManfForFF As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Of these two combos, only cmbCrackManfForFF is ever made visible below (for flow type 1);
    ''' cmbCracManfForTF is hidden in both flow-type cases.
    ''' </summary>
    Friend WithEvents cmbCracManfForTF As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Applies the supply temperature only on Enter and only while a graphic object is selected. It
    ''' rejects bad supply or thermostat text by restoring the stored values, and otherwise redraws
    ''' the crack through recentCrackUpdate. Mode values other than 0 and 1 in dis_mode1 leave the
    ''' handler doing nothing.
    ''' </summary>
    Private Sub editcracksuptempInput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCrackSupTempInput.KeyDown
        Dim answer As Integer

        If e.KeyValue() = Keys.Enter Then
            If DesignSurface1.SelectedObject IsNot Nothing Then
                Dim x As Double
                Dim y As Double
                ' Graphic coordinates become model units by subtracting the surface origin and
                ' dividing by the scale, e.g. X = 250, Origin_x = 50 and convertGraphLength = 20
                ' give x = 10; these values are what recentCrackUpdate receives.
                x = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                y = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength

                ' Both modes at 0 means the edit is applied at once without any prompt; a non-zero
                ' dis_mode2 with dis_mode1 at 0 leads to the save question in the Else branch.
                If ModeModule.dis_mode1 = 0 Then
                    If ModeModule.dis_mode2 = 0 Then
                        SaveTheScratch()

                        ' The stored value and unit index are read before validation so a rejected
                        ' entry can put the text box and unit combo back exactly as the model has
                        ' them.
                        Dim storedSupTemp As Double = crackObject(Crac_id).supTemp
                        Dim temp17unit As Integer = crackObject(Crac_id).supTempUnit

                        ' Text that is not numeric is refused before the conversion, with the
                        ' same message as a value not above 0.
                        If Not IsNumeric(editCrackSupTempInput.Text) OrElse editCrackSupTempInput.Text <= 0 Then
                            MsgBox("Supply Temperature of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editCrackSupTempInput.Text = storedSupTemp
                            editCrackSupTempUnit.SelectedIndex = temp17unit
                            Exit Sub
                        Else
                            ' The thermostat box is validated on the same Enter press, so a bad
                            ' thermostat value blocks the supply temperature from being applied
                            ' even when the supply text is valid.
                            If checkForTstat(editthermotemp.Text) = False Then
                                Dim storedTstat As Double = crackObject(Crac_id).thermoStat
                                Dim temp14unit As Integer = crackObject(Crac_id).thermoStatUnit
                                MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editthermotemp.Text = storedTstat
                                editthermotempUnit.SelectedIndex = temp14unit
                                Exit Sub

                            End If
                        End If

                        ' Each of the four attached drawings is removed only when present, so a
                        ' crack lacking some of them does not reach DeleteObject with Nothing.
                        If crackObject(Crac_id).statObject IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                        End If

                        If crackObject(Crac_id).dirObject IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                        End If

                        If crackObject(Crac_id).recObject IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                        End If

                        If crackObject(Crac_id).makeText IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                        End If

                        ' The position computed at entry is handed on here; the deletions above
                        ' must come first because this call follows them with the crack's current
                        ' data.
                        recentCrackUpdate(x, y)
                        ' Exiting here keeps control from falling into the dis_mode1 = 1 block
                        ' below, which would validate and redraw a second time.
                        Exit Sub
                    Else
                        ' MsgBox returns a MsgBoxResult that is stored as an Integer; only OK
                        ' proceeds with the edit, any other answer takes the Else branch that
                        ' abandons it.
                        answer = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        If answer = MsgBoxResult.Ok Then
                            SaveTheScratch()

                            Dim storedSupTemp As Double = crackObject(Crac_id).supTemp
                            Dim temp18unit As Integer = crackObject(Crac_id).supTempUnit

                            If Not IsNumeric(editCrackSupTempInput.Text) OrElse editCrackSupTempInput.Text <= 0 Then
                                MsgBox("Supply Temperature of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editCrackSupTempInput.Text = storedSupTemp
                                editCrackSupTempUnit.SelectedIndex = temp18unit
                                Exit Sub
                            Else
                                If checkForTstat(editthermotemp.Text) = False Then
                                    Dim storedTstat As Double = crackObject(Crac_id).thermoStat
                                    Dim temp15unit As Integer = crackObject(Crac_id).thermoStatUnit
                                    MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                    editthermotemp.Text = storedTstat
                                    editthermotempUnit.SelectedIndex = temp15unit
                                    Exit Sub

                                End If
                            End If

                            If crackObject(Crac_id).statObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If

                            If crackObject(Crac_id).dirObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If

                            If crackObject(Crac_id).recObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If

                            If crackObject(Crac_id).makeText IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If

                            recentCrackUpdate(x, y)
                            ' The modes are set to 2 and 1 before Save As is invoked; they are
                            ' reset to 0 further down only when the file name changes.
                            ModeModule.dis_mode2 = 2
                            ModeModule.dis_mode1 = 1
                            Dim temp_name As String
                            temp_name = fname
                            ' The selection is cleared while the Save As handler runs and
                            ' afterwards is set to the room object, not back to the crack.
                            DesignSurface1.SelectedObject = Nothing
                            Call saveAsMenu_Click(sender, e)
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editPanel.Visible = False
                            ' A changed fname marks a completed save under a new name: both modes
                            ' return to 0 and SimName and SimLoc are emptied. When fname is
                            ' unchanged, dis_mode1 stays 1 and control continues into the
                            ' dis_mode1 = 1 block below, which runs the validation and redraw
                            ' again.
                            If Not temp_name = fname Then
                                ModeModule.dis_mode2 = 0
                                ModeModule.dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""
                            End If

                        Else
                            ' Choosing Cancel discards the typed value: the room becomes the
                            ' selection, the room tabs replace the crack tabs, and dis_mode2 is
                            ' set to 1.
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()

                            ModeModule.dis_mode2 = 1
                            Exit Sub
                        End If
                    End If
                End If
                ' Reached when dis_mode1 was already 1 on entry, or after the OK branch above when
                ' Save As left fname unchanged; it applies the edit without asking.
                If ModeModule.dis_mode1 = 1 Then
                    SaveTheScratch()

                    Dim storedSupTemp As Double = crackObject(Crac_id).supTemp
                    Dim temp19unit As Integer = crackObject(Crac_id).supTempUnit

                    If Not IsNumeric(editCrackSupTempInput.Text) OrElse editCrackSupTempInput.Text <= 0 Then
                        MsgBox("Supply Temperature of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editCrackSupTempInput.Text = storedSupTemp
                        editCrackSupTempUnit.SelectedIndex = temp19unit
                        Exit Sub
                    Else
                        If checkForTstat(editthermotemp.Text) = False Then
                            Dim storedTstat As Double = crackObject(Crac_id).thermoStat
                            Dim temp16unit As Integer = crackObject(Crac_id).thermoStatUnit
                            MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editthermotemp.Text = storedTstat
                            editthermotempUnit.SelectedIndex = temp16unit
                            Exit Sub

                        End If
                    End If

                    If crackObject(Crac_id).statObject IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If

                    If crackObject(Crac_id).dirObject IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If

                    If crackObject(Crac_id).recObject IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If

                    If crackObject(Crac_id).makeText IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If

                    recentCrackUpdate(x, y)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same body as the handler above, but with no Handles clause it runs only when attached with
    ''' AddHandler or called directly.
    ''' </summary>
    Private Sub editcracksuptempInput_Keydown_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim answer As Integer

        If e.KeyValue() = Keys.Enter Then
            If DesignSurface1.SelectedObject IsNot Nothing Then
                Dim x As Double
                Dim y As Double
                ' Same origin-and-scale conversion as in the first handler, giving the position
                ' later passed to recentCrackUpdate.
                x = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                y = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength

                If ModeModule.dis_mode1 = 0 Then
                    If ModeModule.dis_mode2 = 0 Then
                        SaveTheScratch()

                        Dim storedSupTemp As Double = crackObject(Crac_id).supTemp
                        Dim temp17unit As Integer = crackObject(Crac_id).supTempUnit

                        If Not IsNumeric(editCrackSupTempInput.Text) OrElse editCrackSupTempInput.Text <= 0 Then
                            MsgBox("Supply Temperature of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editCrackSupTempInput.Text = storedSupTemp
                            editCrackSupTempUnit.SelectedIndex = temp17unit
                            Exit Sub
                        Else
                            If checkForTstat(editthermotemp.Text) = False Then
                                Dim storedTstat As Double = crackObject(Crac_id).thermoStat
                                Dim temp14unit As Integer = crackObject(Crac_id).thermoStatUnit
                                MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editthermotemp.Text = storedTstat
                                editthermotempUnit.SelectedIndex = temp14unit
                                Exit Sub

                            End If
                        End If

                        If crackObject(Crac_id).statObject IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                        End If

                        If crackObject(Crac_id).dirObject IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                        End If

                        If crackObject(Crac_id).recObject IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                        End If

                        If crackObject(Crac_id).makeText IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                        End If

                        recentCrackUpdate(x, y)
                        Exit Sub
                    Else
                        ' OK applies the edit and opens Save As; any other answer selects the room
                        ' and sets dis_mode2 to 1 without applying the value.
                        answer = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        If answer = MsgBoxResult.Ok Then
                            SaveTheScratch()

                            Dim storedSupTemp As Double = crackObject(Crac_id).supTemp
                            Dim temp18unit As Integer = crackObject(Crac_id).supTempUnit

                            If Not IsNumeric(editCrackSupTempInput.Text) OrElse editCrackSupTempInput.Text <= 0 Then
                                MsgBox("Supply Temperature of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editCrackSupTempInput.Text = storedSupTemp
                                editCrackSupTempUnit.SelectedIndex = temp18unit
                                Exit Sub
                            Else
                                If checkForTstat(editthermotemp.Text) = False Then
                                    Dim storedTstat As Double = crackObject(Crac_id).thermoStat
                                    Dim temp15unit As Integer = crackObject(Crac_id).thermoStatUnit
                                    MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                    editthermotemp.Text = storedTstat
                                    editthermotempUnit.SelectedIndex = temp15unit
                                    Exit Sub

                                End If
                            End If

                            If crackObject(Crac_id).statObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If

                            If crackObject(Crac_id).dirObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If

                            If crackObject(Crac_id).recObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If

                            If crackObject(Crac_id).makeText IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If

                            recentCrackUpdate(x, y)
                            ModeModule.dis_mode2 = 2
                            ModeModule.dis_mode1 = 1
                            Dim temp_name As String
                            temp_name = fname
                            DesignSurface1.SelectedObject = Nothing
                            Call saveAsMenu_Click(sender, e)
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editPanel.Visible = False
                            ' As above, an unchanged fname leaves dis_mode1 at 1, so the block
                            ' after this one repeats the validation and redraw.
                            If Not temp_name = fname Then
                                ModeModule.dis_mode2 = 0
                                ModeModule.dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""
                            End If

                        Else
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()

                            ModeModule.dis_mode2 = 1
                            Exit Sub
                        End If
                    End If
                End If
                ' The prompt-free path, also reached after the OK branch when the file name was
                ' not changed.
                If ModeModule.dis_mode1 = 1 Then
                    SaveTheScratch()

                    Dim storedSupTemp As Double = crackObject(Crac_id).supTemp
                    Dim temp19unit As Integer = crackObject(Crac_id).supTempUnit

                    If Not IsNumeric(editCrackSupTempInput.Text) OrElse editCrackSupTempInput.Text <= 0 Then
                        MsgBox("Supply Temperature of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editCrackSupTempInput.Text = storedSupTemp
                        editCrackSupTempUnit.SelectedIndex = temp19unit
                        Exit Sub
                    Else
                        If checkForTstat(editthermotemp.Text) = False Then
                            Dim storedTstat As Double = crackObject(Crac_id).thermoStat
                            Dim temp16unit As Integer = crackObject(Crac_id).thermoStatUnit
                            MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editthermotemp.Text = storedTstat
                            editthermotempUnit.SelectedIndex = temp16unit
                            Exit Sub

                        End If
                    End If

                    If crackObject(Crac_id).statObject IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If

                    If crackObject(Crac_id).dirObject IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If

                    If crackObject(Crac_id).recObject IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If

                    If crackObject(Crac_id).makeText IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If

                    recentCrackUpdate(x, y)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Reconfigures the crack editor when the flow type changes. Index 0 restores
    ''' manufacturer-based editing with its defaults, index 1 switches to front flow with its own
    ''' defaults, library list and performance curve, and other indices only reach the duct check at
    ''' the end. Nothing happens while no object is selected.
    ''' </summary>
    Private Sub CracFLowType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CracFLowType.SelectedIndexChanged

        If DesignSurface1.SelectedObject IsNot Nothing Then
            Select Case CracFLowType.SelectedIndex
                Case Is = 0

                    ' Index 0 shows the regular manufacturer combo and turns off the front-flow
                    ' direction controls that index 1 enables.
                    cmbCrackManfForFF.Visible = False
                    cmbCracManfForTF.Visible = False
                    cracManf.Visible = True
                    cracManf.Enabled = True
                    cracType.Enabled = True
                    editfrontflow.Enabled = False
                    editfrontflowdir.Enabled = False
                    ' The selection is held here and assigned back after the control defaults are
                    ' written, so DesignSurface1.SelectedObject again refers to the same object.
                    Dim temp_o As GraphicObject = DesignSurface1.SelectedObject

                    ' Defaults for index 0, all with unit index 0: length 2, height 6, width 4 and
                    ' airflow 3200.
                    editCracklenUnit.SelectedIndex = 0
                    editCrackLenInput.Text = 2
                    editCrackHghUnit.SelectedIndex = 0
                    editCrackHghInput.Text = 6
                    editCrackWidUnit.SelectedIndex = 0
                    editCrackWidInput.Text = 4
                    editCrackairflowUnit.SelectedIndex = 0
                    editCrackairflowInput.Text = 3200

                    ' The CC spec combo goes to index 3, the thermostat to 15.556 with unit index
                    ' 2, and the manufacturer to index 2.
                    editCrackCCspec.SelectedIndex = 3
                    editthermotempUnit.SelectedIndex = 2
                    editthermotemp.Text = 15.556
                    cracManf.SelectedIndex = 2


                    DesignSurface1.SelectedObject = temp_o

                    ' The vane option is re-enabled only on a raised floor; index 1 disables it
                    ' unconditionally.
                    If raisedFloor.Checked = True Then
                        editVaneCheck.Enabled = True
                    End If

                Case 1
                    ' Index 1 shows only the front-flow manufacturer combo and sets both
                    ' manufacturer combos to "User Defined". The user-library refill below depends
                    ' on cracManf.SelectedItem then reading "User Defined".
                    cmbCrackManfForFF.Visible = True
                    cracManf.Visible = False
                    cmbCracManfForTF.Visible = False
                    cmbCrackManfForFF.SelectedItem = "User Defined"
                    cracManf.SelectedItem = "User Defined"

                    cracManf.Enabled = False
                    cracType.Enabled = False
                    editVaneCheck.Enabled = False
                    editfrontflow.Enabled = True
                    editfrontflowdir.Enabled = True
                    editfrontflowdir.SelectedItem = "+Z"
                    ' The direction is also written straight into the model, because
                    ' editfrontflowdir_SelectedIndexChanged stores a direction only when FlowType
                    ' is already 1.
                    crackObject(Crac_id).Frontflowdir = "+Z"

                    ' Defaults for index 1, all with unit index 0: length 1, height 6.5, width 3.5
                    ' and airflow 4000.
                    editCracklenUnit.SelectedIndex = 0
                    editCrackLenInput.Text = 1
                    editCrackHghUnit.SelectedIndex = 0
                    editCrackHghInput.Text = 6.5
                    editCrackWidUnit.SelectedIndex = 0
                    editCrackWidInput.Text = 3.5
                    editCrackairflowUnit.SelectedIndex = 0
                    editCrackairflowInput.Text = 4000
                    ' The out count is raised to at least 2 for front flow; a larger existing
                    ' count is kept.
                    If crackObject(Crac_id).out.num < 2 Then
                        crackObject(Crac_id).out.num = 2
                    End If


                    If DesignSurface1.SelectedObject IsNot Nothing Then
                        ' The library refill and curve rebuild below run only when the selected
                        ' object's type is "CRAC"; the control defaults above apply to any
                        ' selection.
                        If DesignSurface1.SelectedObject.type = "CRAC" Then
                            SaveTheScratch()

                            Dim temp As String
                            temp = cracManf.SelectedItem
                            If temp = "User Defined" Then

                                findDir()
                                Dim dirnm As String
                                ' The library folder sits under the user working directory; when
                                ' it does not exist, cracType keeps its current items and no
                                ' library selection is made.
                                dirnm = (getUserWorkingDir() & "\CoolSim_Files\User_Lib\CRAC_Lib\")

                                Dim index As Integer

                                If System.IO.Directory.Exists(dirnm) Then

                                    Dim files() As String = System.IO.Directory.GetFiles(dirnm)
                                    ' All paths share the same folder prefix, so sorting the full
                                    ' paths orders the list by file name.
                                    Array.Sort(files)

                                    cracType.Items.Clear()

                                    ' "New" is always the first entry, so the count test below is
                                    ' always true once this folder exists, even when it holds no
                                    ' files.
                                    cracType.Items.Add("New")


                                    For index = 0 To files.Length - 1

                                        ' For "...\CRAC_Lib\Unit A.txt" the Remove leaves
                                        ' "Unit A.txt", and the extension after the last dot is
                                        ' then dropped, giving "Unit A". A name with no dot is kept.
                                        files(index) = files(index).Remove(0, files(index).LastIndexOf("\") + 1)
                                        files(index) = System.IO.Path.GetFileNameWithoutExtension(files(index))

                                        ' A file whose base name is "New-Lib" is left out of the
                                        ' list; every other base name is added, duplicates
                                        ' included.
                                        If files(index) <> "New-Lib" Then
                                            cracType.Items.Add(files(index))
                                        End If
                                    Next
                                    If cracType.Items.Count > 0 Then
                                        Dim temp_o As GraphicObject = DesignSurface1.SelectedObject
                                        ' The selection is cleared while cracType moves to "New",
                                        ' so handlers that first test SelectedObject, as the ones
                                        ' in this file do, skip their work during the change. It
                                        ' is restored right after.
                                        DesignSurface1.SelectedObject = Nothing
                                        cracType.SelectedIndex = 0
                                        DesignSurface1.SelectedObject = temp_o
                                        cracDeletefromLib.Enabled = True
                                        crackObject(Crac_id).cracLibType = "User Defined"
                                        crackObject(Crac_id).cracLib = "New"


                                        ' The library fields are set to "User Defined" and "New"
                                        ' before updateBttn_Click is called, so that call sees the
                                        ' new library choice.
                                        Call updateBttn_Click(sender, e)
                                    End If

                                End If



                            End If
                            ' From here on the steps run for every CRAC on index 1, whether or not
                            ' the user-library branch above was taken.
                            changeMyCRAC()
                            crackObject(Crac_id).ccSpec = 2

                            Dim i As Integer

                            ' The curve gets 13 points with method 0. Its thermostat value is 75
                            ' in unit code 0, converted to Kelvin and then to tmUnit.
                            crackObject(Crac_id).pCurve.num = 13
                            crackObject(Crac_id).pCurve.method = 0

                            ' Inputs to returntokelvinAbsolute and returntoWatt use unit code 0. The
                            ' stored results are in the current tmUnit and cpUnit, which are also
                            ' written to tstatu, retu and heatu.
                            crackObject(Crac_id).pCurve.tstat = returntempusingUnitAbsolute(returntokelvinAbsolute(75, 0), tmUnit)
                            crackObject(Crac_id).pCurve.tstatu = tmUnit
                            crackObject(Crac_id).pCurve.retu = tmUnit
                            crackObject(Crac_id).pCurve.heatu = cpUnit

                            ' ReDim with an upper bound of num makes 14 slots (0 to 13); only
                            ' slots 0 to 12 are filled below, and slot 13 keeps the default 0.
                            ReDim crackObject(Crac_id).pCurve.data1(crackObject(Crac_id).pCurve.num)
                            ReDim crackObject(Crac_id).pCurve.data2(crackObject(Crac_id).pCurve.num)
                            ReDim crackObject(Crac_id).pCurve.data3(crackObject(Crac_id).pCurve.num)
                            ReDim crackObject(Crac_id).pCurve.data4(crackObject(Crac_id).pCurve.num)
                            ReDim crackObject(Crac_id).pCurve.data5(crackObject(Crac_id).pCurve.num)
                            ReDim crackObject(Crac_id).pCurve.atu(crackObject(Crac_id).pCurve.num)
                            ReDim crackObject(Crac_id).pCurve.stu(crackObject(Crac_id).pCurve.num)
                            ReDim crackObject(Crac_id).pCurve.tdu(crackObject(Crac_id).pCurve.num)
                            ReDim crackObject(Crac_id).pCurve.hru(crackObject(Crac_id).pCurve.num)

                            ' This loop puts 85 in every data1 slot and zeros everywhere else. The
                            ' explicit assignments below then overwrite data1 and data2 for all 13
                            ' points, so only the zeroed data3 to data5 and unit arrays survive
                            ' from it.
                            For i = 0 To crackObject(Crac_id).pCurve.num - 1

                                crackObject(Crac_id).pCurve.data1(i) = 85
                                crackObject(Crac_id).pCurve.data2(i) = 0
                                crackObject(Crac_id).pCurve.data3(i) = 0
                                crackObject(Crac_id).pCurve.data4(i) = 0
                                crackObject(Crac_id).pCurve.data5(i) = 0
                                crackObject(Crac_id).pCurve.atu(i) = 0
                                crackObject(Crac_id).pCurve.stu(i) = 0
                                crackObject(Crac_id).pCurve.tdu(i) = 0
                                crackObject(Crac_id).pCurve.hru(i) = 0

                            Next

                            ' Each point pairs a temperature in unit code 0 (85, 86, 90 … 110)
                            ' with a value passed through returntoWatt from unit code 0, both
                            ' stored in the current tmUnit and cpUnit. E.g. point 0 is 85 with
                            ' 19.837.
                            crackObject(Crac_id).pCurve.data1(0) = (returntempusingUnitAbsolute(returntokelvinAbsolute(85, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(0) = (returnCCapUsingUnit(returntoWatt(19.837, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(1) = (returntempusingUnitAbsolute(returntokelvinAbsolute(86, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(1) = (returnCCapUsingUnit(returntoWatt(20.5652, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(2) = (returntempusingUnitAbsolute(returntokelvinAbsolute(90, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(2) = (returnCCapUsingUnit(returntoWatt(23.478, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(3) = (returntempusingUnitAbsolute(returntokelvinAbsolute(92, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(3) = (returnCCapUsingUnit(returntoWatt(24.9344, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(4) = (returntempusingUnitAbsolute(returntokelvinAbsolute(95, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(4) = (returnCCapUsingUnit(returntoWatt(27.119, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(5) = (returntempusingUnitAbsolute(returntokelvinAbsolute(98, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(5) = (returnCCapUsingUnit(returntoWatt(29.3036, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(6) = (returntempusingUnitAbsolute(returntokelvinAbsolute(100, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(6) = (returnCCapUsingUnit(returntoWatt(30.76, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(7) = (returntempusingUnitAbsolute(returntokelvinAbsolute(103, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(7) = (returnCCapUsingUnit(returntoWatt(32.9446, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(8) = (returntempusingUnitAbsolute(returntokelvinAbsolute(104, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(8) = (returnCCapUsingUnit(returntoWatt(33.6728, 0), cpUnit))
                            ' The second value rises from 19.837 at 85 to 34.4 at 105 and stays at
                            ' 34.4 for 106, 108 and 110, so the last four points are level.
                            crackObject(Crac_id).pCurve.data1(9) = (returntempusingUnitAbsolute(returntokelvinAbsolute(105, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(9) = (returnCCapUsingUnit(returntoWatt(34.4, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(10) = (returntempusingUnitAbsolute(returntokelvinAbsolute(106, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(10) = (returnCCapUsingUnit(returntoWatt(34.4, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(11) = (returntempusingUnitAbsolute(returntokelvinAbsolute(108, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(11) = (returnCCapUsingUnit(returntoWatt(34.4, 0), cpUnit))
                            crackObject(Crac_id).pCurve.data1(12) = (returntempusingUnitAbsolute(returntokelvinAbsolute(110, 0), tmUnit))
                            crackObject(Crac_id).pCurve.data2(12) = (returnCCapUsingUnit(returntoWatt(34.4, 0), cpUnit))

                            ' editCrackUpdate is reached only after the curve arrays are complete,
                            ' and only on this CRAC path of index 1.
                            editCrackUpdate()

                        End If
                    End If

            End Select

            ' The duct check runs for every flow-type index, including ones with no Case. A
            ' Ductflag of 1 disables the geometry controls; any other value enables them.
            If crackObject(Crac_id).Ductflag = 1 Then
                Call DesableCracGeoForDuct()
            Else
                Call EnableCracGeoForDuct()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Stores the front-flow direction chosen in editfrontflowdir, but only while the crack's
    ''' FlowType is 1; in any other flow type the choice is ignored. It has no Handles clause, so it
    ''' runs only when attached or called elsewhere.
    ''' </summary>
    Private Sub editfrontflowdir_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If DesignSurface1.SelectedObject IsNot Nothing Then
            If crackObject(Crac_id).FlowType = 1 Then
                ' Indices 0 to 3 map to "+X", "-X", "+Z" and "-Z"; any other index, such as -1 for
                ' no selection, leaves Frontflowdir unchanged.
                Select Case editfrontflowdir.SelectedIndex
                    Case 0
                        crackObject(Crac_id).Frontflowdir = "+X"
                    Case 1
                        crackObject(Crac_id).Frontflowdir = "-X"
                    Case 2
                        crackObject(Crac_id).Frontflowdir = "+Z"
                    Case 3
                        crackObject(Crac_id).Frontflowdir = "-Z"
                End Select
                ' updateBttn_Click is called even when the index matched none of the four cases.
                Call updateBttn_Click(sender, e)
            Else
                Exit Sub
            End If
        End If
    End Sub

End Class
