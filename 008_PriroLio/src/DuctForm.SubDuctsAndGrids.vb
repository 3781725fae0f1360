' Handles the sub-duct and grid side of the duct editing form: creating, selecting, saving and
' deleting sub-ducts of the current duct, saving the main duct, relabelling axes when the main
' direction changes, deleting a whole duct system, and filtering keystrokes in count boxes and
' grid cells. Form fields hold the working state: objDuct is the duct being edited, ArrSubDuct and
' objSubDuct are its sub-duct list and selected entry, and SubDuctIndex is the entry the inputs
' currently show. A selection change writes the inputs back to SubDuctIndex before loading the new
' entry, so code that selects programmatically sets Loadflag or CreateFlag to 1 around the change
' to skip that write. Cell-enter handlers record the active grid column, which the key filters
' then read.
Imports Welvoro.RSFLib
Imports Welvoro.CoolSim
Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Windows.Forms.DataGridView
Imports System.Collections.CollectionBase

Imports PriroLio.GraphicObjects.GraphicObject.eResizeMode
Imports PriroLio.GraphicObjects.GraphicObject.eObjStatus


Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Swaps the sub-duct shown in the inputs. Exceptions, such as CInt or CDbl failing on
    ''' non-numeric text, are swallowed, leaving the inputs partly filled.
    ''' </summary>
    Private Sub cmbSubDuct_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSubDuct.SelectedIndexChanged
        Try
            If cmbSubDuct.SelectedIndex <> -1 Then
                EnableSubDuctInput()
                ' SubDuctIndex still holds the previously shown entry here, so the inputs are
                ' saved to the sub-duct being left. This is skipped during load or create, when
                ' the inputs do not yet belong to any entry.
                If Loadflag = 0 And CreateFlag = 0 Then SaveCurrentSubDuct(SubDuctIndex)
                If Not objDuct Is Nothing Then
                    ' The list is re-read from objDuct each time, so deletions and additions made
                    ' through objDuct.ArrSubDuct are seen here.
                    ArrSubDuct = objDuct.ArrSubDuct
                    If Not ArrSubDuct Is Nothing Then objSubDuct = ArrSubDuct(cmbSubDuct.SelectedIndex)
                End If
                If Not objSubDuct Is Nothing Then
                    txtSubDuctLen.Text = objSubDuct.Length
                    txtSubDuctHgh.Text = objSubDuct.Height
                    txtSubDuctWid.Text = objSubDuct.Width
                    cmbSubDuctDir.SelectedItem = objSubDuct.Direction
                    ' A stored direction that is not in the current list (for example "+X" after
                    ' the main direction became X, which offers only +Z/-Z) falls back to the
                    ' first item.
                    If cmbSubDuctDir.SelectedIndex = -1 Then cmbSubDuctDir.SelectedIndex = 0
                    txtStartXOfSubDuct.Text = objSubDuct.StartX
                    txtStartYOfSubDuct.Text = objSubDuct.StartY
                    txtDiffOnSub.Text = objSubDuct.NoOfDiffusers
                    Dim i As Integer = objSubDuct.NoOfDiffusers
                    ' txtDiffOnSub was just filled from NoOfDiffusers, so both sides come from the
                    ' same count. BindGrid's returned list replaces the stored diffuser list, so
                    ' the grid and ArrDiffOnSub stay in step.
                    If i <= CInt(txtDiffOnSub.Text) Then
                        Dim arrAddDiffOnSub As New ArrayList
                        arrAddDiffOnSub = objSubDuct.ArrDiffOnSub
                        objSubDuct.ArrDiffOnSub = BindGrid(CInt(txtDiffOnSub.Text), arrAddDiffOnSub, DGVSubDuct)
                    End If
                End If
                ' Updated last, so the next selection change saves to this entry rather than to
                ' the previous one.
                SubDuctIndex = cmbSubDuct.SelectedIndex
            Else : DisableSubDuctInput()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Grows or shrinks the sub-duct list to the count typed, keeping cmbSubDuct items at the same
    ''' indexes as objDuct.ArrSubDuct.
    ''' </summary>
    Private Sub btnCreateSubDuct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateSubDuct.Click
        Try
            ' Empty text or 0 shows the message. Non-numeric text makes CInt throw, and the empty
            ' Catch drops it silently.
            If txtSubDUctCount.Text <> "" AndAlso CInt(txtSubDUctCount.Text) <> 0 Then
                Dim a As Integer
                Dim ArrAddSubDuctInfo As New ArrayList
                Dim sub_count As Integer
                ' A duct with no list yet gets an empty one, so sub_count starts at 0 and every
                ' requested sub-duct is added.
                If objDuct.ArrSubDuct Is Nothing Then
                    objDuct.ArrSubDuct = ArrAddSubDuctInfo
                    sub_count = objDuct.ArrSubDuct.Count
                Else
                    sub_count = objDuct.ArrSubDuct.Count
                End If
                ' Shrinking walks from the top index down and removes every index not below the
                ' requested count, so earlier indexes stay valid. Example: 5 existing, count 3
                ' removes indexes 4 and 3. A negative count removes every entry, and nothing is
                ' selected afterwards.
                If sub_count >= CInt(txtSubDUctCount.Text) Then
                    For a = (sub_count - 1) To 0 Step -1
                        If CInt(txtSubDUctCount.Text) > a Then
                        Else
                            objDuct.ArrSubDuct.RemoveAt(a)
                            cmbSubDuct.Items.RemoveAt(a)
                        End If
                    Next a
                ElseIf sub_count < CInt(txtSubDUctCount.Text) Then
                    ' Growing appends only the missing entries, numbered from sub_count + 1.
                    ' Example: 2 existing, count 4 adds "SubDuct 3" and "SubDuct 4" with default
                    ' values, and existing entries keep their data.
                    For a = sub_count To (CInt(txtSubDUctCount.Text) - 1)
                        Dim objSubDuct As New SubDuctVO
                        Name = "SubDuct " & (a + 1).ToString
                        objSubDuct.Name = Name
                        SetDefaultToSubDuct(objSubDuct)
                        objDuct.ArrSubDuct.Add(objSubDuct)
                        cmbSubDuct.Items.Add(Name)
                    Next
                End If
                If (CInt(txtSubDUctCount.Text) > 0) Then
                    ' CreateFlag stops the selection handler from saving the inputs into
                    ' SubDuctIndex, which may point at a removed entry or at values that belong to
                    ' no sub-duct.
                    CreateFlag = 1
                    cmbSubDuct.SelectedIndex = 0
                    CreateFlag = 0
                End If
                EnableSubDuctInput()
            Else
                MsgBox("SubDuct cannot be zero", MsgBoxStyle.Information, "CoolSim")
                DisableSubDuctInput()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records the index on click as well as on selection change.
    ''' </summary>
    Private Sub cmbSubDuct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSubDuct.Click
        SubDuctIndex = cmbSubDuct.SelectedIndex
    End Sub

    ''' <summary>
    ''' Rebuilds the sub-duct at Index from the inputs and grid as a new SubDuctVO and replaces the
    ''' list entry, rather than editing the existing object. Every unit field takes the single
    ''' cmbUnit choice. CDbl failures are not caught here and reach the caller's handler.
    ''' </summary>
    Private Sub SaveCurrentSubDuct(ByVal Index As Integer)

        If cmbSubDuct.SelectedIndex <> -1 Then
            If Not objDuct Is Nothing Then
                Dim objSubDuct As New SubDuctVO
                objSubDuct.Name = "SubDuct" & (Index + 1).ToString
                objSubDuct.Length = txtSubDuctLen.Text
                objSubDuct.LenUnit = cmbUnit.SelectedIndex
                objSubDuct.Width = txtSubDuctWid.Text
                objSubDuct.WidUnit = cmbUnit.SelectedIndex

                objSubDuct.StartX = txtStartXOfSubDuct.Text
                objSubDuct.StartY = txtStartYOfSubDuct.Text
                objSubDuct.StartXUnit = cmbUnit.SelectedIndex
                objSubDuct.StartYUnit = cmbUnit.SelectedIndex
                objSubDuct.NoOfDiffusers = txtDiffOnSub.Text
                objSubDuct.Direction = cmbSubDuctDir.SelectedItem
                objSubDuct.Height = CDbl(txtSubDuctHgh.Text)
                objSubDuct.HghUnit = cmbUnit.SelectedIndex
                If Not objDuct.ArrSubDuct Is Nothing Then
                    ' This check reads the entry at the current selection, while the write below
                    ' goes to Index. When called from the selection handler, these are the new and
                    ' the old entry.
                    If Not objDuct.ArrSubDuct(cmbSubDuct.SelectedIndex) Is Nothing Then
                        Dim arrsub As New ArrayList
                        Dim row As DataGridViewRow
                        ' Grid columns are read by position: 0 is the name suffix, 1 is the start,
                        ' 2 is the length and 3 is the width. These are the same columns whose
                        ' headers cmbMainDir relabels.
                        For Each row In DGVSubDuct.Rows
                            Dim objDiff As New DiffuserVO
                            objDiff.Name = "SubDiff " & row.Cells(0).Value.ToString
                            objDiff.StartX = CDbl(row.Cells(1).Value)
                            objDiff.XUnit = cmbUnit.SelectedIndex
                            objDiff.Length = CDbl(row.Cells(2).Value)
                            objDiff.LenUnit = cmbUnit.SelectedIndex
                            objDiff.Width = CDbl(row.Cells(3).Value)
                            objDiff.WidUnit = cmbUnit.SelectedIndex
                            arrsub.Add(objDiff)
                        Next
                        objSubDuct.ArrDiffOnSub = arrsub
                        objDuct.ArrSubDuct.Item(Index) = objSubDuct
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the main-duct inputs and FirstCRAC/LastCRAC into objDuct and rebuilds its diffuser
    ''' list from DGVMainDuct using the same column layout as the sub-duct grid. No Try is used, so
    ''' conversion errors propagate to the caller.
    ''' </summary>
    Private Sub SaveCurrentMainDuct()
        objDuct.Name = lstDuct.SelectedItem
        objDuct.MainDuctLen = txtMainLength.Text
        objDuct.MainDuctHgh = txtMainHeight.Text
        objDuct.MainDuctWid = txtMainWidth.Text
        objDuct.Direction = cmbMainDir.SelectedItem
        objDuct.DiffuserCountOnMain = txtDiffOnMainDuct.Text
        objDuct.SubDuct_Count = txtSubDUctCount.Text
        objDuct.StartX = txtStartXforMain.Text
        objDuct.StartY = txtStartYforMain.Text
        objDuct.FirstCRAC = FirstCRAC
        objDuct.LasttCRAC = LastCRAC
        Dim arrmain As New ArrayList
        Dim rowm As DataGridViewRow
        For Each rowm In DGVMainDuct.Rows
            Dim objDiffInMain As New DiffuserVO
            objDiffInMain.Name = "MainDiff " & rowm.Cells(0).Value.ToString
            objDiffInMain.StartX = CDbl(rowm.Cells(1).Value)
            objDiffInMain.XUnit = cmbUnit.SelectedIndex
            objDiffInMain.Length = CDbl(rowm.Cells(2).Value)
            objDiffInMain.LenUnit = cmbUnit.SelectedIndex
            objDiffInMain.Width = CDbl(rowm.Cells(3).Value)
            objDiffInMain.WidUnit = cmbUnit.SelectedIndex
            arrmain.Add(objDiffInMain)
        Next
        objDuct.ArrDiffOnMain = arrmain
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sub-ducts run across the main duct: main along X offers sub-duct directions +Z/-Z, and any
    ''' other main direction offers +X/-X. The grid headers and labels are rewritten to match.
    ''' </summary>
    Private Sub cmbMainDir_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMainDir.SelectedIndexChanged
        Try
            If cmbMainDir.SelectedIndex <> -1 Then
                If cmbMainDir.SelectedItem = "X" Then
                    ' Clearing the list also clears the sub-duct direction selection. The
                    ' selection handler later falls back to index 0 when a stored direction is
                    ' missing.
                    cmbSubDuctDir.Items.Clear()
                    cmbSubDuctDir.Items.Add("+Z")
                    cmbSubDuctDir.Items.Add("-Z")
                    DGVMainDuct.Columns(1).HeaderText = "Start X2"
                    DGVMainDuct.Columns(2).HeaderText = "Length [X]"
                    DGVMainDuct.Columns(3).HeaderText = "Width [Z]"
                    DGVSubDuct.Columns(1).HeaderText = "Start Z2"
                    DGVSubDuct.Columns(2).HeaderText = "Length [X]"
                    DGVSubDuct.Columns(3).HeaderText = "Width [Z]"
                    lblMainStart.Text = "Start X"
                    lblSubStart.Text = "Start X1"
                    lblMainLen.Text = "Length [X]"
                    lblMainWid.Text = "Width [Z]"
                    lblMainhgh.Text = "Height [Y]"
                    lblSubLen.Text = "Length [Z]"
                    lblSubWid.Text = "Width [X]"
                    lblSubHgh.Text = "Height [Y]"
                Else
                    cmbSubDuctDir.Items.Clear()
                    cmbSubDuctDir.Items.Add("+X")
                    cmbSubDuctDir.Items.Add("-X")
                    DGVMainDuct.Columns(1).HeaderText = "Start Z2"
                    DGVMainDuct.Columns(2).HeaderText = "Length [X]"
                    DGVMainDuct.Columns(3).HeaderText = "Width [Z]"
                    DGVSubDuct.Columns(1).HeaderText = "Start X2"
                    DGVSubDuct.Columns(2).HeaderText = "Length [X]"
                    DGVSubDuct.Columns(3).HeaderText = "Width [Z]"
                    lblMainStart.Text = "Start Z"
                    lblSubStart.Text = "Start Z1"
                    lblMainLen.Text = "Length [Z]"
                    lblMainWid.Text = "Width [X]"
                    lblMainhgh.Text = "Height [Y]"
                    lblSubLen.Text = "Length [X]"
                    lblSubWid.Text = "Width [Z]"
                    lblSubHgh.Text = "Height [Y]"
                End If
                ' Outside of loading, the new direction must pass CheckForInlineCRAC. If it fails,
                ' the selection flips back to the other axis, and that assignment raises this
                ' handler again, which relabels the form and repeats the check.
                If Loadflag = 0 Then
                    If CheckForInlineCRAC() = False Then
                        cmbMainDir.Focus()
                        If cmbMainDir.SelectedItem = "X" Then
                            cmbMainDir.SelectedItem = "Z"
                        Else : cmbMainDir.SelectedItem = "X"
                        End If
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On the sub-duct tab, the inputs are enabled only while a sub-duct is selected.
    ''' </summary>
    Private Sub tabDuct_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabDuct.SelectedIndexChanged
        If tabDuct.SelectedIndex = 0 Then
            cmbMainDir.Focus()
        Else
            txtSubDUctCount.Focus()
            If cmbSubDuct.SelectedIndex = -1 Then
                DisableSubDuctInput()
            Else
                EnableSubDuctInput()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected sub-duct from both ArrSubDuct and the combo, using the same index for
    ''' both before the combo changes, then syncs SubDuct_Count and the count box.
    ''' </summary>
    Private Sub btnDelSubDuct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelSubDuct.Click
        Try
            If cmbSubDuct.SelectedIndex <> -1 Then
                Dim intresult As Integer = MsgBox("Are you sure to delete the SubDuct?", MsgBoxStyle.YesNo, "CoolSim")
                If intresult = vbYes Then
                    ArrSubDuct.RemoveAt(cmbSubDuct.SelectedIndex)
                    objDuct.ArrSubDuct = ArrSubDuct
                    cmbSubDuct.Items.RemoveAt(cmbSubDuct.SelectedIndex)
                    objDuct.SubDuct_Count = objDuct.ArrSubDuct.Count
                    txtSubDUctCount.Text = objDuct.SubDuct_Count
                    If cmbSubDuct.Items.Count > 0 Then
                        ' Loadflag stops the selection handler from saving the deleted sub-duct's
                        ' values, which are still in the inputs, over another entry.
                        Loadflag = 1
                        cmbSubDuct.SelectedIndex = 0
                        Loadflag = 0
                    Else
                        ClearSubDuctData()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works only when dis_mode1 is 0. With dis_mode2 at 0 it deletes the selected duct system;
    ''' otherwise it first offers to save the modified model through the main window.
    ''' </summary>
    Private Sub btnDeleteDuct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteDuct.Click
        Try
            Dim frm1 As New MainWindow
            ' frm1 ends up referring to the form held in frm, and all main-window calls below go
            ' to that instance.
            frm1 = frm

            If (dis_mode1 = 0) Then

                Dim intresult1 As Integer
                If (dis_mode2 = 0) Then


                    If (lstDuct.SelectedIndex <> -1) Then
                        Dim intresult As Integer = MsgBox("Are you sure to delete the entire duct system?", MsgBoxStyle.YesNo, "CoolSim")
                        If intresult = vbYes Then
                            Dim aa As Integer
                            ' Each crack in ArrAllTFCrackInfo whose name matches one of this
                            ' duct's inline cracks gets DuctFlag 0, releasing it from the duct
                            ' before the duct is removed.
                            For aa = 0 To ArrAllTFCrackInfo.Count - 1
                                Dim objCrackInline As New InlineCrackInfoVO
                                objCrackInline = ArrAllTFCrackInfo(aa)
                                If (Not objDuct.ArrInlineCrackInfo Is Nothing) Then
                                    Dim bb As Integer
                                    For bb = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                                        Dim objInlineCrack1 As New InlineCrackInfoVO
                                        objInlineCrack1 = objDuct.ArrInlineCrackInfo(bb)
                                        If (objCrackInline.CrackName = objInlineCrack1.CrackName) Then
                                            objCrackInline.DuctFlag = 0
                                        End If
                                    Next
                                End If
                            Next
                            ' DuctInfo is removed first, while lstDuct.SelectedIndex still points
                            ' at the deleted duct. Removing the list item changes the selection.
                            DuctInfo.RemoveAt(lstDuct.SelectedIndex)
                            lstDuct.Items.RemoveAt(lstDuct.SelectedIndex)
                            ' CreateFlag is held at 1 while the crack list is refreshed, so
                            ' handlers that check it treat the refresh as programmatic.
                            CreateFlag = 1
                            ShowAllCracks()
                            CreateFlag = 0
                            ClearSubDuctData()
                            ClearMainDuctData()
                            btnUpdate.PerformClick()
                        End If
                        ' This runs whether or not the user confirmed. With no ducts left, only
                        ' creation stays available; otherwise the first duct is selected.
                        If lstDuct.Items.Count = 0 Then
                            DisableInput()
                            lstCrack.Enabled = False
                            btnCreate.Enabled = True
                        Else
                            lstDuct.SelectedIndex = 0
                        End If
                    End If

                Else
                    ' OK saves under a new name: SimName and SimLoc are blanked before save-as,
                    ' and the mode flags are set to 2 and 1 for its duration.
                    intresult1 = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                    If (intresult1 = vbOK) Then
                        dis_mode2 = 2
                        dis_mode1 = 1

                        Dim c1 As String = SimName


                        frm1.DesignSurface1.SelectedObject = Nothing

                        SimName = ""
                        SimLoc = ""
                        frm1.saveAsMenu_Click(sender, e)
                        frm1.DesignSurface1.SelectedObject = frm1.roomGraphicobject
                        frm1.editCrackTabControl.Visible = False
                        frm1.editblockTabControl.Visible = False
                        frm1.editbaffleTabControl.Visible = False
                        frm1.editTileTabControl.Visible = False
                        frm1.editRackTabControl.Visible = False
                        frm1.editCableTabcontrol.Visible = False
                        frm1.editRoomTabControl.Visible = True
                        frm1.editroomupdate()
                        frm1.editPanel.Visible = False

                        Dim c2 As String = SimName


                        ' A SimName that differs from the one held before save-as resets both
                        ' modes to 0 and blanks the name and location again.
                        If (c1 <> c2) Then
                            dis_mode2 = 0
                            dis_mode1 = 0
                            SimName = ""
                            SimLoc = ""
                        End If

                    Else
                        ' Cancel returns the main window to room editing and closes this form
                        ' without deleting anything.
                        frm1.DesignSurface1.SelectedObject = frm1.roomGraphicobject
                        frm1.editCrackTabControl.Visible = False
                        frm1.editblockTabControl.Visible = False
                        frm1.editbaffleTabControl.Visible = False
                        frm1.editTileTabControl.Visible = False
                        frm1.editRackTabControl.Visible = False
                        frm1.editCableTabcontrol.Visible = False
                        frm1.editRoomTabControl.Visible = True
                        frm1.editroomupdate()
                        Me.Close()
                        Exit Sub

                    End If

                End If


            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks printable ASCII other than digits, so digits, control keys such as Backspace, and
    ''' characters above "~" pass. Example: "a" and "." are blocked, while "7" passes.
    ''' </summary>
    Private Sub txtDiffOnSub_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDiffOnSub.KeyPress
        Try
            If e.KeyChar >= "!" And e.KeyChar <= "/" Or e.KeyChar >= ":" And e.KeyChar <= "~" Or e.KeyChar = " " Then
                e.Handled = True
            End If

            ' "-" falls in the blocked "!"–"/" range and is re-allowed only while the box is
            ' empty. Example: "-" typed into "" is accepted, but typed into "3" it is rejected.
            If e.KeyChar = "-" And txtDiffOnSub.Text = "" Then
                e.Handled = False
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same filter as txtDiffOnSub_KeyPress, applied to the main-duct diffuser count.
    ''' </summary>
    Private Sub txtDiffOnMainDuct_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDiffOnMainDuct.KeyPress
        Try
            If e.KeyChar >= "!" And e.KeyChar <= "/" Or e.KeyChar >= ":" And e.KeyChar <= "~" Or e.KeyChar = " " Then
                e.Handled = True
            End If

            If e.KeyChar = "-" And txtDiffOnMainDuct.Text = "" Then
                e.Handled = False
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the previously entered cell in the Old fields before recording the new one.
    ''' MainColIndex is what the editing-control filter checks.
    ''' </summary>
    Private Sub DGVMainDuct_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVMainDuct.CellEnter
        Try
            OldMainColIndex = MainColIndex
            OldMainRowIndex = MainRowIndex
            MainColIndex = e.ColumnIndex
            MainRowIndex = e.RowIndex
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The grid reuses one editing control across cells, so removing the handler before adding it
    ''' keeps it attached once instead of stacking a copy on each edit.
    ''' </summary>
    Private Sub DGVMainDuct_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DGVMainDuct.EditingControlShowing
        Try
            If MainColIndex = 1 Or MainColIndex = 2 Or MainColIndex = 3 Then
                RemoveHandler DGVMainDuct.EditingControl.KeyPress, AddressOf editingControlMain_KeyPress
                AddHandler DGVMainDuct.EditingControl.KeyPress, AddressOf editingControlMain_KeyPress
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Once attached, the handler stays on the shared editing control even while column 0 is
    ''' edited, so the column is checked again here. The Handles clause also runs it for
    ''' txtDiffOnMainDuct, alongside that box's own filter, and both set e.Handled.
    ''' </summary>
    Private Sub editingControlMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDiffOnMainDuct.KeyPress
        Try
            If MainColIndex > 0 Then
                If e.KeyChar >= "!" And e.KeyChar <= "/" Or e.KeyChar >= ":" And e.KeyChar <= "~" Or e.KeyChar = " " Then
                    e.Handled = True
                End If
                ' Numeric cells accept "." and "-" at any position and any number of times. Only
                ' their class is checked.
                If e.KeyChar = "." Then
                    e.Handled = False
                End If
                If e.KeyChar = "-" Then
                    e.Handled = False
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same tracking as the main grid, plus the current cell object.
    ''' </summary>
    Private Sub DGVSubDuct_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVSubDuct.CellEnter
        Try
            OldSubColIndex = SubColIndex
            OldSubRowIndex = SubRowIndex
            SubColIndex = e.ColumnIndex
            SubRowIndex = e.RowIndex
            CurrentCell = DGVSubDuct.CurrentCell
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same remove-then-add wiring as the main grid, so only one copy of editingControlSub_KeyPress
    ''' is attached to the shared editing control.
    ''' </summary>
    Private Sub DGVSubDuct_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DGVSubDuct.EditingControlShowing
        Try
            If SubColIndex = 1 Or SubColIndex = 2 Or SubColIndex = 3 Then
                RemoveHandler DGVSubDuct.EditingControl.KeyPress, AddressOf editingControlSub_KeyPress
                AddHandler DGVSubDuct.EditingControl.KeyPress, AddressOf editingControlSub_KeyPress
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same filter as editingControlMain_KeyPress, gated on SubColIndex. Its Handles clause also
    ''' attaches it to txtDiffOnMainDuct, not to a sub-duct control.
    ''' </summary>
    Private Sub editingControlSub_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDiffOnMainDuct.KeyPress
        Try
            If SubColIndex > 0 Then
                If e.KeyChar >= "!" And e.KeyChar <= "/" Or e.KeyChar >= ":" And e.KeyChar <= "~" Or e.KeyChar = " " Then
                    e.Handled = True
                End If
                If e.KeyChar = "." Then
                    e.Handled = False
                End If
                If e.KeyChar = "-" Then
                    e.Handled = False
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
