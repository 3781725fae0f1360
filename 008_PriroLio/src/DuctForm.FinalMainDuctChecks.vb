' Validates a main duct and the diffusers placed on it against the room and the inline CRAC units,
' with each check converting stored values to feet through returntofeetindex and rounding them to
' three decimals. FinalMainDuctCheck tests the duct's start, height, length and width against the
' room dimensions held on the first CRAC record and against the first and last CRACs.
' FinalDiffOnMainCheck tests each diffuser in ArrDiffOnMain against every CRAC footprint, the duct
' extent and the diffusers after it. Direction "X" or "Z" decides which CRAC and room fields form
' the run axis and the cross axis, while the duct's StartX serves as the run start in both. Each
' function stops at the first failed rule, shows a message box and returns False, and
' FinalMainDuctCheck also moves focus to the matching input box and may set ExtremeFlag on the
' duct object.
Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when every geometry rule passes, and on the first failure shows a message,
    ''' focuses the related text box and returns False. ArrInlineCrackInfo must hold at least one
    ''' element, because element 0 supplies RoomLen, RoomWid and RoomHgh. FirstCRAC and LasttCRAC
    ''' must also be set, because their fields are read without a Nothing check.
    ''' </summary>
    Private Function FinalMainDuctCheck(ByVal TempObjMain As MainDuctVO) As Boolean
        Dim rtnFlag As Boolean = True

        If TempObjMain IsNot Nothing Then
            If TempObjMain.ArrInlineCrackInfo IsNot Nothing Then
                Dim sCntr As Integer
                Dim objCRAC As New InlineCrackInfoVO
                Dim objEndCrac As New InlineCrackInfoVO
                ' Room dimensions come only from this first element and are used as stored, with
                ' no unit conversion, against the feet values computed below.
                objCRAC = DirectCast(TempObjMain.ArrInlineCrackInfo(0), InlineCrackInfoVO)
                '--- for  CRAC start 
                Dim sX As Double = Math.Round(returntofeetindex(CDbl(TempObjMain.StartX), TempObjMain.StartXUnit), 3)
                ' Every size is converted to feet and rounded to three decimals, so the
                ' comparisons below ignore differences under a thousandth of a foot; for example
                ' 2.0004 and 2.0 both become 2.0.
                Dim sY As Double = Math.Round(returntofeetindex(CDbl(TempObjMain.StartY), TempObjMain.StartYUnit), 3)
                Dim MLen As Double = Math.Round(returntofeetindex(CDbl(TempObjMain.MainDuctLen), TempObjMain.LenUnit), 3)
                Dim MHgh As Double = Math.Round(returntofeetindex(CDbl(TempObjMain.MainDuctHgh), TempObjMain.HghUnit), 3)
                Dim MWid As Double = Math.Round(returntofeetindex(CDbl(TempObjMain.MainDuctWid), TempObjMain.WidUnit), 3)

                Dim FirstCRAC As New InlineCrackInfoVO
                Dim LasttCRAC As New InlineCrackInfoVO
                FirstCRAC = TempObjMain.FirstCRAC
                LasttCRAC = TempObjMain.LasttCRAC
                If TempObjMain.Direction = "X" Then
                    If sX > objCRAC.RoomLen Then
                        MsgBox("StartX cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                        txtStartXforMain.Focus()
                        rtnFlag = False
                        FinalMainDuctCheck = rtnFlag
                        Exit Function
                    End If
                End If
                ' In Z runs the duct's StartX still holds the run start, so the same sX is
                ' compared with the room width instead of the room length.
                If TempObjMain.Direction = "Z" Then
                    If sX > objCRAC.RoomWid Then
                        MsgBox("StartZ cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                        txtStartXforMain.Focus()
                        rtnFlag = False
                        FinalMainDuctCheck = rtnFlag
                        Exit Function
                    End If
                End If
                If TempObjMain.Direction = "X" Then
                    ' The duct must begin at or before the first CRAC's start along the run; a
                    ' duct start of 6 ft with the first CRAC at 5 ft fails, because the duct would
                    ' not cover that CRAC.
                    If sX > Math.Round(returntofeetindex(FirstCRAC.StartX, FirstCRAC.UnitX), 3) Then
                        MsgBox("MainDuct Length is not Sufficient to fit on CRAC ", MsgBoxStyle.Information, "CoolSim")
                        txtStartXforMain.Focus()
                        rtnFlag = False
                        FinalMainDuctCheck = rtnFlag
                        Exit Function
                    End If
                End If
                If TempObjMain.Direction = "Z" Then
                    If sX > Math.Round(returntofeetindex(FirstCRAC.StartZ, FirstCRAC.UnitZ), 3) Then
                        MsgBox("MainDuct Length is not Sufficient to fit on CRAC ", MsgBoxStyle.Information, "CoolSim")
                        txtStartXforMain.Focus()
                        rtnFlag = False
                        FinalMainDuctCheck = rtnFlag
                        Exit Function
                    End If
                End If
                ' A zero height above the floor is rejected before any of the room-height checks
                ' run.
                If sY = 0 Then
                    MsgBox("StartY cannot be Zero", MsgBoxStyle.Information, "CoolSim")
                    txtStartYforMain.Focus()
                    rtnFlag = False
                    FinalMainDuctCheck = rtnFlag
                    Exit Function
                End If
                ' For this check and the next two, the implicit function result has not been
                ' assigned yet, so Exit Function returns the Boolean default False even though
                ' rtnFlag is left at True.
                If TempObjMain.Direction = "X" Or TempObjMain.Direction = "Z" Then
                    If sY > objCRAC.RoomHgh Then
                        MsgBox("StartY cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                        txtStartYforMain.Focus()
                        Exit Function
                    End If
                End If

                If TempObjMain.Direction = "X" Or TempObjMain.Direction = "Z" Then
                    ' The duct's base must be no lower than the first CRAC's Height; only
                    ' FirstCRAC is consulted for this rule.
                    If sY < Math.Round(returntofeetindex(FirstCRAC.Height, FirstCRAC.HUnit), 3) Then
                        MsgBox("MainDuct cannot be below the top of one of the CRACs", MsgBoxStyle.Information, "CoolSim")
                        txtStartYforMain.Focus()
                        Exit Function
                    End If
                End If
                If TempObjMain.Direction = "X" Or TempObjMain.Direction = "Z" Then
                    ' Compares the duct's top, base plus height, with the room height; sY 8 with
                    ' MHgh 2 gives 10, which fails in a room 9 ft high.
                    If objCRAC.RoomHgh < MHgh + sY Then
                        MsgBox("MainDuct cannot be outside the Room", MsgBoxStyle.Information, "CoolSim")
                        txtStartYforMain.Focus()
                        Exit Function
                    End If
                End If

                If MLen = 0 Then
                    MsgBox("MainDuct length cannot be Zero", MsgBoxStyle.Information, "CoolSim")
                    txtMainLength.Focus()
                    rtnFlag = False
                    FinalMainDuctCheck = rtnFlag
                    Exit Function
                End If
                If TempObjMain.Direction = "X" Then
                    ' The duct must end inside the room: with RoomLen 30 and sX 5, any MLen above
                    ' 25 fails.
                    If MLen > objCRAC.RoomLen - sX Then
                        MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                        txtMainLength.Focus()
                        rtnFlag = False
                        FinalMainDuctCheck = rtnFlag
                        Exit Function
                    End If
                End If
                If TempObjMain.Direction = "Z" Then
                    If MLen > objCRAC.RoomWid - sX Then
                        MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                        txtMainLength.Focus()
                        rtnFlag = False
                        FinalMainDuctCheck = rtnFlag
                        Exit Function
                    End If
                End If
                ' MLen is reused here as the absolute end coordinate, start plus length, rather
                ' than the length. Each pass reads TempObjMain.LasttCRAC, not the loop element, so
                ' every pass makes the same comparison.
                If TempObjMain.ArrInlineCrackInfo IsNot Nothing Then
                    For sCntr = 0 To TempObjMain.ArrInlineCrackInfo.Count - 1
                        Dim tmpLastCRAC As New InlineCrackInfoVO
                        tmpLastCRAC = TempObjMain.LasttCRAC
                        MLen = Math.Round(returntofeetindex(CDbl(TempObjMain.StartX), TempObjMain.StartXUnit) + returntofeetindex(CDbl(TempObjMain.MainDuctLen), TempObjMain.LenUnit), 3)

                        MLen = Math.Round(MLen, 3)

                        If TempObjMain.Direction = "X" Then
                            ' The duct end must reach the far end of the last CRAC, its StartX
                            ' plus Length; a duct ending at 20 against a CRAC spanning 16 to 21
                            ' fails.
                            If MLen < Math.Round(returntofeetindex(CDbl(tmpLastCRAC.StartX), tmpLastCRAC.UnitX) + returntofeetindex(CDbl(tmpLastCRAC.Length), tmpLastCRAC.LUnit), 3) Then
                                MsgBox("MainDuct Length is not Sufficient to fit on CRAC ", MsgBoxStyle.Information, "CoolSim")
                                txtMainLength.Focus()
                                rtnFlag = False
                                FinalMainDuctCheck = rtnFlag
                                Exit Function
                            End If
                        End If
                        If TempObjMain.Direction = "Z" Then
                            ' Along Z the last CRAC's far end is StartZ plus Width, following the
                            ' same axis swap used throughout this function.
                            If MLen < Math.Round(returntofeetindex(CDbl(tmpLastCRAC.StartZ), tmpLastCRAC.UnitZ) + returntofeetindex(CDbl(tmpLastCRAC.Width), tmpLastCRAC.WUnit), 3) Then
                                MsgBox("MainDuct Length is not Sufficient to fit on CRAC", MsgBoxStyle.Information, "CoolSim")
                                txtMainLength.Focus()
                                rtnFlag = False
                                FinalMainDuctCheck = rtnFlag
                                Exit Function
                            End If
                        End If
                    Next
                End If

                If TempObjMain.Direction = "X" Then
                    ' x and y are whole-foot roundings typed as Object, so their sum is late
                    ' bound. When the first CRAC's StartZ plus Width equals the room width
                    ' exactly, ExtremeFlag is set; for example StartZ 19.6 and Width 4.4 round to
                    ' 20 and 4, which sum to a RoomWid of 24.
                    Dim x As Object = Math.Round(returntofeetindex(CDbl(FirstCRAC.StartZ), FirstCRAC.UnitZ), 0)
                    Dim y As Object = Math.Round(returntofeetindex(CDbl(FirstCRAC.Width), FirstCRAC.WUnit), 0)
                    If x + y = objCRAC.RoomWid Then
                        TempObjMain.ExtremeFlag = 1
                    End If
                    ' ExtremeFlag is only raised here and never cleared, so a 1 left on
                    ' TempObjMain by an earlier call also skips this check.
                    If TempObjMain.ExtremeFlag = 0 Then
                        ' Measured from the first CRAC's StartZ, the duct width must fit before
                        ' the far wall: RoomWid 24 and StartZ 18 allow at most 6, so MWid 7 fails.
                        If MWid > Math.Round(objCRAC.RoomWid - returntofeetindex(CDbl(FirstCRAC.StartZ), FirstCRAC.UnitZ), 3) Then
                            MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                            txtMainWidth.Focus()
                            rtnFlag = False
                            FinalMainDuctCheck = rtnFlag
                            Exit Function
                        End If
                    End If
                End If
                If TempObjMain.Direction = "Z" Then
                    ' Applies the same far-wall test along the room length for Z runs, using the
                    ' first CRAC's StartX plus Length.
                    Dim x As Object = Math.Round(returntofeetindex(CDbl(FirstCRAC.StartX), FirstCRAC.UnitX), 0)
                    Dim y As Object = Math.Round(returntofeetindex(CDbl(FirstCRAC.Length), FirstCRAC.LUnit), 0)
                    If x + y = objCRAC.RoomLen Then
                        TempObjMain.ExtremeFlag = 1
                    End If
                    If TempObjMain.ExtremeFlag = 0 Then
                        If MWid > Math.Round(objCRAC.RoomLen - returntofeetindex(CDbl(FirstCRAC.StartX), FirstCRAC.UnitX), 3) Then
                            MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                            txtMainWidth.Focus()
                            rtnFlag = False
                            FinalMainDuctCheck = rtnFlag
                            Exit Function
                        End If
                    End If
                End If

                ' The duct must be at least as wide as every CRAC's cross dimension, Width for X
                ' runs and Length for Z runs, so the widest CRAC sets the minimum duct width.
                If TempObjMain.ArrInlineCrackInfo IsNot Nothing Then
                    For sCntr = 0 To TempObjMain.ArrInlineCrackInfo.Count - 1
                        Dim tmpCRAC As New InlineCrackInfoVO
                        tmpCRAC = DirectCast(TempObjMain.ArrInlineCrackInfo(sCntr), InlineCrackInfoVO)

                        If TempObjMain.Direction = "X" Then
                            If MWid < Math.Round(returntofeetindex(CDbl(tmpCRAC.Width), tmpCRAC.WUnit), 3) Then
                                MsgBox("MainDuct Width cannot be less than CRAC", MsgBoxStyle.Information, "CoolSim")
                                txtMainWidth.Focus()
                                rtnFlag = False
                                FinalMainDuctCheck = rtnFlag
                                Exit Function
                            End If
                        End If
                        If TempObjMain.Direction = "Z" Then
                            If MWid < Math.Round(returntofeetindex(CDbl(tmpCRAC.Length), tmpCRAC.LUnit), 3) Then
                                MsgBox("MainDuct Width cannot be less than CRAC", MsgBoxStyle.Information, "CoolSim")
                                txtMainWidth.Focus()
                                rtnFlag = False
                                FinalMainDuctCheck = rtnFlag
                                Exit Function
                            End If
                        End If
                    Next
                End If
                ' Repeats the top-of-duct test from above, this time setting rtnFlag to False. The
                ' result does not depend on tmpCRAC, so every pass gives the same outcome.
                If TempObjMain.ArrInlineCrackInfo IsNot Nothing Then
                    For sCntr = 0 To TempObjMain.ArrInlineCrackInfo.Count - 1
                        Dim tmpCRAC As New InlineCrackInfoVO
                        tmpCRAC = DirectCast(TempObjMain.ArrInlineCrackInfo(sCntr), InlineCrackInfoVO)

                        If TempObjMain.Direction = "X" Or TempObjMain.Direction = "Z" Then
                            Dim tempHgh As Double = 0.0
                            tempHgh = MHgh + sY
                            If tempHgh > objCRAC.RoomHgh Then
                                MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                                txtMainHeight.Focus()
                                rtnFlag = False
                                FinalMainDuctCheck = rtnFlag
                                Exit Function
                            End If
                            If tempHgh > objCRAC.RoomHgh Then
                                MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                                txtMainHeight.Focus()
                                rtnFlag = False
                                FinalMainDuctCheck = rtnFlag
                                Exit Function
                            End If
                        End If
                    Next
                End If

            End If
        End If
        ' Reached when every rule passes, or when the duct or its CRAC list is Nothing; in that
        ' case no check runs and True is returned.
        FinalMainDuctCheck = rtnFlag
    End Function
    ''' <summary>
    ''' Returns False at the first diffuser rule that fails, after a message box but without moving
    ''' focus, and returns True otherwise, including when there are no diffusers. The whole diffuser
    ''' loop runs once per CRAC, so rules that involve only the diffuser and the duct are retested
    ''' for each CRAC.
    ''' </summary>
    Private Function FinalDiffOnMainCheck(ByVal TempObjMain As MainDuctVO) As Boolean
        Dim sCntr As Integer
        Dim dCntr As Integer
        Dim tCntr As Integer

        Dim objCRAC As New InlineCrackInfoVO
        Dim objEndCRAC As New InlineCrackInfoVO
        Dim rtnFlag As Boolean = True
        Dim FirstCRAC As New InlineCrackInfoVO
        Dim LasttCRAC As New InlineCrackInfoVO

        If TempObjMain IsNot Nothing Then
            If TempObjMain.ArrInlineCrackInfo IsNot Nothing Then
                ' Element 0 is read before the loop, so the CRAC list must not be empty, even
                ' though the loop below reassigns objCRAC.
                objCRAC = DirectCast(TempObjMain.ArrInlineCrackInfo(0), InlineCrackInfoVO)

                Dim sX As Double = Math.Round(returntofeetindex(CDbl(TempObjMain.StartX), TempObjMain.StartXUnit), 3)
                Dim sY As Double = Math.Round(returntofeetindex(CDbl(TempObjMain.StartY), TempObjMain.StartYUnit), 3)
                Dim MLen As Double = Math.Round(returntofeetindex(CDbl(TempObjMain.MainDuctLen), TempObjMain.LenUnit), 3)
                Dim MHgh As Double = Math.Round(returntofeetindex(CDbl(TempObjMain.MainDuctHgh), TempObjMain.HghUnit), 3)
                Dim MWid As Double = Math.Round(returntofeetindex(CDbl(TempObjMain.MainDuctWid), TempObjMain.WidUnit), 3)

                FirstCRAC = TempObjMain.FirstCRAC
                LasttCRAC = TempObjMain.LasttCRAC

                ' The outer loop goes over CRACs and the inner loop over diffusers, so every
                ' diffuser is tested against every CRAC footprint.
                For sCntr = 0 To TempObjMain.ArrInlineCrackInfo.Count - 1
                    objCRAC = DirectCast(TempObjMain.ArrInlineCrackInfo(sCntr), InlineCrackInfoVO)

                    If TempObjMain.ArrDiffOnMain IsNot Nothing Then
                        Dim objDiff As New DiffuserVO
                        For dCntr = 0 To TempObjMain.ArrDiffOnMain.Count - 1
                            objDiff = DirectCast(TempObjMain.ArrDiffOnMain(dCntr), DiffuserVO)
                            '--------this code below is to check whether the diffuser and the CRAC are not one on another.
                            '--------if blocked it will give message : "Diffuser on top of  CRAC is not allowed."
                            '--------if diffusers are overlapping it will give message : "Diffuser overlapping"
                            Dim a1 As Double = Math.Round(returntofeetindex(objCRAC.StartX, objCRAC.UnitX), 3)
                            Dim a2 As Double = Math.Round(returntofeetindex(objCRAC.StartZ, objCRAC.UnitZ), 3)

                            ' a1 to a4 describe the CRAC footprint in feet: a1 and a4 are its
                            ' start and end along X, and a2 and a3 are its start and end along Z.
                            ' Unlike the others, a4 is not rounded.
                            Dim a3 As Double = Math.Round(a2 + returntofeetindex(objCRAC.Width, objCRAC.WUnit), 3)
                            Dim a4 As Double = a1 + returntofeetindex(objCRAC.Length, objCRAC.LUnit)

                            ' The diffuser's StartX is an offset from the duct start, so b1 is its
                            ' absolute position along the run. b2 and b3 are its length and width,
                            ' and b4 is the duct start.
                            Dim b1 As Double = Math.Round(returntofeetindex(objDiff.StartX, objDiff.XUnit) + returntofeetindex(TempObjMain.StartX, TempObjMain.StartXUnit), 3)
                            Dim b2 As Double = Math.Round(returntofeetindex(objDiff.Length, objDiff.LenUnit), 3)
                            Dim b3 As Double = Math.Round(returntofeetindex(objDiff.Width, objDiff.WidUnit), 3)
                            Dim b4 As Double = Math.Round(returntofeetindex(TempObjMain.StartX, TempObjMain.StartXUnit), 3)
                            If TempObjMain.Direction = "X" Then
                                ' Rejects a diffuser whose start lies inside the CRAC's X span,
                                ' with the end excluded. A CRAC with StartX 10 and Length 3 gives
                                ' [10, 13), so a duct start of 4 plus an offset of 7 gives b1 11
                                ' and fails, while b1 13 passes this test.
                                If (b1 >= (a1) And b1 < a4) Then
                                    MsgBox("Diffuser on top of  CRAC is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    rtnFlag = False
                                    Return rtnFlag
                                End If
                                ' Catches a diffuser that starts before the CRAC but extends over
                                ' it, by passing the CRAC span and the diffuser span, b1 to b1 +
                                ' b2, to DiffIntersect.
                                If (DiffIntersect(a1, a4, b1, b1 + b2)) Then
                                    MsgBox("Diffuser on CRAC top is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    rtnFlag = False
                                    Return rtnFlag
                                End If
                                ' The diffuser's end must not pass the duct end, which is the
                                ' duct's StartX plus its length in feet.
                                If b1 + b2 > Math.Round(returntofeetindex(TempObjMain.MainDuctLen, TempObjMain.LenUnit) + returntofeetindex(TempObjMain.StartX, TempObjMain.StartXUnit), 3) Then
                                    MsgBox("Diffuser outside the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    rtnFlag = False
                                    Return rtnFlag
                                End If


                                ''-----------this code is for overlapping the diffusers Start
                                For tCntr = dCntr + 1 To TempObjMain.ArrDiffOnMain.Count - 1
                                    Dim objOtherDiff As New DiffuserVO
                                    objOtherDiff = DirectCast(TempObjMain.ArrDiffOnMain(tCntr), DiffuserVO)

                                    ''-------------if the diffusers intersect
                                    Dim x1 As Double = Math.Round(returntofeetindex(objOtherDiff.StartX, objOtherDiff.XUnit) + returntofeetindex(objDuct.StartX, objDuct.StartXUnit), 3)
                                    Dim x2 As Double = Math.Round(returntofeetindex(objOtherDiff.Length, objOtherDiff.LenUnit), 3)
                                    If (DiffIntersect(b1, b1 + b2, x1, x1 + x2)) Then
                                        MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                        rtnFlag = False
                                        Return rtnFlag
                                    End If
                                Next
                            End If
                            If TempObjMain.Direction = "Z" Then
                                ' In Z runs the diffuser's Width is its extent along the run, and
                                ' it is tested against the CRAC's Z span from a2 to a3.
                                If (b1 >= (a2) And b1 < a3) Then
                                    MsgBox("Diffuser on top of  CRAC is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    rtnFlag = False
                                    Return rtnFlag
                                End If
                                If (DiffIntersect(a2, a3, b1, b1 + b3)) Then
                                    MsgBox("Diffuser on CRAC top is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    rtnFlag = False
                                    Return rtnFlag
                                End If

                                ' Across a Z run the diffuser's Length must not exceed the duct
                                ' width.
                                If b2 > Math.Round(returntofeetindex(TempObjMain.MainDuctWid, TempObjMain.WidUnit), 3) Then
                                    MsgBox("Diffuser outside the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    rtnFlag = False
                                    Return rtnFlag
                                End If
                                ''------------this code is for overlapping the diffusers
                                For tCntr = dCntr + 1 To TempObjMain.ArrDiffOnMain.Count - 1
                                    Dim objOtherDiff As New DiffuserVO
                                    objOtherDiff = DirectCast(TempObjMain.ArrDiffOnMain(tCntr), DiffuserVO)

                                    ''if the diffusers intersect
                                    Dim x1 As Double = Math.Round(returntofeetindex(objOtherDiff.StartX, objOtherDiff.XUnit) + returntofeetindex(objDuct.StartX, objDuct.StartXUnit), 3)
                                    ' Overlap along Z uses the widths of both diffusers as their
                                    ' extents along the run.
                                    Dim x2 As Double = Math.Round(returntofeetindex(objOtherDiff.Width, objOtherDiff.WidUnit), 3)
                                    If (DiffIntersect(b1, b1 + b3, x1, x1 + x2)) Then
                                        MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                        rtnFlag = False
                                        Return rtnFlag
                                    End If
                                Next

                            End If
                            ' Across the duct, the limit is the duct width in X. In Z the diffuser
                            ' end b1 + b3 must not pass the duct end, matching the swapped axes used above.
                            If TempObjMain.Direction = "X" Then
                                ' For example, a diffuser 2.5 ft wide on a duct 2 ft wide fails.
                                If b3 > MWid Then
                                    MsgBox("Diffuser width greater than the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    rtnFlag = False
                                    Return rtnFlag
                                End If
                            End If
                            If TempObjMain.Direction = "Z" Then
                                ' With a duct start of 4 and MLen 20 the duct ends at 24, so a
                                ' diffuser at b1 22 with width 3 reaches 25 and fails.
                                If b1 + b3 > Math.Round(b4 + MLen, 3) Then
                                    MsgBox("Diffuser width greater than the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                    rtnFlag = False
                                    Return rtnFlag
                                End If
                            End If

                        Next
                    End If
                Next

            End If
        End If
        ' Reached when no rule failed, or when the duct, its CRAC list or its diffuser list is
        ' Nothing.
        Return rtnFlag

    End Function
End Class
