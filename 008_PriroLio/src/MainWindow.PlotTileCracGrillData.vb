' Colours the tiles, CRAC units and ceiling grills of the plan drawing by a selected result and
' sets the legend range. Each routine turns a value into a fraction from 0 to 1, passes it to
' getColor and draws the shape with drawRec, using a running count as the shape index, then hands
' the range ends to puttilelabel or putthelabel. The "loc" routines take the range from the min
' and max text boxes and clamp values to it, while the "glob" routines derive the range from the
' data; plottileclipdata paints out-of-range tile strips white instead of clamping. All of them
' read shared form state: tileobject, crackObject and grilobject with their counts, the unit
' selectors frUnit, tmUnit and cpUnit, and the post-entity combo boxes.
Imports GraphicObjects.Symbols, GraphicObjects.GraphicsElements
Imports GraphicObjects, DrawArea, Configuration, System.Math, System.IO
Imports System.Data.OleDb
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its text supplies the unit shown in the grill legend captions; both grill routines call
    ''' disGrillFlowunit(frUnit) just before reading it.
    ''' </summary>
    Friend WithEvents minGrillunit As System.Windows.Forms.Label


    ''' <summary>
    ''' Colours each flagged tile as strips, one per flow value, against the range typed in mintile
    ''' and maxTile, clamping values outside it to the ends of the colour scale.
    ''' </summary>
    Public Function plottilelocdata()
        Dim tdata() As Double
        Dim upperBound, maxtemp, mintemp, width As Double
        Dim i, j, k As Integer
        mintemp = 10000
        maxtemp = -10000

        Dim x, y, length, breadth As Double '*****11 Jan 2013
        Dim count As Integer = 0
        ' CDbl raises an exception if the box holds text that is not a number. The bounds are
        ' taken in the display flow unit, so each tile flow below is converted into that unit
        ' before it is compared.
        mintemp = Math.Round(CDbl(Me.mintile.Text), 2)
        maxtemp = Math.Round(CDbl(Me.maxTile.Text), 2)
        upperBound = maxtemp
        ' upperBound keeps the upper bound and maxtemp becomes the span. Example: 20 to 50 gives a span
        ' of 30, and a flow of 35 maps to (35 - 20) / 30 = 0.5.
        If mintemp = maxtemp Then Else maxtemp = maxtemp - mintemp

        ' Only selection 0 (flow rate) computes values; for any other selection tdata keeps the
        ' zeros from ReDim and every strip is drawn with getColor(0).
        j = postEntityTile.SelectedIndex


        For i = 0 To tile_count - 1 '*****11 Jan 2013
            If tileobject(i).flag = True Then '*****11 Jan 2013
                ' A fresh zeroed array for each tile keeps the previous tile's values out of this
                ' one. ReDim gives num + 1 slots, of which 0 to num - 1 are used.
                ReDim tdata(tileobject(i).num)
                x = tileobject(i).tileGraphicobject.X
                y = tileobject(i).tileGraphicobject.Y
                length = tileobject(i).tileGraphicobject.Width
                breadth = tileobject(i).tileGraphicobject.Height
                ' align 0 splits the tile along X into num equal strips, any other value splits it
                ' along Y. Example: a tile 60 wide with num 3 gives strips 20 wide starting at X,
                ' X + 20 and X + 40.
                If tileobject(i).align = 0 Then
                    length = length / tileobject(i).num
                Else
                    breadth = breadth / tileobject(i).num
                End If

                For k = 0 To tileobject(i).num - 1
                    If j = 0 Then
                        ' The stored flow goes to SI through returnFlowtoSi with code 0 and then
                        ' into the unit picked by frUnit, matching the unit of the typed bounds.
                        Dim flowdata As Double = returnFlowUsingUnit(returnFlowtoSi(tileobject(i).flowdata(k), 0), frUnit)
                        ' The three tests give 0 below the range, 1 above it and the linear
                        ' fraction inside. Example: range 100 to 300 and flow 350 gives 1; flow
                        ' 150 gives 50 / 200 = 0.25.
                        If flowdata >= mintemp And flowdata <= upperBound Then
                            tdata(k) = (flowdata - mintemp) / (maxtemp)
                        End If
                        If flowdata < mintemp Then
                            tdata(k) = 0
                        End If
                        If flowdata > upperBound Then
                            tdata(k) = 1
                        End If

                        cracLbText.Text = "Flow Rate Through Tiles (" & minTileunit.Text & ")"
                        legtext.Text = "Flow Rate Through Tiles (" & minTileunit.Text & ")"
                    End If

                    ' count runs across all strips of all flagged tiles, so each strip gets its
                    ' own index in drawRec.
                    drawRec(x, y, length, breadth, getColor(tdata(k)), count, True, Color.Black, 2)
                    If tileobject(i).align = 0 Then
                        x = x + length
                    Else
                        y = y + breadth

                    End If
                    count += 1
                Next
            End If

        Next
        ' frUnit 0 rounds the legend ends to whole numbers, other units keep two decimals. This
        ' affects only the label; the colours above used the unrounded bounds.
        If frUnit = 0 Then
            mintemp = Math.Round(mintemp)
            upperBound = Math.Round(upperBound)
        Else
            mintemp = Math.Round(mintemp, 2)
            upperBound = Math.Round(upperBound, 2)

        End If
        puttilelabel(mintemp, upperBound)
    End Function


    ''' <summary>
    ''' Draws the tile strips like plottilelocdata, but a strip whose flow lies outside the typed
    ''' range is painted white rather than clamped to an end colour.
    ''' </summary>
    Public Function plottileclipdata()
        Dim tdata() As Double
        Dim upperBound, maxtemp, mintemp As Double
        Dim i, j, k As Integer


        mintemp = 10000
        maxtemp = -10000

        Dim x, y, length, breadth As Double '*****11 Jan 2013
        Dim count As Integer = 0
        ' These assignments convert the text implicitly and, unlike plottilelocdata, do not round
        ' the bounds to two places.
        mintemp = Me.mintile.Text
        maxtemp = Me.maxTile.Text
        upperBound = maxtemp
        If mintemp = maxtemp Then Else maxtemp = maxtemp - mintemp

        j = postEntityTile.SelectedIndex


        For i = 0 To tile_count - 1 '*****11 Jan 2013
            If tileobject(i).flag = True Then '*****11 Jan 2013
                ReDim tdata(tileobject(i).num)
                x = tileobject(i).tileGraphicobject.X
                y = tileobject(i).tileGraphicobject.Y
                length = tileobject(i).tileGraphicobject.Width
                breadth = tileobject(i).tileGraphicobject.Height
                If tileobject(i).align = 0 Then
                    length = length / tileobject(i).num
                Else
                    breadth = breadth / tileobject(i).num
                End If

                For k = 0 To tileobject(i).num - 1
                    If j = 0 Then
                        Dim flowdata As Double = returnFlowUsingUnit(returnFlowtoSi(tileobject(i).flowdata(k), 0), frUnit)
                        If flowdata >= mintemp And flowdata <= upperBound Then
                            tdata(k) = (flowdata - mintemp) / (maxtemp)
                        End If
                        If flowdata < mintemp Then
                            ' -1 marks a strip as out of range; it lies below every valid
                            ' fraction, which is never less than 0.
                            tdata(k) = -1
                        End If
                        If flowdata > upperBound Then
                            tdata(k) = -1
                        End If

                        cracLbText.Text = "Flow Rate Through Tiles (" & minTileunit.Text & ")"
                        legtext.Text = "Flow Rate Through Tiles (" & minTileunit.Text & ")"
                    End If
                    ' The -0.5 threshold separates the -1 marker from fractions in 0 to 1.
                    ' Example: range 20 to 50 and flow 55 sets -1 and the strip is drawn white;
                    ' flow 35 gives 0.5 and a scale colour.
                    If tdata(k) < (-0.5) Then
                        drawRec(x, y, length, breadth, Color.White, count, True, Color.Black, 2)
                    Else
                        drawRec(x, y, length, breadth, getColor(tdata(k)), count, True, Color.Black, 2)
                    End If

                    If tileobject(i).align = 0 Then
                        x = x + length
                    Else
                        y = y + breadth

                    End If
                    count += 1
                Next
            End If

        Next
        If frUnit = 0 Then
            mintemp = Math.Round(mintemp)
            upperBound = Math.Round(upperBound)
        Else
            mintemp = Math.Round(mintemp, 2)
            upperBound = Math.Round(upperBound, 2)

        End If
        ' The legend shows the typed bounds, rounded as in plottilelocdata, not the extent of the
        ' drawn data.
        puttilelabel(mintemp, upperBound)

    End Function

    ''' <summary>
    ''' Colours each flagged CRAC by return temperature, supply temperature or cooling capacity,
    ''' scaled between the smallest non-zero and the largest value found, then marks failed units,
    ''' coil states and parametric trials.
    ''' </summary>
    Public Function plotCRACglobdata()
        Dim cdata() As Double
        Dim temp1 As Double, maxtemp As Double, mintemp As Double
        Dim deradius As Double, i As Integer, j As Integer, x As Double, y As Double, length As Double, breadth As Double, count As Integer = 0 '*****11 Jan 2013
        ' cdata has crack_count + 1 slots, one more than the CRAC loop fills, so at least one zero
        ' is always present for the sort below.
        ReDim cdata(crack_count)
        j = postEntityCrac.SelectedIndex


        For i = 0 To crack_count - 1  '*****11 Jan 2013

            If crackObject(i).flag = True Then '*****11 Jan 2013

                ' Index 0 takes rtTemp, 1 takes spTemp and 2 takes capacity in the unit returned
                ' by returntoTon; unflagged CRACs leave zero in their slot.
                Select Case j

                    Case 0
                        cdata(i) = crackObject(i).rtTemp

                    Case 1
                        cdata(i) = crackObject(i).spTemp
                    Case 2
                        ' Capacity comes from the stated heat rejection when ccSpec is 0.
                        ' Otherwise it is mass_rate * cp * (return - supply), with both
                        ' temperatures taken through returntokelvinAbsolute first. Example: mass_rate 2,
                        ' cp 1005 and a 10 K difference give 20100 before returntoTon.
                        If crackObject(i).ccSpec = 0 Then
                            cdata(i) = returntoTon(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit))
                        Else
                            cdata(i) = returntoTon(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0)))
                        End If
                End Select
            End If
        Next
        ' Sorting puts the largest value at cdata(crack_count) and moves the zeros from unflagged
        ' CRACs and the spare slot aside, so the loop below can skip them. After sorting, slots no
        ' longer match CRAC indices; the second loop rewrites cdata(i) before drawing.
        Array.Sort(cdata)
        ' The smallest non-zero value becomes the range minimum; if all values are zero, mintemp
        ' keeps its default of 0. Example: three flagged CRACs at 22, 25 and 30 sort to 0, 22, 25,
        ' 30, giving minimum 22 and maximum 30.
        For i = 0 To crack_count
            If cdata(i) <> 0 Then
                mintemp = cdata(i)
                Exit For
            End If
        Next
        temp1 = cdata(crack_count)
        ' With a single CRAC the minimum is forced equal to the maximum, so its fraction is (v -
        ' v) / v = 0. Example: v = 24 gives 0.
        If crack_count = 1 Then mintemp = temp1
        maxtemp = temp1

        ' temp1 becomes the span and maxtemp keeps the true maximum for the label. Example: 22 to
        ' 30 gives a span of 8, and a CRAC at 25 maps to 3 / 8 = 0.375.
        If mintemp = temp1 Then Else temp1 = temp1 - mintemp

        For i = 0 To crack_count - 1 '*****11 Jan 2013
            If crackObject(i).flag = True Then

                ' Each case recomputes the value from the CRAC itself, in the same units as the
                ' first loop, and normalises it with the range found above, also setting both
                ' legend captions.
                Select Case j
                    Case 0
                        cdata(i) = (crackObject(i).rtTemp - mintemp) / (temp1)
                        cracLbText.Text = "Average CRAC Return Temperature (" & minCracUnit.Text & ")"
                        legtext.Text = "Average CRAC Return Temperature (" & minCracUnit.Text & ")"

                    Case 1
                        cdata(i) = (crackObject(i).spTemp - mintemp) / (temp1)
                        cracLbText.Text = "CRAC Supply Temperature (" & minCracUnit.Text & ")"
                        legtext.Text = "CRAC Supply Temperature (" & minCracUnit.Text & ")"
                    Case 2
                        cracLbText.Text = "CRAC Cooling Capacity (" & minCracUnit.Text & ")"
                        legtext.Text = "CRAC Cooling Capacity (" & minCracUnit.Text & ")"
                        If crackObject(i).ccSpec = 0 Then
                            cdata(i) = (returntoTon(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit)) - mintemp) / (temp1)
                        Else
                            cdata(i) = (returntoTon(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0))) - mintemp) / temp1
                        End If
                End Select
                x = crackObject(i).crackGraphicObject.X
                y = crackObject(i).crackGraphicObject.Y
                length = crackObject(i).crackGraphicObject.Width
                breadth = crackObject(i).crackGraphicObject.Height
                ' CrackStatus 1 draws the unit white and overlays its fan cross and text object on
                ' DesignSurface2 instead of a colour.
                If crackObject(i).CrackStatus = 1 Then
                    drawRec(x, y, length, breadth, Color.White, count, True, Color.Black, 2)
                    Me.DesignSurface2.drawingObjects.Add(crackObject(i).cross_fan)
                    Me.DesignSurface2.drawingObjects.Add(crackObject(i).text)
                    Me.DesignSurface2.Invalidate()
                Else


                    ' VB Or and And evaluate both sides, so cmbParaSimForCV.SelectedItem is read
                    ' even when ParaSimFlag is 0. Normal mode and the Trial0 selection colour
                    ' every CRAC from cdata.
                    If ParaSimFlag = 0 Or (ArrAllParaSim.Count > 0 And cmbParaSimForCV.SelectedItem = "Trial0") Then
                        If crackObject(i).coilstat Then
                            drawRec(x, y, length, breadth, getColor(cdata(i)), count, True, Color.Black, 2)
                        Else
                            drawRec(x, y, length, breadth, getColor(cdata(i)), count, True, Color.Black, 2)
                            ' When coilstat is False the colour is still drawn, and the coil-state
                            ' object and coil cross are added on top.
                            Me.DesignSurface2.drawingObjects.Add(crackObject(i).coilstatObject)
                            Me.DesignSurface2.drawingObjects.Add(crackObject(i).cross_coil)
                            Me.DesignSurface2.Invalidate()

                        End If
                    Else
                        ''''''''''Added for ParaSim
                        Dim ParaSimVOObject As New ParaSimVO
                        Dim CracksCount, ccc As Integer
                        Dim arrcr As New ArrayList

                        Dim STR As String = cmbParaSimforCV.SelectedItem.ToString()
                        ' The selected item has the form "Trial" plus a number; the substring
                        ' after the first five characters is that number. Example: "Trial3" yields
                        ' 3 and selects ArrAllParaSim(2).
                        Dim strtrial As String = STR.Substring(5, cmbParaSimforCV.SelectedItem.ToString().Length - 5)
                        Dim strtrial1 As Integer = CInt(strtrial)
                        ParaSimVOObject = ArrAllParaSim(strtrial1 - 1)
                        arrcr = ParaSimVOObject.ArrCracks
                        CracksCount = arrcr.Count()
                        ' The CRAC is coloured only if its name appears in the trial's ArrCracks
                        ' list; the loop stops at the first match.
                        For ccc = 0 To CracksCount - 1
                            If arrcr(ccc).ToString() = crackObject(i).name Then
                                If crackObject(i).coilstat Then
                                    drawRec(x, y, length, breadth, getColor(cdata(i)), count, True, Color.Black, 2)
                                Else
                                    drawRec(x, y, length, breadth, getColor(cdata(i)), count, True, Color.Black, 2)
                                    Me.DesignSurface2.drawingObjects.Add(crackObject(i).coilstatObject)
                                    Me.DesignSurface2.drawingObjects.Add(crackObject(i).cross_coil)
                                    Me.DesignSurface2.Invalidate()
                                End If
                                Exit For
                            Else
                                ' Each non-matching entry before the match, and every entry when
                                ' there is none, redraws a CRAC with coilstat True in black at the
                                ' same index, so a listed CRAC is painted over later while an
                                ' unlisted one stays black. An unlisted CRAC with coilstat False
                                ' gets no rectangle.
                                If crackObject(i).coilstat Then
                                    drawRec(x, y, length, breadth, Color.Black, count, True, Color.Black, 2)
                                End If
                            End If
                        Next
                    End If
                End If
                count += 1
            End If
        Next
        ' The colours used stored units; only the legend ends are converted into the display unit
        ' here. Temperatures go through kelvin with code 0 and then tmUnit; capacities go through
        ' returntoWatt with code 6 and then cpUnit. Any other selection leaves them unconverted.
        Select Case j
            Case 0

                mintemp = returntempusingUnitAbsolute(returntokelvinAbsolute(mintemp, 0), tmUnit)
                maxtemp = returntempusingUnitAbsolute(returntokelvinAbsolute(maxtemp, 0), tmUnit)
            Case 1

                mintemp = returntempusingUnitAbsolute(returntokelvinAbsolute(mintemp, 0), tmUnit)
                maxtemp = returntempusingUnitAbsolute(returntokelvinAbsolute(maxtemp, 0), tmUnit)
            Case 2


                mintemp = returnCCapUsingUnit(returntoWatt(mintemp, 6), cpUnit)
                maxtemp = returnCCapUsingUnit(returntoWatt(maxtemp, 6), cpUnit)
        End Select
        putthelabel(mintemp, maxtemp)
    End Function

    ''' <summary>
    ''' Colours each flagged ceiling grill by its flow, scaled between the smallest and largest flow
    ''' among the flagged grills, and labels the legend with that range in the display unit.
    ''' </summary>
    Public Function plotGrillglobdata()
        Dim cdata() As Double
        Dim upperBound As Double, maxtemp As Double, mintemp As Double
        Dim deradius As Double, i As Integer, j As Integer, x As Double, y As Double, length As Double, breadth As Double, count As Integer = 0 '*****11 Jan 2013
        ReDim cdata(gril_count)
        j = postEntityGrill.SelectedIndex
        ' The sentinels start far outside any plausible flow, so the first flagged grill sets both
        ' minimum and maximum. With the inclusive tests, equal flows still update the ends.
        mintemp = 10 ^ 10
        maxtemp = -1 * mintemp

        For i = 0 To gril_count - 1  '*****11 Jan 2013

            If grilobject(i).flag = True Then '*****11 Jan 2013


                ' Only selection 0 (flow) gathers values; for other selections cdata stays zero
                ' and every grill is drawn with getColor(0).
                If j = 0 Then
                    cdata(i) = grilobject(i).flowdata
                    If cdata(i) <= mintemp Then
                        mintemp = cdata(i)
                    End If
                    If cdata(i) >= maxtemp Then
                        maxtemp = cdata(i)
                    End If



                End If

            End If
        Next
        upperBound = maxtemp
        ' Example: flows from 0.2 to 1.0 give a span of 0.8, and a flow of 0.6 maps to 0.5. When
        ' min equals max, the span is left at the bound, or 1 when the bound is zero.
        If mintemp = maxtemp Then Else maxtemp = maxtemp - mintemp
        If maxtemp = 0 Then maxtemp = 1

        For i = 0 To gril_count - 1 '*****11 Jan 2013
            If grilobject(i).flag = True Then

                If j = 0 Then
                    disGrillFlowunit(frUnit)
                    ' Scaling uses stored flow units, unlike the loc routines, which convert
                    ' first; the conversion to frUnit is applied only to the label ends below.
                    cdata(i) = (grilobject(i).flowdata - mintemp) / (maxtemp)
                    cracLbText.Text = "Average flow rate though Ceiling Plenum Grills (" & minGrillunit.Text & ")"
                    legtext.Text = "Average flow rate though Ceiling Plenum Grills (" & minGrillunit.Text & ")"

                End If
                x = grilobject(i).grilGraphicobject.X
                y = grilobject(i).grilGraphicobject.Y
                length = grilobject(i).grilGraphicobject.Width
                breadth = grilobject(i).grilGraphicobject.Height

                drawRec(x, y, length, breadth, getColor(cdata(i)), count, True, Color.Black, 2)
                count += 1
            End If
        Next
        ' The range ends pass to SI with code 0 and then into frUnit, and are rounded to whole
        ' numbers for frUnit 0 and to two decimals otherwise.
        mintemp = returnFlowUsingUnit(returnFlowtoSi(mintemp, 0), frUnit)
        upperBound = returnFlowUsingUnit(returnFlowtoSi(upperBound, 0), frUnit)
        If frUnit = 0 Then
            mintemp = Math.Round(mintemp, 0)
            upperBound = Math.Round(upperBound)

        Else
            mintemp = Math.Round(mintemp, 2)
            upperBound = Math.Round(upperBound, 2)

        End If

        puttilelabel(mintemp, upperBound)
    End Function

    ''' <summary>
    ''' Colours each flagged CRAC against the range typed in minCrac and maxCrac, in display units,
    ''' clamping values outside it to the ends of the scale, and draws the same failure, coil and
    ''' parametric marks as plotCRACglobdata.
    ''' </summary>
    Public Function plotCRAClocdata()
        Dim cdata() As Double
        Dim upperBound, maxtemp, mintemp As Double
        Dim x, y, length, breadth As Double, i, j, count As Integer
        count = 0
        ReDim cdata(crack_count)
        j = postEntityCrac.SelectedIndex

        ' For selections 0 to 2 the second loop assigns cdata(i) for every flagged CRAC with a
        ' numeric value, because one of the range tests always applies, so the colours come from
        ' the typed range, not from these raw sorted values.
        For i = 0 To crack_count - 1  '*****11 Jan 2013

            If crackObject(i).flag = True Then '*****11 Jan 2013

                Select Case j
                    Case 0
                        cdata(i) = crackObject(i).rtTemp
                    Case 1
                        cdata(i) = crackObject(i).spTemp
                    Case 2
                        If crackObject(i).ccSpec = 0 Then
                            cdata(i) = returntoTon(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit))
                        Else
                            cdata(i) = returntoTon(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0)))
                        End If

                End Select
            End If
        Next
        Array.Sort(cdata)


        ' CDbl raises an exception for non-numeric text. upperBound keeps the typed maximum, and
        ' maxtemp becomes the span unless the two bounds are equal.
        mintemp = Math.Round(CDbl(minCrac.Text), 2)
        maxtemp = Math.Round(CDbl(Me.maxCrac.Text), 2)

        upperBound = maxtemp
        If mintemp = maxtemp Then Else maxtemp = maxtemp - mintemp

        Dim flowdata, flowdata1 As Double

        For i = 0 To crack_count - 1 '*****11 Jan 2013
            If crackObject(i).flag = True Then
                Select Case j
                    Case 0
                        cracLbText.Text = "Average CRAC Return Temperature (" & minCracUnit.Text & ")"
                        legtext.Text = "Average CRAC Return Temperature (" & minCracUnit.Text & ")"

                        ' The stored temperature goes to kelvin with code 0 and then into tmUnit,
                        ' so it is compared in the same unit as the typed bounds.
                        flowdata = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).rtTemp, 0), tmUnit)
                        If flowdata >= mintemp And flowdata <= upperBound Then
                            cdata(i) = (flowdata - mintemp) / (maxtemp)
                        End If
                        If flowdata < mintemp Then
                            cdata(i) = 0
                        End If
                        If flowdata > upperBound Then
                            cdata(i) = 1
                        End If
                    Case 1
                        cracLbText.Text = "CRAC Supply Temperature (" & minCracUnit.Text & ")"
                        legtext.Text = "CRAC Supply Temperature (" & minCracUnit.Text & ")"
                        flowdata1 = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).spTemp, 0), tmUnit)
                        If flowdata1 >= mintemp And flowdata1 <= upperBound Then
                            cdata(i) = (flowdata1 - mintemp) / (maxtemp)
                        End If
                        If flowdata1 < mintemp Then
                            cdata(i) = 0
                        End If
                        If flowdata1 > upperBound Then
                            cdata(i) = 1
                        End If
                    Case 2
                        cracLbText.Text = "CRAC Cooling Capacity (" & minCracUnit.Text & ")"
                        legtext.Text = "CRAC Cooling Capacity (" & minCracUnit.Text & ")"
                        If crackObject(i).ccSpec = 0 Then
                            Dim flowdata2 As Double
                            ' Stated heat rejection is converted to watts with its own
                            ' heatRejecUnit and then into cpUnit before the range test.
                            flowdata2 = returnCCapUsingUnit(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit), cpUnit)
                            If flowdata2 >= mintemp And flowdata2 <= upperBound Then
                                cdata(i) = (flowdata2 - mintemp) / (maxtemp)
                            End If
                            If flowdata2 < mintemp Then
                                cdata(i) = 0
                            End If
                            If flowdata2 > upperBound Then
                                cdata(i) = 1
                            End If
                        Else
                            Dim flowdata2 As Double
                            ' Computed capacity is mass_rate * cp * (return - supply) with both
                            ' temperatures in kelvin, passed straight to cpUnit.
                            flowdata2 = returnCCapUsingUnit((crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0))), cpUnit)
                            If flowdata2 >= mintemp And flowdata2 <= upperBound Then
                                ' Only this branch rounds the fraction, to two places. Example:
                                ' range 10 to 30 and capacity 19.12 gives 9.12 / 20 = 0.456,
                                ' stored as 0.46.
                                cdata(i) = Math.Round(((flowdata2 - mintemp) / (maxtemp)), 2)
                            Else
                                If flowdata2 < mintemp Then
                                    cdata(i) = 0
                                End If
                                If flowdata2 > upperBound Then
                                    cdata(i) = 1
                                End If
                            End If

                        End If
                End Select


                x = crackObject(i).crackGraphicObject.X
                y = crackObject(i).crackGraphicObject.Y
                length = crackObject(i).crackGraphicObject.Width
                breadth = crackObject(i).crackGraphicObject.Height

                ' The drawing rules match plotCRACglobdata: a failed unit is white with fan cross
                ' and text, a coil-off unit gets its coil overlays, and a parametric trial colours
                ' only the CRACs it lists.
                If crackObject(i).CrackStatus = 1 Then
                    drawRec(x, y, length, breadth, Color.White, count, True, Color.Black, 2)
                    Me.DesignSurface2.drawingObjects.Add(crackObject(i).cross_fan)
                    Me.DesignSurface2.drawingObjects.Add(crackObject(i).text)
                    Me.DesignSurface2.Invalidate()
                Else
                    ' Here normal mode is recognised by an empty ArrAllParaSim rather than by
                    ' ParaSimFlag; both sides of Or are evaluated.
                    If ArrAllParaSim.Count() = 0 Or (ArrAllParaSim.Count > 0 And cmbParaSimForCV.SelectedItem = "Trial0") Then
                        If crackObject(i).coilstat Then
                            drawRec(x, y, length, breadth, getColor(cdata(i)), count, True, Color.Black, 2)
                        Else
                            drawRec(x, y, length, breadth, getColor(cdata(i)), count, True, Color.Black, 2)
                            Me.DesignSurface2.drawingObjects.Add(crackObject(i).coilstatObject)
                            Me.DesignSurface2.drawingObjects.Add(crackObject(i).cross_coil)


                            Me.DesignSurface2.Invalidate()
                        End If
                    Else
                        ''''''''''Added for ParaSim
                        Dim ParaSimVOObject As New ParaSimVO
                        Dim CracksCount, ccc As Integer
                        Dim arrcr As New ArrayList

                        Dim STR As String = cmbParaSimforCV.SelectedItem.ToString()
                        Dim strtrial As String = STR.Substring(5, cmbParaSimforCV.SelectedItem.ToString().Length - 5)
                        Dim strtrial1 As Integer = CInt(strtrial)
                        ParaSimVOObject = ArrAllParaSim(strtrial1 - 1)
                        arrcr = ParaSimVOObject.ArrCracks
                        CracksCount = arrcr.Count()
                        For ccc = 0 To CracksCount - 1
                            If arrcr(ccc).ToString() = crackObject(i).name Then
                                If crackObject(i).coilstat Then
                                    drawRec(x, y, length, breadth, getColor(cdata(i)), count, True, Color.Black, 2)
                                Else
                                    drawRec(x, y, length, breadth, getColor(cdata(i)), count, True, Color.Black, 2)
                                    Me.DesignSurface2.drawingObjects.Add(crackObject(i).coilstatObject)
                                    Me.DesignSurface2.drawingObjects.Add(crackObject(i).cross_coil)
                                    Me.DesignSurface2.Invalidate()
                                End If
                                Exit For
                            Else
                                If crackObject(i).coilstat Then
                                    drawRec(x, y, length, breadth, Color.Black, count, True, Color.Black, 2)
                                End If
                            End If
                        Next
                    End If
                End If
                count += 1
            End If
        Next
        ' upperBound is the typed upper bound here, not the span.
        putthelabel(mintemp, upperBound)
    End Function
    ''' <summary>
    ''' Colours each flagged ceiling grill against the range typed in minGrill and maxGrill,
    ''' converting flows into frUnit first and clamping values outside the range.
    ''' </summary>
    Public Function plotGrilllocdata()
        Dim tdata() As Double
        Dim upperBound, maxtemp, mintemp As Double
        Dim i, j As Integer
        Dim x, y, length, breadth As Double
        mintemp = 10 ^ 10
        maxtemp = -1 * mintemp
        Dim count As Integer = 0

        j = postEntityGrill.SelectedIndex
        ReDim tdata(gril_count)
        For i = 0 To gril_count - 1

            If grilobject(i).flag = True Then
                If j = 0 Then
                    ' These raw flows are replaced in the second loop for any numeric flow, since
                    ' one of the three range tests always assigns.
                    tdata(i) = grilobject(i).flowdata

                End If

            End If

        Next
        ' CDbl raises an exception for non-numeric text. Equal bounds leave maxtemp at the bound,
        ' so a flow equal to both maps to 0.
        mintemp = Math.Round(CDbl(minGrill.Text), 2)
        maxtemp = Math.Round(CDbl(maxGrill.Text), 2)
        upperBound = maxtemp
        If mintemp = maxtemp Then Else maxtemp = maxtemp - mintemp


        For i = 0 To gril_count - 1
            If grilobject(i).flag = True Then
                If j = 0 Then
                    disGrillFlowunit(frUnit)
                    cracLbText.Text = "Average flow rate through Ceiling Plenum Grills (" & minGrillunit.Text & ")"
                    legtext.Text = "Average flow rate through Ceiling Plenum Grills (" & minGrillunit.Text & ")"
                    ' Conversion to SI with code 0 and then to frUnit puts the flow in the unit of
                    ' the typed bounds. Example: range 0.5 to 1.5 and flow 1.0 gives 0.5; flow 2.0
                    ' gives 1.
                    Dim flowdata As Double = returnFlowUsingUnit(returnFlowtoSi(grilobject(i).flowdata, 0), frUnit)
                    If flowdata >= mintemp And flowdata <= upperBound Then
                        tdata(i) = (flowdata - mintemp) / (maxtemp)
                    End If
                    If flowdata < mintemp Then
                        tdata(i) = 0
                    End If
                    If flowdata > upperBound Then
                        tdata(i) = 1
                    End If

                End If
                x = grilobject(i).grilGraphicobject.X
                y = grilobject(i).grilGraphicobject.Y
                length = grilobject(i).grilGraphicobject.Width
                breadth = grilobject(i).grilGraphicobject.Height
                ' Unflagged grills are neither drawn nor counted, so count numbers only the drawn
                ' grills.
                drawRec(x, y, length, breadth, getColor(tdata(i)), count, True, Color.Black, 2)
                count += 1

            End If

        Next
        ' The rounding affects only the legend; the colours used the bounds as typed and rounded
        ' to two places.
        If frUnit = 0 Then
            mintemp = Math.Round(mintemp, 0)
            upperBound = Math.Round(upperBound)
        Else
            mintemp = Math.Round(mintemp, 2)
            upperBound = Math.Round(upperBound, 2)
        End If
        puttilelabel(mintemp, upperBound)
    End Function
End Class
