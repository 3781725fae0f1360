' Handles clicks on the main-duct and sub-duct diffuser grids, converts every stored duct
' measurement when the unit combo changes, and checks duct and diffuser sizes. A grid click may
' first delete a diffuser from both the backing list and the grid. It then commits the edit, saves
' the current duct and re-validates the cell the user last left. A unit change sends each value
' through returntofeetindex into feet and then returnUsingUnit into the new unit, and stores the
' new unit index beside each value so the next change starts from it. DuctInfo, objDuct, the
' lstDuct and cmbSubDuct selections, OldUnit and ChangeUnitFlag are form state shared by these
' routines.
Imports System.Drawing
Imports Welvoro.RSFLib.Graphics2D
Imports Welvoro.RSFLib.RWACalc
Imports Welvoro.RSFLib.TemperatureCalc
Imports Welvoro.RSFLib.Graphics3D

Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form

#Region " UI Event Procedures "
    ''' <summary>
    ''' Column 4 of the sub-duct grid acts as a delete button. Every click also re-validates the
    ''' cell last edited, whose position comes from OldSubRowIndex and OldSubColIndex rather than
    ''' from e. Any exception ends the handler silently, with no message to the user.
    ''' </summary>
    Private Sub DGVSubDuct_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVSubDuct.CellClick
        Try

            ' RowIndex -1 is the column header row, so clicking the header of column 4 never
            ' offers a delete.
            If e.ColumnIndex = 4 And e.RowIndex <> -1 Then

                Dim Deleteflag As Integer = MsgBox("Are you sure to delete the Diffuser?", MsgBoxStyle.YesNo, "CoolSim")
                If Deleteflag = MsgBoxResult.Yes Then

                    Dim objSubDuctTemp As New SubDuctVO
                    ' The sub duct being edited is the one at cmbSubDuct's index in
                    ' objDuct.ArrSubDuct. After the diffuser is removed, the object is stored back
                    ' at that same index.
                    objSubDuctTemp = objDuct.ArrSubDuct.Item(cmbSubDuct.SelectedIndex)
                    If objSubDuctTemp.ArrDiffOnSub IsNot Nothing Then
                        ' The backing list is trimmed only when it holds more entries than
                        ' SubRowIndex, while the grid row and the count box are reduced whenever
                        ' the user confirms.
                        If objSubDuctTemp.ArrDiffOnSub.Count > SubRowIndex Then
                            objSubDuctTemp.ArrDiffOnSub.RemoveAt(e.RowIndex)
                            objDuct.ArrSubDuct.Item(cmbSubDuct.SelectedIndex) = objSubDuctTemp
                        End If
                    End If
                    DGVSubDuct.Rows.RemoveAt(e.RowIndex)
                    ' txtDiffOnSub holds the diffuser count as text. CInt parses it and the
                    ' Integer result goes back as text, so "3" becomes "2"; a non-numeric box
                    ' throws into the empty Catch.
                    txtDiffOnSub.Text = CInt(txtDiffOnSub.Text) - 1
                End If
            End If

            Dim DGV As New DataGridView
            Dim blnValid As Boolean = True

            DGV = TryCast(sender, DataGridView)
            ' EndEdit commits any pending cell edit, so the Value read next is the number just
            ' typed rather than the one before it.
            DGV.EndEdit()
            Dim Row As DataGridViewRow = DGV.Rows(OldSubRowIndex)
            ' The cell Value is converted implicitly to Double, so a blank or non-numeric cell
            ' throws here and the handler ends without validating.
            Dim tempValue As Double = DGV.Rows(OldSubRowIndex).Cells(OldSubColIndex).Value
            ' SaveCurrentSubDuct runs before the range check, so whatever it stores happens
            ' whether or not the value then passes; a failed check only moves the selection back.
            SaveCurrentSubDuct(cmbSubDuct.SelectedIndex)

            ' Column 1 is checked in mode 1 and focus returns to the same cell. Exit Sub on
            ' failure stops any later column test from running.
            If OldSubColIndex = 1 Then
                blnValid = CheckForSubDuctDiffuser(tempValue, 1)
                If Not blnValid Then
                    DGV.CurrentCell = DGV.Rows(OldSubRowIndex).Cells(OldSubColIndex)
                    DGV.Refresh()
                    Exit Sub
                End If

            End If
            ' Column 2 reuses mode 1, but on failure the selection goes to column 1 of the row
            ' rather than to the edited cell.
            If OldSubColIndex = 2 Then
                blnValid = CheckForSubDuctDiffuser(tempValue, 1)
                If Not blnValid Then
                    DGV.CurrentCell = DGV.Rows(OldSubRowIndex).Cells(1)
                    DGV.Refresh()
                    Exit Sub
                End If

            End If
            ' Column 3 is the only sub-grid column checked in mode 2; on failure focus also goes
            ' to column 1 of the row.
            If OldSubColIndex = 3 Then

                blnValid = CheckForSubDuctDiffuser(tempValue, 2)
                If Not blnValid Then
                    DGV.CurrentCell = DGV.Rows(OldSubRowIndex).Cells(1)
                    DGV.Refresh()
                    Exit Sub
                End If

            End If

        Catch Ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Main-duct twin of the sub-duct click handler, with the same delete column, value source and
    ''' column-to-mode mapping. Here the diffuser list sits directly on objDuct, and the update
    ''' button is clicked after a deletion. Exceptions are swallowed the same way.
    ''' </summary>
    Private Sub DGVMainDuct_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVMainDuct.CellClick
        Try

            If e.ColumnIndex = 4 And e.RowIndex <> -1 Then
                Dim Deleteflag As Integer = MsgBox("Are you sure to delete the Diffuser?", MsgBoxStyle.YesNo, "CoolSim")
                If Deleteflag = MsgBoxResult.Yes Then

                    If objDuct.ArrDiffOnMain IsNot Nothing Then
                        ' The backing list is trimmed only when its count exceeds MainRowIndex;
                        ' the grid row and count box drop on every confirmed delete.
                        If objDuct.ArrDiffOnMain.Count > MainRowIndex Then
                            objDuct.ArrDiffOnMain.RemoveAt(e.RowIndex)
                        End If
                    End If

                    DGVMainDuct.Rows.RemoveAt(e.RowIndex)
                    ' PerformClick runs btnUpdate's Click handler synchronously. It therefore runs
                    ' after the grid row is gone but before the diffuser count box is decremented.
                    btnUpdate.PerformClick()
                    txtDiffOnMainDuct.Text = CInt(txtDiffOnMainDuct.Text) - 1

                End If

            End If

            Dim DGV As New DataGridView
            Dim blnValid As Boolean = True

            DGV = TryCast(sender, DataGridView)
            DGV.EndEdit()

            Dim Row As DataGridViewRow = DGV.Rows(OldMainRowIndex)


            ' The value comes from the cell at OldMainRowIndex and OldMainColIndex, the cell left
            ' before this click, not the one just clicked.
            Dim tempValue As Double = DGV.Rows(OldMainRowIndex).Cells(OldMainColIndex).Value
            ' SaveCurrentMainDuct runs before any check, so its effect does not depend on the
            ' value passing.
            SaveCurrentMainDuct()
            ' Mapping as in the sub grid: column 1 uses mode 1 and refocuses itself, column 2 uses
            ' mode 1 and refocuses column 1, and column 3 uses mode 2 and refocuses column 1.
            If OldMainColIndex = 1 Then
                blnValid = CheckForMainDuctDiffuser(tempValue, 1)
                If Not blnValid Then
                    DGV.CurrentCell = DGV.Rows(OldMainRowIndex).Cells(OldMainColIndex)
                    DGV.Refresh()
                    Exit Sub
                End If

            End If
            If OldMainColIndex = 2 Then
                blnValid = CheckForMainDuctDiffuser(tempValue, 1)
                If Not blnValid Then
                    DGV.CurrentCell = DGV.Rows(OldMainRowIndex).Cells(1)
                    DGV.Refresh()
                    Exit Sub
                End If
            End If
            If OldMainColIndex = 3 Then

                blnValid = CheckForMainDuctDiffuser(tempValue, 2)
                If Not blnValid Then
                    DGV.CurrentCell = DGV.Rows(OldMainRowIndex).Cells(1)
                    DGV.Refresh()
                    Exit Sub
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Unit Change Functions"
    ''' <summary>
    ''' Returns False after a message when Value lies outside the main duct's span, and True
    ''' otherwise. The span runs from start X to start X plus length, in feet, with both ends
    ''' allowed. Example: start X 2 ft and length 10 ft let 12 pass but reject 12.5 and 1.9.
    ''' Directions other than X or Z always pass.
    ''' </summary>
    Private Function CheckDiffSize(ByVal Value As Double) As Boolean

        Dim flag As Boolean = True
        Dim FirstTfCrackInfo As New InlineCrackInfoVO
        ' ArrAllTFCrackInfo must hold at least one item, or Item(0) throws out of this function,
        ' which has no handler of its own.
        FirstTfCrackInfo = ArrAllTFCrackInfo.Item(0)

        ' Both text boxes are read in the unit selected in cmbUnit and normalised to feet; CDbl
        ' throws if a box is not numeric.
        Dim DuctLength As Double = returntofeetindex(CDbl(txtMainLength.Text), cmbUnit.SelectedIndex)
        Dim xStartOfMainDuct As Double = returntofeetindex(CDbl(txtStartXforMain.Text), cmbUnit.SelectedIndex)

        If cmbMainDir.SelectedItem = "X" Or cmbMainDir.SelectedItem = "Z" Then
            Dim tempval As Double = CDbl(Value)

            ' Value is compared directly with these feet figures and is not converted, so callers
            ' must pass it in feet.
            If xStartOfMainDuct > Value Or xStartOfMainDuct + DuctLength < Value Then
                MsgBox("Diffuser outside the Duct is not allowed", MsgBoxStyle.Information, "CoolSim")
                flag = False
                Return flag
            End If


        End If


        Return flag


    End Function
    ''' <summary>
    ''' Converts a feet value to the unit chosen by index: 0 feet, 1 inches, 2 metres, 3
    ''' centimetres, 4 millimetres. The result is rounded to four decimals. Example: 10 ft gives 120
    ''' with index 1 and 3.048 with index 2. Any index outside 0 to 5, including -1, returns the
    ''' input unchanged apart from rounding.
    ''' </summary>
    Public Function returnUsingUnit(ByVal val As Double, ByVal id As Integer) As Double

        Select Case id
            Case 0      '    For Feet
                val = 1 * val
                val = Math.Round(val, 4)
            Case 1      '   For Inch
                val = 12 * val
                val = Math.Round(val, 4)
            Case 2      '   for m
                val = 0.3048 * val
            Case 3      '   for cm
                val = 30.48 * val
            Case 4      '   for mm
                val = 304.8 * val
            Case 5
                ' Index 5 goes through millimetres, subtracts 150 and divides by 44.45, then CInt
                ' rounds to a whole number. For example, 1 ft gives (304.8 − 150) / 44.45 ≈ 3.48,
                ' which becomes 3.
                val = CInt(((val * 304.8) - 150) / 44.45)
        End Select
        Return Math.Round(val, 4)

    End Function
    ''' <summary>
    ''' Converts every stored measurement of every duct in DuctInfo to the newly chosen unit, then
    ''' redraws the duct selected in lstDuct. Each value is read with its own unit field and then
    ''' that field is set to the new index. Values and units therefore stay paired, and updating one
    ''' without the other would make the next change convert from the wrong unit. Any error is shown
    ''' in a message box.
    ''' </summary>
    Private Sub cmbUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUnit.SelectedIndexChanged
        Try
            Dim int_CurrentUnit As Integer = cmbUnit.SelectedIndex
            ' -1 means no unit is selected, so no conversion is attempted and the stored values
            ' stay as they are.
            If cmbUnit.SelectedIndex = -1 Then
                Exit Sub
            End If
            If DuctInfo Is Nothing Then
                Exit Sub
            End If
            Dim j, i, k As Integer
            Dim objMainDuct As MainDuctVO
            For i = 0 To DuctInfo.Count - 1
                objMainDuct = New MainDuctVO
                objMainDuct = DuctInfo.Item(i)
                If objMainDuct IsNot Nothing Then
                    ' OldUnit takes the duct's length unit before it is overwritten. It then tags
                    ' the diffuser values read back from the grid, which are still in that unit.
                    OldUnit = objMainDuct.LenUnit
                    objMainDuct.MainDuctLen = returnUsingUnit(returntofeetindex(objMainDuct.MainDuctLen, objMainDuct.LenUnit), int_CurrentUnit)
                    objMainDuct.LenUnit = int_CurrentUnit
                    objMainDuct.MainDuctHgh = returnUsingUnit(returntofeetindex(objMainDuct.MainDuctHgh, objMainDuct.HghUnit), int_CurrentUnit)
                    objMainDuct.HghUnit = int_CurrentUnit
                    objMainDuct.MainDuctWid = returnUsingUnit(returntofeetindex(objMainDuct.MainDuctWid, objMainDuct.WidUnit), int_CurrentUnit)
                    objMainDuct.WidUnit = int_CurrentUnit
                    objMainDuct.StartX = returnUsingUnit(returntofeetindex(objMainDuct.StartX, objMainDuct.StartXUnit), int_CurrentUnit)
                    objMainDuct.StartXUnit = int_CurrentUnit
                    objMainDuct.StartY = returnUsingUnit(returntofeetindex(objMainDuct.StartY, objMainDuct.StartYUnit), int_CurrentUnit)
                    objMainDuct.StartYUnit = int_CurrentUnit

                    objMainDuct.SubDuct_Count = objMainDuct.SubDuct_Count

                    ' For the duct on screen, the grid may hold edits not yet in ArrDiffOnMain, so
                    ' the list is rebuilt from the grid rows and converted below with the rest.
                    ' Names become "MainDiff " plus column 0, and non-numeric size cells become 0
                    ' through CellToDouble.
                    If objMainDuct.Name = lstDuct.SelectedItem Then
                        Dim arrTemp As New ArrayList
                        For Each Row As DataGridViewRow In DGVMainDuct.Rows
                            Dim objTemp As New DiffuserVO
                            objTemp.Name = "MainDiff " & Row.Cells(0).Value.ToString()
                            objTemp.StartX = CellToDouble(Row.Cells(1).Value)
                            objTemp.XUnit = OldUnit
                            objTemp.Length = CellToDouble(Row.Cells(2).Value)
                            objTemp.LenUnit = OldUnit
                            objTemp.Width = CellToDouble(Row.Cells(3).Value)
                            objTemp.WidUnit = OldUnit

                            arrTemp.Add(objTemp)
                        Next

                        objMainDuct.ArrDiffOnMain = arrTemp
                    End If
                    ' Each main-duct diffuser's start X, length and width are converted from their
                    ' own unit fields into the new unit.
                    If objMainDuct.ArrDiffOnMain IsNot Nothing Then
                        For j = 0 To objMainDuct.ArrDiffOnMain.Count - 1
                            Dim objDiff As New DiffuserVO
                            objDiff = objMainDuct.ArrDiffOnMain.Item(j)
                            objDiff.StartX = returnUsingUnit(returntofeetindex(objDiff.StartX, objDiff.XUnit), int_CurrentUnit)
                            objDiff.XUnit = int_CurrentUnit
                            objDiff.Length = returnUsingUnit(returntofeetindex(objDiff.Length, objDiff.LenUnit), int_CurrentUnit)
                            objDiff.LenUnit = int_CurrentUnit
                            objDiff.Width = returnUsingUnit(returntofeetindex(objDiff.Width, objDiff.WidUnit), int_CurrentUnit)
                            objDiff.WidUnit = int_CurrentUnit
                        Next
                    End If
                    ' Each inline crack entry carries five measurements: start X, start Z, length,
                    ' width and height. Each has its own unit field, and all five move to the new
                    ' unit.
                    If objMainDuct.ArrInlineCrackInfo IsNot Nothing Then
                        For k = 0 To objMainDuct.ArrInlineCrackInfo.Count - 1
                            Dim objCrackInfo As New InlineCrackInfoVO
                            objCrackInfo = objMainDuct.ArrInlineCrackInfo.Item(k)
                            objCrackInfo.StartX = returnUsingUnit(returntofeetindex(objCrackInfo.StartX, objCrackInfo.UnitX), int_CurrentUnit)
                            objCrackInfo.UnitX = int_CurrentUnit
                            objCrackInfo.StartZ = returnUsingUnit(returntofeetindex(objCrackInfo.StartZ, objCrackInfo.UnitZ), int_CurrentUnit)
                            objCrackInfo.UnitZ = int_CurrentUnit
                            objCrackInfo.Length = returnUsingUnit(returntofeetindex(objCrackInfo.Length, objCrackInfo.LUnit), int_CurrentUnit)
                            objCrackInfo.LUnit = int_CurrentUnit
                            objCrackInfo.Width = returnUsingUnit(returntofeetindex(objCrackInfo.Width, objCrackInfo.WUnit), int_CurrentUnit)
                            objCrackInfo.WUnit = int_CurrentUnit
                            objCrackInfo.Height = returnUsingUnit(returntofeetindex(objCrackInfo.Height, objCrackInfo.HUnit), int_CurrentUnit)
                            objCrackInfo.HUnit = int_CurrentUnit
                        Next
                    End If
                    ' FirstCRAC and LasttCRAC are single entries held outside ArrInlineCrackInfo,
                    ' so they need their own conversion with the same five fields.
                    If objMainDuct.FirstCRAC IsNot Nothing Then
                        Dim objCrackInfo As New InlineCrackInfoVO
                        objCrackInfo = objMainDuct.FirstCRAC

                        objCrackInfo.StartX = returnUsingUnit(returntofeetindex(objCrackInfo.StartX, objCrackInfo.UnitX), int_CurrentUnit)
                        objCrackInfo.UnitX = int_CurrentUnit
                        objCrackInfo.StartZ = returnUsingUnit(returntofeetindex(objCrackInfo.StartZ, objCrackInfo.UnitZ), int_CurrentUnit)
                        objCrackInfo.UnitZ = int_CurrentUnit
                        objCrackInfo.Length = returnUsingUnit(returntofeetindex(objCrackInfo.Length, objCrackInfo.LUnit), int_CurrentUnit)
                        objCrackInfo.LUnit = int_CurrentUnit
                        objCrackInfo.Width = returnUsingUnit(returntofeetindex(objCrackInfo.Width, objCrackInfo.WUnit), int_CurrentUnit)
                        objCrackInfo.WUnit = int_CurrentUnit
                        objCrackInfo.Height = returnUsingUnit(returntofeetindex(objCrackInfo.Height, objCrackInfo.HUnit), int_CurrentUnit)
                        objCrackInfo.HUnit = int_CurrentUnit

                    End If
                    If objMainDuct.LasttCRAC IsNot Nothing Then
                        Dim objCrackInfo As New InlineCrackInfoVO
                        objCrackInfo = objMainDuct.LasttCRAC

                        objCrackInfo.StartX = returnUsingUnit(returntofeetindex(objCrackInfo.StartX, objCrackInfo.UnitX), int_CurrentUnit)
                        objCrackInfo.UnitX = int_CurrentUnit
                        objCrackInfo.StartZ = returnUsingUnit(returntofeetindex(objCrackInfo.StartZ, objCrackInfo.UnitZ), int_CurrentUnit)
                        objCrackInfo.UnitZ = int_CurrentUnit
                        objCrackInfo.Length = returnUsingUnit(returntofeetindex(objCrackInfo.Length, objCrackInfo.LUnit), int_CurrentUnit)
                        objCrackInfo.LUnit = int_CurrentUnit
                        objCrackInfo.Width = returnUsingUnit(returntofeetindex(objCrackInfo.Width, objCrackInfo.WUnit), int_CurrentUnit)
                        objCrackInfo.WUnit = int_CurrentUnit
                        objCrackInfo.Height = returnUsingUnit(returntofeetindex(objCrackInfo.Height, objCrackInfo.HUnit), int_CurrentUnit)
                        objCrackInfo.HUnit = int_CurrentUnit

                    End If
                    ' Sub ducts convert five measurements each, then their diffusers. Both the
                    ' diffusers and the sub duct are stored back into their lists at the same
                    ' index.
                    If objMainDuct.ArrSubDuct IsNot Nothing Then
                        For k = 0 To objMainDuct.ArrSubDuct.Count - 1
                            Dim objSubDuct As New SubDuctVO
                            objSubDuct = CType(objMainDuct.ArrSubDuct.Item(k), SubDuctVO)
                            objSubDuct.Length = returnUsingUnit(returntofeetindex(objSubDuct.Length, objSubDuct.LenUnit), int_CurrentUnit)
                            objSubDuct.LenUnit = int_CurrentUnit
                            objSubDuct.Width = returnUsingUnit(returntofeetindex(objSubDuct.Width, objSubDuct.WidUnit), int_CurrentUnit)
                            objSubDuct.WidUnit = int_CurrentUnit
                            objSubDuct.StartX = returnUsingUnit(returntofeetindex(objSubDuct.StartX, objSubDuct.StartXUnit), int_CurrentUnit)
                            objSubDuct.StartXUnit = int_CurrentUnit
                            objSubDuct.StartY = returnUsingUnit(returntofeetindex(objSubDuct.StartY, objSubDuct.StartYUnit), int_CurrentUnit)
                            objSubDuct.StartYUnit = int_CurrentUnit
                            objSubDuct.Height = returnUsingUnit(returntofeetindex(objSubDuct.Height, objSubDuct.HghUnit), int_CurrentUnit)
                            objSubDuct.HghUnit = int_CurrentUnit

                            If objSubDuct.ArrDiffOnSub IsNot Nothing Then

                                For j = 0 To objSubDuct.ArrDiffOnSub.Count - 1
                                    Dim objDiff As New DiffuserVO
                                    objDiff = CType(objSubDuct.ArrDiffOnSub.Item(j), DiffuserVO)
                                    objDiff.StartX = returnUsingUnit(returntofeetindex(objDiff.StartX, objDiff.XUnit), int_CurrentUnit)
                                    objDiff.XUnit = int_CurrentUnit
                                    objDiff.Length = returnUsingUnit(returntofeetindex(objDiff.Length, objDiff.LenUnit), int_CurrentUnit)
                                    objDiff.LenUnit = int_CurrentUnit
                                    objDiff.Width = returnUsingUnit(returntofeetindex(objDiff.Width, objDiff.WidUnit), int_CurrentUnit)
                                    objDiff.WidUnit = int_CurrentUnit
                                    objSubDuct.ArrDiffOnSub.Item(j) = objDiff
                                Next

                            End If
                            objMainDuct.ArrSubDuct.Item(k) = objSubDuct
                        Next
                    End If
                End If

                ' Once the selected duct is converted, objDuct is reloaded from DuctInfo at
                ' lstDuct's index and redisplayed. ChangeUnitFlag is set to 1 around each display
                ' call and reset right after, so code reading the flag sees 1 only during these
                ' redraws.
                If objMainDuct.Name = lstDuct.SelectedItem Then
                    If DuctInfo.Count > 0 Then
                        objDuct = DuctInfo.Item(lstDuct.SelectedIndex)
                        ChangeUnitFlag = 1
                        DisplayMainDuct()
                        ChangeUnitFlag = 0
                    End If
                    If objDuct IsNot Nothing Then

                        If objDuct.ArrSubDuct IsNot Nothing Then
                            txtSubDUctCount.Text = objDuct.ArrSubDuct.Count
                            ' Only the first sub duct is redisplayed after a unit change, while
                            ' txtSubDUctCount shows how many sub ducts the duct holds.
                            If objDuct.ArrSubDuct.Count > 0 Then
                                objSubDuct = CType(objDuct.ArrSubDuct.Item(0), SubDuctVO)
                                ChangeUnitFlag = 1
                                DisplaySubDuct(objSubDuct)
                                ChangeUnitFlag = 0
                            End If
                        End If
                    End If
                    ' Leaves the flag at 0 even when neither display call ran.
                    ChangeUnitFlag = 0

                End If

            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CoolSim")
        End Try


    End Sub
    ''' <summary>
    ''' Gives 0 for Nothing, blank or non-numeric cells, so an empty grid cell reads as a zero size
    ''' instead of throwing during conversion.
    ''' </summary>
    Private Function CellToDouble(ByVal value As Object) As Double
        If IsNumeric(value) Then Return CDbl(value)
        Return 0
    End Function
    ''' <summary>
    ''' Turns on all sub-duct editors together. DisableSubDuctInput is its exact mirror, so a
    ''' control added to one should be added to the other.
    ''' </summary>
    Private Sub EnableSubDuctInput()
        cmbSubDuctDir.Enabled = True
        txtSubDuctLen.Enabled = True
        txtSubDuctWid.Enabled = True
        txtSubDuctHgh.Enabled = True
        txtStartXOfSubDuct.Enabled = True
        txtStartYOfSubDuct.Enabled = True
        txtDiffOnSub.Enabled = True
        btnEnterDiffForSub.Enabled = True
        DGVSubDuct.Enabled = True
    End Sub
    Private Sub DisableSubDuctInput()
        cmbSubDuctDir.Enabled = False
        txtSubDuctLen.Enabled = False
        txtSubDuctWid.Enabled = False
        txtSubDuctHgh.Enabled = False
        txtStartXOfSubDuct.Enabled = False
        txtStartYOfSubDuct.Enabled = False
        txtDiffOnSub.Enabled = False
        btnEnterDiffForSub.Enabled = False
        DGVSubDuct.Enabled = False
    End Sub
    ''' <summary>
    ''' Builds a one-item list holding a default sub-duct diffuser named "SubDiff_1". Start X, width
    ''' and length are each 2 with unit index 0, the feet case of returnUsingUnit, converted into
    ''' the current unit. Height is 0, and every unit field is the current cmbUnit index.
    ''' </summary>
    Public Function SetDefaultDiff() As ArrayList
        Dim arrTemp As New ArrayList
        Dim objtemp As New DiffuserVO
        objtemp.StartX = returnUsingUnit(returntofeetindex(2, 0), cmbUnit.SelectedIndex)
        objtemp.XUnit = cmbUnit.SelectedIndex
        objtemp.Width = returnUsingUnit(returntofeetindex(2, 0), cmbUnit.SelectedIndex)
        objtemp.WidUnit = cmbUnit.SelectedIndex
        objtemp.Length = returnUsingUnit(returntofeetindex(2, 0), cmbUnit.SelectedIndex)
        objtemp.LenUnit = cmbUnit.SelectedIndex
        objtemp.Height = 0
        objtemp.HghUnit = cmbUnit.SelectedIndex
        objtemp.Name = "SubDiff_1"
        arrTemp.Add(objtemp)
        Return arrTemp
    End Function
    ''' <summary>
    ''' Binding an empty DataTable and then Nothing detaches the grid from any earlier data source.
    ''' The text boxes receive the Integer 0, which shows as "0".
    ''' </summary>
    Private Sub ClearSubDuctData()

        Dim dtTempSubDuct As New DataTable
        DGVSubDuct.DataSource = dtTempSubDuct
        DGVSubDuct.DataSource = Nothing
        DGVSubDuct.Refresh()
        txtSubDuctLen.Text = 0
        txtSubDuctHgh.Text = 0
        txtSubDuctWid.Text = 0
        txtStartXOfSubDuct.Text = 0
        txtStartYOfSubDuct.Text = 0
        txtDiffOnSub.Text = 0

    End Sub
    ''' <summary>
    ''' Main-duct counterpart of ClearSubDuctData: empties the main grid and resets length, height,
    ''' width, both start positions and the diffuser count to 0.
    ''' </summary>
    Private Sub ClearMainDuctData()
        Dim dtTempDuct As New DataTable
        DGVMainDuct.DataSource = dtTempDuct
        DGVMainDuct.DataSource = Nothing
        DGVMainDuct.Refresh()
        txtMainLength.Text = 0
        txtMainHeight.Text = 0
        txtMainWidth.Text = 0
        txtStartXforMain.Text = 0
        txtStartYforMain.Text = 0
        txtDiffOnMainDuct.Text = 0
    End Sub
    ''' <summary>
    ''' Stores the combo's selection at the moment it is clicked as OldUnit.
    ''' cmbUnit_SelectedIndexChanged later replaces it with each duct's own length unit.
    ''' </summary>
    Private Sub cmbUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUnit.Click
        OldUnit = cmbUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Walks every main duct, its diffusers, its sub ducts and their diffusers, and returns False
    ''' at the first size that ValidateLength rejects with 1. Before returning, it points the user
    ''' at the problem by selecting the duct in lstDuct and, where relevant, the sub duct in
    ''' cmbSubDuct, then focusing the matching box or grid cell. It returns True when DuctInfo is
    ''' Nothing or every check passes.
    ''' </summary>
    Private Function CheckForZeroLenght(ByVal Mainduct As DataGridView, ByVal SubDuct As DataGridView) As Boolean

        Dim i, j, k As Integer
        Dim flag As Integer
        Dim allLengthsValid As Boolean = True
        Dim MainDuctDgv As New DataGridView
        MainDuctDgv = Mainduct
        Dim SubDuctDgv As New DataGridView
        SubDuctDgv = SubDuct

        Dim mainBoxLen As TextBox
        Dim mainBoxWid As TextBox
        Dim mainBoxHgh As TextBox
        Dim mainBoxStartY As TextBox
        Dim mainBoxStartx As TextBox

        Dim subBoxLen As TextBox
        Dim subBoxWid As TextBox
        Dim subBoxHgh As TextBox
        Dim subBoxStartY As TextBox
        Dim subBoxStartx As TextBox


        ' A missing duct list counts as valid, and no controls are looked up.
        If DuctInfo Is Nothing Then Return allLengthsValid

        ' Text boxes are found by name among each tab's direct child controls only. A box placed
        ' inside a nested container would not be found and its variable would stay Nothing.
        For Each ctl As Control In tabMainDuct.Controls
            If ctl.Name = "txtMainLength" Then
                mainBoxLen = New TextBox
                mainBoxLen = CType(ctl, TextBox)
            End If
            If ctl.Name = "txtMainWidth" Then
                mainBoxWid = New TextBox
                mainBoxWid = CType(ctl, TextBox)
            End If
            If ctl.Name = "txtMainHeight" Then
                mainBoxHgh = New TextBox
                mainBoxHgh = CType(ctl, TextBox)
            End If
            If ctl.Name = "txtStartYforMain" Then
                mainBoxStartY = New TextBox
                mainBoxStartY = CType(ctl, TextBox)
            End If
            If ctl.Name = "txtStartXforMain" Then
                mainBoxStartx = New TextBox
                mainBoxStartx = CType(ctl, TextBox)
            End If
        Next
        For Each ctl1 As Control In tabSubDuct.Controls
            If ctl1.Name = "txtSubDuctLen" Then
                subBoxLen = New TextBox
                subBoxLen = CType(ctl1, TextBox)
            End If
            If ctl1.Name = "txtSubDuctWid" Then
                subBoxWid = New TextBox
                subBoxWid = CType(ctl1, TextBox)
            End If
            If ctl1.Name = "txtSubDuctHgh" Then
                subBoxHgh = New TextBox
                subBoxHgh = CType(ctl1, TextBox)
            End If
            If ctl1.Name = "txtStartYOfSubDuct" Then
                subBoxStartY = New TextBox
                subBoxStartY = CType(ctl1, TextBox)
            End If
            If ctl1.Name = "txtStartXOfSubDuct" Then
                subBoxStartx = New TextBox
                subBoxStartx = CType(ctl1, TextBox)
            End If

        Next

        For i = 0 To DuctInfo.Count - 1
            Dim Mduct As New MainDuctVO
            Mduct = CType(DuctInfo.Item(i), MainDuctVO)

            ' Main-duct length, width, height and start Y are each converted to feet from their
            ' own unit field before ValidateLength, in that order.
            flag = ValidateLength(returntofeetindex(Mduct.MainDuctLen, Mduct.LenUnit), "MainDuct Length")
            If flag = 1 Then
                mainBoxLen.Focus()
                allLengthsValid = False
                Return allLengthsValid
            End If
            flag = ValidateLength(returntofeetindex(Mduct.MainDuctWid, Mduct.WidUnit), "MainDuct Width")
            If flag = 1 Then
                mainBoxWid.Focus()
                allLengthsValid = False
                Return allLengthsValid
            End If
            flag = ValidateLength(returntofeetindex(Mduct.MainDuctHgh, Mduct.HghUnit), "MainDuct Height")
            If flag = 1 Then
                mainBoxHgh.Focus()
                allLengthsValid = False
                Return allLengthsValid
            End If
            flag = ValidateLength(returntofeetindex(Mduct.StartY, Mduct.StartYUnit), "MainDuct StartY")
            If flag = 1 Then
                mainBoxStartY.Focus()
                allLengthsValid = False
                Return allLengthsValid
            End If
            If Mduct.ArrDiffOnMain IsNot Nothing Then
                For j = 0 To Mduct.ArrDiffOnMain.Count - 1
                    Dim objdiff As New DiffuserVO
                    objdiff = CType(Mduct.ArrDiffOnMain.Item(j), DiffuserVO)

                    If flag = 1 Then
                        ' On failure the duct is selected by its index in DuctInfo, and the grid
                        ' cell is addressed by the diffuser's index in ArrDiffOnMain.
                        lstDuct.SelectedIndex = i
                        MainDuctDgv.CurrentCell = MainDuctDgv.Rows(j).Cells(1)
                        allLengthsValid = False
                        Return allLengthsValid
                    End If

                    ' Diffuser length and width go to ValidateLength as stored; the labels passed
                    ' in name the X and Z sides in the message.
                    flag = ValidateLength(objdiff.Length, "Diffuser  Length[X]")
                    If flag = 1 Then
                        lstDuct.SelectedIndex = i
                        MainDuctDgv.CurrentCell = MainDuctDgv.Rows(j).Cells(2)
                        allLengthsValid = False
                        Return allLengthsValid
                    End If

                    flag = ValidateLength(objdiff.Width, "Diffuser Width[Z]")
                    If flag = 1 Then
                        lstDuct.SelectedIndex = i
                        MainDuctDgv.CurrentCell = MainDuctDgv.Rows(j).Cells(3)
                        allLengthsValid = False
                        Return allLengthsValid
                    End If

                Next
            End If

            If Mduct.ArrSubDuct IsNot Nothing Then
                For k = 0 To Mduct.ArrSubDuct.Count - 1
                    Dim Sduct As New SubDuctVO
                    Sduct = CType(Mduct.ArrSubDuct.Item(k), SubDuctVO)

                    ' Sub-duct checks run in the order length, width, height, start Y. On failure
                    ' duct i and sub duct k are selected by index before the box gets focus.
                    flag = ValidateLength(returntofeetindex(Sduct.Length, Sduct.LenUnit), "SubDuct length")
                    If flag = 1 Then
                        lstDuct.SelectedIndex = i
                        cmbSubDuct.SelectedIndex = k
                        subBoxLen.Focus()
                        allLengthsValid = False
                        Return allLengthsValid
                    End If

                    flag = ValidateLength(returntofeetindex(Sduct.Width, Sduct.WidUnit), "SubDuct Width")
                    If flag = 1 Then
                        lstDuct.SelectedIndex = i
                        cmbSubDuct.SelectedIndex = k
                        subBoxWid.Focus()
                        allLengthsValid = False
                        Return allLengthsValid
                    End If

                    flag = ValidateLength(returntofeetindex(Sduct.Height, Sduct.HghUnit), "SubDuct Height")
                    If flag = 1 Then
                        lstDuct.SelectedIndex = i
                        cmbSubDuct.SelectedIndex = k
                        subBoxHgh.Focus()
                        allLengthsValid = False
                        Return allLengthsValid
                    End If

                    flag = ValidateLength(returntofeetindex(Sduct.StartY, Sduct.StartYUnit), "SubDuct StartY")
                    If flag = 1 Then
                        lstDuct.SelectedIndex = i
                        cmbSubDuct.SelectedIndex = k
                        subBoxStartY.Focus()
                        allLengthsValid = False
                        Return allLengthsValid
                    End If

                    If Sduct.ArrDiffOnSub IsNot Nothing Then

                        For j = 0 To Sduct.ArrDiffOnSub.Count - 1
                            Dim objdiff As New DiffuserVO
                            objdiff = CType(Sduct.ArrDiffOnSub.Item(j), DiffuserVO)

                            If flag = 1 Then
                                lstDuct.SelectedIndex = i
                                cmbSubDuct.SelectedIndex = k
                                ' Sub-duct diffusers are matched to SubDuctDgv rows by their index
                                ' in ArrDiffOnSub.
                                SubDuctDgv.CurrentCell = SubDuctDgv.Rows(j).Cells(1)
                                allLengthsValid = False
                                Return allLengthsValid
                            End If

                            flag = ValidateLength(objdiff.Length, "Diffuser Length[X]")
                            If flag = 1 Then
                                lstDuct.SelectedIndex = i
                                cmbSubDuct.SelectedIndex = k
                                SubDuctDgv.CurrentCell = SubDuctDgv.Rows(j).Cells(2)
                                allLengthsValid = False
                                Return allLengthsValid
                            End If

                            flag = ValidateLength(objdiff.Width, "Diffuser Width[Z]")
                            If flag = 1 Then
                                lstDuct.SelectedIndex = i
                                cmbSubDuct.SelectedIndex = k
                                SubDuctDgv.CurrentCell = SubDuctDgv.Rows(j).Cells(3)
                                allLengthsValid = False
                                Return allLengthsValid
                            End If

                        Next
                    End If

                Next
            End If

        Next
        ' Reached only when every duct, sub duct and diffuser passed all checks.
        Return allLengthsValid

    End Function

#End Region

End Class
