' Edits two kinds of objects on the design surface: the performance curve of the crack object
' picked by Crac_id, and the position, size, open area and name of the cable object picked by
' Cable_id. For the curve, the stored data is copied into the shared fields of CracSpeciModule and
' CracDataModule, CRACPerformDataForm is shown, and after OK the ModeModule flags dis_mode1 and
' dis_mode2 decide whether changePerformdata is applied at once, after a save prompt, or not at
' all. The cable handlers check their input and then commit through updateBttn_Click when Enter is
' pressed. The cable unit selectors convert the stored value into the newly chosen unit.
Option Explicit On
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports PriroLio.GraphicObjects


Imports System.Data.SqlClient

Partial Public Class MainWindow
    Inherits Form

    ''' <summary>
    ''' Runs only while something is selected on DesignSurface1, but the curve it copies belongs to
    ''' crackObject(Crac_id), not to the selected object itself.
    ''' </summary>
    Private Sub editCrackPerformBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCrackPerformBttn.Click
        If Not DesignSurface1.SelectedObject Is Nothing Then

            ' The scalar settings and unit codes are copied before the arrays are resized, because
            ' num sets the bounds used below.
            CracSpeciModule.num = crackObject(Crac_id).pCurve.num
            CracSpeciModule.method = crackObject(Crac_id).pCurve.method
            CracSpeciModule.flowRate = crackObject(Crac_id).pCurve.flowRate
            CracSpeciModule.flowRateUnit = crackObject(Crac_id).pCurve.flowRateUnit
            CracSpeciModule.tstat = crackObject(Crac_id).pCurve.tstat
            CracSpeciModule.tstatu = crackObject(Crac_id).pCurve.tstatu
            CracSpeciModule.retu = crackObject(Crac_id).pCurve.retu
            CracSpeciModule.tempu = crackObject(Crac_id).pCurve.tempu
            CracSpeciModule.dropu = crackObject(Crac_id).pCurve.dropu
            CracSpeciModule.heatu = crackObject(Crac_id).pCurve.heatu

            CracSpeciModule.libcool = crackObject(Crac_id).pCurve.libcool
            CracSpeciModule.libsuptemp = crackObject(Crac_id).pCurve.libsuptemp
            CracSpeciModule.libtempdrop = crackObject(Crac_id).pCurve.libtempdrop

            ' frontflowvar is a 0/1 flag: FlowType 1 gives 1 and any other FlowType gives 0.
            If crackObject(Crac_id).FlowType = 1 Then
                CracSpeciModule.frontflowvar = 1
            Else
                CracSpeciModule.frontflowvar = 0
            End If


            ' ReDim with num gives an upper bound of num, so each array holds num+1 slots, and the
            ' loop fills only indices 0 to num-1. For example, num = 5 gives six slots, copies
            ' indices 0–4 and leaves index 5 at its default. ReDim without Preserve also drops
            ' whatever an earlier edit left in these arrays.
            ReDim CracSpeciModule.data1(CracSpeciModule.num)
            ReDim CracSpeciModule.data2(CracSpeciModule.num)
            ReDim CracSpeciModule.data3(CracSpeciModule.num)
            ReDim CracSpeciModule.data4(CracSpeciModule.num)
            ReDim CracSpeciModule.data5(CracSpeciModule.num)

            ReDim CracSpeciModule.atu(CracSpeciModule.num)
            ReDim CracSpeciModule.hru(CracSpeciModule.num)
            ReDim CracSpeciModule.stu(CracSpeciModule.num)
            ReDim CracSpeciModule.tdu(CracSpeciModule.num)


            ' CracDataModule keeps its own count and its own copy of data3–data5, alongside the
            ' copies in CracSpeciModule.
            CracDataModule.num = CracSpeciModule.num
            ReDim CracDataModule.data3(CracSpeciModule.num)
            ReDim CracDataModule.data4(CracSpeciModule.num)
            ReDim CracDataModule.data5(CracSpeciModule.num)


            For i = 0 To CracSpeciModule.num - 1
                CracSpeciModule.data1(i) = crackObject(Crac_id).pCurve.data1(i)
                CracSpeciModule.data2(i) = crackObject(Crac_id).pCurve.data2(i)
                CracSpeciModule.data3(i) = crackObject(Crac_id).pCurve.data3(i)
                CracSpeciModule.data4(i) = crackObject(Crac_id).pCurve.data4(i)
                CracSpeciModule.data5(i) = crackObject(Crac_id).pCurve.data5(i)


                CracDataModule.data3(i) = crackObject(Crac_id).pCurve.data3(i)
                CracDataModule.data4(i) = crackObject(Crac_id).pCurve.data4(i)
                CracDataModule.data5(i) = crackObject(Crac_id).pCurve.data5(i)


                ' atu is copied for every point, but only one of hru, stu or tdu is copied, chosen
                ' by method 0, 1 or 2. The other two stay at their ReDim defaults, and for any
                ' other method value none of the three is filled.
                CracSpeciModule.atu(i) = crackObject(Crac_id).pCurve.atu(i)
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.hru(i) = crackObject(Crac_id).pCurve.hru(i)
                End If
                If CracSpeciModule.method = 1 Then

                    CracSpeciModule.stu(i) = crackObject(Crac_id).pCurve.stu(i)
                End If
                If CracSpeciModule.method = 2 Then

                    CracSpeciModule.tdu(i) = crackObject(Crac_id).pCurve.tdu(i)
                End If
            Next
            ' With num = 0 the loop copies nothing, and SetPcurveforCracSpeci fills the curve instead.
            If CracSpeciModule.num = 0 Then
                SetPcurveforCracSpeci()
            End If
            ' For a curve taken from a library, the library type and name are restored; otherwise
            ' cracLib becomes "New" and cracLibtype keeps its previous value.
            If crackObject(Crac_id).libperform = True Then
                cracLibtype = crackObject(Crac_id).cracLibType
                cracLib = crackObject(Crac_id).cracLib
            Else
                cracLib = "New"
            End If
            Dim frm As New CRACPerformDataForm


            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' When both flags are 0, the edited curve is applied at once. When dis_mode1 is 0
                ' and dis_mode2 is not, the save prompt appears only if checkPerformDiff returns
                ' True. If it returns False, nothing is applied, because dis_mode1 is still 0 at
                ' the later check.
                If ModeModule.dis_mode1 = 0 Then


                    If ModeModule.dis_mode2 = 0 Then


                        changePerformdata()
                        Exit Sub
                    Else


                        If checkPerformDiff() Then
                            Dim answer As Integer
                            ' OK at the prompt applies the curve, moves the flags to dis_mode2 = 2
                            ' and dis_mode1 = 1, and runs Save As. Afterwards the editor returns
                            ' to the room view.
                            answer = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                            If answer = vbOK Then
                                'save the performance curve data
                                changePerformdata()

                                ModeModule.dis_mode2 = 2
                                ModeModule.dis_mode1 = 1
                                Dim fappname As String
                                ' fname is remembered so that a different file name after Save As
                                ' can be detected. When the name differs, both mode flags go back
                                ' to 0 and SimName and SimLoc are cleared again.
                                fappname = fname
                                ' The selection is cleared before Save As runs. Afterwards it is
                                ' set to roomGraphicobject, and only the room tab control stays
                                ' visible among the edit tab controls.
                                DesignSurface1.SelectedObject = Nothing
                                SimName = ""
                                SimLoc = ""

                                saveAsMenu_Click(sender, e)
                                DesignSurface1.SelectedObject = roomGraphicobject
                                editCrackTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editRoomTabControl.Visible = True
                                editroomupdate()
                                editPanel.Visible = False
                                If fappname <> fname Then
                                    ModeModule.dis_mode2 = 0
                                    ModeModule.dis_mode1 = 0
                                    SimName = ""
                                    SimLoc = ""
                                End If
                            Else
                                ' Cancel at the prompt returns to the room view without applying
                                ' the dialog's values, sets dis_mode2 to 1 and leaves the handler.
                                DesignSurface1.SelectedObject = roomGraphicobject
                                editCrackTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editRoomTabControl.Visible = True
                                editroomupdate()
                                ModeModule.dis_mode2 = 1
                                Exit Sub

                            End If

                        End If

                    End If
                End If



                ' This check is also reached after the save branch, where dis_mode1 is still 1 if
                ' the file name did not change.
                If ModeModule.dis_mode1 = 1 Then
                    changePerformdata()
                End If
            Else
                ' Any dialog result other than OK leaves the object's curve untouched.
                Exit Sub

            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter commits the edited X distance through updateBttn_Click; every other key passes through
    ''' unhandled.
    ''' </summary>
    Private Sub editCableXDist_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCableXDist.KeyDown
        If Not DesignSurface1.SelectedObject Is Nothing Then


            If e.KeyValue = Keys.Enter Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter commits the edited Z distance through updateBttn_Click.
    ''' </summary>
    Private Sub editCablezDist_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCableZDist.KeyDown
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If e.KeyValue = Keys.Enter Then

                updateBttn_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter commits the edited length through updateBttn_Click.
    ''' </summary>
    Private Sub editCablelen_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCableLen.KeyDown
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If e.KeyValue = Keys.Enter Then
                Dim len As Double
                len = returntofeetindex(editCableLen.Text, editCableLenunit.SelectedIndex)

                updateBttn_Click(sender, e)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Enter commits the edited width through updateBttn_Click.
    ''' </summary>
    Private Sub editCablewid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCableWid.KeyDown
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If e.KeyValue = Keys.Enter Then
                Dim wid As Double
                wid = returntofeetindex(editCableWid.Text, editCableWidunit.SelectedIndex)

                updateBttn_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub editCableopen_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCableOpen.KeyDown
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If e.KeyValue = Keys.Enter Then
                ' Text is converted to a number for these comparisons; text that is not numeric
                ' is refused with the negative one. Values from 0 to 100 inclusive pass.
                If Not IsNumeric(editCableOpen.Text) OrElse editCableOpen.Text < 0 Then
                    MsgBox("Percent open area can not be negative", MsgBoxStyle.Information)
                    editCableOpen.Text = cableObject(Cable_id).open
                    Exit Sub
                End If
                ' Only numeric text of 0 or more reaches this check. For example, 150 is refused
                ' and the box is reset to cableObject(Cable_id).open, while exactly 100 passes.
                If editCableOpen.Text > 100 Then
                    MsgBox("Percent open area can not be greater than 100", MsgBoxStyle.Information)
                    editCableOpen.Text = cableObject(Cable_id).open
                    Exit Sub
                End If

                updateBttn_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies its text into editCableName and runs that box's handler with the same key arguments,
    ''' so both boxes share one validation path.
    ''' </summary>
    Private Sub dummyCablename_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dummyCableName.KeyDown
        editCableName.Text = dummyCableName.Text
        editCablename_Keydown(sender, e)
    End Sub

    ''' <summary>
    ''' Acts only on Enter, and only while an object is selected. An empty name is refused and the
    ''' stored name is put back.
    ''' </summary>
    Private Sub editCablename_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCableName.KeyDown
        If e.KeyValue = Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                If editCableName.Text.Length <> 0 Then
                    ' Every cable is compared, including the one being edited, so re-entering its
                    ' current name is rejected as a duplicate. The check reads spaces as the
                    ' underscores they become.
                    For i = 0 To cable_count - 1
                        If editCableName.Text.Replace(" ", "_") = cableObject(i).name Then
                            MsgBox("This name is already associated with other Cable Cutout object", MsgBoxStyle.Information)
                            editCableName.Text = cableObject(Cable_id).name

                            Exit Sub
                        End If
                    Next
                    ' After the duplicate check, the name is stored with underscores. The
                    ' currently selected entry in editsubobjInput is replaced by the new name,
                    ' added at the end of the list and reselected before updateBttn_Click commits
                    ' the change.
                    editCableName.Text = editCableName.Text.Replace(" ", "_")
                    editsubobjInput.Items.Remove(editsubobjInput.SelectedItem)
                    editsubobjInput.Items.Add(editCableName.Text)
                    editsubobjInput.SelectedItem = editCableName.Text
                    updateBttn_Click(sender, e)
                Else
                    MsgBox("Name of Cable can not be empty, hence name is not changed", MsgBoxStyle.Information)

                    editCableName.Text = cableObject(Cable_id).name
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the selected object's Type is "CABLE". The stored x is first turned into feet
    ''' using its old unit index, then into the new unit, and only after that is xunit updated.
    ''' Updating xunit first would convert from the wrong unit. The result is shown rounded to four
    ''' decimals.
    ''' </summary>
    Private Sub editCableXUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableXUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "CABLE" Then
                cableObject(Cable_id).x = returnUsingUnit(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), editCableXUnit.SelectedIndex)
                cableObject(Cable_id).xunit = editCableXUnit.SelectedIndex
                editCableXDist.Text = Math.Round(cableObject(Cable_id).x, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same conversion as for X: z is converted using the old zunit before zunit takes the new
    ''' index.
    ''' </summary>
    Private Sub editCableZUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableZUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "CABLE" Then
                cableObject(Cable_id).z = returnUsingUnit(returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit), editCableZUnit.SelectedIndex)
                cableObject(Cable_id).zunit = editCableZUnit.SelectedIndex
                editCableZDist.Text = Math.Round(cableObject(Cable_id).z, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same conversion for the length: lenunit must still hold the old index while len is
    ''' converted.
    ''' </summary>
    Private Sub editCableLenunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableLenunit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "CABLE" Then
                cableObject(Cable_id).len = returnUsingUnit(returntofeetindex(cableObject(Cable_id).len, cableObject(Cable_id).lenunit), editCableLenunit.SelectedIndex)
                cableObject(Cable_id).lenunit = editCableLenunit.SelectedIndex
                editCableLen.Text = Math.Round(cableObject(Cable_id).len, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same conversion for the width: widunit must still hold the old index while wid is converted.
    ''' </summary>
    Private Sub editCableWidunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableWidunit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "CABLE" Then
                cableObject(Cable_id).wid = returnUsingUnit(returntofeetindex(cableObject(Cable_id).wid, cableObject(Cable_id).widunit), editCableWidunit.SelectedIndex)
                cableObject(Cable_id).widunit = editCableWidunit.SelectedIndex
                editCableWid.Text = Math.Round(cableObject(Cable_id).wid, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Changing the open-area unit selection has no effect here.
    ''' </summary>
    Private Sub editCableOpenunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableOpenunit.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Forwards to editRackNum_ValueChanged with the same arguments; it has no Handles clause of
    ''' its own.
    ''' </summary>
    Private Sub editRackNum_ValueChanged_1(ByVal sender As Object, ByVal e As System.EventArgs)
        editRackNum_ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Forwards to editracknum_Keydown with the same arguments; it has no Handles clause of its
    ''' own.
    ''' </summary>
    Private Sub editracknum_KeyDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        editracknum_Keydown(sender, e)
    End Sub

    ''' <summary>
    ''' KeyDown on editTileNum is handled by forwarding it to edittilenum_Keydown.
    ''' </summary>
    Private Sub editTileNum_KeyDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editTileNum.KeyDown
        edittilenum_Keydown(sender, e)
    End Sub
End Class
