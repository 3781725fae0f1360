' Validates duct dimensions typed into the form before they are accepted, covering the main duct,
' the sub duct and the diffusers on the main duct. Each check takes a candidate value and an id
' that picks which rule set applies. It converts values through returntofeetindex with the cmbUnit
' index, rounds them to three decimals, and compares them against room extents from the first
' ArrAllTFCrackInfo entry, the inline CRAC entries held by objDuct, and the main duct fields on
' the form. On the first broken rule it shows a message box and returns False. cmbMainDir decides
' whether X/length or Z/width extents are used, and objDuct.ExtremeFlag, set by CheckForMainDuct
' with id 2, changes the message CheckForSubDuct shows.
Imports Welvoro.Comm
Imports Welvoro.CoolSim
Imports System.Collections
Imports System.Windows.Forms
Imports System.Drawing
Imports GraphicObjects
Imports System.Drawing.Graphics
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form

#Region "Properties"
#End Region

#Region "Methods"

    ''' <summary>
    ''' Checks a main duct value str. id 1 treats str as the length along cmbMainDir, id 2 as the
    ''' extent across it, and id 3 as the height; any other id returns True with no checks.
    ''' </summary>
    Public Function CheckForMainDuct(ByVal str As Double, ByVal id As Integer) As Boolean
        Dim TemphTMain As Double
        Dim TemphTSub As Double
        ' The result starts True, and every rule that fails sets False and exits at once, so only
        ' the first failing rule's message is shown.
        CheckForMainDuct = True
        Dim tempttf As New InlineCrackInfoVO
        ' Room length, width and height come from the first ArrAllTFCrackInfo entry, so that
        ' collection needs at least one element before any id is checked.
        tempttf = ArrAllTFCrackInfo(0)
        Dim tempinline As New InlineCrackInfoVO
        Dim j As Integer
        ' Length check: the duct may not run past the room edge measured from the start typed in
        ' txtStartXforMain.
        If id = 1 Then
            If cmbMainDir.SelectedItem = "X" Then
                ' Example for X: RoomLen 20 and a start of 5 leave 15, so a str of 16 is rejected
                ' and a str of 15 passes because the test is strictly greater.
                TemphTMain = Math.Round(returntofeetindex(str, cmbUnit.SelectedIndex), 3)
                If TemphTMain > Math.Round(tempttf.RoomLen - returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 3) Then
                    MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                    CheckForMainDuct = False
                    Exit Function
                End If
            End If
            ' For a Z duct the same start field is subtracted from RoomWid instead of RoomLen.
            If cmbMainDir.SelectedItem = "Z" Then
                TemphTMain = Math.Round(returntofeetindex(str, cmbUnit.SelectedIndex), 3)
                If TemphTMain > Math.Round(tempttf.RoomWid - returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 3) Then
                    MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                    CheckForMainDuct = False
                    Exit Function
                End If
            End If

            ' When any inline entries exist, the duct end (objDuct.StartX plus str) must reach at
            ' least the far edge of objDuct.LasttCRAC.
            If Not objDuct.ArrInlineCrackInfo Is Nothing Then
                For j = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                    Dim Temporaryttf As New InlineCrackInfoVO
                    Temporaryttf = objDuct.LasttCRAC
                    TemphTMain = Math.Round(returntofeetindex(objDuct.StartX, objDuct.StartXUnit), 3)
                    ' TemphTMain now holds the absolute end of the duct, which is the sum of two
                    ' separately rounded values.
                    TemphTMain = TemphTMain + Math.Round(returntofeetindex(str, cmbUnit.SelectedIndex), 3)
                    If cmbMainDir.SelectedItem = "X" Then
                        ' Example: duct StartX 2 and str 10 end at 12, and a CRAC at StartX 8 with
                        ' Length 5 ends at 13, so 12 < 13 rejects; an end exactly equal to 13
                        ' passes.
                        If TemphTMain < Math.Round(returntofeetindex(Temporaryttf.StartX, Temporaryttf.UnitX) + returntofeetindex(Temporaryttf.Length, Temporaryttf.LUnit), 3) Then
                            MsgBox("MainDuct Length is not Sufficient to fit on CRAC ", MsgBoxStyle.Information, "CoolSim")
                            CheckForMainDuct = False
                            Exit Function
                        End If
                    End If
                    If cmbMainDir.SelectedItem = "Z" Then
                        ' For a Z duct the far edge is the CRAC's StartZ plus Width, not StartX
                        ' plus Length.
                        If TemphTMain < Math.Round(returntofeetindex(Temporaryttf.StartZ, Temporaryttf.UnitZ) + returntofeetindex(Temporaryttf.Width, Temporaryttf.WUnit), 3) Then
                            MsgBox("MainDuct Length is not Sufficient to fit on CRAC", MsgBoxStyle.Information, "CoolSim")
                            CheckForMainDuct = False
                            Exit Function
                        End If
                    End If
                Next
            End If
        End If
        ' Cross-direction check, measured from objDuct.FirstCRAC; objDuct must already be set
        ' because it is dereferenced without a Nothing test.
        If id = 2 Then
            tempinline = objDuct.FirstCRAC
            If cmbMainDir.SelectedItem = "X" Then
                TemphTMain = Math.Round(returntofeetindex(str, cmbUnit.SelectedIndex), 3)
                ' If the first CRAC's far Z edge lands exactly on RoomWid, ExtremeFlag becomes 1.
                ' Nothing in this file resets it to 0, so once set, later calls skip the room
                ' bound below.
                If Math.Round(returntofeetindex(tempinline.StartZ, tempinline.UnitZ), 3) + Math.Round(returntofeetindex(tempinline.Width, tempinline.WUnit), 3) = tempttf.RoomWid Then
                    objDuct.ExtremeFlag = 1
                End If
                If objDuct.ExtremeFlag = 0 Then
                    ' Example: RoomWid 12 and a CRAC StartZ of 9 leave 3, so a str of 4 is
                    ' rejected while ExtremeFlag is 0.
                    If TemphTMain > Math.Round(tempttf.RoomWid - returntofeetindex(tempinline.StartZ, tempinline.UnitZ), 3) Then
                        MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                        CheckForMainDuct = False
                        Exit Function
                    End If
                End If
            End If

            If cmbMainDir.SelectedItem = "Z" Then
                TemphTMain = Math.Round(returntofeetindex(str, cmbUnit.SelectedIndex), 3)
                ' This mirrors the X case for a Z duct, using the CRAC's StartX plus Length
                ' against RoomLen.
                If Math.Round(returntofeetindex(tempinline.StartX, tempinline.UnitX), 3) + Math.Round(returntofeetindex(tempinline.Length, tempinline.LUnit), 3) = tempttf.RoomLen Then
                    objDuct.ExtremeFlag = 1
                End If
                If objDuct.ExtremeFlag = 0 Then
                    If TemphTMain > Math.Round(tempttf.RoomLen - returntofeetindex(tempinline.StartX, tempinline.UnitX), 3) Then
                        MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                        CheckForMainDuct = False
                        Exit Function
                    End If
                End If
            End If

            ' The duct must also be no narrower than every inline CRAC: its Width for an X duct,
            ' or its Length for a Z duct.
            If Not objDuct.ArrInlineCrackInfo Is Nothing Then
                For j = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                    Dim temporaryttf As New InlineCrackInfoVO
                    temporaryttf = objDuct.ArrInlineCrackInfo(j)
                    TemphTMain = Math.Round(returntofeetindex(str, cmbUnit.SelectedIndex), 3)
                    If cmbMainDir.SelectedItem = "X" Then
                        If TemphTMain < Math.Round(returntofeetindex(temporaryttf.Width, temporaryttf.WUnit), 3) Then
                            MsgBox("MainDuct Width cannot be less than CRAC", MsgBoxStyle.Information, "CoolSim")
                            CheckForMainDuct = False
                            Exit Function
                        End If
                    End If
                    If cmbMainDir.SelectedItem = "Z" Then
                        If TemphTMain < Math.Round(returntofeetindex(temporaryttf.Length, temporaryttf.LUnit), 3) Then
                            MsgBox("MainDuct Width cannot be less than CRAC", MsgBoxStyle.Information, "CoolSim")
                            CheckForMainDuct = False
                            Exit Function
                        End If
                    End If
                Next
            End If

        End If
        ' Height check: objDuct.StartY plus str must stay within RoomHgh. It runs only while at
        ' least one inline entry exists and cmbMainDir is X or Z.
        If id = 3 Then
            If Not objDuct.ArrInlineCrackInfo Is Nothing Then
                For j = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                    Dim Temporaryttf As New InlineCrackInfoVO
                    Temporaryttf = objDuct.ArrInlineCrackInfo(j)
                    If cmbMainDir.SelectedItem = "X" Or cmbMainDir.SelectedItem = "Z" Then
                        ' Example: StartY 8 and str 3 give 11, which exceeds a RoomHgh of 10 and
                        ' is rejected. RoomHgh is used unrounded.
                        TemphTSub = Math.Round(returntofeetindex(str, cmbUnit.SelectedIndex) + returntofeetindex(objDuct.StartY, objDuct.StartYUnit), 3)
                        If TemphTSub > tempttf.RoomHgh Then
                            MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                            CheckForMainDuct = False
                            Exit Function
                        End If
                        If TemphTSub > tempttf.RoomHgh Then
                            MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                            CheckForMainDuct = False
                            Exit Function
                        End If
                    End If
                Next
            End If
        End If

    End Function
    ''' <summary>
    ''' Checks a sub duct value str. id 1 checks its length from the first CRAC toward the room
    ''' edge, id 2 its position and size along the main duct, and id 3 its height against the main
    ''' duct and room.
    ''' </summary>
    Public Function CheckForSubDuct(ByVal str As Double, ByVal id As Integer) As Boolean
        Dim TemphTMain As Double
        Dim TemphTSub As Double
        Dim j As Integer
        CheckForSubDuct = True
        Dim tempttf As New InlineCrackInfoVO
        tempttf = ArrAllTFCrackInfo(0)
        Dim tempinline As New InlineCrackInfoVO
        ' Every id reads FirstCRAC and the room entry up front, so objDuct and
        ' ArrAllTFCrackInfo(0) must exist even for id 2 or 3.
        tempinline = objDuct.FirstCRAC
        ' The converted and rounded str is computed once here and reused by the id 1 checks.
        TemphTMain = Math.Round(returntofeetindex(str, cmbUnit.SelectedIndex), 3)

        ' The sub duct branches off perpendicular to the main duct, so an X main duct checks the Z
        ' directions and a Z main duct checks the X directions.
        If id = 1 Then
            If cmbMainDir.SelectedItem = "X" Then
                If cmbSubDuctDir.SelectedItem = "+Z" Then
                    ' Room left on the +Z side is RoomWid minus the main duct's far edge (CRAC
                    ' StartZ plus MainDuctWid). Example: 20 - (4 + 3) = 13, so a str of 14 is
                    ' rejected.
                    If TemphTMain > Math.Round(tempttf.RoomWid - (returntofeetindex(tempinline.StartZ, tempinline.UnitZ) + returntofeetindex(objDuct.MainDuctWid, objDuct.WidUnit)), 3) Then
                        If objDuct.ExtremeFlag = 0 Then
                            MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                        Else
                            ' With ExtremeFlag set the message announces a reversed direction, but
                            ' this function only returns False; it does not change cmbSubDuctDir
                            ' itself.
                            MsgBox("SubDucts outside the room are not allowed.  The direction of the SubDuct will be reversed ", MsgBoxStyle.Information, "CoolSim")
                        End If
                        CheckForSubDuct = False
                        Exit Function
                    End If
                End If

                'SD direction = -Z
                If cmbSubDuctDir.SelectedItem = "-Z" Then
                    ' Toward -Z the space available is the CRAC's StartZ itself, measured back to
                    ' zero.
                    If TemphTMain > Math.Round(returntofeetindex(tempinline.StartZ, tempinline.UnitZ), 3) Then
                        MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                        CheckForSubDuct = False
                        Exit Function
                    End If
                End If
            End If

            If cmbMainDir.SelectedItem = "Z" Then
                If cmbSubDuctDir.SelectedItem = "+X" Then
                    ' This mirrors the +Z rule using RoomLen, the CRAC's StartX and the main duct
                    ' width.
                    If TemphTMain > Math.Round(tempttf.RoomLen - (returntofeetindex(tempinline.StartX, tempinline.UnitX) + returntofeetindex(objDuct.MainDuctWid, objDuct.WidUnit)), 3) Then
                        If objDuct.ExtremeFlag = 0 Then
                            MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                        Else
                            MsgBox("SubDucts outside the room are not allowed.  The direction of the SubDuct will be reversed ", MsgBoxStyle.Information, "CoolSim")
                        End If
                        CheckForSubDuct = False
                        Exit Function
                    End If
                End If

                'SD direction = -X
                If cmbSubDuctDir.SelectedItem = "-X" Then
                    ' Toward -X the limit is the CRAC's StartX.
                    If TemphTMain > Math.Round(returntofeetindex(tempinline.StartX, tempinline.UnitX), 3) Then
                        MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                        CheckForSubDuct = False
                        Exit Function
                    End If
                End If
            End If
        End If

        ' For id 2, str is first capped by the main duct length typed in txtMainLength.
        If id = 2 Then
            TemphTSub = Math.Round(returntofeetindex(str, cmbUnit.SelectedIndex), 3)
            If cmbMainDir.SelectedItem = "X" Or cmbMainDir.SelectedItem = "Z" Then
                If TemphTSub > Math.Round(returntofeetindex(txtMainLength.Text, cmbUnit.SelectedIndex), 3) Then
                    MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                    CheckForSubDuct = False
                    Exit Function
                End If
            End If

            ' Main start is added on both sides, so the rule amounts to sub start plus str staying
            ' within main length. Example: main start 2 and length 10 give 12, while 2 + sub start
            ' 7 + str 4 give 13, so it is rejected.
            If Math.Round(returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 3) + Math.Round(returntofeetindex(txtMainLength.Text, cmbUnit.SelectedIndex), 3) < Math.Round(returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 3) + Math.Round(returntofeetindex(txtStartXOfSubDuct.Text, cmbUnit.SelectedIndex), 3) + TemphTSub Then
                MsgBox("SubDuct outside the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                CheckForSubDuct = False
                Exit Function
            End If

        End If

        ' Height rules run only while inline entries exist and cmbMainDir is X or Z, and they are
        ' tested in order: size, bottom, top, room.
        If id = 3 Then
            If Not objDuct.ArrInlineCrackInfo Is Nothing Then
                For j = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                    Dim Temporaryttf As New InlineCrackInfoVO
                    Temporaryttf = objDuct.ArrInlineCrackInfo(j)
                    If cmbMainDir.SelectedItem = "X" Or cmbMainDir.SelectedItem = "Z" Then
                        TemphTSub = Math.Round(returntofeetindex(str, cmbUnit.SelectedIndex), 3)
                        ' Each height value is read from the text boxes and converted with the
                        ' shared cmbUnit index, so all of them must be in that same unit.
                        If TemphTSub > Math.Round(returntofeetindex(txtMainHeight.Text, cmbUnit.SelectedIndex), 3) Then
                            MsgBox("The SubDuct height cannot be greater than the MainDuct height", MsgBoxStyle.Information, "CoolSim")
                            CheckForSubDuct = False
                            Exit Function
                        End If
                        ' The sub duct may not start lower than the main duct's StartY.
                        If Math.Round(returntofeetindex(txtStartYOfSubDuct.Text, cmbUnit.SelectedIndex), 3) < Math.Round(returntofeetindex(txtStartYforMain.Text, cmbUnit.SelectedIndex), 3) Then
                            MsgBox("SubDuct starting below the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                            CheckForSubDuct = False
                            Exit Function
                        End If
                        ' The sub duct top (its StartY plus str) may not exceed the main duct top.
                        ' Example: main StartY 1 with height 2 gives a top of 3, and a sub at 1.5
                        ' with str 2 reaches 3.5, so it is rejected.
                        If TemphTSub + Math.Round(returntofeetindex(txtStartYOfSubDuct.Text, cmbUnit.SelectedIndex), 3) > Math.Round(returntofeetindex(txtMainHeight.Text, cmbUnit.SelectedIndex) + returntofeetindex(txtStartYforMain.Text, cmbUnit.SelectedIndex), 3) Then
                            MsgBox("The SubDuct height cannot be greater than the MainDuct height", MsgBoxStyle.Information, "CoolSim")
                            CheckForSubDuct = False
                            Exit Function
                        End If
                        ' This compares str alone, not its StartY plus str, against RoomHgh.
                        If TemphTSub > tempttf.RoomHgh Then
                            MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                            CheckForSubDuct = False
                            Exit Function
                        End If
                    End If
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Checks diffusers on the main duct. ID 1 re-checks all existing diffusers against each inline
    ''' CRAC, the duct end and one another, and ID 2 checks a new diffuser's width Value before
    ''' checking the existing diffusers for overlap.
    ''' </summary>
    Public Function CheckForMainDuctDiffuser(ByVal Value As Double, ByVal ID As Integer) As Boolean
        Dim MAX As Double
        Dim k As Integer
        Dim j As Integer
        Dim l As Integer
        ' As in the other checks, the first failing rule shows its message and returns False; with
        ' no objDuct, CRAC list or diffuser list, ID 1 returns True.
        CheckForMainDuctDiffuser = True

        Dim tempinline As New InlineCrackInfoVO
        If ID = 1 Then  '## Main Diffuser at Starting
            If objDuct IsNot Nothing Then
                If objDuct.ArrInlineCrackInfo IsNot Nothing Then
                    ' Every pairing of a CRAC with a diffuser is tested, so one bad diffuser fails
                    ' as soon as the first CRAC is reached.
                    For k = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                        tempinline = objDuct.ArrInlineCrackInfo(k)
                        If objDuct.ArrDiffOnMain IsNot Nothing Then
                            Dim tempDiff As New DiffuserVO
                            For l = 0 To objDuct.ArrDiffOnMain.Count - 1
                                tempDiff = objDuct.ArrDiffOnMain(l)
                                Dim IcX As Double
                                Dim IcZ As Double
                                Dim IcWIDTH As Double
                                Dim IcLENGTH As Double


                                Dim DifMX As Double
                                Dim DifMLEN As Double
                                Dim DifMWIDTH As Double
                                Dim MainL As Double
                                Dim MainX As Double


                                IcX = Math.Round(returntofeetindex(tempinline.StartX, tempinline.UnitX), 3)
                                IcZ = Math.Round(returntofeetindex(tempinline.StartZ, tempinline.UnitZ), 3)
                                ' IcWIDTH and IcLENGTH are absolute far edges (start plus size),
                                ' not sizes.
                                IcWIDTH = Math.Round(IcZ + returntofeetindex(tempinline.Width, tempinline.WUnit), 3)
                                IcLENGTH = Math.Round(IcX + returntofeetindex(tempinline.Length, tempinline.LUnit), 3)
                                ' A diffuser's StartX is stored relative to the duct, so the
                                ' duct's StartX is added to make it absolute.
                                DifMX = Math.Round(returntofeetindex(tempDiff.StartX, tempDiff.XUnit) + returntofeetindex(objDuct.StartX, objDuct.StartXUnit), 3)
                                DifMLEN = Math.Round(returntofeetindex(tempDiff.Length, tempDiff.LenUnit), 3)
                                DifMWIDTH = Math.Round(returntofeetindex(tempDiff.Width, tempDiff.WidUnit), 3)
                                MainL = Returntofeetindex(objDuct.StartX, objDuct.StartXUnit) + Returntofeetindex(objDuct.MainDuctLen, objDuct.LenUnit)
                                MAX = Returntofeetindex(objDuct.StartX, objDuct.StartXUnit)

                                If cmbMainDir.SelectedItem = "X" Then
                                    '## Diffuser X On Crack
                                    If DifMX > IcX And DifMX < IcLENGTH Then
                                        MsgBox("Diffuser on CRAC top is not allowed", MsgBoxStyle.Information, "CoolSim")
                                        CheckForMainDuctDiffuser = False
                                        Exit Function
                                    End If
                                    '## Diffuser Outside the mainduct
                                    If DifMX + DifMLEN > Math.Round(returntofeetindex(objDuct.MainDuctLen, objDuct.LenUnit) + returntofeetindex(objDuct.StartX, objDuct.StartXUnit), 3) Then
                                        MsgBox("Diffuser outside the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                        CheckForMainDuctDiffuser = False
                                        Exit Function
                                    End If
                                    '## Diffuser Overlapping
                                    For i As Integer = l + 1 To objDuct.ArrDiffOnMain.Count - 1
                                        Dim td As New DiffuserVO
                                        td = objDuct.ArrDiffOnMain(i)
                                        Dim DiffX As Double = Math.Round(returntofeetindex(td.StartX, td.XUnit) + returntofeetindex(objDuct.StartX, objDuct.StartXUnit), 3)
                                        Dim DiffL As Double = Math.Round(returntofeetindex(td.Length, td.LenUnit), 3)

                                        ' The two spans along the duct go to DiffIntersect, and a
                                        ' True result rejects the layout.
                                        If (DiffIntersect(DifMX, DifMX + DifMLEN, DiffX, DiffX + DiffL)) Then
                                            MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                            CheckForMainDuctDiffuser = False
                                            Exit Function
                                        End If
                                    Next
                                End If
                                If cmbMainDir.SelectedItem = "Z" Then
                                    ' For a Z duct the offset along the duct, built from the
                                    ' StartX fields, is compared against the CRAC's Z range.
                                    If DifMX > IcZ And DifMX < IcWIDTH Then
                                        MsgBox("Diffuser on CRAC top is not allowed", MsgBoxStyle.Information, "CoolSim")
                                        CheckForMainDuctDiffuser = False
                                        Exit Function
                                    End If

                                    ' Along a Z duct the diffuser's Width is used as its span when
                                    ' testing the duct end.
                                    If DifMX + DifMWIDTH > Math.Round(returntofeetindex(objDuct.MainDuctLen, objDuct.LenUnit) + returntofeetindex(objDuct.StartX, objDuct.StartXUnit), 3) Then
                                        MsgBox("Diffuser outside the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                                        CheckForMainDuctDiffuser = False
                                        Exit Function
                                    End If
                                    '## Diffuser Overlapping
                                    For i As Integer = l + 1 To objDuct.ArrDiffOnMain.Count - 1
                                        Dim td As New DiffuserVO
                                        td = objDuct.ArrDiffOnMain(i)
                                        Dim DiffX As Double = Math.Round(returntofeetindex(td.StartX, td.XUnit) + returntofeetindex(objDuct.StartX, objDuct.StartXUnit), 3)
                                        Dim DiffW As Double = Math.Round(returntofeetindex(td.Width, td.WidUnit), 3)

                                        If (DiffIntersect(DifMX, DifMX + DifMWIDTH, DiffX, DiffX + DiffW)) Then
                                            MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                            CheckForMainDuctDiffuser = False
                                            Exit Function
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If

        If ID = 2 Then '## New MainDiffuser at End
            ' The main duct size limits come from the text boxes as they are now, not from
            ' objDuct.
            Dim Mwidth As Double = Math.Round(returntofeetindex(txtMainWidth.Text, cmbUnit.SelectedIndex), 3)
            Dim Mlength As Double = Math.Round(returntofeetindex(txtMainLength.Text, cmbUnit.SelectedIndex), 3)
            Dim Mx As Double = Math.Round(returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex), 3)
            Dim temp As Double
            If cmbMainDir.SelectedItem = "X" Then
                temp = Value
                ' Value is compared directly against the converted, rounded main width. For an X
                ' duct the limit is the main width and for a Z duct it is the main length.
                If Value > Mwidth Then
                    MsgBox("Diffuser width greater than the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                    CheckForMainDuctDiffuser = False
                    Exit Function
                End If
            End If
            If cmbMainDir.SelectedItem = "Z" Then
                temp = Value
                If Value > Mlength Then
                    MsgBox("Diffuser width greater than the MainDuct is not allowed", MsgBoxStyle.Information, "CoolSim")
                    CheckForMainDuctDiffuser = False
                    Exit Function
                End If
            End If

            ' After the size test, the diffusers already on the duct are compared pairwise using
            ' their spans along the duct: Length for an X duct and Width for a Z duct.
            If objDuct IsNot Nothing Then
                If objDuct.ArrInlineCrackInfo IsNot Nothing Then
                    ' Here k still holds 0, so the first inline entry is read.
                    If objDuct.ArrInlineCrackInfo.Count > 0 Then tempinline = objDuct.ArrInlineCrackInfo(k)
                    If objDuct.ArrDiffOnMain IsNot Nothing Then
                        Dim tempDiff As New DiffuserVO
                        For j = 0 To objDuct.ArrDiffOnMain.Count - 1
                            tempDiff = objDuct.ArrDiffOnMain(j)
                            Dim IcX As Double
                            Dim IcZ As Double
                            Dim IcWIDTH As Double
                            Dim IcLENGTH As Double

                            Dim DifMX As Double
                            Dim DifMLEN As Double
                            Dim DifMWIDTH As Double

                            IcX = Math.Round(returntofeetindex(tempinline.StartX, tempinline.UnitX), 3)
                            IcZ = Math.Round(returntofeetindex(tempinline.StartZ, tempinline.UnitZ), 3)
                            IcWIDTH = Math.Round(IcZ + returntofeetindex(tempinline.Width, tempinline.WUnit), 3)
                            IcLENGTH = Math.Round(IcX + returntofeetindex(tempinline.Length, tempinline.LUnit), 3)

                            DifMX = Math.Round(returntofeetindex(tempDiff.StartX, tempDiff.XUnit) + returntofeetindex(objDuct.StartX, objDuct.StartXUnit), 3)
                            DifMLEN = Math.Round(returntofeetindex(tempDiff.Length, tempDiff.LenUnit), 3)
                            DifMWIDTH = Math.Round(returntofeetindex(tempDiff.Width, tempDiff.WidUnit), 3)
                            If cmbMainDir.SelectedItem = "X" Then DifMWIDTH = DifMLEN
                            '## Diffuser Overlapping
                            For i As Integer = j + 1 To objDuct.ArrDiffOnMain.Count - 1
                                Dim td As New DiffuserVO
                                td = objDuct.ArrDiffOnMain(i)
                                Dim DiffX As Double = Math.Round(returntofeetindex(td.StartX, td.XUnit) + returntofeetindex(objDuct.StartX, objDuct.StartXUnit), 3)
                                Dim DiffW As Double = Math.Round(returntofeetindex(td.Width, td.WidUnit), 3)
                                If cmbMainDir.SelectedItem = "X" Then DiffW = Math.Round(returntofeetindex(td.Length, td.LenUnit), 3)

                                ' Example for an X duct: diffuser A at 3 with Length 2 spans 3 to
                                ' 5, and B at 4.5 with Length 1 spans 4.5 to 5.5. Those bounds go
                                ' to DiffIntersect, and a True result rejects.
                                If (DiffIntersect(DifMX, DifMX + DifMWIDTH, DiffX, DiffX + DiffW)) Then
                                    MsgBox("Diffuser overlapping", MsgBoxStyle.Information, "CoolSim")
                                    CheckForMainDuctDiffuser = False
                                    Exit Function
                                End If
                            Next
                        Next
                    End If
                End If
            End If
        End If
    End Function

#End Region

End Class
