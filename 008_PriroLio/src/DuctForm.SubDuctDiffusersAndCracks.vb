' Validates and edits the duct layout on the duct form. It checks that diffusers on the selected
' sub-duct fit inside it and do not overlap each other. It checks the sub-duct's start height
' against the room, the CRAC and the main duct. It also handles checking and unchecking CRACs in
' lstCrack, which can shrink the main duct. The code shares form state: objDuct holds the duct
' being edited, ArrAllTFCrackInfo holds every CRAC plus the room sizes in its first entry, and the
' flags Loadflag, CreateFlag and SpecialFlag control whether the list handler runs and what the
' update step sees. All lengths are compared only after returntofeetindex converts them and
' Math.Round rounds them to three decimals, so values entered in different units can be compared.
Imports System.String
Imports System.Math
Imports Welvoro.CoolSim
Imports GraphicObjects.GraphicObjectGroup
Imports System.Drawing.Drawing2D


Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ID selects the mode. ID 1 re-checks every diffuser already stored on the selected sub-duct
    ''' against the sub-duct's size and against each other. ID 2 checks a new diffuser width passed
    ''' in Value against the sizes typed in the sub-duct text boxes, then runs the overlap test when
    ''' the main direction is Z. Any other ID performs no checks and returns True. Callers should
    ''' pass Value already converted by returntofeetindex, because it is compared directly with
    ''' converted sizes.
    ''' </summary>
    Public Function CheckForSubDuctDiffuser(ByVal Value As Double, ByVal ID As Integer) As Boolean
        Dim Cnt As Integer
        Dim Cnt2 As Integer
        Dim Width As Double


        ' The result starts as True. Each failed rule shows a message, sets False and leaves at
        ' once, so only the first problem found is reported.
        CheckForSubDuctDiffuser = True
        Dim InlineCrackVo As New InlineCrackInfoVO

        If ID = 1 Then 'Start Condition
            If Not objDuct Is Nothing Then
                If Not objDuct.ArrSubDuct Is Nothing Then
                    Dim SubDuctItem As New SubDuctVO
                    ' The sub-duct is looked up by the combo box index, so the order of cmbSubDuct
                    ' must match the order of objDuct.ArrSubDuct.
                    SubDuctItem = objDuct.ArrSubDuct.Item(Me.cmbSubDuct.SelectedIndex)

                    Dim DiffVoOnSubSelected As DiffuserVO
                    For Cnt = 0 To SubDuctItem.ArrDiffOnSub.Count - 1
                        DiffVoOnSubSelected = New DiffuserVO
                        DiffVoOnSubSelected = SubDuctItem.ArrDiffOnSub.Item(Cnt)
                        Dim DiffstartX As Double
                        Dim DiffWidth As Double
                        Dim DiffLen As Double
                        Dim Subductwidth As Double
                        Dim SubductLen As Double
                        Dim StartMainX As Double
                        DiffstartX = Math.Round(returntofeetindex(DiffVoOnSubSelected.StartX, DiffVoOnSubSelected.XUnit), 3)
                        DiffLen = Math.Round(returntofeetindex(DiffVoOnSubSelected.Length, DiffVoOnSubSelected.LenUnit), 3)
                        DiffWidth = Math.Round(returntofeetindex(DiffVoOnSubSelected.Width, DiffVoOnSubSelected.WidUnit), 3)
                        ' Subductwidth is taken from the sub-duct's Length and SubductLen from its
                        ' Width. The bound checks below are written against these two names as
                        ' they are assigned here.
                        Subductwidth = Math.Round(returntofeetindex(SubDuctItem.Length, SubDuctItem.LenUnit), 3)
                        SubductLen = Math.Round(returntofeetindex(SubDuctItem.Width, SubDuctItem.WidUnit), 3)
                        ' StartMainX is used only by the "-Z" and "-X" bound checks, where it
                        ' appears on both sides of the comparison.
                        StartMainX = Math.Round(returntofeetindex(Me.objDuct.FirstCRAC.StartX, Me.objDuct.FirstCRAC.UnitX), 3)

                        If Me.cmbMainDir.SelectedItem = "X" Then
                            If SubDuctItem.Direction = "+Z" Then
                                ' On a "+Z" sub-duct the diffuser's far edge along the sub-duct
                                ' must not pass its end. Example: start 2 plus width 1.5 gives
                                ' 3.5, which exceeds a sub-duct extent of 3, so the diffuser is
                                ' rejected.
                                If DiffstartX + DiffWidth > Subductwidth Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    CheckForSubDuctDiffuser = False
                                    Exit Function
                                End If
                                ' The cross-direction size must also fit. Here the diffuser Length
                                ' is compared with SubductLen.
                                If DiffLen > SubductLen Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    CheckForSubDuctDiffuser = False
                                    Exit Function
                                End If
                                ' Cnt2 starts at Cnt + 1, so each unordered pair of diffusers is
                                ' compared exactly once. With zero or one diffuser, no overlap
                                ' test runs.
                                For Cnt2 = Cnt + 1 To SubDuctItem.ArrDiffOnSub.Count - 1
                                    Dim DiffVoonSub2 As New DiffuserVO
                                    Dim DiffstartYonSub As Double
                                    Dim DiffConStartY As Double
                                    Dim DiffWidonSub As Double
                                    DiffVoonSub2 = SubDuctItem.ArrDiffOnSub.Item(Cnt2)

                                    With Me.objDuct.FirstCRAC
                                        ' The same offset is added to both diffusers in the pair.
                                        ' It does not change how far apart they are; it only
                                        ' places both intervals in room positions.
                                        DiffConStartY = Math.Round(returntofeetindex(.StartZ, .UnitZ) + returntofeetindex(Me.objDuct.MainDuctWid, Me.objDuct.WidUnit), 3)
                                    End With

                                    DiffstartYonSub = Math.Round(returntofeetindex(DiffVoonSub2.StartX, DiffVoonSub2.XUnit) + DiffConStartY, 3)
                                    DiffWidonSub = Math.Round(returntofeetindex(DiffVoonSub2.Width, DiffVoonSub2.WidUnit), 3)
                                    ' DiffstartX is recomputed and shifted on every inner pass, so
                                    ' the value tested is always the selected diffuser's offset
                                    ' start and never a value left from an earlier pass.
                                    DiffstartX = Math.Round(returntofeetindex(DiffVoOnSubSelected.StartX, DiffVoOnSubSelected.XUnit), 3)
                                    DiffstartX = DiffstartX + DiffConStartY

                                    ' Each diffuser becomes a span from start to start plus width.
                                    ' A True result from DiffIntersect on the two spans is treated
                                    ' as an overlap.
                                    If DiffIntersect(DiffstartX, DiffstartX + DiffWidth, DiffstartYonSub, DiffstartYonSub + DiffWidonSub) Then
                                        MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                        CheckForSubDuctDiffuser = False
                                        Exit Function
                                    End If
                                Next


                            End If
                            If SubDuctItem.Direction = "-Z" Then
                                ' This inequality is algebraically the same as DiffstartX +
                                ' DiffWidth > Subductwidth, because StartMainX cancels. Example:
                                ' StartMainX 10, start 2, width 1.5, extent 3 gives 6.5 < 7, so
                                ' the diffuser is rejected.
                                If StartMainX - DiffstartX - DiffWidth < StartMainX - Subductwidth Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    CheckForSubDuctDiffuser = False
                                    Exit Function
                                End If
                                If DiffLen > SubductLen Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    CheckForSubDuctDiffuser = False
                                    Exit Function
                                End If
                                ' In the "-Z" branch neither diffuser is offset, so both spans
                                ' stay relative to the sub-duct start and can still be compared.
                                For Cnt2 = Cnt + 1 To SubDuctItem.ArrDiffOnSub.Count - 1
                                    Dim DiffVoonSub2 As New DiffuserVO
                                    Dim DiffstartYonSub As Double
                                    Dim DiffWidonSub As Double
                                    DiffVoonSub2 = SubDuctItem.ArrDiffOnSub.Item(Cnt2)

                                    With Me.objDuct.FirstCRAC
                                        DiffstartYonSub = Math.Round(returntofeetindex(DiffVoonSub2.StartX, DiffVoonSub2.XUnit), 3)
                                        DiffWidonSub = Math.Round(returntofeetindex(DiffVoonSub2.Width, DiffVoonSub2.WidUnit), 3)
                                    End With

                                    If DiffIntersect(DiffstartX, DiffstartX + DiffWidth, DiffstartYonSub, DiffstartYonSub + DiffWidonSub) Then
                                        MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                        CheckForSubDuctDiffuser = False
                                        Exit Function
                                    End If
                                Next

                            End If
                        End If


                        ' With the main duct along Z, the roles swap. Length runs along the "+X"
                        ' and "-X" sub-ducts and Width runs across them.
                        If Me.cmbMainDir.SelectedItem = "Z" Then

                            If SubDuctItem.Direction = "+X" Then
                                If DiffstartX + DiffLen > Subductwidth Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    CheckForSubDuctDiffuser = False
                                    Exit Function
                                End If
                                If DiffWidth > SubductLen Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    CheckForSubDuctDiffuser = False
                                    Exit Function
                                End If

                                For Cnt2 = Cnt + 1 To SubDuctItem.ArrDiffOnSub.Count - 1
                                    Dim DiffVoonSub2 As New DiffuserVO
                                    Dim DiffstartXonSub As Double
                                    Dim DiffConStartY As Double
                                    Dim DiffLenonSub As Double
                                    With Me.objDuct.FirstCRAC
                                        ' In this branch the offset is built from the first CRAC's
                                        ' StartX, where the "+Z" branch uses StartZ. It is applied
                                        ' equally to both diffusers in the pair.
                                        DiffConStartY = Math.Round(returntofeetindex(.StartX, .UnitX) + returntofeetindex(Me.objDuct.MainDuctWid, Me.objDuct.WidUnit), 3)
                                    End With

                                    DiffVoonSub2 = SubDuctItem.ArrDiffOnSub.Item(Cnt2)
                                    DiffstartXonSub = Math.Round(returntofeetindex(DiffVoonSub2.StartX, DiffVoonSub2.XUnit) + DiffConStartY, 3)
                                    DiffLenonSub = Math.Round(returntofeetindex(DiffVoonSub2.Length, DiffVoonSub2.LenUnit), 3)
                                    DiffstartX = Math.Round(returntofeetindex(DiffVoOnSubSelected.StartX, DiffVoOnSubSelected.XUnit), 3)
                                    DiffstartX = DiffstartX + DiffConStartY

                                    If DiffIntersect(DiffstartX, DiffstartX + DiffLen, DiffstartXonSub, DiffstartXonSub + DiffLenonSub) Then
                                        MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                        CheckForSubDuctDiffuser = False
                                        Exit Function
                                    End If
                                Next


                            End If

                            If SubDuctItem.Direction = "-X" Then

                                ' This is the mirror of the "-Z" test using Length. It reduces to
                                ' DiffstartX + DiffLen > Subductwidth.
                                If StartMainX - DiffstartX - DiffLen < StartMainX - Subductwidth Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    CheckForSubDuctDiffuser = False
                                    Exit Function
                                End If

                                If DiffWidth > SubductLen Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    CheckForSubDuctDiffuser = False
                                    Exit Function
                                End If


                                For Cnt2 = Cnt + 1 To SubDuctItem.ArrDiffOnSub.Count - 1
                                    Dim DiffVoonSub2 As New DiffuserVO
                                    Dim DiffstartXonSub As Double
                                    Dim DiffLenonSub As Double

                                    With Me.objDuct.FirstCRAC
                                        ' The pair is again compared without offset, matching the
                                        ' unshifted DiffstartX computed above.
                                        DiffVoonSub2 = SubDuctItem.ArrDiffOnSub.Item(Cnt2)
                                        DiffstartXonSub = Math.Round(returntofeetindex(DiffVoonSub2.StartX, DiffVoonSub2.XUnit), 3)
                                        DiffLenonSub = Math.Round(returntofeetindex(DiffVoonSub2.Length, DiffVoonSub2.LenUnit), 3)
                                    End With

                                    If DiffIntersect(DiffstartX, DiffstartX + DiffLen, DiffstartXonSub, DiffstartXonSub + DiffLenonSub) Then
                                        MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")

                                        CheckForSubDuctDiffuser = False
                                        Exit Function
                                    End If
                                Next


                            End If
                        End If
                    Next
                End If
            End If
        End If

        ' ID 2 reads the sub-duct size from the text boxes rather than from the stored sub-duct,
        ' so it reflects what the user has typed. CDbl raises an exception on non-numeric text,
        ' and this function has no handler of its own.
        If ID = 2 Then 'End Condition
            Dim Wid As Double
            Dim LenSubDuct As Double
            Dim DiffConStartZ As Double


            Wid = Math.Round(returntofeetindex(CDbl(txtSubDuctWid.Text), cmbUnit.SelectedIndex), 3)
            LenSubDuct = Math.Round(returntofeetindex(CDbl(txtSubDuctLen.Text), cmbUnit.SelectedIndex), 3)

            If Me.cmbMainDir.SelectedItem = "X" Then
                Width = Value

                ' With the main duct along X, the new width must fit within the typed sub-duct
                ' length. Example: Value 4 against a length of 3.5 is rejected.
                If Value > LenSubDuct Then

                    MsgBox("Diffuser width greater than the SubDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                    CheckForSubDuctDiffuser = False
                    Exit Function
                End If
            End If

            If Me.cmbMainDir.SelectedItem = "Z" Then
                Width = Value


                ' With the main duct along Z, the new width must fit within the typed sub-duct
                ' width instead.
                If Value > Wid Then
                    MsgBox("Diffuser width greater than the SubDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                    CheckForSubDuctDiffuser = False
                    Exit Function
                End If


                ' The overlap test for ID 2 runs only in the Z branch and uses the stored
                ' diffusers of the selected sub-duct.
                Dim SubDuctItem As New SubDuctVO
                SubDuctItem = objDuct.ArrSubDuct.Item(Me.cmbSubDuct.SelectedIndex)

                Dim DiffVoOnSubSelected As DiffuserVO
                For Cnt = 0 To SubDuctItem.ArrDiffOnSub.Count - 1
                    DiffVoOnSubSelected = New DiffuserVO
                    DiffVoOnSubSelected = SubDuctItem.ArrDiffOnSub.Item(Cnt)

                    Dim DiffstartX As Double
                    Dim DiffLen As Double
                    Dim DiffWidth As Double


                    DiffstartX = Math.Round(returntofeetindex(DiffVoOnSubSelected.StartX, DiffVoOnSubSelected.XUnit), 3)
                    DiffLen = Math.Round(returntofeetindex(DiffVoOnSubSelected.Length, DiffVoOnSubSelected.LenUnit), 3)
                    DiffWidth = Math.Round(returntofeetindex(DiffVoOnSubSelected.Width, DiffVoOnSubSelected.WidUnit), 3)


                    For Cnt2 = Cnt + 1 To SubDuctItem.ArrDiffOnSub.Count - 1
                        Dim DiffVoonSub2 As New DiffuserVO
                        Dim DiffstartYonSub As Double
                        Dim DiffWidonSub As Double
                        Dim DiffLenonSub As Double
                        DiffVoonSub2 = SubDuctItem.ArrDiffOnSub.Item(Cnt2)
                        With Me.objDuct.FirstCRAC
                            ' The direction is taken from cmbSubDuctDir, not from the stored
                            ' sub-duct. Only the positive directions get the room offset; the
                            ' negative directions use 0. In both cases the same value is added to
                            ' both diffusers.
                            If Me.cmbSubDuctDir.SelectedItem = "+Z" Or Me.cmbSubDuctDir.SelectedItem = "+X" Then
                                DiffConStartZ = Math.Round(returntofeetindex(.StartZ, .UnitZ) + returntofeetindex(Me.objDuct.MainDuctWid, Me.objDuct.WidUnit), 3)
                            Else
                                DiffConStartZ = 0.0
                            End If

                        End With
                        DiffstartYonSub = Math.Round(returntofeetindex(DiffVoonSub2.StartX, DiffVoonSub2.XUnit) + DiffConStartZ, 3)
                        DiffWidonSub = Math.Round(returntofeetindex(DiffVoonSub2.Width, DiffVoonSub2.WidUnit), 3)
                        DiffLenonSub = Math.Round(returntofeetindex(DiffVoonSub2.Length, DiffVoonSub2.LenUnit), 3)

                        DiffstartX = Math.Round(returntofeetindex(DiffVoOnSubSelected.StartX, DiffVoOnSubSelected.XUnit), 3)
                        DiffstartX = DiffstartX + DiffConStartZ

                        ' The span extent follows the sub-duct direction. Z directions use
                        ' diffuser widths and X directions use diffuser lengths.
                        If Me.cmbSubDuctDir.SelectedItem = "+Z" Or Me.cmbSubDuctDir.SelectedItem = "-Z" Then
                            If DiffIntersect(DiffstartX, DiffstartX + DiffWidth, DiffstartYonSub, DiffstartYonSub + DiffWidonSub) Then
                                MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                CheckForSubDuctDiffuser = False
                                Exit Function
                            End If
                        End If
                        If Me.cmbSubDuctDir.SelectedItem = "+X" Or Me.cmbSubDuctDir.SelectedItem = "-X" Then
                            If DiffIntersect(DiffstartX, DiffstartX + DiffLen, DiffstartYonSub, DiffstartYonSub + DiffLenonSub) Then
                                MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                CheckForSubDuctDiffuser = False
                                Exit Function
                            End If
                        End If

                    Next

                Next
            End If

        End If

        ' Reaching this line means no rule failed for the chosen ID.
        Return True
    End Function

    ''' <summary>
    ''' Keystroke filtering is delegated to KeyPressforLength. Any exception it raises is shown to
    ''' the user instead of escaping the event.
    ''' </summary>
    Private Sub txtStartYOfSubDuct_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStartYOfSubDuct.KeyPress
        Try
            Dim Obj As TextBox
            Obj = DirectCast(sender, TextBox)
            KeyPressforLength(Obj, e)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The text is validated first, and then the current sub-duct is saved. The save happens before
    ''' the range checks, so a value that fails a check below is already stored. The checks then run
    ''' in order, and the first failure refocuses the box and stops.
    ''' </summary>
    Private Sub txtStartYOfSubDuct_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartYOfSubDuct.Leave
        Try
            Dim Obj As TextBox
            Obj = DirectCast(sender, TextBox)
            ValidateLength(Obj, "Start Y")

            Dim ConVO As New InlineCrackInfoVO

            ConVO = objDuct.FirstCRAC
            SaveCurrentSubDuct(cmbSubDuct.SelectedIndex)
            Dim RoomVO As New InlineCrackInfoVO
            ' The first entry of ArrAllTFCrackInfo supplies the room sizes, RoomWid and RoomHgh,
            ' used below.
            RoomVO = ArrAllTFCrackInfo(0)
            Dim Height As Double
            Height = RoomVO.RoomWid - (returntofeetindex(ConVO.StartX, ConVO.UnitX) + returntofeetindex(objDuct.MainDuctWid, objDuct.WidUnit))

            ' This empty check comes after ValidateLength and the save, so those run on an empty
            ' box too.
            If txtStartYOfSubDuct.Text = "" Then
                MsgBox("StartY cannot be Null", MsgBoxStyle.Information, "CoolSim")
                txtStartYOfSubDuct.Focus()
                Exit Sub
            End If

            ' Every check below applies only when the main direction is X or Z. For any other
            ' selection none of them run.
            If Me.cmbMainDir.SelectedItem = "Z" Or Me.cmbMainDir.SelectedItem = "X" Then
                If returntofeetindex(CDbl(txtStartYOfSubDuct.Text), cmbUnit.SelectedIndex) > RoomVO.RoomHgh Then
                    MsgBox("StartX cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                    txtStartYOfSubDuct.Focus()
                    Exit Sub
                End If
            End If
            If Me.cmbMainDir.SelectedItem = "X" Or Me.cmbMainDir.SelectedItem = "Z" Then
                ' The sub-duct may not start lower than the CRAC's height.
                If returntofeetindex(CDbl(txtStartYOfSubDuct.Text), cmbUnit.SelectedIndex) < returntofeetindex(ConVO.Height, ConVO.HUnit) Then
                    MsgBox("Subduct cannot  below the CRAC", MsgBoxStyle.Information, "CoolSim")
                    txtStartYOfSubDuct.Focus()
                    Exit Sub
                End If
            End If




            If Me.cmbMainDir.SelectedItem = "X" Or Me.cmbMainDir.SelectedItem = "Z" Then
                ' The top of the sub-duct, start plus height, may not be higher than the top of
                ' the main duct, main start plus main height. Example: 8 + 1 = 9 exceeds 6 + 2 =
                ' 8, so it is rejected.
                If returntofeetindex(CDbl(txtStartYOfSubDuct.Text), cmbUnit.SelectedIndex) + returntofeetindex(CDbl(txtSubDuctHgh.Text), cmbUnit.SelectedIndex) > returntofeetindex(CDbl(txtMainHeight.Text), cmbUnit.SelectedIndex) + returntofeetindex(CDbl(txtStartYforMain.Text), cmbUnit.SelectedIndex) Then

                    MsgBox("The SubDuct cannot be above the MainDuct", MsgBoxStyle.Information, "CoolSim")
                    txtStartYOfSubDuct.Focus()
                    Exit Sub
                End If
            End If




            If Me.cmbMainDir.SelectedItem = "X" Or Me.cmbMainDir.SelectedItem = "Z" Then
                ' Together with the previous check, this keeps the sub-duct vertically inside the
                ' main duct's band.
                If returntofeetindex(CDbl(txtStartYOfSubDuct.Text), cmbUnit.SelectedIndex) < returntofeetindex(CDbl(txtStartYforMain.Text), cmbUnit.SelectedIndex) Then

                    MsgBox("Subduct cannot below the MainDuct", MsgBoxStyle.Information, "CoolSim")
                    txtStartYOfSubDuct.Focus()
                    Exit Sub
                End If
            End If


            If Me.cmbMainDir.SelectedItem = "X" Or Me.cmbMainDir.SelectedItem = "Z" Then
                ' The top of the sub-duct must also stay within the room height.
                If RoomVO.RoomHgh < returntofeetindex(CDbl(txtSubDuctHgh.Text), cmbUnit.SelectedIndex) + returntofeetindex(CDbl(txtStartYOfSubDuct.Text), cmbUnit.SelectedIndex) Then
                    MsgBox("Subduct cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                    txtStartYOfSubDuct.Focus()
                    Exit Sub
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
    Private Sub DGVMainDuct_TabStopChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGVMainDuct.TabStopChanged

    End Sub

    ''' <summary>
    ''' The handler does nothing unless Loadflag is 0. Checking a CRAC disables btnCreate and, if
    ''' another CRAC is already checked, runs InlineCheckatStart. Unchecking a CRAC while CreateFlag
    ''' is 0 requires at least two checked CRACs and a Yes confirmation before the duct is cropped.
    ''' </summary>
    Private Sub lstCrack_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstCrack.ItemChecked
        Try

            Dim cacnt1 As Integer
            Dim Finalmsg As String
            Dim CracSelected As Integer


            If Loadflag = 0 Then

                If lstCrack.Items.Item(e.Item.Index).Checked = True Then

                    btnCreate.Enabled = False
                    CracSelected = 0
                    ' The loop stops at the first other checked item, so CracSelected only records
                    ' whether any other CRAC is checked. It is never a full count.
                    For cacnt1 = 0 To lstCrack.Items.Count - 1
                        If cacnt1 <> e.Item.Index Then
                            If lstCrack.Items.Item(cacnt1).Checked = True Then
                                CracSelected = CracSelected + 1
                                Exit For
                            End If
                        End If
                    Next
                    If CracSelected > 0 Then
                        Dim LcboolCheck As Boolean = True
                        ' The item text is passed twice along with its index. A False result
                        ' leaves the item checked and only moves focus back to the list.
                        LcboolCheck = InlineCheckatStart(e.Item.Text, lstCrack.Items.Item(e.Item.Index).Text, e.Item.Index)
                        If LcboolCheck = False Then
                            lstCrack.Focus()
                            Exit Sub
                        End If
                    End If


                Else
                    If CreateFlag = 0 Then


                        Dim CheckedCrak As Integer
                        CheckedCrak = 0
                        Dim NewLine As String = vbCrLf


                        ' The count is taken after the change, so the CRAC just unchecked is
                        ' already excluded.
                        For Cnt4 As Integer = 0 To lstCrack.Items.Count - 1
                            If lstCrack.Items.Item(Cnt4).Checked = True Then
                                CheckedCrak = CheckedCrak + 1
                            End If
                        Next

                        If CheckedCrak < 2 Then
                            MsgBox("Atleast two CRACs are required to form the Duct", MsgBoxStyle.Critical, "CoolSim")
                            lstCrack.Focus()
                            ' Setting Checked back to True raises ItemChecked again. That call
                            ' enters the checked branch above, which disables btnCreate and may
                            ' run InlineCheckatStart.
                            lstCrack.Items.Item(e.Item.Index).Checked = True
                            Exit Sub

                        End If
                        If lstCrack.Items.Item(e.Item.Index).Checked = False Then
                            Finalmsg = "Deselecting the CRAC will change the MainDuct Length of " & Chr(34) & lstDuct.SelectedItem.ToString() & Chr(34) & "."
                            Finalmsg = Finalmsg & NewLine
                            Finalmsg = Finalmsg & "Are you sure to Deselect the CRAC?"
                            Finalmsg = Finalmsg & NewLine
                            Dim response As Integer
                            response = MsgBox(Finalmsg, _
                            MsgBoxStyle.YesNo, "CoolSim")

                            If response = MsgBoxResult.Yes Then

                                ' The order matters here. CropTheDuct may set SpecialFlag to 1,
                                ' the update click runs while that value is still set, and only
                                ' afterward is the flag reset to 0.
                                CropTheDuct(e.Item.Text)
                                btnUpdate.PerformClick()
                                SpecialFlag = 0

                            Else
                                lstCrack.Focus()
                                ' Declining restores the check mark, which also raises ItemChecked
                                ' again.
                                lstCrack.Items.Item(e.Item.Index).Checked = True
                            End If
                        End If
                    End If

                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removing an end CRAC rebuilds the main duct from the remaining CRACs. It then removes
    ''' sub-ducts and main-duct diffusers that fall outside the new span, and re-bases the remaining
    ''' positions when the first CRAC was removed. Removing a middle CRAC leaves the span unchanged
    ''' and only drops that CRAC from the duct's list.
    ''' </summary>
    Private Sub CropTheDuct(ByVal CracName As String)
        Dim Cnt As Integer
        Dim Cnt1 As Integer
        Dim MainDuctCrac As String
        Dim MainDctStartX As Double
        MainDuctCrac = objDuct.FirstCRAC.CrackName
        If objDuct.LasttCRAC.CrackName = CracName Or objDuct.FirstCRAC.CrackName = CracName Then
            ' The old main-duct start is captured before SelectInlineCRACs and
            ' SetDefaultToMainDuct reset the duct. The stored sub-duct and diffuser positions are
            ' relative to that old start.
            MainDctStartX = returntofeetindex(objDuct.StartX, objDuct.StartXUnit)
            Call SelectInlineCRACs()
            Call SetDefaultToMainDuct(objDuct)
            Dim FirstSubDctCon As InlineCrackInfoVO
            Dim FirstSubDctLast As InlineCrackInfoVO

            ' After the reset, FirstCRAC and LasttCRAC are the new end CRACs. They define the span
            ' that survivors must fit.
            FirstSubDctCon = objDuct.FirstCRAC
            FirstSubDctLast = objDuct.LasttCRAC
            If objDuct.ArrSubDuct IsNot Nothing Then
                ' The loop runs backwards, so RemoveAt never shifts an index that has not been
                ' visited yet. SubDuct_Count is decremented in step with each removal.
                For Cnt1 = objDuct.ArrSubDuct.Count - 1 To 0 Step -1
                    Dim SubDuct As New SubDuctVO
                    SubDuct = objDuct.ArrSubDuct.Item(Cnt1)
                    Dim ConMaxX As Double
                    Dim SubMinX As Double
                    Dim SubMaxX As Double
                    Dim ConMinX As Double
                    ' ConMaxX and SubMinX are the sub-duct's absolute end and start. SubMaxX is
                    ' the far edge of the new last CRAC, and ConMinX is the start of the new first
                    ' CRAC.
                    ConMaxX = returntofeetindex(SubDuct.StartX, SubDuct.StartXUnit) + returntofeetindex(SubDuct.Width, SubDuct.WidUnit) + MainDctStartX
                    SubMinX = returntofeetindex(SubDuct.StartX, SubDuct.StartXUnit) + MainDctStartX

                    SubMaxX = returntofeetindex(FirstSubDctLast.StartX, FirstSubDctLast.UnitX) + returntofeetindex(FirstSubDctLast.Width, FirstSubDctLast.WUnit)
                    ConMinX = returntofeetindex(FirstSubDctCon.StartX, FirstSubDctCon.UnitX)

                    ' A sub-duct is removed if it runs past the new last CRAC or starts before the
                    ' new first CRAC. Example: old start 5 with a sub-duct at 10 of width 2 covers
                    ' 15 to 17. A last CRAC at 14 with width 2 ends at 16, which is less than 17,
                    ' so the sub-duct is removed.
                    If SubMaxX < ConMaxX Then
                        objDuct.ArrSubDuct.RemoveAt(Cnt1)
                        objDuct.SubDuct_Count = objDuct.SubDuct_Count - 1
                    ElseIf ConMinX > SubMinX Then
                        objDuct.ArrSubDuct.RemoveAt(Cnt1)
                        objDuct.SubDuct_Count = objDuct.SubDuct_Count - 1
                    End If

                Next
                If MainDuctCrac = CracName Then
                    Dim Temp As Double
                    ' Temp is the shift between the new start and the old start, expressed in the
                    ' duct's unit. Example: old start 5 and new start 9 give Temp 4, so a sub-duct
                    ' at 10 becomes 6, and its absolute position 9 + 6 = 15 is unchanged.
                    Temp = objDuct.StartX - returnUsingUnit(MainDctStartX, objDuct.StartXUnit)
                    For Cnt1 = 0 To objDuct.ArrSubDuct.Count - 1
                        Dim SubDuctVO As New SubDuctVO
                        SubDuctVO = objDuct.ArrSubDuct.Item(Cnt1)
                        SubDuctVO.StartX = SubDuctVO.StartX - Temp
                    Next
                End If
            End If

            If objDuct.ArrDiffOnMain IsNot Nothing Then
                ' Main-duct diffusers are kept or dropped by their start point only. One is
                ' dropped if it starts after the new last CRAC's start or before the new first
                ' CRAC's start. The loop runs backwards for the same reason as the sub-duct loop.
                For Cnt1 = objDuct.ArrDiffOnMain.Count - 1 To 0 Step -1
                    Dim Diffuser As New DiffuserVO
                    Diffuser = objDuct.ArrDiffOnMain.Item(Cnt1)
                    Dim DiffStartX As Double
                    Dim DiffFCrac As Double
                    Dim DiffLcrac As Double
                    DiffStartX = returntofeetindex(Diffuser.StartX, Diffuser.XUnit) + MainDctStartX
                    DiffFCrac = returntofeetindex(FirstSubDctLast.StartX, FirstSubDctLast.UnitX)
                    DiffLcrac = returntofeetindex(FirstSubDctCon.StartX, FirstSubDctCon.UnitX)

                    If DiffFCrac < DiffStartX Then
                        objDuct.ArrDiffOnMain.RemoveAt(Cnt1)
                        objDuct.DiffuserCountOnMain = objDuct.DiffuserCountOnMain - 1
                    ElseIf DiffLcrac > DiffStartX Then
                        objDuct.ArrDiffOnMain.RemoveAt(Cnt1)
                        objDuct.DiffuserCountOnMain = objDuct.DiffuserCountOnMain - 1
                    End If

                Next

                ' Surviving diffusers are shifted by the same Temp as the sub-ducts, so they keep
                ' their absolute positions.
                If MainDuctCrac = CracName Then
                    Dim Temp As Double
                    Temp = objDuct.StartX - returnUsingUnit(MainDctStartX, objDuct.StartXUnit)
                    For Cnt1 = 0 To objDuct.ArrDiffOnMain.Count - 1
                        Dim DiffItem As New DiffuserVO
                        DiffItem = objDuct.ArrDiffOnMain.Item(Cnt1)
                        DiffItem.StartX = DiffItem.StartX - Temp
                    Next
                End If

            End If

            ' The matching CRAC in the global list gets DuctFlag set to 0, and the search stops at
            ' the first name match.
            For Cnt = 0 To ArrAllTFCrackInfo.Count - 1
                Dim ConTFVO As New InlineCrackInfoVO
                ConTFVO = ArrAllTFCrackInfo.Item(Cnt)
                If ConTFVO.CrackName = CracName Then
                    ConTFVO.DuctFlag = 0
                    Exit For
                End If
            Next
            ' SpecialFlag becomes 1 only when the first CRAC was removed and no main-duct
            ' diffusers remain.
            If MainDuctCrac = CracName And (objDuct.ArrDiffOnMain Is Nothing OrElse objDuct.ArrDiffOnMain.Count = 0) Then
                SpecialFlag = 1
            End If
            ' Clearing the selection before selecting the duct name makes the ListBox register a
            ' selection change, even when the same duct was already selected.
            lstDuct.SelectedIndex = -1
            lstDuct.SelectedItem = objDuct.Name
            Exit Sub
        End If
        ' A middle CRAC does not move either end, so no sub-ducts or diffusers are trimmed. Only
        ' the first entry with that name is removed, and the loop exits right after RemoveAt, so
        ' the index shift has no effect.
        For Cnt = 0 To objDuct.ArrInlineCrackInfo.Count - 1
            Dim ConVO2 As InlineCrackInfoVO
            ConVO2 = objDuct.ArrInlineCrackInfo.Item(Cnt)
            If ConVO2.CrackName = CracName Then
                objDuct.ArrInlineCrackInfo.RemoveAt(Cnt)

                Exit For
            End If
        Next

        For Cnt = 0 To ArrAllTFCrackInfo.Count - 1
            Dim ConTFVO As New InlineCrackInfoVO
            ConTFVO = ArrAllTFCrackInfo.Item(Cnt)
            If ConTFVO.CrackName = CracName Then
                ConTFVO.DuctFlag = 0
                Exit For
            End If
        Next

        lstDuct.SelectedIndex = -1
        lstDuct.SelectedItem = objDuct.Name

    End Sub



End Class
