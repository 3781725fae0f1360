' Colors segmented equipment outlines on DesignSurface2 by a chosen result quantity: coolers whose
' make is XDV or XDO, racks, and floor tiles. Each routine splits a flagged object's graphic
' rectangle into num equal strips along its alignment and scales each strip's value to 0..1
' against a pair of bounds. It then calls drawRec with the getColor fill, and each routine ends by
' passing its bounds to putthelabel or puttilelabel. Coolers and racks take their bounds from text
' boxes and either blank out-of-range strips white or clamp them to the scale ends. Tiles derive
' their bounds from the flow data itself. All of them read the shared object arrays and the unit
' selections tmUnit, cpUnit, pwUnit and frUnit, and they overwrite cracLbText and legtext.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports GraphicObjects

Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading.Thread
Imports Dorsario
Partial Public Class MainWindow : Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints each strip of every flagged cooler whose make is SupCoolList.XDV, using the quantity
    ''' chosen in postEntityXDV and the bounds typed into minXDV and maxXDV. Strips whose value
    ''' falls outside those bounds are left white. Fan and coil status decide which overlays are
    ''' added on top.
    ''' </summary>
    Function plotXDVclipdata()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim temp() As Double
        Dim minvalue As Double
        Dim maxvalue As Double
        Dim minvaluec As Double
        Dim x As Double
        Dim y As Double
        Dim width As Double
        Dim height As Double
        Dim count As Integer = 0
        ' Both bounds are parsed with CDbl, which throws if the text is not a number, and are
        ' rounded to two decimals, so "18.456" becomes 18.46 before any comparison.
        minvalue = Math.Round(CDbl(minXDV.Text), 2)
        maxvalue = Math.Round(CDbl(maxXDV.Text), 2)
        ' From here on minvaluec holds the upper bound and maxvalue becomes the span used as the
        ' divisor; bounds 18 and 27 give minvaluec 27 and maxvalue 9.
        minvaluec = maxvalue
        ' When both bounds are equal the span would be zero, so maxvalue keeps the bound itself.
        ' Only a value exactly equal to that bound is then in range, and it maps to 0.
        If minvalue <> maxvalue Then
            maxvalue = maxvalue - minvalue
        End If
        ' With nothing selected the index is -1 and no Case below matches. temp(j) then keeps the
        ' 0 from ReDim, so each strip gets the bottom color of the scale.
        k = postEntityXDV.SelectedIndex
        ' Entries are scanned in array order. Unflagged entries and coolers of another make are
        ' skipped without drawing anything or advancing count.
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag Then
                If SupCoolobject(i).make = SupCoolList.XDV Then
                    ' ReDim allocates num + 1 zeroed slots (0 To num) and is redone for each
                    ' cooler, so no value carries over from the previous object.
                    ReDim temp(SupCoolobject(i).num)
                    x = SupCoolobject(i).SupCoolGraphicobject.X
                    y = SupCoolobject(i).SupCoolGraphicobject.Y
                    ' align 0 splits the width, so a cooler 120 wide with num 4 gives four strips
                    ' 30 wide side by side. Any other align value splits the height instead.
                    If SupCoolobject(i).align = 0 Then
                        width = SupCoolobject(i).SupCoolGraphicobject.Width / SupCoolobject(i).num
                        height = SupCoolobject(i).SupCoolGraphicobject.Height
                    Else
                        width = SupCoolobject(i).SupCoolGraphicobject.Width
                        height = SupCoolobject(i).SupCoolGraphicobject.Height / SupCoolobject(i).num
                    End If

                    ' x and y start at the rectangle's corner and move by one strip after each
                    ' pass, so strip j is drawn at an offset of j times the strip size.
                    For j = 0 To SupCoolobject(i).num - 1
                        Select Case k 'Select Parameter
                            Case 0
                                ' The unit display and both label texts are refreshed on every
                                ' strip, so they only change when at least one XDV strip is drawn.
                                DisXDVTempUnit(tmUnit) 'Temperature
                                ' The stored value passes through returntokelvinAbsolute with code 0 and
                                ' then returntempusingUnitAbsolute with tmUnit, so the comparison uses
                                ' the converted value, not the stored one.
                                Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDV.rtTemp(j), 0), tmUnit)
                                ' For ordinary numbers the three tests are exclusive. A value
                                ' inside the bounds becomes a fraction, so 22.5 with bounds 18 and
                                ' 27 gives (22.5 - 18) / 9 = 0.5, and anything outside becomes the
                                ' -1 marker.
                                If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                                If itemp < minvalue Then temp(j) = -1 'Value lesser than minimum
                                If itemp > minvaluec Then temp(j) = -1 'Value greater than maximum
                                cracLbText.Text = "XDV Average Return Temperature" + " (" + minXDVunit.Text + ")"
                                legtext.Text = "XDV Average Return Temperature" + " (" + minXDVunit.Text + ")"
                            Case 1
                                DisXDVTempUnit(tmUnit) 'Temperature
                                Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDV.spTemp(j), 0), tmUnit)
                                If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                                If itemp < minvalue Then temp(j) = -1 'Value lesser than minimum
                                If itemp > minvaluec Then temp(j) = -1 'Value greater than maximum
                                cracLbText.Text = "XDV Average Supply Temperature" + " (" + minXDVunit.Text + ")"
                                legtext.Text = "XDV Average Supply Temperature" + " (" + minXDVunit.Text + ")"

                            Case 2
                                DisXDVccapunit(cpUnit) 'Cooling Capacity
                                ' The flux is multiplied by 1000 before conversion, and the bounds
                                ' apply to the converted result. As in plotXDOclipdata the result
                                ' is rounded to two decimals, so 12.004 stays within a maximum of 12.
                                Dim iccap As Double = Math.Round(returnCCapUsingUnit(SupCoolobject(i).XDV.flux(j) * 1000, cpUnit), 2)
                                If iccap >= minvalue And iccap <= minvaluec Then temp(j) = (iccap - minvalue) / maxvalue 'Value within Range
                                If iccap < minvalue Then temp(j) = -1 'Value lesser than minimum
                                If iccap > minvaluec Then temp(j) = -1 'Value greater than maximum
                                cracLbText.Text = "XDV Cooling Capacity" + " (" + minXDVunit.Text + ")"
                                legtext.Text = "XDV Cooling Capacity" + " (" + minXDVunit.Text + ")"
                        End Select
                        ' The -0.5 threshold separates the -1 marker from in-range fractions,
                        ' which are never below 0. Out-of-range strips are therefore filled white
                        ' whatever the fan and coil state.
                        If temp(j) < -0.5 Then 'Out of bounds
                            ' When inds is False the cooler has one shared status, read from index
                            ' 0 for every strip; when True each strip j reads its own entry. The
                            ' overlay objects are taken per strip j in both cases.
                            If (SupCoolobject(i).inds = False) Then
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then 'working
                                        drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    Else
                                        ' Fan running but coil not: after the rectangle, the coil
                                        ' cross and coil marker for this strip are appended to
                                        ' drawingObjects. The surface is then invalidated so the
                                        ' overlays get repainted.
                                        drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_coilobject(j)))
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).coilObject(j)))
                                        Me.DesignSurface2.Invalidate()

                                    End If
                                Else
                                    ' Fan stopped: the stat cross and stat marker are added
                                    ' instead of the coil ones. The coil state is not consulted on
                                    ' this path.
                                    drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_statobject(j)))
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).statObject(j)))
                                    Me.DesignSurface2.Invalidate()

                                End If
                            Else

                                ' Same three outcomes as the shared-status branch, but fan and
                                ' coil state come from index j, so strips of one cooler can show
                                ' different overlays.
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then 'working
                                        drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    Else
                                        drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_coilobject(j)))
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).coilObject(j)))
                                        Me.DesignSurface2.Invalidate()

                                    End If
                                Else
                                    drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_statobject(j)))
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).statObject(j)))
                                    Me.DesignSurface2.Invalidate()
                                End If
                            End If
                        Else 'Out of bounds else
                            ' In range: a running fan gets the getColor(temp(j)) fill whether or
                            ' not its coil works, and a stopped coil also adds the coil overlays.
                            If (SupCoolobject(i).inds = False) Then
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then 'working
                                        drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    Else
                                        drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_coilobject(j)))
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).coilObject(j)))
                                        Me.DesignSurface2.Invalidate()

                                    End If
                                Else
                                    ' A stopped fan forces a white fill even though the value is
                                    ' in range, so the color scale only appears on strips whose
                                    ' fan runs.
                                    drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_statobject(j)))
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).statObject(j)))
                                    Me.DesignSurface2.Invalidate()

                                End If
                            Else

                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then 'working
                                        drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    Else
                                        drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_coilobject(j)))
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).coilObject(j)))
                                        Me.DesignSurface2.Invalidate()
                                    End If
                                Else
                                    drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_statobject(j)))
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).statObject(j)))
                                    Me.DesignSurface2.Invalidate()
                                End If
                            End If
                        End If
                        ' Step along the split axis so the next strip starts where this one ended.
                        If SupCoolobject(i).align = 0 Then
                            x = x + width 'To draw the next SupCool towards right
                        Else
                            y = y + height 'To draw the next SupCool downwards
                        End If
                        ' count is a running index over every strip drawn in this call, across all
                        ' coolers, starting at 0, and is passed to drawRec with each rectangle.
                        count += 1
                    Next
                End If
            End If
        Next
        ' The label receives the rounded lower and upper bounds, not the span now held in
        ' maxvalue.
        putthelabel(minvalue, minvaluec)
    End Function

    ''' <summary>
    ''' Follows plotXDVclipdata step for step, but for coolers whose make is SupCoolList.XDO. It is
    ''' driven by minXDO, maxXDO and postEntityXDO and reads each object's XDO results, with the
    ''' same white blanking and overlay rules.
    ''' </summary>
    Function plotXDOclipdata()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim temp() As Double
        Dim minvalue As Double
        Dim maxvalue As Double
        Dim minvaluec As Double
        Dim x As Double
        Dim y As Double
        Dim width As Double
        Dim height As Double
        Dim count As Integer = 0
        ' Rounding happens before the equality test, so bounds typed as 20 and 20.004 both become
        ' 20 and take the equal-bounds path below.
        minvalue = Math.Round(CDbl(minXDO.Text), 2)
        maxvalue = Math.Round(CDbl(maxXDO.Text), 2)
        minvaluec = maxvalue
        ' Equal bounds keep maxvalue as the bound rather than a zero span, so an exact match
        ' normalizes to 0.
        If minvalue <> maxvalue Then
            maxvalue = maxvalue - minvalue
        End If
        ' The cases map 0 to return temperature, 1 to supply temperature and 2 to cooling
        ' capacity, matching the label texts each case writes.
        k = postEntityXDO.SelectedIndex
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag Then
                If SupCoolobject(i).make = SupCoolList.XDO Then
                    ' temp is rebuilt with num + 1 zeros for each XDO cooler.
                    ReDim temp(SupCoolobject(i).num)
                    x = SupCoolobject(i).SupCoolGraphicobject.X
                    y = SupCoolobject(i).SupCoolGraphicobject.Y
                    ' Strips are split along the width for align 0 and along the height otherwise,
                    ' as for XDV coolers.
                    If SupCoolobject(i).align = 0 Then
                        width = SupCoolobject(i).SupCoolGraphicobject.Width / SupCoolobject(i).num
                        height = SupCoolobject(i).SupCoolGraphicobject.Height
                    Else
                        width = SupCoolobject(i).SupCoolGraphicobject.Width
                        height = SupCoolobject(i).SupCoolGraphicobject.Height / SupCoolobject(i).num
                    End If

                    For j = 0 To SupCoolobject(i).num - 1
                        Select Case k 'Select Parameter
                            Case 0
                                DisXDOTempUnit(tmUnit) 'Temperature
                                Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDO.rtTemp(j), 0), tmUnit)
                                ' With bounds 18 and 24 the span is 6, so a converted 21 gives
                                ' 0.5, while 17.9 or 24.1 gives -1.
                                If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                                If itemp < minvalue Then temp(j) = -1 'Value lesser than minimum
                                If itemp > minvaluec Then temp(j) = -1 'Value greater than maximum
                                cracLbText.Text = "XDO Average Return Temperature" + " (" + minXDOunit.Text + ")"
                                legtext.Text = "XDO Average Return Temperature" + " (" + minXDOunit.Text + ")"
                            Case 1
                                DisXDOTempUnit(tmUnit) 'Temperature
                                Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDO.spTemp(j), 0), tmUnit)
                                If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                                If itemp < minvalue Then temp(j) = -1 'Value lesser than minimum
                                If itemp > minvaluec Then temp(j) = -1 'Value greater than maximum
                                cracLbText.Text = "XDO Average Supply Temperature" + " (" + minXDOunit.Text + ")"
                                legtext.Text = "XDO Average Supply Temperature" + " (" + minXDOunit.Text + ")"

                            Case 2
                                DisXDOccapunit(cpUnit) 'Cooling Capacity
                                Dim iccap As Double = Math.Round(returnCCapUsingUnit(SupCoolobject(i).XDO.flux(j) * 1000, cpUnit), 2)
                                ' With bounds 0 and 50 the span is 50, so a rounded capacity of
                                ' 12.5 maps to 0.25 and 50.01 maps to -1.
                                If iccap >= minvalue And iccap <= minvaluec Then temp(j) = (iccap - minvalue) / maxvalue 'Value within Range
                                If iccap < minvalue Then temp(j) = -1 'Value lesser than minimum
                                If iccap > minvaluec Then temp(j) = -1 'Value greater than maximum
                                cracLbText.Text = "XDO Cooling Capacity" + " (" + minXDOunit.Text + ")"
                                legtext.Text = "XDO Cooling Capacity" + " (" + minXDOunit.Text + ")"
                        End Select
                        ' A -1 marker draws a white fill, and overlays still follow the fan and
                        ' coil state.
                        If temp(j) < -0.5 Then 'Out of bounds
                            ' inds False means one shared status at index 0 for all strips of this
                            ' cooler.
                            If (SupCoolobject(i).inds = False) Then
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then 'working
                                        drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    Else
                                        drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_coilobject(j)))
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).coilObject(j)))
                                        Me.DesignSurface2.Invalidate()
                                    End If
                                Else
                                    drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_statobject(j)))
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).statObject(j)))
                                    Me.DesignSurface2.Invalidate()
                                End If
                            Else
                                ' Per-strip status: fanstatus(j) and coilstatus(j) decide the
                                ' overlays for this strip only.
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then 'working
                                        drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    Else
                                        drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_coilobject(j)))
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).coilObject(j)))
                                        Me.DesignSurface2.Invalidate()
                                    End If
                                Else
                                    drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_statobject(j)))
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).statObject(j)))
                                    Me.DesignSurface2.Invalidate()
                                End If
                            End If
                        Else 'Out of bounds else
                            ' In range with a running fan: the strip gets the scaled color, plus
                            ' coil overlays when the coil is not working.
                            If (SupCoolobject(i).inds = False) Then
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then 'working
                                        drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    Else
                                        drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_coilobject(j)))
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).coilObject(j)))
                                        Me.DesignSurface2.Invalidate()
                                    End If
                                Else
                                    ' A stopped fan overrides the in-range color with white and
                                    ' adds the stat overlays.
                                    drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_statobject(j)))
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).statObject(j)))
                                    Me.DesignSurface2.Invalidate()
                                End If
                            Else
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then 'working
                                        drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    Else
                                        drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_coilobject(j)))
                                        DesignSurface2.drawingObjects.Add((SupCoolobject(i).coilObject(j)))
                                        Me.DesignSurface2.Invalidate()
                                    End If
                                Else
                                    drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "supcool", SupCoolobject(i).name)
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).cross_statobject(j)))
                                    DesignSurface2.drawingObjects.Add((SupCoolobject(i).statObject(j)))
                                    Me.DesignSurface2.Invalidate()
                                End If
                            End If
                        End If
                        ' Advance to the next strip's position along the split axis.
                        If SupCoolobject(i).align = 0 Then
                            x = x + width 'To draw the next SupCool towards right
                        Else
                            y = y + height 'To draw the next SupCool downwards
                        End If
                        ' Running strip index shared across all XDO coolers drawn in this call.
                        count += 1
                    Next
                End If
            End If
        Next
        ' Pass the rounded lower and upper bounds to the legend.
        putthelabel(minvalue, minvaluec)
    End Function

    ''' <summary>
    ''' Paints every strip of each flagged rack for the quantity chosen in postEntityRack, using
    ''' bounds from minRack and maxRack. Unlike the clip routines, out-of-range values are clamped
    ''' to the ends of the scale, so no strip is left white.
    ''' </summary>
    Function plotracklocdata()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim temp() As Double
        Dim minvalue As Double
        Dim maxvalue As Double
        Dim minvaluec As Double
        Dim x As Double
        Dim y As Double
        Dim width As Double
        Dim height As Double
        Dim count As Integer = 0
        ' Parsed with CDbl, so non-numeric text throws, and rounded to two decimals before use.
        minvalue = Math.Round(CDbl(minRack.Text), 2)
        maxvalue = Math.Round(CDbl(maxRack.Text), 2)
        minvaluec = maxvalue
        ' Equal bounds keep maxvalue as the bound so the division below never uses a zero span
        ' from equal inputs.
        If minvalue <> maxvalue Then
            maxvalue = maxvalue - minvalue
        End If
        ' The cases map 0 to minimum inlet, 1 to maximum inlet, 2 to average inlet, 3 to exit
        ' temperature and 4 to power.
        k = postEntityRack.SelectedIndex
        ' The unit displays are set once before the loop, so they change even when no rack is
        ' flagged; the label texts still change only inside the loop.
        DisRackTempUnit(tmUnit)
        If k = 4 Then DisRackpowerUnit(pwUnit)
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                ' num + 1 zeroed slots per rack, reset for each rack.
                ReDim temp(rackObject(i).num)
                x = rackObject(i).rackGraphicobject.X
                y = rackObject(i).rackGraphicobject.Y
                ' rackAlign 0 divides the width into num strips; any other value divides the
                ' height.
                If rackObject(i).rackAlign = 0 Then
                    width = rackObject(i).rackGraphicobject.Width / rackObject(i).num
                    height = rackObject(i).rackGraphicobject.Height
                Else
                    width = rackObject(i).rackGraphicobject.Width
                    height = rackObject(i).rackGraphicobject.Height / rackObject(i).num
                End If

                For j = 0 To rackObject(i).num - 1
                    Select Case k 'Select Parameter
                        Case 0
                            Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).min_itemp(j), 0), tmUnit)
                            ' With bounds 20 and 30 the span is 10: 25 gives 0.5, 35 is clamped to
                            ' 1 and 15 to 0. A rack outside the range therefore shows an end color
                            ' rather than white.
                            If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                            If itemp < minvalue Then temp(j) = 0 'Value lesser than minimum
                            If itemp > minvaluec Then temp(j) = 1 'Value greater than maximum
                            cracLbText.Text = "Minimum Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                            legtext.Text = "Minimum Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                        Case 1
                            Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).max_itemp(j), 0), tmUnit)
                            If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                            If itemp < minvalue Then temp(j) = 0 'Value lesser than minimum
                            If itemp > minvaluec Then temp(j) = 1 'Value greater than maximum
                            cracLbText.Text = "Maximum Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                            legtext.Text = "Maximum Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                        Case 2
                            Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).ave_itemp(j), 0), tmUnit)
                            If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                            If itemp < minvalue Then temp(j) = 0 'Value lesser than minimum
                            If itemp > minvaluec Then temp(j) = 1 'Value greater than maximum
                            cracLbText.Text = "Average Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                            legtext.Text = "Average Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                        Case 3
                            Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).outlet_temp(j), 0), tmUnit)
                            If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                            If itemp < minvalue Then temp(j) = 0 'Value lesser than minimum
                            If itemp > minvaluec Then temp(j) = 1 'Value greater than maximum
                            cracLbText.Text = "Rack Exit Temperature" + " (" + minRackUnit.Text + ")"
                            legtext.Text = "Rack Exit Temperature" + " (" + minRackUnit.Text + ")"
                        Case 4
                            ' Power is heat_flux times 1000 converted with pwUnit. Unlike cooler
                            ' capacity it is not rounded, so the comparisons use the full
                            ' converted value.
                            DisRackpowerUnit(pwUnit)
                            Dim iccap As Double = returnCCapUsingUnit(rackObject(i).heat_flux(j) * 1000, pwUnit)
                            If iccap >= minvalue And iccap <= minvaluec Then temp(j) = (iccap - minvalue) / maxvalue 'Value within Range
                            If iccap < minvalue Then temp(j) = 0 'Value lesser than minimum
                            If iccap > minvaluec Then temp(j) = 1 'Value greater than maximum
                            ' The power label reuses minRackUnit.Text for its unit.
                            cracLbText.Text = "Rack Power" + " (" + minRackUnit.Text + ")"
                            legtext.Text = "Rack Power" + " (" + minRackUnit.Text + ")"
                    End Select

                    ' There are no status overlays for racks, and the fill always comes from
                    ' getColor. If no case matched, temp(j) stays 0 and the strip takes the bottom
                    ' color.
                    drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2, "RACK", rackObject(i).name)

                    ' Move to the next rack strip along the split axis.
                    If rackObject(i).rackAlign = 0 Then
                        x = x + width 'To draw the next rack towards right
                    Else
                        y = y + height 'To draw the next rack downwards
                    End If
                    ' Running strip index across all racks in this call.
                    count += 1
                Next
            End If
        Next
        ' Legend gets the rounded lower and upper bounds.
        putthelabel(minvalue, minvaluec)
    End Function


    ''' <summary>
    ''' Same as plotracklocdata except that values outside the bounds become the -1 marker and their
    ''' strips are drawn white instead of being clamped.
    ''' </summary>
    Function plotrackclipdata()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim temp() As Double
        Dim minvalue As Double
        Dim maxvalue As Double
        Dim minvaluec As Double
        Dim x As Double
        Dim y As Double
        Dim width As Double
        Dim height As Double
        Dim count As Integer = 0
        ' Same parsing and two-decimal rounding as plotracklocdata, with the same exception on
        ' non-numeric text.
        minvalue = Math.Round(CDbl(minRack.Text), 2)
        maxvalue = Math.Round(CDbl(maxRack.Text), 2)
        minvaluec = maxvalue
        ' Equal bounds leave maxvalue as the bound itself rather than a zero span.
        If minvalue <> maxvalue Then
            maxvalue = maxvalue - minvalue
        End If
        ' The case numbers match those of plotracklocdata: 0 to 3 are temperatures and 4 is power.
        k = postEntityRack.SelectedIndex
        DisRackTempUnit(tmUnit)
        ' The power unit display is set up front only when power is chosen, and again per strip in
        ' Case 4.
        If k = 4 Then DisRackpowerUnit(pwUnit)
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                ' Fresh zeroed buffer of num + 1 slots for each rack.
                ReDim temp(rackObject(i).num)
                x = rackObject(i).rackGraphicobject.X
                y = rackObject(i).rackGraphicobject.Y
                ' Strip split by rackAlign as in plotracklocdata.
                If rackObject(i).rackAlign = 0 Then
                    width = rackObject(i).rackGraphicobject.Width / rackObject(i).num
                    height = rackObject(i).rackGraphicobject.Height
                Else
                    width = rackObject(i).rackGraphicobject.Width
                    height = rackObject(i).rackGraphicobject.Height / rackObject(i).num
                End If

                For j = 0 To rackObject(i).num - 1
                    Select Case k 'Select Parameter
                        Case 0
                            Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).min_itemp(j), 0), tmUnit)
                            If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                            ' Below the minimum and above the maximum both map to -1 here, where
                            ' plotracklocdata uses 0 and 1. With bounds 20 and 30, 15 and 35 both
                            ' end up white.
                            If itemp < minvalue Then temp(j) = -1 'Value lesser than minimum
                            If itemp > minvaluec Then temp(j) = -1 'Value greater than maximum
                            cracLbText.Text = "Minimum Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                            legtext.Text = "Minimum Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                        Case 1
                            Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).max_itemp(j), 0), tmUnit)
                            If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                            If itemp < minvalue Then temp(j) = -1 'Value lesser than minimum
                            If itemp > minvaluec Then temp(j) = -1 'Value greater than maximum
                            cracLbText.Text = "Maximum Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                            legtext.Text = "Maximum Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                        Case 2
                            Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).ave_itemp(j), 0), tmUnit)
                            If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                            If itemp < minvalue Then temp(j) = -1 'Value lesser than minimum
                            If itemp > minvaluec Then temp(j) = -1 'Value greater than maximum
                            cracLbText.Text = "Average Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                            legtext.Text = "Average Rack Inlet Temperature" + " (" + minRackUnit.Text + ")"
                        Case 3
                            Dim itemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).outlet_temp(j), 0), tmUnit)
                            If itemp >= minvalue And itemp <= minvaluec Then temp(j) = (itemp - minvalue) / maxvalue 'Value within Range
                            If itemp < minvalue Then temp(j) = -1 'Value lesser than minimum
                            If itemp > minvaluec Then temp(j) = -1 'Value greater than maximum
                            cracLbText.Text = "Rack Exit Temperature" + " (" + minRackUnit.Text + ")"
                            legtext.Text = "Rack Exit Temperature" + " (" + minRackUnit.Text + ")"
                        Case 4
                            DisRackpowerUnit(pwUnit)
                            ' Unrounded converted power, so a value just above the typed maximum
                            ' is blanked.
                            Dim iccap As Double = returnCCapUsingUnit(rackObject(i).heat_flux(j) * 1000, pwUnit)
                            If iccap >= minvalue And iccap <= minvaluec Then temp(j) = (iccap - minvalue) / maxvalue 'Value within Range
                            If iccap < minvalue Then temp(j) = -1 'Value lesser than minimum
                            If iccap > minvaluec Then temp(j) = -1 'Value greater than maximum
                            cracLbText.Text = "Rack Power" + " (" + minRackUnit.Text + ")"
                            legtext.Text = "Rack Power" + " (" + minRackUnit.Text + ")"
                    End Select

                    ' -0.5 separates the -1 marker from in-range fractions of 0 or more.
                    If temp(j) < -0.5 Then 'Out of bounds
                        drawRec(x, y, width, height, Color.White, count, True, Color.Black, 2, "RACK", rackObject(i).name)
                    Else 'Out of bounds else

                        ' An in-range value, or a strip whose case did not match, is filled from
                        ' getColor.
                        drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2, "RACK", rackObject(i).name)

                    End If

                    ' Advance to the next strip position.
                    If rackObject(i).rackAlign = 0 Then
                        x = x + width 'To draw the next rack towards right
                    Else
                        y = y + height 'To draw the next rack downwards
                    End If
                    ' Running strip index across all racks drawn.
                    count += 1
                Next
            End If
        Next
        ' Rounded bounds go to the legend.
        putthelabel(minvalue, minvaluec)
    End Function

    ''' <summary>
    ''' Colors tile strips by flow rate, with bounds found from the data rather than typed in. A
    ''' first pass collects the smallest nonzero flow and the largest flow over all flagged tiles,
    ''' and a second pass scales and draws each strip. The bounds are converted to frUnit only for
    ''' puttilelabel.
    ''' </summary>
    Function plottileglobdata()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim temp() As Double
        ' These start beyond any expected flow so the first tile's values replace them. With no
        ' flagged tile they survive unchanged to the label.
        Dim minvalue As Double = 10000
        Dim maxvalue As Double = -10000
        ' In the first pass these hold one tile's extremes; afterwards minvaluec is reused as the
        ' global upper bound.
        Dim minvaluec As Double
        Dim maxvaluec As Double
        Dim x As Double
        Dim y As Double
        Dim width As Double
        Dim height As Double
        Dim count As Integer = 0


        For i = 0 To tile_count - 1
            If tileobject(i).flag Then
                ' num + 1 slots: the last one stays 0 as padding and is sorted in with the data.
                ReDim temp(tileobject(i).num)
                For j = 0 To tileobject(i).num - 1
                    temp(j) = tileobject(i).flowdata(j)
                Next
                ' For example, flows 0.4, 0 and 0.9 fill [0.4, 0, 0.9, 0], which sorts to [0, 0,
                ' 0.4, 0.9].
                Array.Sort(temp) 'Minimum and maximum values

                ' The scan includes the padding slot and takes the first nonzero value, 0.4 in the
                ' example, so zero flows never set the lower bound. If every slot is zero nothing
                ' is assigned and minvaluec keeps the previous tile's value, or 0 before any.
                For j = 0 To tileobject(i).num
                    If Not temp(j) = 0 Then
                        minvaluec = temp(j)
                        Exit For
                    End If
                Next

                ' After sorting, the last slot is the largest, 0.9 in the example. When every flow
                ' is negative the padding 0 sorts last, and the slot below it is the largest.
                maxvaluec = largestTileFlow(temp, tileobject(i).num)
                ' Fold this tile's extremes into the global ones.
                If minvaluec < minvalue Then minvalue = minvaluec
                If maxvaluec > maxvalue Then maxvalue = maxvaluec
            End If
        Next

        ' minvaluec becomes the global upper bound and maxvalue the span; extremes 0.2 and 1.0
        ' give minvaluec 1.0 and maxvalue 0.8.
        minvaluec = maxvalue
        If minvalue <> maxvalue Then
            maxvalue = maxvalue - minvalue
        End If
        ' Only index 0, flow rate, has a case, so any other selection leaves temp(j) at 0 for
        ' every strip.
        k = postEntityTile.SelectedIndex

        For i = 0 To tile_count - 1
            If tileobject(i).flag Then
                ' The buffer from the first pass is discarded and rebuilt with zeros.
                ReDim temp(tileobject(i).num)
                x = tileobject(i).tileGraphicobject.X
                y = tileobject(i).tileGraphicobject.Y
                ' Start from the full rectangle, then divide the width (align 0) or the height by
                ' num.
                width = tileobject(i).tileGraphicobject.Width
                height = tileobject(i).tileGraphicobject.Height
                If tileobject(i).align = 0 Then
                    width = width / tileobject(i).num
                Else
                    height = height / tileobject(i).num
                End If

                For j = 0 To tileobject(i).num - 1
                    Select Case k 'Select Parameter
                        Case 0
                            ' No clipping is done here. A zero flow, skipped when finding the
                            ' minimum, scales below 0: with minimum 0.2 and span 0.8, a flow of
                            ' 0.6 gives 0.5 and a flow of 0 gives -0.25, passed straight to
                            ' getColor.
                            temp(j) = (tileobject(i).flowdata(j) - minvalue) / maxvalue
                            cracLbText.Text = "Flow Rate Through Tiles" + " (" + minTileunit.Text + ")"
                            legtext.Text = "Flow Rate Through Tiles" + " (" + minTileunit.Text + ")"
                    End Select

                    ' Called without the tag and name arguments that the rack and cooler routines
                    ' pass.
                    drawRec(x, y, width, height, getColor(temp(j)), count, True, Color.Black, 2)

                    ' Step to the next tile strip.
                    If tileobject(i).align = 0 Then
                        x = x + width 'To draw the next tile towards right
                    Else
                        y = y + height 'To draw the next tile downwards
                    End If

                    ' Running strip index across all tiles drawn.
                    count += 1
                Next
            End If
        Next

        ' The bounds are converted only after drawing, so colors are scaled on the stored flows
        ' while the legend shows them in frUnit. returnFlowtoSi with code 0 runs first, then
        ' returnFlowUsingUnit applies the chosen unit.
        minvalue = returnFlowUsingUnit(returnFlowtoSi(minvalue, 0), frUnit)
        minvaluec = returnFlowUsingUnit(returnFlowtoSi(minvaluec, 0), frUnit)
        ' frUnit 0 rounds the displayed bounds to whole numbers; any other unit keeps two
        ' decimals.
        If frUnit = 0 Then
            minvalue = Math.Round(minvalue)
            minvaluec = Math.Round(minvaluec)
        Else
            minvalue = Math.Round(minvalue, 2)
            minvaluec = Math.Round(minvaluec, 2)
        End If
        ' Legend receives the converted lower and upper flow bounds.
        puttilelabel(minvalue, minvaluec)
    End Function
End Class
