' Sets up parametric trials: each trial is a choice of which crack names and Sup names take part,
' shown in a grid with one checkbox column per trial and one row per name. The caller fills the
' public properties, including frm, before showing the form. Load puts ArrAllParaSim into
' ParaSimInfo, builds the grid through btnEnter_Click, and ticks cells from each trial's lists
' through LoadParaSimInfo. Crack rows always come before Sup rows, and a hidden last "status"
' column marks each row "c" or "s"; reading the grid back depends on both. btnApply turns each
' column back into a ParaSimVO and hands the list and the on/off flag to the MainWindow in frm,
' possibly after a save prompt governed by the module flags dis_mode1 and dis_mode2.
Imports System.Collections
Imports GraphicObjects
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Welvoro.RSFLib
Imports System.Diagnostics
Imports System.Environment
Imports System.Drawing.Drawing2D


Public Class ParametricSimForm

    ''' <summary>
    ''' Working list of ParaSimVO, one per trial, where the list index matches the trial's checkbox
    ''' column. Load points it at the same ArrayList object as ArrAllParaSim, so btnEnter's Add and
    ''' RemoveAt change the caller's list until btnApply or a checkbox click replaces it with a new
    ''' one.
    ''' </summary>
    Dim ParaSimInfo As New ArrayList
    ''' <summary>
    ''' Trial count the grid was last built for. btnEnter compares the new count with it to decide
    ''' whether to drop entries from the end of ParaSimInfo or append empty ones.
    ''' </summary>
    Dim OldTrialNo As Integer
    ''' <summary>
    ''' Set to 1 only around the LoadParaSimInfo call in Load, which makes LoadParaSimInfo build the
    ''' grid first by clicking btnEnter.
    ''' </summary>
    Dim LoadFlag As Integer = 0
    Dim Trials As Integer = 0

    Private m_ArrAllParaSim As ArrayList
    Private m_ArrAllCracks As ArrayList
    Private m_ArrAllSup As ArrayList
    Private m_SimName As String
    Private m_frm As Form
    Private m_ParaSimFlag As Integer

    ''' <summary>
    ''' The getter creates an empty list on first read, so Load never receives Nothing; ArrAllCracks
    ''' and ArrAllSup use the same pattern.
    ''' </summary>
    Public Property ArrAllParaSim() As ArrayList

        Get
            If (m_ArrAllParaSim Is Nothing) Then

                m_ArrAllParaSim = New ArrayList()
            End If
            Return m_ArrAllParaSim
        End Get
        Set(ByVal Value As ArrayList)
            m_ArrAllParaSim = Value
        End Set
    End Property

    ''' <summary>
    ''' Crack names, each becoming one grid row in this order; btnApply maps a ticked row index
    ''' straight back into this list.
    ''' </summary>
    Public Property ArrAllCracks() As ArrayList

        Get
            If (m_ArrAllCracks Is Nothing) Then

                m_ArrAllCracks = New ArrayList()
            End If
            Return m_ArrAllCracks
        End Get
        Set(ByVal Value As ArrayList)
            m_ArrAllCracks = Value
        End Set
    End Property

    ''' <summary>
    ''' Sup names, placed after all crack rows; grid row r maps back to index r minus
    ''' ArrAllCracks.Count.
    ''' </summary>
    Public Property ArrAllSup() As ArrayList

        Get
            If (m_ArrAllSup Is Nothing) Then

                m_ArrAllSup = New ArrayList()
            End If
            Return m_ArrAllSup
        End Get
        Set(ByVal Value As ArrayList)
            m_ArrAllSup = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied into each trial's ParentSimName on apply; it has no default and may be Nothing.
    ''' </summary>
    Public Property SimName() As String
        Get
            Return m_SimName
        End Get
        Set(ByVal Value As String)
            m_SimName = Value
        End Set
    End Property

    ''' <summary>
    ''' Owning window. Load reads its Icon and btnApply assigns it to a MainWindow variable, so it
    ''' must be a MainWindow and must be set before the form is shown.
    ''' </summary>
    Public Property frm() As Form
        Get
            Return m_frm
        End Get
        Set(ByVal Value As Form)
            m_frm = Value
        End Set
    End Property
    ''' <summary>
    ''' A value of 1 selects the on button at load; any other value selects off.
    ''' </summary>
    Public Property ParaSimFlag() As Integer
        Get
            Return m_ParaSimFlag
        End Get
        Set(ByVal Value As Integer)
            m_ParaSimFlag = Value
        End Set
    End Property

    ''' <summary>
    ''' Order matters here: ParaSimInfo and the trial count must be in place before LoadParaSimInfo
    ''' runs, because btnEnter reads txtNoOfTrials and OldTrialNo. The two values are equal, so
    ''' btnEnter takes its shrink branch and removes nothing. Any exception, such as frm being
    ''' Nothing, is shown in a message box.
    ''' </summary>
    Private Sub ParametricSimForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ParaSimInfo = ArrAllParaSim
            ParaSimFlag = ParaSimFlag
            txtNoOfTrials.Text = ParaSimInfo.Count

            OldTrialNo = txtNoOfTrials.Text
            LoadFlag = 1
            LoadParaSimInfo()
            LoadFlag = 0
            ' Setting Checked raises the CheckedChanged handlers, which enable or disable the
            ' trial entry controls to match.
            If ParaSimFlag = 1 Then
                rbtParaOn.Checked = True
                rbtParaOff.Checked = False
            Else
                rbtParaOn.Checked = False
                rbtParaOff.Checked = True
            End If
            Me.Icon = frm.Icon
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' For each trial column i, ticks the rows whose name appears in ParaSimInfo(i)'s ArrCracks
    ''' (for "c" rows) or ArrSup (for "s" rows) and clears the rest. A name only counts when it is
    ''' also in ArrAllCracks or ArrAllSup. Example: with cracks A and B, Sup S1, and trial 0 having
    ''' ArrCracks {B} and an empty ArrSup, column 0 shows A off, B on, S1 off.
    ''' </summary>
    Private Sub LoadParaSimInfo()

        ' Only during Load: the columns and rows are built first. btnEnter_Click itself calls back
        ' into this method with LoadFlag 0, so the ticks are set there and then set again below
        ' from the same data.
        If LoadFlag = 1 Then

            btnEnter.PerformClick()
        End If
        If Not txtNoOfTrials.Text = "" Then
            If CInt(txtNoOfTrials.Text) > 0 Then
                Dim ParaSimInfoRow As Integer
                For ParaSimInfoRow = 0 To ParaSimInfo.Count - 1
                    Dim ObjParaSimInfo As New ParaSimVO
                    Dim ArrCracks As New ArrayList
                    Dim ArrSup As New ArrayList
                    ' The item is used as a ParaSimVO, and the Count of both of its lists is read
                    ' below, so neither list may be Nothing.
                    ObjParaSimInfo = ParaSimInfo.Item(ParaSimInfoRow)
                    ArrCracks = ObjParaSimInfo.ArrCracks
                    ArrSup = ObjParaSimInfo.ArrSup
                    Dim DGVColumn As Integer
                    Dim DGVRow As Integer
                    DGVColumn = ParaSimInfoRow * 2
                    Dim StrName As String
                    Dim StrCName As String

                    Dim Cnt2 As Integer
                    Dim SimNameRow As Integer
                    ' Walks every grid row, filling the cell in the column whose index equals the
                    ' trial index. ParaSimInfo therefore may not hold more entries than there are
                    ' checkbox columns.
                    For SimNameRow = 0 To DGVParametric.Rows.Count - 1

                        Dim ss As Integer
                        ss = 0
                        Dim ChkSim As New System.Windows.Forms.DataGridViewCheckBoxCell
                        Dim ChkCr As New System.Windows.Forms.DataGridViewTextBoxCell
                        StrName = DGVParametric.Rows(SimNameRow).HeaderCell.Value.ToString
                        StrCName = DGVParametric.Rows(SimNameRow).HeaderCell.Value.ToString

                        Dim Cnt As Integer
                        Dim row As New DataGridViewRow()
                        row = DGVParametric.Rows(SimNameRow)
                        ChkCr = DGVParametric.Rows(SimNameRow).Cells(DGVParametric.Columns.Count - 1)
                        ChkSim = DGVParametric.Rows(SimNameRow).Cells(ParaSimInfoRow)
                        ' Each cell starts unticked, and only a name match sets it to True.
                        ChkSim.Value = False
                        ' The hidden status cell says which list the row belongs to, so a crack
                        ' and a Sup with the same name are kept apart.
                        If ChkCr.Value = "c" Then
                            For Cnt = 0 To ArrCracks.Count - 1
                                For Cnt2 = 0 To ArrAllCracks.Count - 1

                                    ' Together, the two tests mean the trial's name is a known
                                    ' crack and equals this row's header. Setting ss makes the
                                    ' outer loop stop after the first hit.
                                    If ArrAllCracks.Item(Cnt2).ToString = ArrCracks.Item(Cnt).ToString Then
                                        If ArrAllCracks.Item(Cnt2).ToString = StrName Then
                                            ChkSim.Value = True
                                            ss = 1
                                            Exit For
                                        Else
                                            ChkSim.Value = False
                                        End If
                                    End If
                                Next
                                If ss = 1 Then
                                    Exit For
                                End If

                            Next
                        End If
                        ' ss is reset so the Sup search can stop on its own hit.
                        If ChkCr.Value = "s" Then
                            ss = 0
                            For Cnt = 0 To ArrSup.Count - 1
                                For Cnt2 = 0 To ArrAllSup.Count - 1

                                    If ArrAllSup.Item(Cnt2).ToString = ArrSup.Item(Cnt).ToString Then
                                        If ArrAllSup.Item(Cnt2).ToString = StrCName Then
                                            ChkSim.Value = True
                                            ss = 1
                                            Exit For
                                        Else
                                            ChkSim.Value = False
                                        End If
                                    End If
                                Next
                                If ss = 1 Then
                                    Exit For
                                End If

                            Next
                        End If
                        ' A trial with both lists empty, such as one just appended by btnEnter,
                        ' shows every row ticked.
                        If ArrSup.Count = 0 And ArrCracks.Count = 0 Then
                            ChkSim.Value = True
                        End If

                    Next

                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' Drops keys in the printable ASCII ranges '!' to '/' and ':' to '~', plus space, and lets
    ''' digits and control keys such as Backspace through. A minus sign is then allowed again, but
    ''' only while the box is empty. btnEnter ignores counts of zero or less.
    ''' </summary>
    Private Sub txtNoOfTrials_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNoOfTrials.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Or e.KeyChar = " " Then
            e.Handled = True
        End If
        If e.KeyChar = "-" And txtNoOfTrials.Text = "" Then
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch for the entered count N: N checkbox columns named "0" to N-1
    ''' with headers "1" to N and ticked by default, then a hidden "status" column, then one row per
    ''' crack and per Sup. ParaSimInfo is trimmed or padded to N entries, and LoadParaSimInfo
    ''' restores the ticks. Nothing happens unless N is above zero and at least one name exists. Any
    ''' exception is swallowed without a message.
    ''' </summary>
    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Dim Column As Integer
        Try
            If Not txtNoOfTrials.Text = "" Then


                If CInt(txtNoOfTrials.Text) > 0 Then
                    If (ArrAllCracks.Count > 0 Or ArrAllSup.Count > 0) Then

                        DGVParametric.Columns.Clear()
                        If SimName = "" Then
                            SimName = ""
                        End If
                        lblTrial.Visible = True
                        ' Shrinking or same size. Example: OldTrialNo 3 and a new count of 2
                        ' removes one entry from the end of ParaSimInfo; equal counts remove none.
                        If OldTrialNo >= CInt(txtNoOfTrials.Text) Then

                            For Column = 0 To CInt(txtNoOfTrials.Text) - 1
                                Dim chksim1 As New DataGridViewCheckBoxColumn()
                                With chksim1
                                    .HeaderText = (Column + 1).ToString
                                    .Name = Column.ToString
                                    .Width = 50
                                    .FlatStyle = FlatStyle.Standard
                                    .CellTemplate = New DataGridViewCheckBoxCell()
                                    .CellTemplate.Style.BackColor = Color.WhiteSmoke
                                    .CellTemplate.Value = True
                                End With
                                DGVParametric.Columns.Add(chksim1)
                            Next


                            ' Runs Count minus N times, and each pass removes the last item,
                            ' leaving the first N trials.
                            For Column = CInt(txtNoOfTrials.Text) To ParaSimInfo.Count - 1

                                ParaSimInfo.RemoveAt(ParaSimInfo.Count - 1)
                            Next

                            ' The status column is added last so its index is always Columns.Count
                            ' - 1, which LoadParaSimInfo and btnApply use to read the row type.
                            Dim column2 As DataGridViewColumn
                            column2 = New DataGridViewTextBoxColumn()
                            column2.Name = "status"
                            column2.Width = 50

                            column2.Visible = False

                            DGVParametric.Columns.Add(column2)
                        ElseIf OldTrialNo < CInt(txtNoOfTrials.Text) Then
                            For Column = 0 To CInt(txtNoOfTrials.Text) - 1
                                Dim chksim1 As New DataGridViewCheckBoxColumn()
                                Dim col As New DataGridViewColumn
                                With chksim1
                                    .HeaderText = (Column + 1).ToString
                                    .Name = Column.ToString
                                    .Width = 50
                                    .FlatStyle = FlatStyle.Standard
                                    .CellTemplate = New DataGridViewCheckBoxCell()
                                    .CellTemplate.Style.BackColor = Color.WhiteSmoke
                                    .CellTemplate.Value = True
                                End With
                                DGVParametric.Columns.Add(chksim1)
                            Next

                            For Column = OldTrialNo To CInt(txtNoOfTrials.Text) - 1
                                Dim paraSimcls As New ParaSimVO

                                Dim ArrCracksprop As New ArrayList
                                Dim ArrSupprop As New ArrayList

                                paraSimcls.ArrCracks = ArrCracksprop

                                paraSimcls.ArrSup = ArrSupprop


                                ParaSimInfo.Add(paraSimcls)

                            Next
                            Dim column3 As DataGridViewColumn
                            column3 = New DataGridViewTextBoxColumn()
                            column3.Name = "status"
                            column3.Width = 50

                            column3.Visible = False

                            DGVParametric.Columns.Add(column3)


                        End If


                        ' Crack rows come first, at indices 0 to ArrAllCracks.Count - 1, and each
                        ' is marked "c". Inside this loop the local SimName is the row name and
                        ' hides the SimName property.
                        Dim SimNameRow As Integer
                        For SimNameRow = 0 To ArrAllCracks.Count - 1
                            Dim SimName As String = ArrAllCracks.Item(SimNameRow)
                            Dim simrow As New System.Windows.Forms.DataGridViewRow()
                            simrow.HeaderCell.Value = SimName
                            DGVParametric.Rows.Add(simrow)
                            Dim Row As New DataGridViewRow()
                            Row = DGVParametric.Rows(SimNameRow)
                            Row.Cells(DGVParametric.Columns.Count - 1).Value = "c"
                        Next

                        ' After the crack loop, SimNameRow holds ArrAllCracks.Count (0 if there
                        ' are no cracks), so it serves as the running row index for Sup rows, each
                        ' marked "s". Example: 2 cracks and 1 Sup put the Sup at row 2.
                        For SupNameRow As Integer = 0 To ArrAllSup.Count - 1

                            Dim SupName As String = ArrAllSup.Item(SupNameRow)
                            Dim simrow As New System.Windows.Forms.DataGridViewRow()

                            simrow.HeaderCell.Value = SupName
                            DGVParametric.Rows.Add(simrow)

                            Dim Row As New DataGridViewRow()
                            Row = DGVParametric.Rows(SimNameRow)
                            Row.Cells(DGVParametric.Columns.Count - 1).Value = "s"
                            SimNameRow += 1
                        Next
                        ' Fills the ticks for the new grid, then records the count so the next
                        ' Enter compares against it.
                        LoadFlag = 0
                        LoadParaSimInfo()

                        OldTrialNo = CInt(txtNoOfTrials.Text)
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Builds ParaSimInfo as a new list from the grid. For each checkbox column, skipping the
    ''' status column, it collects the ticked crack and Sup names and sets the trial title from the
    ''' column header and the parent from SimName. Then, depending on dis_mode1 and dis_mode2, it
    ''' hands the list and flag to the MainWindow, asks to save first, or only closes. An empty or
    ''' non-numeric count makes CInt throw, which is shown in a message box.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim columnIndex As Integer
        Dim DGVRow As Integer
        Dim CrackName As String
        Dim SupName As String
        Try
        If CInt(txtNoOfTrials.Text) > 0 Then
            ParaSimInfo = New ArrayList
            Dim cnt3 As Integer
                For columnIndex = 0 To DGVParametric.Columns.Count - 2
                Dim ParaSimVO As New ParaSimVO
                Dim ArrCrack As New ArrayList
                Dim ArraySup As New ArrayList
                DGVRow = columnIndex * 2

                ' Commits a pending checkbox edit so FormattedValue reflects the latest click.
                DGVParametric.EndEdit()
                    For cnt3 = 0 To DGVParametric.Rows.Count - 1

                        Dim ChkSimCol As New System.Windows.Forms.DataGridViewCheckBoxCell
                        Dim ChkCrCol As New System.Windows.Forms.DataGridViewTextBoxCell
                        ChkSimCol = DGVParametric.Rows(cnt3).Cells(columnIndex)
                        ChkCrCol = DGVParametric.Rows(cnt3).Cells(DGVParametric.Columns.Count - 1) '- 1 because to escape  status column at last
                        ' The row type comes from the status cell. Crack rows map to ArrAllCracks
                        ' by row index, and Sup rows by row index minus ArrAllCracks.Count,
                        ' relying on the row order btnEnter_Click built.
                        If ChkCrCol.FormattedValue = "c" Then
                            If ChkSimCol.FormattedValue = True Then
                                CrackName = ArrAllCracks.Item(cnt3)
                                ArrCrack.Add(CrackName)
                            End If
                        ElseIf ChkCrCol.FormattedValue = "s" Then
                            If ChkSimCol.FormattedValue = True Then
                                SupName = ArrAllSup.Item(cnt3 - ArrAllCracks.Count)
                                ArraySup.Add(SupName)
                            End If
                        End If

                    Next
                    ParaSimVO.ArrCracks = ArrCrack
                    ParaSimVO.ArrSup = ArraySup
                    ParaSimVO.TrialSimName = DGVParametric.Columns(columnIndex).HeaderText
                    ParaSimVO.ParentSimName = SimName
                    ParaSimInfo.Add(ParaSimVO)

                Next
            End If
            Dim mainFrm As New MainWindow
            mainFrm = frm

            ' Zero trials with the on button turns the flag off. When dis_mode1 is not 0, this is
            ' the only change sent to the main window before the form closes.
            If CInt(txtNoOfTrials.Text) = 0 And rbtParaOn.Checked = True Then
                mainFrm.ParaSimFlag = 0
            End If

            ' With both module flags at 0, the flag and trial list go straight to the main window
            ' and the form closes.
            If dis_mode1 = 0 Then
                If dis_mode2 = 0 Then
                    If rbtParaOn.Checked Then
                        mainFrm.ParaSimFlag = 1
                    Else
                        mainFrm.ParaSimFlag = 0
                    End If
                    If CInt(txtNoOfTrials.Text) = 0 And rbtParaOn.Checked = True Then
                        mainFrm.ParaSimFlag = 0
                    End If
                    mainFrm.ArrAllParaSim = ParaSimInfo
                    Me.Close()
                    Exit Sub
                Else
                    ' Otherwise the user is asked to save first. OK sets dis_mode2 to 2 and
                    ' dis_mode1 to 1, sends the flag and trials, runs the main window's save-as,
                    ' and then shows the room editor.
                    Dim msg As Integer
                    msg = (MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim"))

                    ' Cancel skips the save and, apart from the zero-trial
                    ' reset above, sends neither the flag nor the trials, but still switches the
                    ' main window to the room editor.
                    If msg = MsgBoxResult.Ok Then
                    dis_mode2 = 2
                        dis_mode1 = 1
                        If rbtParaOn.Checked Then
                            mainFrm.ParaSimFlag = 1
                        Else
                            mainFrm.ParaSimFlag = 0
                        End If
                        If CInt(txtNoOfTrials.Text) = 0 And rbtParaOn.Checked = True Then
                            mainFrm.ParaSimFlag = 0
                        End If
                        mainFrm.ArrAllParaSim = ParaSimInfo
                        Dim nameBeforeSave As String
                        Dim nameAfterSave As String
                        ' nameBeforeSave keeps the model name from before the save-as; name and location are
                        ' cleared before saveAsMenu_Click runs.
                        nameBeforeSave = SimUserModule.SimName
                    ' The selection is cleared for the save-as and set back to the room object
                    ' afterwards.
                    mainFrm.designsurface1.SelectedObject = Nothing

                        SimUserModule.SimName = ""
                        SimUserModule.SimLoc = ""
                        mainFrm.saveAsMenu_Click(sender, e)
                    mainFrm.designsurface1.SelectedObject = mainFrm.roomgraphicobject
                    mainFrm.editCrackTabControl.Visible = False
                    mainFrm.editblockTabControl.Visible = False
                    mainFrm.editbaffleTabControl.Visible = False
                    mainFrm.editTileTabControl.Visible = False
                    mainFrm.editRackTabControl.Visible = False
                    mainFrm.editCableTabcontrol.Visible = False
                    mainFrm.editRoomTabControl.Visible = True
                    mainFrm.editroomupdate()
                    mainFrm.editPanel.Visible = False

                        nameAfterSave = SimUserModule.SimName
                        ' A changed name means the save-as went through: both module flags go back
                        ' to 0, and the model name and location are cleared again. An unchanged
                        ' name leaves dis_mode2 at 2 and dis_mode1 at 1.
                        If nameBeforeSave <> nameAfterSave Then
                            dis_mode2 = 0
                            dis_mode1 = 0
                            SimUserModule.SimName = ""
                            SimUserModule.SimLoc = ""
                        End If
                    Else
                    mainFrm.designsurface1.SelectedObject = mainFrm.roomgraphicobject
                    mainFrm.editCrackTabControl.Visible = False
                    mainFrm.editblockTabControl.Visible = False
                    mainFrm.editbaffleTabControl.Visible = False
                    mainFrm.editTileTabControl.Visible = False
                    mainFrm.editRackTabControl.Visible = False
                    mainFrm.editCableTabcontrol.Visible = False
                    mainFrm.editRoomTabControl.Visible = True
                    mainFrm.editroomupdate()
                    Me.Close()
                    Exit Sub
                End If

            End If

            End If
            Me.Close()
        Catch ex As Exception

            MsgBox(ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' Has no body; clicks on the checkboxes are handled in DGVParametric_CellContentClick.
    ''' </summary>
    Private Sub DGVParametric_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVParametric.CellClick

    End Sub


    ''' <summary>
    ''' Turning parametric off disables the count box, the Enter button and the grid's group box,
    ''' and hides two labels. The grid and ParaSimInfo are kept, and btnApply still reads the grid
    ''' when the count is above zero.
    ''' </summary>
    Private Sub rbtParaOff_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtParaOff.CheckedChanged
        If rbtParaOff.Checked Then
            rbtParaOn.Checked = False
            grbPara.Enabled = False
            txtNoOfTrials.Enabled = False
            btnEnter.Enabled = False
            Label3.Visible = False
            Label4.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the off handler; each handler also clears the other button.
    ''' </summary>
    Private Sub rbtParaOn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtParaOn.CheckedChanged
        If rbtParaOn.Checked Then
            rbtParaOff.Checked = False
            grbPara.Enabled = True
            txtNoOfTrials.Enabled = True
            btnEnter.Enabled = True
            Label3.Visible = True
            Label4.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' After each click on cell content, commits the edit and rebuilds ParaSimInfo as a new list
    ''' with one ParaSimVO per grid column. Only ArrCracks, TrialSimName and ParentSimName are
    ''' filled, and every ticked row is read as a crack by its row index. If Enter is pressed next,
    ''' LoadParaSimInfo reads this list; btnApply replaces it with its own. Exceptions are
    ''' swallowed, which can leave the list partly built.
    ''' </summary>
    Private Sub DGVParametric_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVParametric.CellContentClick
        Try
            Dim columnIndex As Integer
            columnIndex = e.ColumnIndex
            DGVParametric.EndEdit()

            If columnIndex <> -1 Then
            Dim CrackName As String
                Dim cnt As Integer
                Dim cnt3 As Integer
                Dim ChkCr As New System.Windows.Forms.DataGridViewCheckBoxCell
                ChkCr = DGVParametric.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If ChkCr.FormattedValue = True Then
                Else
                End If
                DGVParametric.EndEdit()
            If CInt(txtNoOfTrials.Text) > 0 Then
                ParaSimInfo = New ArrayList
                For cnt = 0 To DGVParametric.Columns.Count - 1
                    Dim ParaSimVO As New ParaSimVO
                    Dim cracklst As New ArrayList
                    columnIndex = cnt * 2

                    DGVParametric.EndEdit()
                    For cnt3 = 0 To DGVParametric.Rows.Count - 1

                        Dim ChkCrac As New System.Windows.Forms.DataGridViewCheckBoxCell
                        ChkCrac = DGVParametric.Rows(cnt3).Cells(cnt)
                        If ChkCrac.FormattedValue = True Then
                            CrackName = ArrAllCracks.Item(cnt3)
                            cracklst.Add(CrackName)
                        End If

                    Next
                    ParaSimVO.ArrCracks = cracklst
                    ParaSimVO.TrialSimName = DGVParametric.Columns(cnt).HeaderText
                    ParaSimVO.ParentSimName = SimName
                    ParaSimInfo.Add(ParaSimVO)

                Next
            End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Empty handler for the group box's Enter event.
    ''' </summary>
    Private Sub GroupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox2.Enter

    End Sub

    Private Sub btnGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGuide.Click
        Try

            ' The help PDF is expected directly under AppDir; any exception is swallowed.
            Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(IO.Path.Combine(AppDir, "CRACFailureAnalysis_Help.pdf"))

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When focus leaves the count box, a count above 10 is refused and the box is set back to
    ''' Columns.Count - 1, the current grid's trial count without the status column; before any grid
    ''' exists, that writes -1. An empty box is reset to that count, or to 0 if there are no
    ''' columns. Focus returns to the box in both cases, and non-numeric text makes CInt throw,
    ''' which is ignored.
    ''' </summary>
    Private Sub txtNoOfTrials_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoOfTrials.Leave
        Try
            If Not txtNoOfTrials.Text = vbNullString Then
                If CInt(txtNoOfTrials.Text) > 10 Then
                    MsgBox("Maximum 10 nubers of trials are allowed", MsgBoxStyle.Critical, "CoolSim")
                    txtNoOfTrials.Text = DGVParametric.Columns.Count - 1
                    txtNoOfTrials.Focus()
                End If
            Else
                MsgBox("Please enter proper number of trials", MsgBoxStyle.Critical, "CoolSim")
                If DGVParametric.Columns.Count > 0 Then
                    txtNoOfTrials.Text = DGVParametric.Columns.Count - 1
                Else
                    txtNoOfTrials.Text = 0
                End If

                txtNoOfTrials.Focus()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
