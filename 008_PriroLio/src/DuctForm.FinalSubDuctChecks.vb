' Validates a main duct's branch ducts and the diffusers on those branches before they are
' accepted, and keeps duct names from starting with a digit. FinalSubDuctCheck tests each branch
' against the room, the main duct and the other branches on the same side. FinalDiffOnSubCheck
' tests each diffuser against its branch and against later diffusers, using DiffIntersect for the
' overlap test. Every size and position is first passed through returntofeetindex with its own
' unit field and rounded, so values entered in different units compare on one scale. Both checks
' stop at the first broken rule, show a CoolSim message box and return False.
Imports Welvoro.CoolSim.VO
Imports System.Windows.Forms.DataGridView
Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form

    'This function checks whether the newly input Duct is within the room boundary and
    'whether it does not overlap with anyother equipment
    Private Function FinalSubDuctCheck(ByVal TempObjMain As MainDuctVO) As Boolean
        ' The result lives in the function-name variable and stays True unless a rule fails. Each
        ' failure sets it False and exits at once, so only the first problem is reported. If
        ' TempObjMain, its ArrInlineCrackInfo or its ArrSubDuct is Nothing, no rule runs and True
        ' is returned.
        FinalSubDuctCheck = True
        Dim IndSubDuct As Integer
        Dim ind As Integer
        Dim TempFirstCRAC As New InlineCrackInfoVO
        Dim TempObjRoomVO As New InlineCrackInfoVO
        If Not TempObjMain Is Nothing Then
            If Not TempObjMain.ArrInlineCrackInfo Is Nothing Then
                If Not TempObjMain.ArrSubDuct Is Nothing Then
                    ' Room width, length and height come from the first entry of the form-level
                    ' ArrAllTFCrackInfo, so that list must hold at least one entry by the time
                    ' this runs.
                    TempObjRoomVO = ArrAllTFCrackInfo.Item(0)
                    ' FirstCRAC gives the Z or X position from which the room space left for a
                    ' branch is measured.
                    TempFirstCRAC = TempObjMain.FirstCRAC
                    For IndSubDuct = 0 To TempObjMain.ArrSubDuct.Count - 1
                        Dim TempSubDuct As New SubDuctVO
                        Dim SubDuctStartX, _
                            SubDuctStartY, _
                            SubDuctLength, _
                            SubDuctWidth, _
                            SubDuctHeight As Double

                        TempSubDuct = CType(TempObjMain.ArrSubDuct.Item(IndSubDuct), SubDuctVO)
                        ' Each value is rounded to 3 places after conversion, so the comparisons
                        ' below ignore differences smaller than a thousandth.
                        SubDuctStartX = Math.Round(returntofeetindex(TempSubDuct.StartX, TempSubDuct.StartXUnit), 3)
                        SubDuctStartY = Math.Round(returntofeetindex(TempSubDuct.StartY, TempSubDuct.StartYUnit), 3)
                        SubDuctLength = Math.Round(returntofeetindex(TempSubDuct.Length, TempSubDuct.LenUnit), 3)
                        SubDuctWidth = Math.Round(returntofeetindex(TempSubDuct.Width, TempSubDuct.WidUnit), 3)
                        SubDuctHeight = Math.Round(returntofeetindex(TempSubDuct.Height, TempSubDuct.HghUnit), 3)
                        ' With the main duct along X, branches run along Z. A +Z branch may use
                        ' only the room width beyond the main duct's far side: RoomWid 30,
                        ' FirstCRAC StartZ 10 and MainDuctWid 2 give 30 - 12 = 18, so a length of
                        ' 18 passes and 18.5 fails.
                        If TempObjMain.Direction = "X" Then
                            If TempSubDuct.Direction = "+Z" Then
                                If SubDuctLength > (Math.Round(TempObjRoomVO.RoomWid - (returntofeetindex(TempFirstCRAC.StartZ, TempFirstCRAC.UnitZ) + returntofeetindex(TempObjMain.MainDuctWid, TempObjMain.WidUnit)), 3)) Then
                                    MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalSubDuctCheck = False
                                    Exit Function
                                End If
                            End If
                            ' A -Z branch runs back toward zero, so its length may not exceed
                            ' FirstCRAC StartZ. With StartZ 10, a length of 10 passes and 10.001
                            ' fails.
                            If TempSubDuct.Direction = "-Z" Then
                                If SubDuctLength > Math.Round(returntofeetindex(TempFirstCRAC.StartZ, TempFirstCRAC.UnitZ), 3) Then
                                    MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalSubDuctCheck = False
                                    Exit Function
                                End If
                            End If
                        End If
                        ' The same two rules for a main duct along Z, using RoomLen and FirstCRAC
                        ' StartX for +X and -X branches.
                        If TempObjMain.Direction = "Z" Then
                            If TempSubDuct.Direction = "+X" Then
                                If SubDuctLength > (Math.Round(TempObjRoomVO.RoomLen - (returntofeetindex(TempFirstCRAC.StartX, TempFirstCRAC.UnitX) + returntofeetindex(TempObjMain.MainDuctWid, TempObjMain.WidUnit)), 3)) Then
                                    MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalSubDuctCheck = False
                                    Exit Function
                                End If
                            End If
                            If TempSubDuct.Direction = "-X" Then
                                If SubDuctLength > Math.Round(returntofeetindex(TempFirstCRAC.StartX, TempFirstCRAC.UnitX), 3) Then
                                    MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalSubDuctCheck = False
                                    Exit Function
                                End If
                            End If
                        End If
                        ' A branch's width lies along the main duct, so it cannot be wider than
                        ' the main duct is long. A width of 3 on a main duct of length 2.5 is
                        ' rejected.
                        If TempObjMain.Direction = "X" Or TempObjMain.Direction = "Z" Then
                            If SubDuctWidth > Math.Round(returntofeetindex(TempObjMain.MainDuctLen, TempObjMain.LenUnit), 3) Then
                                MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                                FinalSubDuctCheck = False
                                Exit Function
                            End If
                        End If
                        Dim StartX1, EndX1 As Double
                        ' The main duct start is rounded to whole feet, while its length and the
                        ' branch values keep 3 places. With main StartX 10.4 and length 20.6, EndX1 is 10 + 20.6 = 30.6.
                        EndX1 = Math.Round(returntofeetindex(TempObjMain.MainDuctLen, TempObjMain.LenUnit), 3) + Math.Round(returntofeetindex(TempObjMain.StartX, TempObjMain.StartXUnit), 0)
                        ' StartX1 is the branch's far edge, with the branch StartX taken as an
                        ' offset from the main duct start. Continuing the example above, StartX 18
                        ' and width 3 give 10 + 21 = 31 > 30.6, which is rejected, while StartX
                        ' 17.6 gives exactly 30.6 and passes. This test runs whatever the
                        ' direction.
                        StartX1 = Math.Round(returntofeetindex(TempObjMain.StartX, TempObjMain.StartXUnit), 0) + (SubDuctStartX + SubDuctWidth)
                        If EndX1 < StartX1 Then
                            MsgBox("SubDuct outside the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                            FinalSubDuctCheck = False
                            Exit Function
                        End If
                        ' The rules inside this loop do not read the current entry. They run once
                        ' for each entry of the form-level objDuct.ArrInlineCrackInfo, not
                        ' TempObjMain's list, and are skipped when that list is Nothing or empty.
                        If Not objDuct.ArrInlineCrackInfo Is Nothing Then
                            For ind = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                                Dim TmpInlineCrackInfo As New InlineCrackInfoVO
                                TmpInlineCrackInfo = objDuct.ArrInlineCrackInfo.Item(ind)
                                If TempObjMain.Direction = "X" Or TempObjMain.Direction = "Z" Then
                                    ' The branch must fit in the main duct's vertical band from
                                    ' StartY to StartY + MainDuctHgh. With main StartY 8 and
                                    ' height 2, a branch at 8.5 with height 1.5 tops out at 10 and
                                    ' passes. With height 2 it reaches 10.5 and fails the next
                                    ' test.
                                    If SubDuctHeight > Math.Round(returntofeetindex(TempObjMain.MainDuctHgh, TempObjMain.HghUnit), 3) Then
                                        MsgBox("The SubDuct height cannot be greater than the MainDuct height", MsgBoxStyle.Information, "CoolSim")
                                        FinalSubDuctCheck = False
                                        Exit Function
                                    End If
                                    If SubDuctHeight + SubDuctStartY > Math.Round(returntofeetindex(TempObjMain.MainDuctHgh, TempObjMain.HghUnit) + returntofeetindex(TempObjMain.StartY, TempObjMain.StartYUnit), 3) Then
                                        MsgBox("The SubDuct height cannot be greater than the MainDuct height", MsgBoxStyle.Information, "CoolSim")
                                        FinalSubDuctCheck = False
                                        Exit Function
                                    End If
                                    ' The branch bottom may not sit below the main duct's bottom,
                                    ' so together with the test above the branch lies inside the
                                    ' band.
                                    If SubDuctStartY < Math.Round(returntofeetindex(TempObjMain.StartY, TempObjMain.StartYUnit), 3) Then
                                        MsgBox("SubDuct starting below the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                        FinalSubDuctCheck = False
                                        Exit Function
                                    End If
                                    ' RoomHgh is compared as stored, without going through
                                    ' returntofeetindex.
                                    If SubDuctHeight > TempObjRoomVO.RoomHgh Then
                                        MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                                        FinalSubDuctCheck = False
                                        Exit Function
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' Overlap is checked only after every branch has passed the single-branch
                    ' rules. Starting ind after IndSubDuct compares each pair once.
                    For IndSubDuct = 0 To TempObjMain.ArrSubDuct.Count - 1
                        For ind = IndSubDuct + 1 To TempObjMain.ArrSubDuct.Count - 1
                            Dim tmpSubDuct1 As New SubDuctVO
                            Dim tmpSubDuct2 As New SubDuctVO
                            Dim Start1, End1, Start2, End2 As Double

                            tmpSubDuct1 = TempObjMain.ArrSubDuct.Item(IndSubDuct)
                            tmpSubDuct2 = TempObjMain.ArrSubDuct.Item(ind)
                            ' End1 and End2 hold widths, not end positions; the overlap test adds
                            ' each start to its width.
                            Start1 = Math.Round(returntofeetindex(tmpSubDuct1.StartX, tmpSubDuct1.StartXUnit), 3)
                            End1 = Math.Round(returntofeetindex(tmpSubDuct1.Width, tmpSubDuct1.WidUnit), 3)
                            Start2 = Math.Round(returntofeetindex(tmpSubDuct2.StartX, tmpSubDuct2.StartXUnit), 3)
                            End2 = Math.Round(returntofeetindex(tmpSubDuct2.Width, tmpSubDuct2.WidUnit), 3)
                            'Checking whether two conditions hold and warning accordingly:
                            If TempObjMain.Direction = "X" Then
                                ' Only branches on the same side of the main duct are compared, so
                                ' a +Z and a -Z branch are never flagged. The test treats each
                                ' span as start to start + width and lets two branches share an
                                ' edge: Start1 4 with width 2 against Start2 6 passes, and Start2
                                ' 5.5 overlaps.
                                If tmpSubDuct1.Direction = "+Z" And tmpSubDuct2.Direction = "+Z" Then
                                    If (Start1 <= Start2 And ((End1 + Start1) > Start2)) Or (Start2 < Start1 And ((End2 + Start2) > Start1)) Then
                                        MsgBox("Subduct overlaps", MsgBoxStyle.Information, "CoolSim")
                                        ' Focus moves to the branch StartX box, since the start
                                        ' position is what the user must change.
                                        txtStartXOfSubDuct.Focus()
                                        FinalSubDuctCheck = False
                                        Exit Function
                                    End If
                                End If
                                If tmpSubDuct1.Direction = "-Z" And tmpSubDuct2.Direction = "-Z" Then
                                    If (Start1 <= Start2 And ((End1 + Start1) > Start2)) Or (Start2 < Start1 And ((End2 + Start2) > Start1)) Then
                                        MsgBox("Subduct overlaps", MsgBoxStyle.Information, "CoolSim")
                                        txtStartXOfSubDuct.Focus()
                                        FinalSubDuctCheck = False
                                        Exit Function
                                    End If
                                End If
                            End If
                            ' Same pairwise test for a main duct along Z, applied to two +X or two
                            ' -X branches.
                            If TempObjMain.Direction = "Z" Then
                                If tmpSubDuct1.Direction = "+X" And tmpSubDuct2.Direction = "+X" Then
                                    If (Start1 <= Start2 And ((End1 + Start1) > Start2)) Or (Start2 < Start1 And ((End2 + Start2) > Start1)) Then
                                        MsgBox("Subduct overlaps", MsgBoxStyle.Information, "CoolSim")
                                        txtStartXOfSubDuct.Focus()
                                        FinalSubDuctCheck = False
                                        Exit Function
                                    End If
                                End If
                                If tmpSubDuct1.Direction = "-X" And tmpSubDuct2.Direction = "-X" Then
                                    If (Start1 <= Start2 And ((End1 + Start1) > Start2)) Or (Start2 < Start1 And ((End2 + Start2) > Start1)) Then
                                        MsgBox("Subduct overlaps", MsgBoxStyle.Information, "CoolSim")
                                        txtStartXOfSubDuct.Focus()
                                        FinalSubDuctCheck = False
                                        Exit Function
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            End If
        End If
        Return FinalSubDuctCheck
    End Function
    Private Function FinalDiffOnSubCheck(ByVal TempObjMain As MainDuctVO) As Boolean
        ' The result is held in the function-name variable. With no Return at the end, VB returns
        ' that variable, so the result is True unless a rule fails. A Nothing main duct or branch
        ' list also gives True.
        FinalDiffOnSubCheck = True
        Dim IndSubDuct As Integer
        Dim ind, ind2 As Integer
        Dim ind1, SubStX, CnetrSubX, CenterSubY, DsubLen, DsubWid, DiffLen, DiffWid, Xdir As Double
        If Not TempObjMain Is Nothing Then
            If Not TempObjMain.ArrSubDuct Is Nothing Then
                For IndSubDuct = 0 To TempObjMain.ArrSubDuct.Count - 1
                    Dim TmpSubDuct As New SubDuctVO
                    TmpSubDuct = TempObjMain.ArrSubDuct.Item(IndSubDuct)
                    ' The variables do not match the fields they hold: DsubWid holds the branch
                    ' Length and CnetrSubX holds the branch Width.
                    SubStX = Math.Round(returntofeetindex(TmpSubDuct.StartX, TmpSubDuct.StartXUnit), 3)
                    CenterSubY = Math.Round(returntofeetindex(TmpSubDuct.StartY, TmpSubDuct.StartYUnit), 3)
                    DsubLen = Math.Round(returntofeetindex(TmpSubDuct.Height, TmpSubDuct.HghUnit), 3)
                    DsubWid = Math.Round(returntofeetindex(TmpSubDuct.Length, TmpSubDuct.LenUnit), 3)
                    CnetrSubX = Math.Round(returntofeetindex(TmpSubDuct.Width, TmpSubDuct.WidUnit), 3)
                    ' Count is read without a Nothing check, so every branch needs an ArrDiffOnSub
                    ' list here, even an empty one.
                    For ind = 0 To TmpSubDuct.ArrDiffOnSub.Count - 1
                        Dim TempDiffuserVO As New DiffuserVO
                        TempDiffuserVO = TmpSubDuct.ArrDiffOnSub.Item(ind)
                        ' ind1 is the diffuser's start measured along the branch, and is compared
                        ' with branch lengths below.
                        ind1 = Math.Round(returntofeetindex(TempDiffuserVO.StartX, TempDiffuserVO.XUnit), 3)
                        DiffLen = Math.Round(returntofeetindex(TempDiffuserVO.Length, TempDiffuserVO.LenUnit), 3)
                        DiffWid = Math.Round(returntofeetindex(TempDiffuserVO.Width, TempDiffuserVO.WidUnit), 3)
                        Xdir = Math.Round(returntofeetindex(TempObjMain.FirstCRAC.StartX, TempObjMain.FirstCRAC.UnitX), 3)
                        If TempObjMain.Direction = "X" Then
                            ' On a +Z branch the diffuser's width runs along the branch and must
                            ' end within the branch length. With DsubWid 12, ind1 10 and DiffWid
                            ' 2.5, the end at 12.5 is rejected. Its length runs across the branch
                            ' and must fit the branch width.
                            If TmpSubDuct.Direction = "+Z" Then
                                If ind1 + DiffWid > DsubWid Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalDiffOnSubCheck = False
                                    Exit Function
                                End If
                                If DiffLen > CnetrSubX Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalDiffOnSubCheck = False
                                    Exit Function
                                End If
                            End If
                            If TmpSubDuct.Direction = "-Z" Then
                                ' Xdir appears on both sides and cancels, so apart from rounding
                                ' this is the same test as ind1 + DiffWid > DsubWid used for +Z.
                                If ((Xdir - ind1) - DiffWid) < (Xdir - DsubWid) Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalDiffOnSubCheck = False
                                    Exit Function
                                End If
                                If DiffLen > CnetrSubX Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalDiffOnSubCheck = False
                                    Exit Function
                                End If
                            End If
                        End If
                        ' For a main duct along Z the axes swap: the diffuser's Length runs along
                        ' the branch and its Width across it.
                        If TempObjMain.Direction = "Z" Then
                            If TmpSubDuct.Direction = "+X" Then
                                If ind1 + DiffLen > DsubWid Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalDiffOnSubCheck = False
                                    Exit Function
                                End If
                                If DiffWid > CnetrSubX Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalDiffOnSubCheck = False
                                    Exit Function
                                End If
                            End If
                            If TmpSubDuct.Direction = "-X" Then
                                ' Xdir cancels here too, leaving ind1 + DiffLen > DsubWid.
                                If (Xdir - (ind1 + DiffLen)) < (Xdir - DsubWid) Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalDiffOnSubCheck = False
                                    Exit Function
                                End If
                                If DiffWid > CnetrSubX Then
                                    MsgBox("Diffuser outside subduct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    FinalDiffOnSubCheck = False
                                    Exit Function
                                End If
                            End If
                        End If
                        ' Each diffuser is compared only with the later ones on the same branch,
                        ' so each pair is tested once.
                        For ind2 = ind + 1 To TmpSubDuct.ArrDiffOnSub.Count - 1
                            Dim TempDiffuserVO2 As New DiffuserVO
                            Dim TmpInlineCrackInfo As InlineCrackInfoVO
                            Dim YACo As Double
                            TempDiffuserVO2 = TmpSubDuct.ArrDiffOnSub.Item(ind2)
                            TmpInlineCrackInfo = TempObjMain.FirstCRAC
                            ' The side is read from the cmbSubDuctDir selection, not from
                            ' TmpSubDuct.Direction, so every branch is tested with the combo's
                            ' current value. YACo shifts both diffusers by the same amount, so
                            ' only their relative positions decide the outcome.
                            If cmbSubDuctDir.SelectedItem = "+Z" Or cmbSubDuctDir.SelectedItem = "+X" Then
                                YACo = Math.Round(returntofeetindex(TmpInlineCrackInfo.StartZ, TmpInlineCrackInfo.UnitZ) + returntofeetindex(TempObjMain.MainDuctWid, TempObjMain.WidUnit), 3)
                            Else
                                YACo = 0
                            End If
                            Dim ind22, CnetrSubX2, DiffWid2 As Double
                            ' ind22 is the second diffuser's shifted start; CnetrSubX2 and
                            ' DiffWid2 both hold its width.
                            ind22 = Math.Round((returntofeetindex(TempDiffuserVO2.StartX, TempDiffuserVO2.XUnit) + YACo), 3)
                            CnetrSubX2 = Math.Round(returntofeetindex(TempDiffuserVO2.Width, TempDiffuserVO2.WidUnit), 3)
                            DiffWid2 = Math.Round(returntofeetindex(TempDiffuserVO2.Width, TempDiffuserVO2.WidUnit), 3)
                            ' ind1 is rebuilt from the diffuser on every pass, so YACo is never
                            ' added twice. Here it is rounded to 3 places, like ind22.
                            ind1 = Math.Round(returntofeetindex(TempDiffuserVO.StartX, TempDiffuserVO.XUnit), 3)
                            ind1 = ind1 + YACo
                            ' For Z branches the spans use diffuser widths; for X branches they
                            ' use lengths. With ind1 2 and width 1 the span is 2 to 3: ind22 at 3
                            ' only touches and passes, while ind22 at 2.5 overlaps. A selection
                            ' other than these four values skips the overlap test.
                            If cmbSubDuctDir.SelectedItem = "+Z" Or cmbSubDuctDir.SelectedItem = "-Z" Then
                                If DiffIntersect(ind1, ind1 + DiffWid, ind22, ind22 + CnetrSubX2) Then
                                    MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                    FinalDiffOnSubCheck = False
                                    Exit Function
                                End If
                            End If
                            If cmbSubDuctDir.SelectedItem = "+X" Or cmbSubDuctDir.SelectedItem = "-X" Then
                                If DiffIntersect(ind1, ind1 + DiffLen, ind22, ind22 + Math.Round(returntofeetindex(TempDiffuserVO2.Length, TempDiffuserVO2.LenUnit), 3)) Then
                                    MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                    FinalDiffOnSubCheck = False
                                    Exit Function
                                End If
                            End If
                        Next
                        ' After the pair tests, the diffuser width is checked against the branch
                        ' length when the main duct runs along X, and against the branch width
                        ' when it runs along Z.
                        If TempObjMain.Direction = "X" Then
                            If DiffWid > DsubWid Then
                                MsgBox("Diffuser width greater than the SubDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                FinalDiffOnSubCheck = False
                                Exit Function
                            End If
                        End If
                        If TempObjMain.Direction = "Z" Then
                            If DiffWid > CnetrSubX Then
                                MsgBox("Diffuser width greater than the SubDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                FinalDiffOnSubCheck = False
                                Exit Function
                            End If
                        End If
                    Next
                Next
            End If
        End If

    End Function
    ''' <summary>
    ''' Treats each pair as a span on one axis and reports overlap only when the spans share more
    ''' than an edge: (0, 2, 2, 3) is False and (0, 2, 1.5, 3) is True.
    ''' </summary>
    Public Function DiffIntersect(ByVal sx1 As Double, ByVal ex1 As Double, ByVal sx2 As Double, ByVal ex2 As Double) As Boolean
        'Returns True if Diffuser overlaps and False if not
        Dim iMargin As Double
        iMargin = 0.001
        ' Rounding to hundredths hides overlaps of under about half a hundredth. ex1 2.004 and sx2
        ' 2.003 both become 2.00, so those spans only touch.
        sx1 = Math.Round(sx1, 2)
        ex1 = Math.Round(ex1, 2)
        sx2 = Math.Round(sx2, 2)
        ex2 = Math.Round(ex2, 2)
        ' When this test fails, the rounded ends differ by at least about 0.01, which is more than
        ' iMargin. The margin branch then returns True.
        If sx1 >= ex2 Or sx2 >= ex1 Then
            Return False
        ElseIf Math.Abs(sx1 - ex2) > iMargin And _
            Math.Abs(sx2 - ex1) > iMargin Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub txtMainWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMainWidth.TextChanged
    End Sub

    ''' <summary>
    ''' Only the first character is checked. Char.IsNumber also accepts non-ASCII numeric
    ''' characters, and an empty name passes. Focus puts the cursor back in the box so the user can
    ''' correct the name.
    ''' </summary>
    Private Sub txtDuctName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDuctName.Leave
        Dim i As Integer
        Dim chrs As Char
        i = 0
        If txtDuctName.TextLength > 0 Then
            ' Substring returns a one-character String, which is converted implicitly to Char.
            chrs = txtDuctName.Text.Substring(0, 1)
            If Char.IsNumber(chrs) Then
                MsgBox("Duct System names must begin with a letter ", MsgBoxStyle.Information, "CoolSim")
                txtDuctName.Focus()
            End If
        End If
    End Sub
End Class
