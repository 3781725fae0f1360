' Handles the duct form's validation and commit steps: checking that selected CRACs line up,
' resizing diffuser lists, filtering duct-name keys, and pushing edited ducts to the main window.
' The fields flagZ and flagX link InlineCheckatStart to lstCrack_Leave, which picks the main duct
' direction from them. btnUpdate_Click runs a fixed chain: crack selection, saving the grids,
' zero-length check, diffuser presence (AtListOneDiff), then FinalCheck on every duct. Only after
' all of these pass does it write the duct back into DuctInfo and, depending on
' dis_mode1/dis_mode2, regenerate ducts or prompt to save. CreateFlag, ChangeUnitFlag and Loadflag
' gate whether grid contents are saved back into objDuct.
Imports Welvoro.CoolSim
Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compares the crack named Name against every other checked crack, using rounded start Z and X
    ''' positions. If any single other crack differs on both axes, the crack at Index is unchecked
    ''' and the function returns GrillModule.flag. If the loops finish, no value is assigned, so the
    ''' Boolean result is False. flagZ and flagX are left as the comparison with the last other
    ''' crack examined.
    ''' </summary>
    Function InlineCheckatStart(ByVal Name As String, ByVal CrackName As String, ByVal Index As Integer) As Boolean
        flagZ = True
        flagX = True
        Dim i As Integer
        Dim j As Integer
        ' If no crack in ArrAllTFCrackInfo has CrackName equal to Name, crack stays this new empty
        ' object and is compared as is.
        Dim crack As New InlineCrackInfoVO
        Dim listinlinecrack As New ArrayList
        ' The first pass gathers the reference crack and every checked crack's data; a checked
        ' list item with no matching entry in ArrAllTFCrackInfo adds nothing.
        For i = 0 To lstCrack.Items.Count - 1

            If lstCrack.Items(i).Checked = True Then
                For j = 0 To ArrAllTFCrackInfo.Count - 1
                    Dim CrackTem As New InlineCrackInfoVO
                    CrackTem = ArrAllTFCrackInfo(j)
                    If CrackTem.CrackName = Name Then
                        crack = CrackTem
                    End If

                    If lstCrack.Items(i).Text = CrackTem.CrackName Then
                        listinlinecrack.Add(CrackTem)
                    End If
                Next
            End If
        Next

        For j = 0 To listinlinecrack.Count - 1


            Dim thiscrack As New InlineCrackInfoVO
            Dim othercrack As New InlineCrackInfoVO
            thiscrack = crack
            othercrack = listinlinecrack(j)
            If thiscrack.CrackName <> othercrack.CrackName Then

                ' Both flags are reset for each other crack, so a mismatch on one crack does not
                ' carry over to the next.
                flagZ = True
                flagX = True

                For i = 0 To lstCrack.Items.Count - 1
                    If lstCrack.Items(i).Checked = True Then


                        If lstCrack.Items(i).Text = othercrack.CrackName Then


                            ' Positions are passed through returntofeetindex with their own unit,
                            ' then rounded to one decimal before comparing. For example, 10.04 and
                            ' 10.01 both become 10.0 and match, while 10.04 and 10.06 become 10.0
                            ' and 10.1 and differ.
                            If Math.Round(returntofeetindex(thiscrack.StartZ, thiscrack.UnitZ), 1) <> Math.Round(returntofeetindex(othercrack.StartZ, othercrack.UnitZ), 1) Then
                                flagZ = False
                            End If
                            If Math.Round(returntofeetindex(thiscrack.StartX, thiscrack.UnitX), 1) <> Math.Round(returntofeetindex(othercrack.StartX, othercrack.UnitX), 1) Then
                                flagX = False
                            End If
                        End If
                        ' Sharing either coordinate is enough to stay inline; only a crack that
                        ' differs in both Z and X triggers rejection.
                        If flagZ = False And flagX = False Then
                            MsgBox("Selected CRACs are not Inline ", MsgBoxStyle.Information, "CoolSim")
                            ' CreateFlag is raised only while the item is unchecked. It is the
                            ' same flag that the diffuser buttons test before saving grid
                            ' contents.
                            CreateFlag = 1
                            lstCrack.Items(Index).Checked = False
                            CreateFlag = 0
                            lstCrack.Focus()
                            InlineCheckatStart = GrillModule.flag
                            Exit Function
                        End If
                    End If

                Next
            End If
        Next
    End Function


    ''' <summary>
    ''' Refuses to let focus leave the crack list until CheckForCrackSelect passes. It then derives
    ''' the main duct direction from the flags left by InlineCheckatStart.
    ''' </summary>
    Private Sub lstCrack_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCrack.Leave
        Try
            Dim Flag As Boolean = True
            Flag = CheckForCrackSelect()
            If Flag = False Then
                lstCrack.Focus()
                Exit Sub
            End If

            ' Cracks that share X line up along Z, so the main duct runs in Z; otherwise a shared
            ' Z gives X. If neither flag is set, the current direction is kept.
            If flagX = True Then
                cmbMainDir.SelectedItem = "Z"
            ElseIf flagZ = True Then
                cmbMainDir.SelectedItem = "X"
            End If

            SelectInlineCRACs()
            ' The duct defaults are reapplied only after SelectInlineCRACs has updated the inline
            ' crack set they depend on.
            SetDefaultToMainDuct(objDuct)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub btnGuideMe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGuideMe.Click
        Try
            ' Opens the guide in the desktop's PDF viewer; exceptions are ignored.
            Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(IO.Path.Combine(AppDir, "DuctSystem.pdf"))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Closes the guide form if it is open, so it does not outlive this form; OpenForms returns
    ''' Nothing when no form has that name.
    ''' </summary>
    Private Sub DuctForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            Dim f As New Form
            f = Application.OpenForms("GuideMeForDuctForm")
            If f IsNot Nothing Then
                f.Close()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Replays the cell-click logic with Nothing event arguments and records the grid in mainDuct,
    ''' which btnUpdate_Click later passes to CheckForZeroLenght. Errors here are swallowed
    ''' silently.
    ''' </summary>
    Private Sub DGVMainDuct_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVMainDuct.CellLeave
        Dim cellArgs As System.Windows.Forms.DataGridViewCellEventArgs = Nothing
        Try

            DGVMainDuct_CellClick(sender, cellArgs)
            mainDuct = TryCast(sender, DataGridView)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works like the main-grid version but stores the grid in SubDuct, and shows any error in a
    ''' message box.
    ''' </summary>
    Private Sub DGVSubDuct_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVSubDuct.CellLeave
        Dim cellArgs As System.Windows.Forms.DataGridViewCellEventArgs = Nothing
        Try

            DGVSubDuct_CellClick(sender, cellArgs)
            SubDuct = TryCast(sender, DataGridView)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the selected duct. Each validation step exits on failure before anything is written
    ''' back, so a rejected update leaves DuctInfo untouched. With no duct selected, it skips all
    ''' checks and just regenerates from DuctInfo.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Try

            If lstDuct.SelectedIndex <> -1 Then
                Dim Flag As Boolean = True
                Dim iFlag As Integer = 0
                Dim j As Integer = 0
                Dim k As Integer = 0
                Dim TempSub As New SubDuctVO
                Dim arrDiff = New ArrayList


                Flag = CheckForCrackSelect()
                If Flag = False Then
                    Exit Sub
                End If
                SelectInlineCRACs()

                ' Both grids are saved into objDuct before any check runs, because the checks
                ' below read objDuct and the stored grids.
                SaveCurrentMainDuct()

                SaveCurrentSubDuct(cmbSubDuct.SelectedIndex)

                Flag = CheckForZeroLenght(mainDuct, SubDuct)
                If Flag = False Then
                    Exit Sub
                End If

                objDuct.DuctFlag = 1

                Dim i As Integer
                For i = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                    Dim crack As New InlineCrackInfoVO
                    crack = objDuct.ArrInlineCrackInfo(i)

                    ' First and last CRACs are tagged through Frist as 1 and 9. If one crack is
                    ' both, the second test runs later and leaves it at 9.
                    If objDuct.FirstCRAC.CrackName = crack.CrackName Then
                        crack.Frist = 1
                    End If

                    If objDuct.LasttCRAC.CrackName = crack.CrackName Then
                        crack.Frist = 9
                    End If
                    crack.DuctFlag = 1
                Next

                'Check for At least one Diffuser
                Flag = AtListOneDiff(objDuct)
                If Flag = False Then
                    Exit Sub
                End If

                'Check complete Specifacotion of Duct 
                For i = 0 To DuctInfo.Count - 1
                    Dim TempObjDuct As New MainDuctVO
                    TempObjDuct = DuctInfo.Item(i)
                    Flag = FinalCheck(TempObjDuct)
                    If Flag = False Then
                        Exit Sub
                    End If
                Next


                ' The index found in ArrAllDuctInfo by name is used to replace the entry in
                ' DuctInfo, so the two lists must hold ducts in the same order.
                For i = 0 To ArrAllDuctInfo.Count - 1
                    Dim ductmain As New MainDuctVO
                    ductmain = ArrAllDuctInfo(i)
                    If objDuct.Name = ductmain.Name Then
                        DuctInfo(i) = objDuct
                        Exit For
                    End If
                Next i

                Dim MainwindowForm As New MainWindow
                ' The new MainWindow is immediately replaced by frm, so all later calls act on the
                ' existing main window.
                MainwindowForm = frm


                ' The ducts are regenerated directly only when both modes are 0. With dis_mode2
                ' nonzero, the user is asked to save first. With dis_mode1 nonzero, nothing
                ' further happens after the duct is stored.
                If dis_mode1 = 0 Then
                    If dis_mode2 = 0 Then
                        MainwindowForm.ArrAllDuctInfo = DuctInfo
                        MainwindowForm.GenrateDuctAll()
                        btnCreate.Enabled = True
                    ElseIf dis_mode2 <> 0 Then
                        Dim vSaveresult As Integer
                        vSaveresult = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        If vSaveresult = MsgBoxResult.Ok Then
                            dis_mode2 = 2
                            dis_mode1 = 1
                            Dim oldSimName As String = SimName
                            MainwindowForm.DesignSurface1.SelectedObject = Nothing

                            ' SimName and SimLoc are cleared before calling saveAsMenu_Click, so
                            ' the save-as path starts without the old name or location.
                            SimName = ""
                            SimLoc = ""
                            MainwindowForm.saveAsMenu_Click(sender, e)
                            ' After saving, the main window is returned to the room selection with
                            ' only the room edit tab visible.
                            MainwindowForm.DesignSurface1.SelectedObject = MainwindowForm.roomGraphicobject
                            MainwindowForm.editCrackTabControl.Visible = False
                            MainwindowForm.editblockTabControl.Visible = False
                            MainwindowForm.editbaffleTabControl.Visible = False
                            MainwindowForm.editTileTabControl.Visible = False
                            MainwindowForm.editRackTabControl.Visible = False
                            MainwindowForm.editCableTabcontrol.Visible = False
                            MainwindowForm.editRoomTabControl.Visible = True
                            MainwindowForm.editroomupdate()
                            MainwindowForm.editPanel.Visible = False
                            Dim newSimName As String = SimName
                            'This condition for when user give some name and location for model and cancle the  save dialog box.
                            If oldSimName <> newSimName Then
                                dis_mode2 = 0
                                dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""
                            End If
                        Else

                            ' On Cancel, the main window is returned to the room view without
                            ' regenerating ducts, and the update ends.
                            MainwindowForm.DesignSurface1.SelectedObject = MainwindowForm.roomGraphicobject
                            MainwindowForm.editCrackTabControl.Visible = False
                            MainwindowForm.editblockTabControl.Visible = False
                            MainwindowForm.editbaffleTabControl.Visible = False
                            MainwindowForm.editTileTabControl.Visible = False
                            MainwindowForm.editRackTabControl.Visible = False
                            MainwindowForm.editCableTabcontrol.Visible = False
                            MainwindowForm.editRoomTabControl.Visible = True
                            MainwindowForm.editroomupdate()
                            Exit Sub

                        End If
                    End If
                End If

            Else
                Dim MainwindowForm As New MainWindow
                MainwindowForm = frm
                MainwindowForm.ArrAllDuctInfo = DuctInfo
                MainwindowForm.GenrateDuctAll()
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub DGVMainDuct_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGVMainDuct.CellValidating

    End Sub

    ''' <summary>
    ''' Blocks the ASCII punctuation ranges and the space character, then re-allows underscore,
    ''' which falls inside the "[" to "`" range. Letters, digits, control keys and non-ASCII
    ''' characters pass through unchanged.
    ''' </summary>
    Private Sub txtDuctName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDuctName.KeyPress
        'international characters allow

        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "@") Or (e.KeyChar >= "[" And e.KeyChar <= "`") Or (e.KeyChar >= "{" And e.KeyChar <= "~") Then
            e.Handled = True
        End If

        If e.KeyChar = Chr(32) Then
            e.Handled = True
        End If
        If e.KeyChar = Chr(95) Then
            e.Handled = False
        End If

    End Sub

    ''' <summary>
    ''' Last sub duct direction that passed validation; used to restore the combo box when a new
    ''' choice fails.
    ''' </summary>
    Private PrevSubDuctDir As Object

    ''' <summary>
    ''' While not loading, a new direction is kept only if CheckForSubDuct accepts both the length
    ''' (mode 1) and width (mode 2). Otherwise the previous item is restored and PrevSubDuctDir is
    ''' left as it was.
    ''' </summary>
    Private Sub cmbSubDuctDir_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSubDuctDir.SelectedIndexChanged
        If Loadflag = 0 Then
            Dim CheckFlag As Boolean
            CheckFlag = CheckForSubDuct(Me.txtSubDuctLen.Text, 1)

            If CheckFlag = False Then
                cmbSubDuctDir.SelectedItem = PrevSubDuctDir

                cmbSubDuctDir.Focus()
                Exit Sub
            End If

            CheckFlag = CheckForSubDuct(Me.txtSubDuctWid.Text, 2)

            If CheckFlag = False Then
                cmbSubDuctDir.SelectedItem = PrevSubDuctDir
                cmbSubDuctDir.Focus()

                Exit Sub

            End If
        Else
        End If
        PrevSubDuctDir = cmbSubDuctDir.SelectedItem

    End Sub

    ''' <summary>
    ''' Resizes the main duct's diffuser list to the count typed in txtDiffOnMainDuct and rebinds
    ''' DGVMainDuct. Non-numeric text makes CInt throw, which ends in the message box. Zero is
    ''' accepted here, unlike on sub ducts.
    ''' </summary>
    Private Sub btnEnterDiffForMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnterDiffForMain.Click
        Try
            If txtDiffOnMainDuct.Text <> "" Then
                Dim arrDiff As New ArrayList
                ' Current grid values are saved into objDuct only during normal editing, not while
                ' units change, cracks are being unchecked, or the form is loading.
                If ChangeUnitFlag = 0 And CreateFlag = 0 And Loadflag = 0 Then
                    SaveCurrentMainDuct()
                End If

                ' The old count comes from DiffuserCountOnMain, while trimming below uses the
                ' actual length of ArrDiffOnMain.
                Dim OldDiffCount As Integer = objDuct.DiffuserCountOnMain

                'When user increase the number of Diffuser compare to previous one
                If OldDiffCount <= CInt(txtDiffOnMainDuct.Text) Then

                    arrDiff = objDuct.ArrDiffOnMain
                    objDuct.ArrDiffOnMain = BindGrid(txtDiffOnMainDuct.Text, arrDiff, DGVMainDuct)

                End If

                'When user decrease the number of Diffuser compare to previous one
                If OldDiffCount > CInt(txtDiffOnMainDuct.Text) Then

                    Dim j As Integer

                    ' Removes from the end so the first n diffusers keep their data. For example,
                    ' with 5 stored and 3 entered, j runs 4 then 3, leaving indices 0 to 2.
                    For j = objDuct.ArrDiffOnMain.Count - 1 To CInt(txtDiffOnMainDuct.Text) Step -1
                        objDuct.ArrDiffOnMain.RemoveAt(j)
                    Next

                    arrDiff = objDuct.ArrDiffOnMain
                    objDuct.ArrDiffOnMain = BindGrid(txtDiffOnMainDuct.Text, arrDiff, DGVMainDuct)

                End If

                DGVMainDuct.EndEdit()
                DGVMainDuct.RefreshEdit()
                DGVMainDuct.Focus()


            Else
                MsgBox("Number of Diffuser cannot be Null", MsgBoxStyle.Information, "CoolSim")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Does the same resize for the sub duct chosen in cmbSubDuct, editing that SubDuctVO in place.
    ''' It does nothing if no sub duct is selected, and it rejects a count of zero.
    ''' </summary>
    Private Sub btnEnterDiffForSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnterDiffForSub.Click
        Try
            If cmbSubDuct.SelectedIndex <> -1 Then

                If txtDiffOnSub.Text <> "" Then

                    ' The text is compared with the number 0, so it is converted numerically.
                    ' Non-numeric input throws and is reported by the Catch.
                    If txtDiffOnSub.Text <> 0 Then


                        Dim arrDiff As New ArrayList
                        If ChangeUnitFlag = 0 And CreateFlag = 0 And Loadflag = 0 Then
                            SaveCurrentSubDuct(cmbSubDuct.SelectedIndex)
                        End If

                        Dim SelSubDuct As SubDuctVO

                        SelSubDuct = objDuct.ArrSubDuct(cmbSubDuct.SelectedIndex)
                        Dim OldDiffCount As Integer = SelSubDuct.NoOfDiffusers

                        'When user increase the number of Diffuser compare to previous one
                        If OldDiffCount <= CInt(txtDiffOnSub.Text) Then

                            arrDiff = SelSubDuct.ArrDiffOnSub
                            SelSubDuct.ArrDiffOnSub = BindGrid(txtDiffOnSub.Text, arrDiff, DGVSubDuct)

                        End If

                        'When user decrease the number of Diffuser compare to previous one
                        If OldDiffCount > CInt(txtDiffOnSub.Text) Then

                            Dim j As Integer

                            ' As on the main duct, trailing entries are removed down to the new
                            ' count, keeping the leading diffusers.
                            For j = SelSubDuct.ArrDiffOnSub.Count - 1 To CInt(txtDiffOnSub.Text) Step -1
                                SelSubDuct.ArrDiffOnSub.RemoveAt(j)
                            Next

                            arrDiff = SelSubDuct.ArrDiffOnSub
                            SelSubDuct.ArrDiffOnSub = BindGrid(txtDiffOnSub.Text, arrDiff, DGVSubDuct)
                        End If

                    Else
                        MsgBox("Number of Diffuser cannot be Zero", MsgBoxStyle.Information, "CoolSim")

                    End If

                    ' The grid is refreshed and focused even after the zero-count message, but not
                    ' when the box is empty.
                    DGVSubDuct.RefreshEdit()
                    DGVSubDuct.EndEdit()
                    DGVSubDuct.Focus()

                Else
                    MsgBox("Number of Diffuser cannot be Null", MsgBoxStyle.Information, "CoolSim")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False, after a message, only when SpecialFlag is 0 and neither the main duct nor any
    ''' sub duct has a diffuser. A Nothing duct or a nonzero SpecialFlag passes without checking.
    ''' </summary>
    Private Function AtListOneDiff(ByVal TempObjDuct As MainDuctVO) As Boolean
        AtListOneDiff = True
        If TempObjDuct IsNot Nothing Then
            If SpecialFlag = 0 Then
                Dim i As Integer
                Dim FlagSub As Integer = 0
                Dim FlagMain As Integer = 0
                If TempObjDuct.ArrDiffOnMain IsNot Nothing Then
                    If Not TempObjDuct.ArrDiffOnMain.Count <= 0 Then
                        FlagMain = 1
                    End If
                End If

                If TempObjDuct.ArrSubDuct IsNot Nothing Then
                    For i = 0 To TempObjDuct.ArrSubDuct.Count - 1
                        Dim Sub1 As New SubDuctVO
                        Sub1 = TempObjDuct.ArrSubDuct(i)
                        If Sub1 IsNot Nothing Then
                            ' One sub duct with at least one diffuser is enough, so the scan stops
                            ' at the first one.
                            If Not Sub1.ArrDiffOnSub.Count <= 0 Then
                                FlagSub = 1
                                Exit For

                            End If
                        End If
                    Next
                End If
                If FlagMain = 0 And FlagSub = 0 Then
                    MsgBox("At least one diffuser is needed to completely specify a duct system", MsgBoxStyle.Information, "CoolSim")

                    AtListOneDiff = False
                End If
                Exit Function
            Else
                Exit Function
            End If

        Else
            Exit Function
        End If

    End Function

    Private Sub lstDuct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDuct.Click
        ' Records the clicked list position in MainDuctIndex; a click on empty space stores -1.
        MainDuctIndex = lstDuct.SelectedIndex

    End Sub

    ''' <summary>
    ''' Runs the main duct, main diffuser, sub duct and sub diffuser checks in that order, stopping
    ''' at the first that fails. It returns True only when all four pass.
    ''' </summary>
    Private Function FinalCheck(ByVal TempObjMain As MainDuctVO) As Boolean
        FinalCheck = True
        FinalCheck = FinalMainDuctCheck(TempObjMain)
        If FinalCheck = False Then
            Return FinalCheck
        Else

            FinalCheck = FinalDiffOnMainCheck(TempObjMain)
            If FinalCheck = False Then
                Return FinalCheck
            Else
                FinalCheck = FinalSubDuctCheck(TempObjMain)
                If FinalCheck = False Then
                    Return FinalCheck
                Else
                    FinalCheck = FinalDiffOnSubCheck(TempObjMain)
                    If FinalCheck = False Then
                        Return FinalCheck
                    End If
                End If
            End If
        End If

    End Function

End Class
