' Filters keystrokes and checks focus-leave values for the main-duct and subduct size and position
' text boxes, and reloads the editors when a duct is picked from the duct list. The KeyPress
' handlers all feed one character filter. The main-duct Leave handlers call SaveCurrentMainDuct
' first and the subduct start handler calls SaveCurrentSubDuct, then each runs its checks in order
' and stops at the first failure with a message and refocus. Room limits come from the first
' ArrAllTFCrackInfo entry and CRAC limits from objDuct.FirstCRAC. Typed values are converted by
' returntofeetindex with cmbUnit's index and rounded before comparison, and cmbMainDir picks which
' room axis applies.
Option Strict Off
Option Explicit On
Imports PriroLio.Common
Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shared numeric filter: setting e.Handled drops the key, so only digits, control keys such as
    ''' Backspace, one decimal point and a leading minus reach the box.
    ''' </summary>
    Private Sub KeyPressforLength(ByVal Txt As TextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            ' These ranges cover every printable ASCII character except the digits, which sit
            ' between "/" and ":", so digits and characters outside ASCII are left unhandled and
            ' get through.
            If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then
                e.Handled = True
            End If
            ' A point is let back in only while the whole text has no point yet, so "12" accepts
            ' one but "1.2" blocks a second.
            If (e.KeyChar = "." And Txt.Text.LastIndexOf(".") = -1) Then
                e.Handled = False
            End If
            ' A minus is let back in only when the box is completely empty, so it can only be the
            ' first character typed.
            If (e.KeyChar = "-" And Txt.Text = "") Then
                e.Handled = False
            End If
        Catch ex As Exception
            ' Any exception is shown to the user instead of leaving the key event.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Despite its name, this routes the StartY box of the main duct through the shared filter.
    ''' </summary>
    Private Sub txtCellingHgh_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStartYforMain.KeyPress
        Try
            ' The cast assumes the event came from a TextBox. Any other sender throws here, and
            ' the message box below shows the error.
            Dim Txt As TextBox = CType(sender, TextBox)
            KeyPressforLength(Txt, e)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Subduct width, height and start X boxes use the same routing, so they take the same
    ''' characters as the main StartY box.
    ''' </summary>
    Private Sub txtSubDuctWid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSubDuctWid.KeyPress
        Try
            Dim Txt As TextBox = CType(sender, TextBox)
            KeyPressforLength(Txt, e)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub txtSubDuctHgh_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSubDuctHgh.KeyPress
        Try
            Dim Txt As TextBox = CType(sender, TextBox)
            KeyPressforLength(Txt, e)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub txtStartXOfSubDuct_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStartXOfSubDuct.KeyPress
        Try
            Dim Txt As TextBox = CType(sender, TextBox)
            KeyPressforLength(Txt, e)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empty text only triggers a message and refocus. The caller is not told, so the checks that
    ''' follow still run.
    ''' </summary>
    Private Sub ValidateLength(ByVal txtlen As TextBox, ByVal msg As String)
        If txtlen.Text = "" Then
            MsgBox(msg + " cannot be Null", MsgBoxStyle.Information, "CoolSim")
            txtlen.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 when the text is empty or numerically zero and 0 otherwise, showing the matching
    ''' message first.
    ''' </summary>
    Private Function ValidateLength(ByVal txtlen As String, ByVal msg As String) As Integer
        Dim i As Integer = 0
        If txtlen = "" Then
            MsgBox(msg + " cannot be Null", MsgBoxStyle.Information, "CoolSim")
            i = 1
            Return i
        Else

            ' Under Option Strict Off the string is converted to a number for this test, so "0",
            ' "0.0" and "-0" all count as zero. Text that cannot convert, such as a lone "-",
            ' throws out of this function.
            If txtlen = 0 Then
                MsgBox(msg + " cannot be Zero", MsgBoxStyle.Information, "CoolSim")
                i = 1
                Return i
            Else

            End If
        End If
        Return i
    End Function

    ''' <summary>
    ''' Saves the main duct, then checks the length through CheckForMainDuct and returns focus when
    ''' it reports failure.
    ''' </summary>
    Private Sub txtMainLength_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMainLength.Leave
        ' Exceptions from any step end the handler silently, with no message.
        Try
            ' The save runs before any check, so it happens whether or not the value later passes.
            SaveCurrentMainDuct()
            Dim txtlen As TextBox = CType(sender, TextBox)
            ValidateLength(txtlen, "Length")
            ' The second argument tells CheckForMainDuct which dimension is checked: 1 for length,
            ' 2 for width and 3 for height, as used by the three handlers.
            Dim flg As Boolean = CheckForMainDuct(txtMainLength.Text, 1)
            If flg = False Then
                txtMainLength.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the length handler, with the width passed as dimension 2.
    ''' </summary>
    Private Sub txtMainWidth_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMainWidth.Leave
        Try
            SaveCurrentMainDuct()
            Dim txtlen As TextBox = CType(sender, TextBox)
            ValidateLength(txtlen, "Width")
            Dim flg As Boolean = CheckForMainDuct(txtMainWidth.Text, 2)
            If flg = False Then
                txtMainWidth.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence again, with the height passed as dimension 3.
    ''' </summary>
    Private Sub txtMainHeight_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMainHeight.Leave
        Try
            SaveCurrentMainDuct()
            Dim txtlen As TextBox = CType(sender, TextBox)
            ValidateLength(txtlen, "Height")
            Dim flg As Boolean = CheckForMainDuct(txtMainHeight.Text, 3)
            If flg = False Then
                txtMainHeight.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks the main duct's start coordinate along its run axis, first against the room and then
    ''' against the first CRAC's start on that axis.
    ''' </summary>
    Private Sub txtStartXforMain_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartXforMain.Leave
        Try

            SaveCurrentMainDuct()
            Dim objcrac As New InlineCrackInfoVO
            ' Room dimensions are read from the first entry of ArrAllTFCrackInfo, so that list
            ' must hold at least one entry. Otherwise the exception is swallowed and no check
            ' runs.
            objcrac = ArrAllTFCrackInfo(0)
            If txtStartXforMain.Text = "" Then
                MsgBox("StartX cannot be Null", MsgBoxStyle.Information, "CoolSim")
                txtStartXforMain.Focus()
                Exit Sub
            End If
            If cmbMainDir.SelectedItem = "X" Then
                ' Math.Round with 0 digits rounds halves to even. With RoomLen 20, a converted
                ' 20.4 becomes 20 and passes, while 20.6 becomes 21 and is rejected.
                If Math.Round(returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 0) > objcrac.RoomLen Then
                    MsgBox("StartX cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                    txtStartXforMain.Focus()
                    Exit Sub
                End If
            End If
            ' A Z-direction duct runs along the room width, so the same start box is bounded by
            ' RoomWid instead.
            If cmbMainDir.SelectedItem = "Z" Then
                If Math.Round(returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 0) > objcrac.RoomWid Then
                    MsgBox("StartZ cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                    txtStartXforMain.Focus()
                    Exit Sub
                End If
            End If

            Dim FirstCRAC As New InlineCrackInfoVO
            ' The duct's first CRAC holds its own values and units, so each side of the comparison
            ' is converted with its own unit.
            FirstCRAC = objDuct.FirstCRAC
            If cmbMainDir.SelectedItem = "X" Then
                ' The main duct must start at or before the first CRAC on the run axis. A start of
                ' 8 against a CRAC at 6 is rejected, and 6 against 6 passes.
                If Math.Round(returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 0) > Math.Round(returntofeetindex(FirstCRAC.StartX, FirstCRAC.UnitX), 0) Then
                    MsgBox("MainDuct Length is not Sufficient to fit on CRAC ", MsgBoxStyle.Information, "CoolSim")
                    txtStartXforMain.Focus()
                    Exit Sub
                End If
            End If
            If cmbMainDir.SelectedItem = "Z" Then
                If Math.Round(returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 0) > Math.Round(returntofeetindex(FirstCRAC.StartZ, FirstCRAC.UnitZ), 0) Then
                    MsgBox("MainDuct Length is not Sufficient to fit on CRAC ", MsgBoxStyle.Information, "CoolSim")
                    txtStartXforMain.Focus()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Despite its name, this handles the main duct's StartY box: vertical limits from the room
    ''' height and the first CRAC's top.
    ''' </summary>
    Private Sub txtCellingHgh_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartYforMain.Leave
        Try
            SaveCurrentMainDuct()
            Dim txtlen As TextBox = CType(sender, TextBox)
            ValidateLength(txtlen, "Height")
            Dim FirstCRAC As New InlineCrackInfoVO
            FirstCRAC = objDuct.FirstCRAC
            Dim objcrack As New InlineCrackInfoVO
            objcrack = ArrAllTFCrackInfo(0)
            ' These three checks run only when the direction is X or Z. With no direction
            ' selected, only the empty check applies.
            If cmbMainDir.SelectedItem = "X" Or cmbMainDir.SelectedItem = "Z" Then
                ' StartY alone may not exceed the room height after conversion and rounding.
                If Math.Round(returntofeetindex(txtStartYforMain.Text, cmbUnit.SelectedIndex), 0) > objcrack.RoomHgh Then
                    MsgBox("StartY cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                    txtStartYforMain.Focus()
                    Exit Sub
                End If
            End If

            If cmbMainDir.SelectedItem = "X" Or cmbMainDir.SelectedItem = "Z" Then
                ' The duct may not start lower than the first CRAC's height, so StartY 7 against a
                ' CRAC height of 8 is rejected.
                If Math.Round(returntofeetindex(txtStartYforMain.Text, cmbUnit.SelectedIndex), 0) < Math.Round(returntofeetindex(FirstCRAC.Height, FirstCRAC.HUnit), 0) Then
                    MsgBox("MainDuct cannot be below the top of one of the CRACs", MsgBoxStyle.Information, "CoolSim")
                    txtStartYforMain.Focus()
                    Exit Sub
                End If
            End If

            If cmbMainDir.SelectedItem = "X" Or cmbMainDir.SelectedItem = "Z" Then
                ' The sum of height and StartY is rounded once. With RoomHgh 12 and height 3,
                ' StartY 9.4 gives 12.4, which rounds to 12 and passes, while 9.6 gives 12.6,
                ' which rounds to 13 and is rejected.
                If objcrack.RoomHgh < Math.Round((returntofeetindex(txtMainHeight.Text, cmbUnit.SelectedIndex) + returntofeetindex(txtStartYforMain.Text, cmbUnit.SelectedIndex)), 0) Then
                    MsgBox("MainDuct cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                    txtStartYforMain.Focus()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Subduct dimension handlers skip the save step and pass the dimension code 1, 2 or 3 to
    ''' CheckForSubDuct.
    ''' </summary>
    Private Sub txtSubDuctLen_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSubDuctLen.Leave
        Try
            Dim txtlen As TextBox = CType(sender, TextBox)
            ValidateLength(txtlen, "Length")
            Dim flg As Boolean = CheckForSubDuct(txtSubDuctLen.Text, 1)
            If flg = False Then
                txtSubDuctLen.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtSubDuctWid_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSubDuctWid.Leave
        Try
            Dim txtlen As TextBox = CType(sender, TextBox)
            ValidateLength(txtlen, "Width")
            Dim flg As Boolean = CheckForSubDuct(txtSubDuctWid.Text, 2)
            If flg = False Then
                txtSubDuctWid.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtSubDuctHgh_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSubDuctHgh.Leave
        Try
            Dim txtlen As TextBox = CType(sender, TextBox)
            ValidateLength(txtlen, "Height")
            Dim flg As Boolean = CheckForSubDuct(txtSubDuctHgh.Text, 3)
            If flg = False Then
                txtSubDuctHgh.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Validates a subduct's start along the main duct: room bounds first, then overlap with
    ''' sibling subducts, then that the subduct ends within the main duct.
    ''' </summary>
    Private Sub txtStartXOfSubDuct_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartXOfSubDuct.Leave
        Try
            Dim txtlen As TextBox = CType(sender, TextBox)
            ValidateLength(txtlen, "Start X")
            Dim FirstCRAC As New InlineCrackInfoVO
            FirstCRAC = objDuct.FirstCRAC
            ' The selected subduct is saved before any check, so its stored entry reflects the
            ' typed start even when a check later fails.
            SaveCurrentSubDuct(cmbSubDuct.SelectedIndex)
            Dim objcrac As New InlineCrackInfoVO
            objcrac = ArrAllTFCrackInfo(0)
            Dim MainductEnd As Double = objcrac.RoomWid - Math.Round(returntofeetindex(FirstCRAC.StartX, FirstCRAC.UnitX) + returntofeetindex(objDuct.MainDuctWid, objDuct.WidUnit), 0)
            If txtStartXOfSubDuct.Text = "" Then
                MsgBox("StartX cannot be Null", MsgBoxStyle.Information, "CoolSim")
                txtStartXOfSubDuct.Focus()
                Exit Sub
            End If
            ' The new start, converted and rounded once, is reused in every overlap test below.
            Dim SD_SX As Double = Math.Round(returntofeetindex(txtStartXOfSubDuct.Text, cmbUnit.SelectedIndex), 0)
            Dim MD_SX As Double = Math.Round(returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 0)
            ' With a Z main duct the start runs along the room width and is bounded by RoomWid.
            If cmbMainDir.SelectedItem = "Z" Then
                If Math.Round(returntofeetindex(txtStartXOfSubDuct.Text, cmbUnit.SelectedIndex), 0) > objcrac.RoomWid Then
                    MsgBox("StartX cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                    txtStartXOfSubDuct.Focus()
                    Exit Sub
                End If
                If Math.Round(returntofeetindex(txtStartXOfSubDuct.Text, cmbUnit.SelectedIndex), 0) > objcrac.RoomWid Then
                    MsgBox("StartX cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                    txtStartXOfSubDuct.Focus()
                    Exit Sub
                End If
            End If
            ' With an X main duct the bound is RoomLen, although the message names StartZ.
            If cmbMainDir.SelectedItem = "X" Then
                If Math.Round(returntofeetindex(txtStartXOfSubDuct.Text, cmbUnit.SelectedIndex), 0) > objcrac.RoomLen Then
                    MsgBox("StartZ cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                    txtStartXOfSubDuct.Focus()
                    Exit Sub
                End If
            End If
            Dim i As Integer
            ' Compares the edited subduct against each stored one, using stored values converted
            ' with their own units.
            For i = 0 To objDuct.ArrSubDuct.Count - 1
                Dim subDuctItem As New SubDuctVO
                subDuctItem = objDuct.ArrSubDuct(i)
                Dim SD_SXX As Double = Math.Round(returntofeetindex(subDuctItem.StartX, subDuctItem.StartXUnit), 0)
                Dim SD_ED As Double = SD_SXX + Math.Round(returntofeetindex(subDuctItem.Width, subDuctItem.WidUnit), 0)
                ' The selected index is skipped so the subduct is never compared with its own
                ' stored copy.
                If i = cmbSubDuct.SelectedIndex Then Continue For
                ' The new end uses the width still typed in the width box, not a saved width.
                Dim SD_NewEnd As Double = SD_SX + Math.Round(returntofeetindex(txtSubDuctWid.Text, cmbUnit.SelectedIndex), 0)
                If cmbMainDir.SelectedItem = "X" Then
                    ' Only subducts leaving on the same side are compared. A +Z and a -Z subduct
                    ' may share a span because they sit on opposite sides.
                    If subDuctItem.Direction = "+Z" And (cmbSubDuctDir.SelectedItem = "+Z") Then
                        ' Spans sharing any length overlap: an existing subduct at 10 with width 4
                        ' spans 10 to 14, so a new start of 10 or 12 is rejected but 14 is
                        ' accepted. Only subducts on the same side of the main duct are compared.
                        If SD_SXX < SD_NewEnd And SD_ED > SD_SX Then
                            MsgBox("Subduct overlaps", MsgBoxStyle.Information, "CoolSim")
                            txtStartXOfSubDuct.Focus()
                            Exit Sub
                        End If
                    End If
                    If subDuctItem.Direction = "-Z" And (cmbSubDuctDir.SelectedItem = "-Z") Then
                        If SD_SXX < SD_NewEnd And SD_ED > SD_SX Then
                            MsgBox("Subduct overlaps", MsgBoxStyle.Information, "CoolSim")
                            txtStartXOfSubDuct.Focus()
                            Exit Sub
                        End If
                    End If
                End If
                ' For a Z main duct the sides are +X and -X, with the same span test.
                If cmbMainDir.SelectedItem = "Z" Then
                    If subDuctItem.Direction = "+X" And (cmbSubDuctDir.SelectedItem = "+X") Then
                        If SD_SXX < SD_NewEnd And SD_ED > SD_SX Then
                            MsgBox("Subduct overlaps", MsgBoxStyle.Information, "CoolSim")
                            txtStartXOfSubDuct.Focus()
                            Exit Sub
                        End If
                    End If
                    If subDuctItem.Direction = "-X" And (cmbSubDuctDir.SelectedItem = "-X") Then
                        If SD_SXX < SD_NewEnd And SD_ED > SD_SX Then
                            MsgBox("Subduct overlaps", MsgBoxStyle.Information, "CoolSim")
                            txtStartXOfSubDuct.Focus()
                            Exit Sub
                        End If
                    End If
                End If
            Next
            ' The subduct width is rounded on its own before it is added.
            Dim subductW As Double = Math.Round(returntofeetindex(txtSubDuctWid.Text, cmbUnit.SelectedIndex), 0)
            If cmbMainDir.SelectedItem = "X" Or cmbMainDir.SelectedItem = "Z" Then
                ' Both ends are measured from the main start, so the subduct start is an offset
                ' along the main duct. With main start 5 and length 20 the end is 25. A subduct at
                ' 15 with width 6 reaches 26 and is rejected, while width 5 reaches 25 and passes.
                Dim MDVex As Double = Math.Round(returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 0) + Math.Round(returntofeetindex(txtMainLength.Text, cmbUnit.SelectedIndex), 0)
                Dim SBVex As Double = Math.Round(returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 0) + Math.Round(returntofeetindex(txtStartXOfSubDuct.Text, cmbUnit.SelectedIndex), 0) + subductW
                If MDVex < SBVex Then
                    MsgBox("SubDuct outside the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                    txtStartXOfSubDuct.Focus()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The count box uses the same filter without re-allowing a point, so only whole numbers with
    ''' an optional leading minus can be typed.
    ''' </summary>
    Private Sub txtSubDUctCount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSubDUctCount.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then
            e.Handled = True
        End If
        If (e.KeyChar = "-" And txtSubDUctCount.Text = "") Then
            e.Handled = False
        End If
    End Sub
    ''' <summary>
    ''' The count box is only checked for being empty.
    ''' </summary>
    Private Sub txtSubDUctCount_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSubDUctCount.Leave
        Try
            Dim txtlen As TextBox = CType(sender, TextBox)
            ValidateLength(txtlen, "Number of SubDUct")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads the picked duct into the editors: main data, the first subduct and the inline CRAC
    ''' list.
    ''' </summary>
    Private Sub lstDuct_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDuct.SelectedIndexChanged
        Try

            ' Index -1 means the selection was cleared, and nothing is reloaded.
            If lstDuct.SelectedIndex = -1 Then
            Else
                EnableInput()
                DiffFlag = 1
                ' With no stored ducts, objDuct keeps its earlier value and the fields are not
                ' cleared before the rest runs.
                If DuctInfo.Count > 0 Then
                    lstCrack.Enabled = True
                    objDuct = New MainDuctVO
                    tabDuct.SelectedIndex = 0
                    ClearMainDuctData()
                    ClearSubDuctData()
                    cmbSubDuct.Items.Clear()
                    ' The list index is used directly as the DuctInfo index, so list order must
                    ' match DuctInfo order.
                    objDuct = DuctInfo(lstDuct.SelectedIndex)
                    DisplayMainDuct()
                End If
                ' The form-level ArrSubDuct is reset on every selection and is separate from
                ' objDuct.ArrSubDuct.
                ArrSubDuct = New ArrayList
                If Not objDuct Is Nothing Then
                    If Not objDuct.ArrSubDuct Is Nothing Then
                        ' The count box shows the stored subduct count, including 0.
                        txtSubDUctCount.Text = CStr(objDuct.ArrSubDuct.Count)
                        ' Item(0) is read only when at least one subduct exists, so an empty list
                        ' still goes on to the CRAC loading and the delete button.
                        If objDuct.ArrSubDuct.Count > 0 Then
                            objSubDuct = CType(objDuct.ArrSubDuct.Item(0), SubDuctVO)
                            ' Loadflag is 1 only while the first subduct is displayed and again
                            ' while CRACs load. If one of those calls throws, the swallowed
                            ' exception leaves it at 1.
                            Loadflag = 1
                            DisplaySubDuct(objSubDuct)
                            Loadflag = 0
                        End If
                    End If
                End If
                Loadflag = 1
                ' The inline CRACs are loaded, then selected for this duct, and the list is sorted
                ' only after both.
                LoadInlineCRACs()
                SelectInlineCRACs()
                lstCrack.Sort()
                Loadflag = 0
                ' Delete is enabled only once loading finishes. An exception earlier in this
                ' handler leaves the button unchanged.
                btnDeleteDuct.Enabled = True
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
