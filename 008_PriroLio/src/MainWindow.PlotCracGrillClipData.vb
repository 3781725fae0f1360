' Draws post-processing colour maps for CRAC units and ceiling-plenum grills on DesignSurface2,
' and provides two Kelvin-to-Fahrenheit helpers. Each plot function reads the user's minimum and
' maximum from text boxes, converts each flagged unit's value into the display unit, and maps it
' to a fraction in 0..1. Values below the range become -1 and values above it become 2. Each
' unit's rectangle is then passed to drawRec with a running counter z, and the legend is labelled
' last with the user's bounds. The functions share form-level state: crackObject, grilobject,
' their counts, the unit selections, ArrAllParaSim and the trial combo box.
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Soap
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


#Region "Post Processing Code for Crack Property"
    ''' <summary>
    '''  Code for plot the clip data for crac property 
    ''' </summary>
    Public Function plotCRACclipdata()
        Dim z As Integer = 0
        ' Declaring with crack_count as the upper bound gives crack_count + 1 elements, so
        ' clipdata(i) lines up with crackObject(i) for every i in the loops below.
        Dim clipdata(crack_count) As Double
        Dim temp As Integer
        ' The selected index picks the plotted property: 0 is return temperature, 1 is supply
        ' temperature and 2 is cooling capacity. Any other index leaves the Select Case branches
        ' below unused.
        temp = postEntityCrac.SelectedIndex
        Dim upperBound As Double
        Dim maxcrack As Double
        Dim mincrack As Double
        Dim temppoint As Double
        Dim Xp As Double
        Dim Yp As Double
        Dim Wp As Double
        Dim hp As Double
        For i As Integer = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                Select Case temp
                    Case 0
                        clipdata(i) = crackObject(i).rtTemp
                    Case 1
                        clipdata(i) = crackObject(i).spTemp
                    Case 2
                        If crackObject(i).ccSpec = 0 Then
                            clipdata(i) = returntoTon(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit))
                        Else
                            clipdata(i) = returntoTon(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0)))
                        End If

                End Select
            End If
        Next
        Array.Sort(clipdata)
        ' CDbl raises InvalidCastException on empty or non-numeric text, so both bound boxes must
        ' hold numbers before this runs. The bounds are rounded to two decimals before any
        ' comparison.
        mincrack = Math.Round(CDbl(minCrac.Text), 2)
        maxcrack = Math.Round(CDbl(maxCrac.Text), 2)
        ' upperBound keeps the user's upper bound, and maxcrack becomes the span used as the divisor.
        ' For example, a range of 18 to 27 gives a span of 9, so a reading of 22.5 maps to 0.5.
        ' When min equals max the span stays at max, so min = max = 20 divides by 20 rather than
        ' by zero.
        upperBound = maxcrack
        If Not mincrack = maxcrack Then
            maxcrack = maxcrack - mincrack
        End If
        For i As Integer = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                Select Case temp
                    Case 0
                        ' The legend captions are rewritten for every flagged unit with the same
                        ' text, so the last assignment is the one that remains.
                        cracLbText.Text = "Average CRAC Return Temperature (" & minCracUnit.Text & ")"
                        legtext.Text = "Average CRAC Return Temperature (" & minCracUnit.Text & ")"
                        ' The stored return temperature is converted from unit 0 to Kelvin and
                        ' then into the display unit tmUnit, so it is compared in the same unit as
                        ' the user's bounds.
                        temppoint = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).rtTemp, 0), tmUnit)
                        ' The upper test must use upperBound, not maxcrack, because maxcrack now holds
                        ' the span. In range gives a fraction from 0 to 1; below gives the
                        ' sentinel -1 and above gives 2.
                        If temppoint >= mincrack And temppoint <= upperBound Then
                            clipdata(i) = (temppoint - mincrack) / maxcrack
                        Else
                            If temppoint < mincrack Then
                                clipdata(i) = -1
                            End If

                            If temppoint > upperBound Then
                                clipdata(i) = 2
                            End If
                        End If
                    Case 1
                        cracLbText.Text = "CRAC Supply Temperature (" & minCracUnit.Text & ")"
                        legtext.Text = "CRAC Supply Temperature (" & minCracUnit.Text & ")"
                        ' Same mapping as the return-temperature case, applied to the supply
                        ' temperature.
                        temppoint = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).spTemp, 0), tmUnit)
                        If temppoint >= mincrack And temppoint <= upperBound Then
                            clipdata(i) = (temppoint - mincrack) / maxcrack
                        Else
                            If temppoint < mincrack Then
                                clipdata(i) = -1
                            End If
                            If temppoint > upperBound Then
                                clipdata(i) = 2
                            End If
                        End If
                    Case 2
                        cracLbText.Text = "CRAC Cooling Capacity (" & minCracUnit.Text & ")"
                        legtext.Text = "CRAC Cooling Capacity (" & minCracUnit.Text & ")"
                        If crackObject(i).ccSpec = 0 Then
                            ' With ccSpec = 0 the stored heat rejection is converted from its own
                            ' unit to watts and then to the display unit cpUnit, rounded to two
                            ' decimals before the range test.
                            temppoint = Math.Round(returnCCapUsingUnit(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit), cpUnit), 2)
                            If temppoint >= mincrack And temppoint <= upperBound Then
                                ' Unlike the temperature cases, the fraction is rounded here, e.g.
                                ' 7.3 with bounds 5 to 10 gives a span of 5 and (7.3 - 5) / 5 =
                                ' 0.46.
                                clipdata(i) = Math.Round((temppoint - mincrack) / maxcrack, 2)
                            Else
                                If temppoint < mincrack Then
                                    clipdata(i) = -1
                                End If

                                If temppoint > upperBound Then
                                    clipdata(i) = 2
                                End If
                            End If
                        Else
                            ' Otherwise capacity is derived as mass_rate * cp * (return - supply),
                            ' with both temperatures taken in Kelvin, then converted to cpUnit and
                            ' rounded.
                            temppoint = Math.Round(returnCCapUsingUnit(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0)), cpUnit), 2)
                            If temppoint >= mincrack And temppoint <= upperBound Then
                                clipdata(i) = Math.Round((temppoint - mincrack) / maxcrack, 2)
                            Else
                                If temppoint < mincrack Then
                                    clipdata(i) = -1
                                End If

                                If temppoint > upperBound Then
                                    clipdata(i) = 2
                                End If
                            End If

                        End If

                End Select
                ' The rectangle drawn for the unit reuses the position and size of its existing
                ' graphic object.
                Xp = crackObject(i).crackGraphicObject.X
                Yp = crackObject(i).crackGraphicObject.Y
                Wp = crackObject(i).crackGraphicObject.Width
                hp = crackObject(i).crackGraphicObject.Height

                ' In-range fractions take this branch. The sentinels -1 and 2 are handled by the
                ' -0.5 and 1.5 tests below, which cannot match a value from 0 to 1.
                If clipdata(i) >= 0 And clipdata(i) <= 1 Then
                    ' Units with CrackStatus 1 are drawn white with the cross_fan and text
                    ' overlays, whatever their value, and the surface is invalidated so the
                    ' overlays repaint.
                    If crackObject(i).CrackStatus = 1 Then
                        drawRec(Xp, Yp, Wp, hp, Color.White, z, True, Color.Black, 2)
                        DesignSurface2.drawingObjects.Add(crackObject(i).cross_fan)
                        DesignSurface2.drawingObjects.Add(crackObject(i).text)
                        DesignSurface2.Invalidate()

                    Else
                        ' With no parametric runs, or with Trial0 selected, every non-status-1
                        ' unit is coloured. A unit whose coilstat is False also gets its
                        ' coilstatObject and cross_coil overlays.
                        If ArrAllParaSim.Count = 0 Or (ArrAllParaSim.Count > 0 And cmbParaSimForCV.SelectedItem = "Trial0") Then
                            If crackObject(i).coilstat = True Then
                                drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                            Else

                                drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                DesignSurface2.drawingObjects.Add(crackObject(i).coilstatObject)
                                DesignSurface2.drawingObjects.Add(crackObject(i).cross_coil)
                                DesignSurface2.Invalidate()

                            End If


                        Else
                            Dim paraObject As New ParaSimVO
                            Dim arrAllCracks As New ArrayList
                            Dim temp_str As String
                            Dim temp_int As Integer
                            Dim k As Integer
                            ' The trial number is everything after the first five characters of
                            ' the selection, e.g. "Trial3" gives "3", so ArrAllParaSim(2) is used.
                            ' CInt raises an exception if that remainder is not numeric.
                            temp_str = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                            temp_int = CInt(temp_str)
                            paraObject = ArrAllParaSim(temp_int - 1)
                            arrAllCracks = paraObject.ArrCracks

                            ' The unit is coloured only when its name appears in the selected
                            ' trial's crack list, and the search stops at the first match. Each
                            ' name checked before a match, or every name if none matches, adds a
                            ' black rectangle when coilstat is True.
                            For ll As Integer = 0 To arrAllCracks.Count - 1

                                If arrAllCracks(ll).ToString = crackObject(i).name Then

                                    If crackObject(i).coilstat = True Then
                                        drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                    Else

                                        drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                        DesignSurface2.drawingObjects.Add(crackObject(i).coilstatObject)
                                        DesignSurface2.drawingObjects.Add(crackObject(i).cross_coil)
                                        DesignSurface2.Invalidate()

                                    End If


                                    Exit For

                                Else

                                    If crackObject(i).coilstat = True Then
                                        drawRec(Xp, Yp, Wp, hp, Color.Black, z, True, Color.Black, 2)
                                    End If

                                End If

                            Next
                        End If
                    End If
                    ' z advances once per unit drawn in this branch, so the next drawRec call
                    ' receives the next value.
                    z = z + 1

                Else

                    ' The below-range sentinel -1 lands here. Drawing mirrors the in-range branch,
                    ' but -1 is what gets passed to getColor.
                    If clipdata(i) < -0.5 Then

                        If crackObject(i).CrackStatus = 1 Then
                            drawRec(Xp, Yp, Wp, hp, Color.White, z, True, Color.Black, 2)
                            DesignSurface2.drawingObjects.Add(crackObject(i).cross_fan)
                            DesignSurface2.drawingObjects.Add(crackObject(i).text)
                            DesignSurface2.Invalidate()

                        Else


                            If ArrAllParaSim.Count = 0 Or (ArrAllParaSim.Count > 0 And cmbParaSimForCV.SelectedItem = "Trial0") Then

                                If crackObject(i).coilstat = True Then
                                    drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                Else

                                    drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                    DesignSurface2.drawingObjects.Add(crackObject(i).coilstatObject)
                                    DesignSurface2.drawingObjects.Add(crackObject(i).cross_coil)
                                    DesignSurface2.Invalidate()

                                End If


                            Else
                                Dim paraObject As New ParaSimVO
                                Dim arrAllCracks As New ArrayList
                                Dim temp_str As String
                                Dim temp_int As Integer
                                Dim k As Integer
                                ' The same trial-name parsing as in the in-range branch, so a
                                ' selection like "Trial2" reads ArrAllParaSim(1).
                                temp_str = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                                temp_int = CInt(temp_str)
                                paraObject = ArrAllParaSim(temp_int - 1)
                                arrAllCracks = paraObject.ArrCracks

                                For ll As Integer = 0 To arrAllCracks.Count - 1

                                    If arrAllCracks(ll).ToString = crackObject(i).name Then

                                        If crackObject(i).coilstat = True Then
                                            drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                        Else

                                            drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                            DesignSurface2.drawingObjects.Add(crackObject(i).coilstatObject)
                                            DesignSurface2.drawingObjects.Add(crackObject(i).cross_coil)
                                            DesignSurface2.Invalidate()

                                        End If


                                        Exit For

                                    Else

                                        If crackObject(i).coilstat = True Then
                                            drawRec(Xp, Yp, Wp, hp, Color.Black, z, True, Color.Black, 2)
                                        End If

                                    End If

                                Next


                            End If


                        End If
                        z = z + 1
                    End If

                    ' The above-range sentinel 2 lands here, again with the same drawing rules and
                    ' the sentinel passed to getColor.
                    If clipdata(i) > 1.5 Then

                        If crackObject(i).CrackStatus = 1 Then
                            drawRec(Xp, Yp, Wp, hp, Color.White, z, True, Color.Black, 2)
                            DesignSurface2.drawingObjects.Add(crackObject(i).cross_fan)
                            DesignSurface2.drawingObjects.Add(crackObject(i).text)
                            DesignSurface2.Invalidate()

                        Else


                            If ArrAllParaSim.Count = 0 Or (ArrAllParaSim.Count > 0 And cmbParaSimForCV.SelectedItem = "Trial0") Then

                                If crackObject(i).coilstat = True Then
                                    drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                Else

                                    drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                    DesignSurface2.drawingObjects.Add(crackObject(i).coilstatObject)
                                    DesignSurface2.drawingObjects.Add(crackObject(i).cross_coil)
                                    DesignSurface2.Invalidate()

                                End If


                            Else
                                Dim paraObject As New ParaSimVO
                                Dim arrAllCracks As New ArrayList
                                Dim temp_str As String
                                Dim temp_int As Integer
                                Dim k As Integer
                                ' The trial number is again taken after the fifth character and
                                ' shifted down by one to index ArrAllParaSim.
                                temp_str = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                                temp_int = CInt(temp_str)
                                paraObject = ArrAllParaSim(temp_int - 1)
                                arrAllCracks = paraObject.ArrCracks

                                For ll As Integer = 0 To Arrallcracks.count - 1

                                    If arrAllCracks(ll).ToString = crackObject(i).name Then

                                        If crackObject(i).coilstat = True Then
                                            drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                        Else

                                            drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                                            DesignSurface2.drawingObjects.Add(crackObject(i).coilstatObject)
                                            DesignSurface2.drawingObjects.Add(crackObject(i).cross_coil)
                                            DesignSurface2.Invalidate()

                                        End If


                                        Exit For

                                    Else

                                        If crackObject(i).coilstat = True Then
                                            drawRec(Xp, Yp, Wp, hp, Color.Black, z, True, Color.Black, 2)
                                        End If

                                    End If

                                Next

                            End If


                        End If
                        z = z + 1
                    End If


                End If
                ' After the value-based drawing, a status-1 unit gets one more white rectangle
                ' with the following z value. Such a unit therefore advances z twice when one of
                ' the branches above has drawn it.
                If crackObject(i).CrackStatus = 1 Then
                    drawRec(Xp, Yp, Wp, hp, Color.White, z, True, Color.Black, 2)
                    z = z + 1
                End If


            End If
        Next
        ' The legend receives the user's bounds. upperBound is passed because maxcrack now holds
        ' the span, not the upper limit.
        putthelabel(mincrack, upperBound)
    End Function
#End Region
#Region "Post Processing Code for Grill property"
    ''' <summary>
    ''' Code for plot the clip data for Grill property 
    ''' </summary>
    Public Function plotGrillclipdata()
        Dim z As Integer = 0
        ' Sized and indexed the same way as the CRAC array. Elements not assigned below keep the
        ' default value 0.
        Dim clipdata(gril_count) As Double
        Dim temp As Integer
        ' Only index 0, average flow rate, is computed below. Any other index leaves clipdata(i)
        ' at 0, so the unit is drawn with getColor(0).
        temp = postEntityGrill.SelectedIndex
        Dim upperBound As Double
        Dim maxgril As Double
        Dim mingril As Double
        Dim tempflow As Double
        Dim Xp As Double
        Dim Yp As Double
        Dim Wp As Double
        Dim hp As Double
        ' Same parsing and rounding as the CRAC bounds, so non-numeric text raises
        ' InvalidCastException here too.
        mingril = Math.Round(CDbl(minGrill.Text), 2)
        maxgril = Math.Round(CDbl(maxGrill.Text), 2)
        upperBound = maxgril
        ' As for CRAC units, upperBound keeps the upper bound and maxgril becomes the span. Equal
        ' bounds leave the divisor at max.
        If Not (mingril = maxgril) Then
            maxgril = maxgril - mingril
        End If

        For i As Integer = 0 To gril_count - 1
            If grilobject(i).flag = True Then
                If temp = 0 Then
                    ' The display flow unit is refreshed for every flagged grill before the
                    ' captions are built from minGrillunit.
                    disGrillFlowunit(frUnit)
                    cracLbText.Text = "Average flow rate through Ceiling Plenum Grills (" & minGrillunit.Text & ")"
                    legtext.Text = "Average flow rate through Ceiling Plenum Grills (" & minGrillunit.Text & ")"
                    ' Flow is converted from unit 0 to SI and then to the display unit frUnit,
                    ' rounded to two decimals. For example, with bounds 100 to 300 the span is
                    ' 200, so 150 maps to 0.25.
                    tempflow = Math.Round(returnFlowUsingUnit(returnFlowtoSi(grilobject(i).flowdata, 0), frUnit), 2)
                    If tempflow >= mingril And tempflow <= upperBound Then
                        clipdata(i) = (tempflow - mingril) / maxgril
                    Else
                        If tempflow < mingril Then
                            clipdata(i) = -1
                        End If

                        If tempflow > upperBound Then
                            clipdata(i) = 2
                        End If


                    End If
                End If

                ' The rectangle reuses the grill graphic's position and size.
                Xp = grilobject(i).grilGraphicobject.X
                Yp = grilobject(i).grilGraphicobject.Y
                Wp = grilobject(i).grilGraphicobject.Width
                hp = grilobject(i).grilGraphicobject.Height

                ' Grills have no status overlays: in-range values get a colour from getColor, and
                ' both sentinels are drawn plain white.
                If clipdata(i) >= 0 And clipdata(i) <= 1 Then
                    drawRec(Xp, Yp, Wp, hp, getColor(clipdata(i)), z, True, Color.Black, 2)
                    z = z + 1
                Else
                    ' -1 from a below-range flow falls under -0.5. Both this test and the 1.5 test
                    ' below draw the same white rectangle and advance z.
                    If clipdata(i) < -0.5 Then
                        drawRec(Xp, Yp, Wp, hp, Color.White, z, True, Color.Black, 2)
                        z = z + 1
                    End If
                    If clipdata(i) > 1.5 Then
                        drawRec(Xp, Yp, Wp, hp, Color.White, z, True, Color.Black, 2)
                        z = z + 1
                    End If

                End If
            End If
        Next
        ' Legend values are shown as whole numbers for frUnit 0 and with two decimals otherwise.
        ' Math.Round without digits rounds halves to even, so 12.5 shows as 12.
        If frUnit = 0 Then
            mingril = Math.Round(mingril, 0)
            upperBound = Math.Round(upperBound)
        Else

            mingril = Math.Round(mingril, 2)
            upperBound = Math.Round(upperBound, 2)
        End If

        ' The tile legend gets the original upper bound, since maxgril was turned into the span.
        puttilelabel(mingril, upperBound)
    End Function
#End Region

    ''' <summary>
    ''' Converts an absolute Kelvin temperature to Fahrenheit rounded to two decimals, e.g. 300 K
    ''' gives 32 + 1.8 * 26.85 = 80.33.
    ''' </summary>
    Public Function returntoFah(ByVal temp As Double) As Double
        temp = 32 + 1.8 * (temp - 273.15)
        temp = Math.Round(temp, 2)
        returntoFah = temp
        Exit Function

    End Function

    ''' <summary>
    ''' Scales a temperature difference from Kelvin to Fahrenheit degrees with no 32 offset, since
    ''' differences do not shift with the zero point. For example, 10 K gives 18, rounded to two
    ''' decimals.
    ''' </summary>
    Public Function returntoFahDiff(ByVal temp As Double) As Double
        temp = 1.8 * (temp)
        temp = Math.Round(temp, 2)
        returntoFahDiff = temp
        Exit Function

    End Function
End Class
