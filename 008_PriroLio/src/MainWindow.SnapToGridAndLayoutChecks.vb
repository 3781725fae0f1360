' Helpers behind the main window's layout editing. They convert lengths between the foot values
' used internally and several display units, snap coordinates onto fixed inch or millimetre grids,
' and test placements against the room bounds and against each other. They also compare CRAC
' dialog values with the stored crackObject(Crac_id) to detect edits, and decide whether a
' simulation may start from object counts and cooling totals. The remaining methods load room and
' CRAC defaults from a chosen folder and build field-by-field copies of the rack data for saving.
' Most of them read module-level state such as objRoom, crackObject, ldUnit, OFF_X/OFF_Z and
' convertGraphLength rather than taking it as parameters.
Imports Welvoro
Imports Welvoro.Comm
Imports PriroLio.GraphicObjects
Imports System.Math
Imports System.Windows.Forms
Imports System.IO.StreamReader
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports Welvoro.CoolSim
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True when a box given by start/end coordinates leaves the room. Start values are
    ''' only checked against zero, and end values only against the room extents. Note the axis
    ''' pairing: x ends are compared with RoomLength, z ends with RoomWidth and y ends with
    ''' RoomHeight.
    ''' </summary>
    Function checkOutOfRoom(ByVal sx1 As Integer, ByVal ex1 As Integer, ByVal sy1 As Integer, ByVal ey1 As Integer, ByVal sz1 As Integer, ByVal ez1 As Integer) As Boolean
        Dim tempLen As Double
        Dim tempWid As Double
        Dim tempHgt As Double
        Dim tls As String = ""
        Dim tws As String = ""
        Dim ths As String = ""
        tempLen = objRoom.RoomLength
        tempWid = objRoom.RoomWidth
        tempHgt = objRoom.RoomHeight
        tls = objRoom.RoomLUnit
        tws = objRoom.RoomWUnit
        ths = objRoom.RoomHUnit
        ' Each room dimension is passed through returnToFeet together with its own unit string, so
        ' the three limits can carry different units before the comparison.
        tempLen = returnToFeet(tempLen, tls)
        tempWid = returnToFeet(tempWid, tws)
        tempHgt = returnToFeet(tempHgt, ths)
        ' A box that ends exactly on a wall counts as inside. For example, with a 20-unit length,
        ' ex1 = 20 gives False and ex1 = 21 gives True.
        If (sx1 < 0 Or sy1 < 0 Or sz1 < 0 Or ex1 > tempLen Or ez1 > tempWid Or ey1 > tempHgt) Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Converts a value in the unit chosen by index to feet. The indices are 0 feet, 1 inches, 2
    ''' metres, 3 centimetres, 4 millimetres, and 5 a count scaled by RackBuilderForm.Usize. For
    ''' example, 36 with id 1 gives 3. An id outside 0–5 matches no case and returns 0.
    ''' </summary>
    Function returntofeetindex(ByVal val As Double, ByVal id As Integer) As Double
        Dim tempVal As Double
        Select Case id
            Case 0
                tempVal = val
            Case 1
                tempVal = val / 12
            Case 2
                tempVal = val / 0.3048
            Case 3
                tempVal = val / 30.48
            Case 4
                tempVal = val / 304.8
            Case 5
                ' The count is multiplied by Usize and then divided by 12. For example, a Usize of
                ' 1.75 turns 4 into 7 / 12, about 0.583.
                val = val * RackBuilderForm.Usize / 12
                tempVal = val
        End Select
        Return tempVal
    End Function


    ''' <summary>
    ''' Exponential pressure model starting from 101325 at h = 0. The result is rounded to one
    ''' decimal, so h = 0 returns 101325.0, and the value falls as h grows.
    ''' </summary>
    Function computetheOperatingPressure(ByVal h As Double) As Double
        Dim P As Double
        P = 101325 * Math.E ^ (-1 * (9.8 * h) / (82756.68))
        Return Math.Round(P, 1)
    End Function

    ''' <summary>
    ''' Maps 1–12 to a three-letter English month abbreviation. Any other id leaves tmp unassigned,
    ''' so the function returns Nothing.
    ''' </summary>
    Function returnToMonth(ByVal id As Integer) As String
        Dim tmp As String
        Select Case id
            Case 1
                tmp = "Jan"
            Case 2
                tmp = "Feb"
            Case 3
                tmp = "Mar"
            Case 4
                tmp = "Apr"
            Case 5
                tmp = "May"
            Case 6
                tmp = "Jun"
            Case 7
                tmp = "Jul"
            Case 8
                tmp = "Aug"
            Case 9
                tmp = "Sep"
            Case 10
                tmp = "Oct"
            Case 11
                tmp = "Nov"
            Case 12
                tmp = "Dec"
        End Select
        Return tmp
    End Function

    ''' <summary>
    ''' Builds the rack list written on save. It returns one Object array per ArrAllRackInfo entry,
    ''' each holding fresh RackBuilderVO copies with fresh ServerVO copies. Saved objects therefore
    ''' do not share ArrayList or ServerVO instances with the live rack data.
    ''' </summary>
    Function RackSaveAs() As ArrayList
        Try
            Dim i As Integer = 0
            Dim str() As Object
            Dim j As Integer = 0
            Dim arrRack As New ArrayList
            For i = 0 To ArrAllRackInfo.Count - 1

                Dim tempRack As New RackBuilderVO
                ' Each ArrAllRackInfo entry is itself an Object array of RackBuilderVO. Only its
                ' first element is tested for Nothing before the whole array is copied.
                tempRack = CType(CType(ArrAllRackInfo(i), Object())(0), RackBuilderVO)
                If Not tempRack Is Nothing Then
                    Dim rackInfo As Object() = CType(ArrAllRackInfo(i), Object())
                    ' ReDim allocates a new array on every outer pass, so each entry added to
                    ' arrRack is a separate array sized to that rack group.
                    ReDim str(System.Linq.Enumerable.Count(rackInfo) - 1)
                    For j = 0 To System.Linq.Enumerable.Count(rackInfo) - 1

                        tempRack = New RackBuilderVO
                        Dim tempRack1 As New RackBuilderVO
                        tempRack = CType(rackInfo(j), RackBuilderVO)
                        Dim i1 As Integer = 0
                        Dim serArr As New ArrayList
                        ' Servers are copied member by member into new ServerVO objects. A
                        ' ServerVO member not listed here would be missing from the saved copy.
                        For i1 = 0 To tempRack.ArrServerInfo.Count - 1

                            Dim tempservers As New ServerVO
                            Dim tempservers1 As New ServerVO
                            tempservers = CType(tempRack.ArrServerInfo(i1), ServerVO)
                            tempservers1.EndLocation = tempservers.EndLocation
                            tempservers1.FlowRate = tempservers.FlowRate
                            tempservers1.FlowRateUnit = tempservers.FlowRateUnit
                            tempservers1.HeatLoad = tempservers.HeatLoad
                            tempservers1.HeatLoadUnit = tempservers.HeatLoadUnit
                            tempservers1.DeratedHeatLoad = tempservers.DeratedHeatLoad
                            tempservers1.DeratedPerc = tempservers.DeratedPerc
                            tempservers1.LastBlockFlag = tempservers.LastBlockFlag
                            tempservers1.Make = tempservers.Make
                            tempservers1.Model = tempservers.Model
                            tempservers1.Name = tempservers.Name
                            tempservers1.Size = tempservers.Size
                            tempservers1.StartLocation = tempservers.StartLocation
                            tempservers1.TempRise = tempservers.TempRise
                            tempservers1.TempRiseUnit = tempservers.TempRiseUnit
                            tempservers1.ThermalSpec = tempservers.ThermalSpec
                            tempservers1.Type = tempservers.Type
                            tempservers1.x = tempservers.x
                            tempservers1.y1 = tempservers.y1
                            tempservers1.y2 = tempservers.y2
                            tempservers1.z = tempservers.z



                            serArr.Add(tempservers1)
                        Next
                        ' The copied rack receives the new server list, not
                        ' tempRack.ArrServerInfo. Its scalar fields are then copied one by one.
                        tempRack1.ArrServerInfo = serArr
                        tempRack1.FlowRate = tempRack.FlowRate
                        tempRack1.FlowRateUnit = tempRack.FlowRateUnit
                        tempRack1.HeatLoad = tempRack.HeatLoad
                        tempRack1.HeatLoadUnit = tempRack.HeatLoadUnit
                        tempRack1.IndividualFlag = tempRack.IndividualFlag
                        tempRack1.IndvRackNames = tempRack.IndvRackNames
                        tempRack1.NoOfRacks = tempRack.NoOfRacks
                        tempRack1.RackHeight = tempRack.RackHeight
                        tempRack1.RackLength = tempRack.RackLength
                        tempRack1.RackUnitName = tempRack.RackUnitName
                        tempRack1.RackWidth = tempRack.RackWidth
                        tempRack1.SizeOfRack = tempRack.SizeOfRack
                        tempRack1.TempRise = tempRack.TempRise
                        tempRack1.TempRiseUnit = tempRack.TempRiseUnit
                        tempRack1.ThermalSpec = tempRack.ThermalSpec
                        tempRack1.ThermalSpeciFlag = tempRack.ThermalSpeciFlag	'Added for SrvPwr36
                        tempRack1.TotServers = tempRack.TotServers
                        tempRack1.TotSizeofRack = tempRack.TotSizeofRack
                        tempRack1.RackHeatLoadUnit = tempRack.RackHeatLoadUnit
                        tempRack1.RackFlowRateUnit = tempRack.RackFlowRateUnit
                        tempRack1.RackRowHeatLoadUnit = tempRack.RackRowHeatLoadUnit
                        tempRack1.RackRowFlowRateUnit = tempRack.RackRowFlowRateUnit
                        str(j) = tempRack1

                    Next
                End If
                ' The array is added even when the first element was Nothing. In that case the
                ' loop above did not run, and str keeps whatever it held from the previous pass.
                arrRack.Add(str)
            Next

            Return arrRack
        Catch ex As Exception
            ' After an exception the message is shown and execution falls off the end of the
            ' function, so the caller receives Nothing instead of a list.
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when the layout has the object kinds the chosen floor type needs, and 1 otherwise.
    ''' A raised floor needs racks, CRACs and tiles; a non-raised floor needs racks and CRACs.
    ''' Either type also needs grilles when objRoom.Retplenum is set.
    ''' </summary>
    Function CheckforNoObject() As Integer
        Dim row As Integer
        Dim rCount As Integer
        Dim tCount As Integer
        Dim cCount As Integer
        Dim gCount As Integer
        Dim flag As Integer
        ' The loops run from 0 up to and including each *_count, counting objects whose flag is
        ' True. The flag value set inside a loop is overwritten by the floor-type checks below.
        For row = 0 To rack_count
            If rackObject(row).flag = False Then
                flag = 1
            Else
                flag = 0
                rCount = rCount + 1
            End If
        Next

        For row = 0 To crack_count
            If crackObject(row).flag = False Then
                flag = 1
            Else
                flag = 0
                cCount = cCount + 1
            End If
        Next


        For row = 0 To tile_count
            If tileobject(row).flag = False Then
                flag = 1
            Else
                flag = 0
                tCount = tCount + 1
            End If
        Next

        ' Grilles are counted only when the room has a return plenum. Otherwise gCount stays 0,
        ' and no check below reads it.
        If (objRoom.Retplenum = True) Then
            For row = 0 To gril_count
                If (grilobject(row).flag = False) Then
                    flag = 1
                Else
                    flag = 0
                    gCount = gCount + 1
                End If
            Next
        End If

        ' If neither radio button is checked, flag keeps the value from the last object visited in
        ' the loops: 0 if that object's flag was True. If both were checked, the non-raised result
        ' would win because it is evaluated last.
        If (raisedFloor.Checked = True) Then
            If (objRoom.Retplenum = False) Then
                If (rCount >= 1 And cCount >= 1 And tCount >= 1) Then
                    flag = 0
                Else
                    flag = 1
                End If
            Else
                If (rCount >= 1 And cCount >= 1 And tCount >= 1 And gCount >= 1) Then
                    flag = 0
                Else
                    flag = 1
                End If
            End If
        End If

        ' For example, a non-raised floor with a return plenum, 2 racks, 1 CRAC and no grille
        ' gives gCount = 0 and returns 1.
        If (nonRaisedFloor.Checked = True) Then
            If (objRoom.Retplenum = True) Then
                If (rCount >= 1 And cCount >= 1 And gCount >= 1) Then
                    flag = 0
                Else
                    flag = 1
                End If
            Else
                If (rCount >= 1 And cCount >= 1) Then
                    flag = 0
                Else
                    flag = 1
                End If

            End If

        End If

        ' Callers receive 0 for complete and 1 for incomplete, not a Boolean.
        Return flag
    End Function

    ''' <summary>
    ''' Decides whether the simulation should start. It compares the cooling capacity and supply
    ''' airflow left by the assessment routines with the heat load and rack demand. When either
    ''' falls short, the user is warned and asked to confirm. True means run, False means do not.
    ''' </summary>
    Function checktheValidity() As Boolean
        Dim flag As Boolean
        Dim result As String
        Dim count As Integer
        Dim enter As String
        Dim answer As Integer
        count = 0
        enter = vbCrLf

        ' Single-run path: one assessment, then a warning naming only the checks that failed. If
        ' nothing failed, True is returned without a prompt.
        If ParaSimFlag = 0 Then

            ' cool_crac, heat_total, cfm_sup and cfm_rack are read right after this call, so the
            ' call has to come before the comparisons.
            assessthereport(1)
            If (Math.Round(cool_crac, 1) < heat_total) Then
                result = "Supply air cooling capacity is not enough to provide adequate cooling to all the servers."
                result &= enter
                count = -1
            End If
            ' result starts as Nothing, so when only this check fails the message opens with a
            ' blank line.
            If (cfm_sup < cfm_rack) Then
                result &= enter
                result &= "Supply airflow rate is lower than the demand airflow rate from racks. " & enter
                count = -1
            End If

            result &= enter
            result &= "Please see the CoolSim datacenter assessment report for details."
            result &= enter
            result &= enter

            result &= "Do you want to run the simulation?"
            ' count is only ever set to -1 by a failed check, so it serves as a did-anything-fail
            ' marker.
            If (count = -1) Then
                answer = MsgBox(result, MsgBoxStyle.YesNo, "CoolSim: WARNING")
                If (answer = MsgBoxResult.Yes) Then
                    flag = True
                Else
                    flag = False
                End If
            Else
                flag = True
            End If
        Else

            Dim trial As Integer
            Dim trialno As String = ""
            Dim trialflag As Integer = 0

            ' With an empty ArrAllParaSim nothing happens, and flag keeps its default False, so
            ' the simulation is refused without any message.
            If (ArrAllParaSim.Count > 0) Then

                assessthereport(1)
                count = 0
                If (Math.Round(cool_crac, 1) < heat_total) Then
                    count = -1
                End If
                If (cfm_sup < cfm_rack) Then
                    count = -1
                End If

                ' If the base case fails, it is reported as Trial0 and the per-trial assessments
                ' are skipped entirely.
                If (count = -1) Then
                    trialflag = 1
                    trialno = "Trial0"
                End If

                ' Each trial is assessed in turn. The same four module fields are reused, so each
                ' comparison sees only the values from that trial's assessment.
                If (trialflag = 0) Then
                    For trial = 0 To ArrAllParaSim.Count - 1

                        assessthereportforParaSim(trial)
                        count = 0
                        If (Math.Round(cool_crac, 1) < heat_total) Then
                            count = -1
                        End If
                        If (cfm_sup < cfm_rack) Then
                            count = -1
                        End If

                        If (count = -1) Then
                            ' Failing trials are numbered from 1. For example, failures at indices
                            ' 0 and 2 build "Trial1,Trial3,".
                            trialno = trialno & "Trial" & trial + 1 & ","
                        End If
                    Next
                End If
                ' For a paralleled run, the message always contains both shortage sentences,
                ' whichever check actually failed.
                If (trialno <> "") Then
                    If (trialflag = 0) Then
                        ' Drops the trailing comma, so "Trial1,Trial3," becomes "Trial1,Trial3".
                        ' The trial list is prefixed only when the base case passed; a Trial0
                        ' failure shows no list.
                        trialno = trialno.Substring(0, trialno.Length - 1)
                        result = "For CRAC failure analysis " & trialno
                        result &= enter
                    End If
                    result &= "Supply air cooling capacity is not enough to provide adequate cooling to all the servers."
                    result &= enter
                    result &= "Supply airflow rate is lower than the demand airflow rate from racks. " & enter
                    result &= enter
                    result &= "Please see the CoolSim datacenter assessment report for details."
                    result &= enter

                    result &= "Do you want to run the simulation?"
                    answer = MsgBox(result, MsgBoxStyle.YesNo, "CoolSim: WARNING")
                    If (answer = MsgBoxResult.Yes) Then

                        flag = True
                    Else
                        flag = False
                    End If

                Else
                    flag = True
                End If
            Else

            End If

        End If
        ' All answers other than Yes, and the empty-list case, return False.
        Return flag

    End Function

    ''' <summary>
    ''' Builds a filled yellow marker of type GRID named dmblock, centred on (x, y), whose size
    ''' stays constant on screen whatever the zoom.
    ''' </summary>
    Function drawCircle(ByVal x As Double, ByVal y As Double) As GraphicObject
        Dim ellGraphic As New EllipseGraphic(x, y, 10, 10)
        ' Dividing the nominal 10 by the zoom keeps the on-screen size fixed. At Zoom 2 the width
        ' becomes 5, and the height copies it.
        ellGraphic.Width = ellGraphic.Width / DesignSurface1.Zoom
        ellGraphic.Height = ellGraphic.Width
        ' The constructor placed the corner at (x, y). Shifting by half the scaled size centres
        ' the marker, so with width 5 X becomes x - 2.5.
        ellGraphic.X = x - ellGraphic.Width / 2
        ellGraphic.Y = y - ellGraphic.Height / 2
        ellGraphic.LineColor = Color.Yellow
        ellGraphic.LineWidth = line_width / 5
        ellGraphic.Type = "GRID"
        ellGraphic.Name = "dmblock"
        '== make block occupied ==
        ellGraphic.Fill = True
        ellGraphic.FillColor = Color.Yellow
        Return ellGraphic
    End Function
    ''' <summary>
    ''' Multiplies by 12 and divides back, so it returns x apart from floating-point rounding. The
    ''' type argument is not read.
    ''' </summary>
    Function snapToGrid(ByVal x As Double, ByVal type As Integer) As Double
        x = x * 12

        Return x / 12

    End Function


    ''' <summary>
    ''' Snaps a foot value to the nearest grid step and returns feet rounded to 4 decimals. id 0
    ''' uses an inch grid and id 1 a 75 mm grid. Any other id matches no case and returns 0.
    ''' </summary>
    Function snapToGrid_New(ByVal x As Double, ByVal id As Integer, ByVal id2 As Integer) As Double
        Select Case id
            Case 0
                If id2 = 0 Then
                    x = x
                Else
                    x = x
                End If
                ' Converts feet to inches so the step can be expressed in inches. For example, 1.3
                ' ft becomes 15.6 in.
                x = x * 12
                Dim tmp As Double = 3
                ' The step is 3 inches unless ldUnit is 2, 3 or 4, in which case 1.9685 inches is
                ' used instead.
                If ldUnit = 2 Or ldUnit = 3 Or ldUnit = 4 Then
                    tmp = 1.9685
                End If
                ' Rounds to the nearest multiple, with exact halves going up. For example, 15.6
                ' Mod 3 = 0.6 < 1.5 gives 15 in, or 1.25 ft, while 16.5 would go up to 18. Mod
                ' keeps the dividend's sign, so a negative remainder is always below half and
                ' negatives move toward zero.
                If x Mod tmp < tmp / 2 Then
                    x = x - (x Mod tmp)
                Else
                    x = (x - (x Mod tmp)) + tmp
                End If
                x = x / 12


                If id2 = 0 Then
                    x = x
                Else
                    x = x
                End If
                snapToGrid_New = Math.Round(x, 4)
            Case 1
                If id2 = 0 Then
                    x = x
                Else
                    x = x
                End If

                ' Feet to millimetres, rounded to 4 places so float noise does not disturb the Mod
                ' test. For example, 1 ft gives 304.8 mm.
                x = Math.Round(x * 304.8, 4)

                Dim tmp As Double = 75
                If x Mod tmp < tmp / 2 Then
                    x = x - (x Mod tmp)
                Else
                    x = (x - (x Mod tmp)) + tmp
                End If

                ' Continuing the example, 304.8 Mod 75 = 4.8 snaps down to 300 mm, which returns
                ' 0.9843 ft after the final rounding.
                x = x / 304.8

                If id2 = 0 Then
                    x = x
                Else
                    x = x
                End If


                snapToGrid_New = Math.Round(x, 4)

        End Select

    End Function

    ''' <summary>
    ''' Same snapping as snapToGrid_New, but the inch grid is fixed at 6 inches whatever ldUnit is,
    ''' while id 1 still uses 75 mm. An id other than 0 or 1 returns 0.
    ''' </summary>
    Function snapToGrid_ForCableTray(ByVal x As Double, ByVal id As Integer, ByVal id2 As Integer) As Double
        Dim s As Double
        s = x
        Select Case id
            Case 0
                If id2 = 0 Then
                    x = x
                Else
                    x = x
                End If
                x = x * 12
                ' For example, 1.3 ft is 15.6 in, and 15.6 Mod 6 = 3.6 is not below 3. The value
                ' goes up to 18 in, returning 1.5 ft.
                Dim tmp As Double = 6
                If x Mod tmp < tmp / 2 Then
                    x = x - (x Mod tmp)
                Else
                    x = (x - (x Mod tmp)) + tmp
                End If
                x = x / 12


                If id2 = 0 Then
                    x = x
                Else
                    x = x
                End If
                snapToGrid_ForCableTray = Math.Round(x, 4)
            Case 1
                If id2 = 0 Then
                    x = x
                Else
                    x = x
                End If

                ' The metric branch is identical to the one in snapToGrid_New, so cable trays
                ' share the 75 mm grid with other objects.
                x = Math.Round(x * 304.8, 4)

                Dim tmp As Double = 75
                If x Mod tmp < tmp / 2 Then
                    x = x - (x Mod tmp)
                Else
                    x = (x - (x Mod tmp)) + tmp
                End If

                x = x / 304.8

                If id2 = 0 Then
                    x = x
                Else
                    x = x
                End If


                snapToGrid_ForCableTray = Math.Round(x, 4)

        End Select

    End Function



    ''' <summary>
    ''' Snaps relative to the layout origin rather than to zero. The origin offset (OFF_X when id2
    ''' is 0, OFF_Z otherwise, divided by convertGraphLength) is removed, the value is snapped as in
    ''' snapToGrid_New, and the offset is added back.
    ''' </summary>
    Function snapToGrid_NewFromOffset(ByVal x As Double, ByVal id As Integer, ByVal id2 As Integer) As Double
        Select Case id
            Case 0
                If id2 = 0 Then
                    ' For example, with an offset of 0.5 ft, x = 1.8 ft becomes 1.3 ft and snaps
                    ' to 1.25 ft on the 3-inch grid.
                    x -= OFF_X / convertGraphLength
                Else
                    x -= OFF_Z / convertGraphLength
                End If

                x = x * 12
                Dim tmp As Double = 3
                If ldUnit = 2 Or ldUnit = 3 Or ldUnit = 4 Then
                    tmp = 1.9685
                End If
                If x Mod tmp < tmp / 2 Then
                    x = x - (x Mod tmp)
                Else
                    x = (x - (x Mod tmp)) + tmp
                End If

                ' The snapped value is still relative to the offset here. Returning without the
                ' addition below would shift every object by the origin offset.
                x = x / 12

                ' Continuing the example, 1.25 + 0.5 returns 1.75 ft. Grid lines therefore fall at
                ' the offset plus multiples of the step.
                If id2 = 0 Then
                    x += OFF_X / convertGraphLength
                Else
                    x += OFF_Z / convertGraphLength
                End If
                snapToGrid_NewFromOffset = Math.Round(x, 4)
            Case 1
                If id2 = 0 Then
                    x -= OFF_X / convertGraphLength
                Else
                    x -= OFF_Z / convertGraphLength
                End If
                x = Math.Round(x * 304.8, 4)

                Dim tmp As Double = 75
                If x Mod tmp < tmp / 2 Then
                    x = x - (x Mod tmp)
                Else
                    x = (x - (x Mod tmp)) + tmp
                End If

                x = x / 304.8

                If id2 = 0 Then
                    x += OFF_X / convertGraphLength
                Else
                    x += OFF_Z / convertGraphLength
                End If
                snapToGrid_NewFromOffset = Math.Round(x, 4)

        End Select

    End Function

    ''' <summary>
    ''' Returns the room length unchanged. The type argument is not read.
    ''' </summary>
    Function snapTheRoom(ByVal len As Double, ByVal type As Integer) As Double
        snapTheRoom = len
    End Function

    ''' <summary>
    ''' Tests whether two axis-aligned rectangles in the x–z plane overlap, with the start values
    ''' taken as the lower edges. Rectangles that only share an edge do not intersect: [0,2] and
    ''' [2,4] in x give sx2 &gt;= ex1, so the result is False.
    ''' </summary>
    Function intersectionCheckForBaffle(ByVal sx1 As Double, ByVal ex1 As Double, ByVal sz1 As Double, ByVal ez1 As Double, ByVal sx2 As Double, ByVal ex2 As Double, ByVal sz2 As Double, ByVal ez2 As Double) As Boolean
        If ((sx1 >= ex2) Or (sx2 >= ex1) Or (sz1 >= ez2) Or (sz2 >= ez1)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reports whether the CRAC dialog values differ from the stored crackObject(Crac_id),
    ''' returning True at the first difference found. Doubles are compared with a 0.00001 tolerance,
    ''' while unit indices and counts must match exactly. Stored length and width are scaled by 12 /
    ''' convertGraphLength before they are compared with crlen and crwid.
    ''' </summary>
    Function checkinoutdiff() As Boolean
        '' below condition is added to avoid comparing difference between the two crackObjects when len and wid are the same 

        If ((Math.Abs(crlen - crackObject(Crac_id).Len * 12 / convertGraphLength)) > 0.00001) Then
            Return True
        ElseIf (Math.Abs(crwid - crackObject(Crac_id).Wid * 12 / convertGraphLength) > 0.00001) Then
            Return True
        ElseIf (inlet_num <> crackObject(Crac_id).inl.num) Then
            Return True
        ElseIf (outlet_num <> crackObject(Crac_id).out.num) Then
            Return True
        End If
        Dim c As Integer
        ' Counts were already compared above, so both inlet arrays are indexed over the same num.
        ' In this loop and the outlet loop, a difference in an offset or its unit at any index
        ' returns True.
        For c = 0 To crackObject(Crac_id).inl.num - 1
            If (Math.Abs(inlet_offx(c) - crackObject(Crac_id).inl.offx(c)) > 0.00001) Then
                Return True
            ElseIf (inlet_offxu(c) <> crackObject(Crac_id).inl.offxu(c)) Then
                Return True

            ElseIf (Math.Abs(inlet_offz(c) - crackObject(Crac_id).inl.offz(c)) > 0.00001) Then
                Return True
            ElseIf (inlet_offzu(c) <> crackObject(Crac_id).inl.offzu(c)) Then
                Return True
            End If

        Next
        For c = 0 To crackObject(Crac_id).out.num - 1
            If (Math.Abs(outlet_offx(c) - crackObject(Crac_id).out.offx(c)) > 0.00001) Then
                Return True

            ElseIf (outlet_offxu(c) <> crackObject(Crac_id).out.offxu(c)) Then
                Return True
            ElseIf (Math.Abs(outlet_offz(c) - crackObject(Crac_id).out.offz(c)) > 0.00001) Then
                Return True
            ElseIf (outlet_offzu(c) <> crackObject(Crac_id).out.offzu(c)) Then
                Return True
            End If

        Next

        ' Opening sizes and their units are compared last. A change only in inlet or outlet size
        ' or unit is still detected even when every offset matches.
        If (Math.Abs(inlet_len - crackObject(Crac_id).inl.len) > 0.00001) Then
            Return True
        ElseIf (Math.Abs(inlet_wid - crackObject(Crac_id).inl.wid) > 0.00001) Then
            Return True
        ElseIf (inlet_lunit <> crackObject(Crac_id).inl.lunit) Then
            Return True
        ElseIf (inlet_wunit <> crackObject(Crac_id).inl.wunit) Then
            Return True
        ElseIf (Math.Abs(outlet_len - crackObject(Crac_id).out.len) > 0.00001) Then
            Return True
        ElseIf (Math.Abs(outlet_wid - crackObject(Crac_id).out.wid) > 0.00001) Then
            Return True
        ElseIf (outlet_lunit <> crackObject(Crac_id).out.lunit) Then
            Return True
        ElseIf (outlet_wunit <> crackObject(Crac_id).out.wunit) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Converts a foot value into the unit chosen by index, as the inverse of returntofeetindex
    ''' with the same indices. For example, 1 ft with id 4 gives 304.8, and 2 ft with id 1 gives 24.
    ''' An unknown id only rounds the value.
    ''' </summary>
    Function returnUsingUnit(ByVal val As Double, ByVal id As Integer) As Double
        Select Case id
            Case 0
                val = 1 * val
                val = Math.Round(val, 4)
            Case 1
                val = 12 * val
                val = Math.Round(val, 4)
            Case 2
                val = 0.3048 * val

            Case 3
                val = 30.48 * val

            Case 4
                val = 304.8 * val

            ' Feet become inches and are then divided by Usize and rounded to a whole count. For
            ' example, with Usize 1.75, 0.583 ft gives 7.0 / 1.75, so 4.
            Case 5
                val = val * 12
                val = Math.Round(val / RackBuilderForm.Usize, 0)

        End Select
        Return Math.Round(val, 4)
    End Function

    ''' <summary>
    ''' Lets the user pick a folder ending in "Defaults" and copies its Room.def and CRAC.def into a
    ''' Defaults folder under the current directory. It then fills the room and CRAC input controls
    ''' from those copies. The files are read strictly line by line, so their line order must match
    ''' the reads below exactly.
    ''' </summary>
    Function ShowBdialog() As Boolean
        Dim defFilePath As String
        ' A fixed "." decimal separator makes the numbers in the .def files parse the same way
        ' under any regional settings.
        Dim nfi As New System.Globalization.NumberFormatInfo()
        nfi.NumberDecimalSeparator = "."
        With FolderBrowserDialog1
            .SelectedPath = IO.Directory.GetCurrentDirectory().ToString()
            If (.ShowDialog() = DialogResult.OK) Then
                Dim selectedFolder As String = .SelectedPath
                Dim dirs As String
                dirs = selectedFolder
                ' Keeps the text from the last capital D onward. For example, "C:\Work\Defaults"
                ' gives "Defaults". The comparison is case-sensitive, so "defaults" fails, and
                ' "C:\Defaults\Data" yields "Data".
                If dirs.LastIndexOf("D") >= 0 Then
                    dirs = dirs.Remove(0, dirs.LastIndexOf("D"))
                End If

                ' The copies go to the current directory, not to the selected folder. File.Copy
                ' without an overwrite flag throws if Room.def or CRAC.def already exists there.
                If (dirs = "Defaults") Then
                    IO.Directory.CreateDirectory(IO.Directory.GetCurrentDirectory().ToString() & "\Defaults")

                    Dim tempdira As String
                    tempdira = System.IO.Directory.GetCurrentDirectory() & "\Defaults"
                    File.Copy(selectedFolder & "\Room.def", tempdira & "\Room.def")
                    File.Copy(selectedFolder & "\CRAC.def", tempdira & "\CRAC.def")

                    defFilePath = tempdira & "\Room.def"
                    If IO.File.Exists(defFilePath) = True Then

                        Dim objReader As New System.IO.StreamReader(defFilePath)

                        ' The first 8 lines of Room.def are skipped as a header before the values
                        ' are read.
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()

                        ' Room fields follow in this order: name, length, width, height, plenum
                        ' thickness, four unit indices, then an ARGB colour as an integer.
                        roomName.Text = objReader.ReadLine()
                        roomLength.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        roomWidth.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        roomHeight.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        roomplenThick.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        ' The line text is assigned to SelectedIndex as a string and converted
                        ' implicitly, so the line must hold an integer within the combo box's item
                        ' range.
                        roomlenUnit.SelectedIndex = objReader.ReadLine()
                        roomwidUnit.SelectedIndex = (objReader.ReadLine())
                        roomhghUnit.SelectedIndex = (objReader.ReadLine())
                        roomptUnit.SelectedIndex = (objReader.ReadLine())
                        createroomColor.BackColor = Color.FromArgb(CInt(objReader.ReadLine()))

                        objReader.Close()

                    End If
                    defFilePath = tempdira & "\CRAC.def"
                    If IO.File.Exists(defFilePath) = True Then

                        Dim objReader As New System.IO.StreamReader(defFilePath)

                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()
                        objReader.ReadLine()

                        ' A library-name line is present only for these exact version values. For
                        ' any other value it is not read, and every later CRAC field is taken from
                        ' the next line.
                        If (version = 1.005 Or version = 1.0052 Or version = 1.006 Or version = 1.009 Or version = 1.113) Then
                            libName = objReader.ReadLine()
                        End If

                        crackX.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        crackY.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        crackLength.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        crackWidth.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        crackHeight.Text = Convert.ToDouble(objReader.ReadLine(), nfi)


                        crackXUnit.SelectedIndex = (objReader.ReadLine())
                        CrackYUnit.SelectedIndex = (objReader.ReadLine())
                        crackLenUnit.SelectedIndex = (objReader.ReadLine())
                        crackWidUnit.SelectedIndex = (objReader.ReadLine())
                        crackHghUnit.SelectedIndex = (objReader.ReadLine())
                        crackStatus.SelectedIndex = (objReader.ReadLine())
                        VaneselectionBttn.CheckState = CType(CInt(objReader.ReadLine()), CheckState)
                        ' The vane lines exist only when the vane state was checked: a count n,
                        ' then n items, then the selected item. With the state unchecked, none of
                        ' these lines are read.
                        If (VaneselectionBttn.Checked = True) Then
                            curvedDirInput.Items.Clear()
                            Dim n As Integer
                            Dim i As Integer
                            ' n comes from the file. If it is 0, the list is cleared and stays
                            ' empty before the selected item line is read.
                            n = (objReader.ReadLine())
                            For i = 0 To n - 1
                                curvedDirInput.Items.Add((objReader.ReadLine()))
                            Next

                            curvedDirInput.SelectedItem = (objReader.ReadLine())
                        End If


                        crackaflowInput.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        crackaflowUnit.SelectedIndex = (objReader.ReadLine())
                        crackccSpecificInput.SelectedIndex = (objReader.ReadLine())

                        heatrejecInput.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        heatrejecUnit.SelectedIndex = (objReader.ReadLine())
                        temdropInput.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        tempdropUnit.SelectedIndex = (objReader.ReadLine())
                        supTempInput.Text = Convert.ToDouble(objReader.ReadLine(), nfi)
                        supTempUnit.SelectedIndex = (objReader.ReadLine())

                        ' The colour line is the last one read. Any line missing earlier in the
                        ' file shifts every value after it into the wrong control.
                        createCrackColor.BackColor = Color.FromArgb(CInt(objReader.ReadLine()))

                        objReader.Close()
                    End If
                Else
                    Dim res As Integer
                    res = MsgBox("The specified path is not correct. Do you want to specify the path again", MsgBoxStyle.OkCancel, "Load Defaults")
                    ' OK reopens the dialog. The function returns True
                    ' only on Cancel here; every other path ends with the default False.
                    If (res = MsgBoxResult.Ok) Then
                        ShowBdialog()
                    Else
                        Return True
                    End If
                End If

            End If
        End With
    End Function

    ''' <summary>
    ''' Reports whether the performance-curve settings in CracSpeciModule and the module fields
    ''' differ from crackObject(Crac_id).pCurve. It checks point count, method, flow rate and
    ''' temperature values with a 0.00001 tolerance, and unit indices exactly, before comparing the
    ''' curve points.
    ''' </summary>
    Function checkPerformDiff() As Boolean
        If (Not (CracSpeciModule.num = crackObject(Crac_id).pCurve.num)) Then
            Return True
        ElseIf (Not (CracSpeciModule.method = crackObject(Crac_id).pCurve.method)) Then
            Return True
        ElseIf (Math.Abs(flowRate - crackObject(Crac_id).pCurve.flowRate) > 0.00001) Then
            Return True
        ElseIf (flowRateUnit <> crackObject(Crac_id).pCurve.flowRateUnit) Then
            Return True
        ElseIf (Math.Abs(tstat - crackObject(Crac_id).pCurve.tstat) > 0.00001) Then
            Return True
        ElseIf (tstatu <> crackObject(Crac_id).pCurve.tstatu) Then
            Return True
        ElseIf (retu <> crackObject(Crac_id).pCurve.retu) Then
            Return True
        ElseIf (tempu <> crackObject(Crac_id).pCurve.tempu) Then
            Return True
        ElseIf (dropu <> crackObject(Crac_id).pCurve.dropu) Then
            Return True
        ElseIf (heatu <> crackObject(Crac_id).pCurve.heatu) Then
            Return True
        End If
        Dim c As Integer
        ' num was already checked equal to pCurve.num, so data1, data2 and the stored curve arrays
        ' are indexed over the same count. A difference at any point returns True.
        For c = 0 To CracSpeciModule.num - 1
            If (Math.Abs(data1(c) - crackObject(Crac_id).pCurve.data1(c)) > 0.00001) Then
                Return True
            End If
            If (Math.Abs(data2(c) - crackObject(Crac_id).pCurve.data2(c)) > 0.00001) Then
                Return True
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Converts x from unit id1 to unit id2, where the indices here are 0 feet, 1 inches, 2
    ''' centimetres and 3 millimetres. This differs from returntofeetindex, where 2 is metres. For
    ''' example, id1 = 1 and id2 = 3 turns 2 in into 50.8 mm. An unknown id in either position
    ''' returns x unchanged.
    ''' </summary>
    Function returnValUsingUnit(ByVal x As Double, ByVal id1 As Integer, ByVal id2 As Integer) As Double
        Select Case id2
            Case 0
                If (id1 = 0) Then
                    x = 1 * x

                ElseIf (id1 = 1) Then
                    x = 1 / 12 * x

                ElseIf (id1 = 2) Then
                    ' Factors are the reciprocals of 30.48 and 304.8, so 30.48 cm converts to 1
                    ' ft.
                    x = 0.03280839895013123 * x

                ElseIf (id1 = 3) Then
                    x = 0.0032808398950131233 * x

                End If

            Case 1

                If (id1 = 0) Then
                    x = 12 * x

                ElseIf (id1 = 1) Then
                    x = 1 * x

                ElseIf (id1 = 2) Then
                    x = 0.39370078740157477 * x

                ElseIf (id1 = 3) Then
                    x = 0.03937007874015748 * x

                End If

            Case 2

                If (id1 = 0) Then
                    x = 30.48 * x

                ElseIf (id1 = 1) Then
                    x = 2.54 * x

                ElseIf (id1 = 2) Then
                    x = 1 * x

                ElseIf (id1 = 3) Then
                    x = 0.1 * x

                End If

            Case 3
                If (id1 = 0) Then
                    x = 304.8 * x

                ElseIf (id1 = 1) Then
                    x = 25.400000000000002 * x

                ElseIf (id1 = 2) Then
                    x = 10 * x

                ElseIf (id1 = 3) Then
                    x = 1 * x

                End If

        End Select
        Return x
    End Function



    ''' <summary>
    ''' Power-law density curve: (44.33 - ht) / 42.2665 raised to 4.255, which gives about 1.225 at
    ''' ht = 0. At ht = 44.33 the base is zero, so the result is 0. Above that the base is negative,
    ''' and Math.Pow with this non-integer exponent returns NaN.
    ''' </summary>
    Function returnTheDensity(ByVal ht As Double) As Double
        Dim rho As Double

        rho = Math.Pow((44.33 - ht) / 42.2665, 4.255)
        Return rho


    End Function

    ''' <summary>
    ''' Converts a height to kilometres. Index 0 is metres (×0.001), 1 kilometres, 2 feet
    ''' (×0.0003048) and 3 miles (×1.609344). For example, 1000 with htu 2 gives 0.3048. Any other
    ''' index returns ht unchanged.
    ''' </summary>
    Function returntoKm(ByVal ht As Double, ByVal htu As Integer) As Double
        Select Case htu
            Case 0
                ht = 0.001 * ht
            Case 1
                ht = 1 * ht
            Case 2
                ht = 0.00030480000000000004 * ht
            Case 3
                ht = 1.609344 * ht

        End Select
        Return ht


    End Function


End Class
