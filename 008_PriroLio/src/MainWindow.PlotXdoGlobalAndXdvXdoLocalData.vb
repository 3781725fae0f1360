' Colours the XDO and XDV cooling units on DesignSurface2 by one quantity: average return
' temperature, average supply temperature or cooling capacity. Each routine first scans every
' flagged unit of its make for the extremes of all three quantities, then picks a range for the
' quantity chosen in its combo box, then walks the units again, cutting each unit's graphic into
' num equal cells along its alignment and drawing each cell through drawRec with a getColor colour
' from a 0-to-1 fraction. The global XDO plot scales raw values by the scanned range and converts
' only the legend ends afterwards. The two local plots take the range from their min and max text
' boxes and convert each cell value with tmUnit or cpUnit before scaling and clamping it. Every
' routine ends by passing the legend's low and high values to putthelabel.
Option Strict Off
Option Explicit On

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the XDO units with a colour range taken from the data: the lowest non-zero value and
    ''' the highest value of the selected quantity across all flagged XDO units. Unlike the local
    ''' routines it has a parallel-simulation branch that draws cells according to the chosen
    ''' trial's unit list. It shares SupCoolobject, SupCool_count, DesignSurface2 and the unit and
    ''' caption controls with the two local routines.
    ''' </summary>
    Public Function plotxdoglobdata()

        ' supCoolArr is reused: during the scans it is a sorted scratch copy of one unit's values,
        ' and in the drawing pass it holds each cell's colour fraction.
        Dim supCoolArr() As Double
        ' The running extremes start at 10000 and -10000 so the first unit's values replace them;
        ' if no flagged XDO unit exists they keep these seeds and carry them into the range below.
        Dim minrtTemp As Double = 10000
        Dim maxrtTemp As Double = -10000
        Dim minspTemp As Double = 10000
        Dim maxspTemp As Double = -10000
        Dim minflux As Double = 10000
        Dim maxflux As Double = -10000
        ' Holds one unit's lowest non-zero and highest entry from a single sorted scan, folded
        ' into the running extremes after each unit.
        Dim minValuecompare As Double
        Dim maxValuecompare As Double '上下限
        Dim global_min As Double
        Dim global_max As Double
        Dim global_value As Double
        Dim gX As Double
        Dim gY As Double
        Dim gW As Double
        Dim gH As Double
        ' cellcount numbers cells across all units in drawing order, not per unit, and is handed
        ' to drawRec as the cell index.
        Dim cellcount As Integer = 0
        Dim count_entities As Integer
        Dim num_entities As Boolean
        Dim num As Integer

        ' Entries of SupCoolobject run from 0 to SupCool_count - 1.
        count_entities = SupCool_count - 1
        For supIdx = 0 To count_entities
            ' Only flagged units of make XDO take part; every other entry is skipped in each of
            ' the four passes.
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDO Then
                    num_entities = True
                    ' ReDim to num gives num + 1 slots (0 to num), but only 0 to num - 1 are
                    ' filled, so the last slot holds 0 and joins the sort.
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    For num = 0 To SupCoolobject(supIdx).num - 1
                        supCoolArr(num) = SupCoolobject(supIdx).XDO.rtTemp(num)
                    Next num
                    ' After an ascending sort the search below starts from the smallest entry, and
                    ' because zeros sort in with the data, the first non-zero entry is the
                    ' smallest non-zero value. Example: rtTemp {24, 0, 21} plus the spare 0 sorts
                    ' to {0, 0, 21, 24}, giving 21.
                    Array.Sort(supCoolArr)
                    ' If every slot is 0 the loop ends without jumping and minValuecompare keeps
                    ' the previous unit's value (0 for the first unit) before falling through to
                    ' skip1.
                    For num = 0 To SupCoolobject(supIdx).num
                        If supCoolArr(num) <> 0 Then
                            minValuecompare = supCoolArr(num)
                            GoTo skip1
                        End If
                    Next num
' The last slot after sorting is the largest entry; with the spare 0 in the array it is never
' below 0. In the example above it is 24.
skip1:              maxValuecompare = supCoolArr(SupCoolobject(supIdx).num)
                    ' Folds this unit into the extremes over all XDO units.
                    If minValuecompare < minrtTemp Then minrtTemp = minValuecompare
                    If maxValuecompare > maxrtTemp Then maxrtTemp = maxValuecompare
                End If
            End If
        Next supIdx
        '/* find the minimum and maximum of supply temperature */
        For supIdx = 0 To count_entities
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDO Then
                    num_entities = True
                    ' Same scan as for return temperature, now over spTemp; the separate label
                    ' skip2 keeps the jump inside this pass.
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    For num = 0 To SupCoolobject(supIdx).num - 1
                        supCoolArr(num) = SupCoolobject(supIdx).XDO.spTemp(num)
                    Next num
                    ' Sorting puts the spare zero and any zero readings ahead of the positive
                    ' supply values, so the search below skips past them.
                    Array.Sort(supCoolArr)
                    For num = 0 To SupCoolobject(supIdx).num
                        If supCoolArr(num) <> 0 Then
                            minValuecompare = supCoolArr(num)
                            GoTo skip2
                        End If
                    Next num
skip2:              maxValuecompare = supCoolArr(SupCoolobject(supIdx).num)
                    If minValuecompare < minspTemp Then minspTemp = minValuecompare
                    If maxValuecompare > maxspTemp Then maxspTemp = maxValuecompare
                End If
            End If
        Next supIdx

        '/* find the minimum and maximum of c_cap */

        For supIdx = 0 To count_entities
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDO Then
                    num_entities = True
                    ' Third pass of the same shape, over the flux values that the drawing pass
                    ' labels as cooling capacity.
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    For num = 0 To SupCoolobject(supIdx).num - 1
                        supCoolArr(num) = SupCoolobject(supIdx).XDO.flux(num)
                    Next num
                    Array.Sort(supCoolArr)
                    For num = 0 To SupCoolobject(supIdx).num
                        If supCoolArr(num) <> 0 Then
                            minValuecompare = supCoolArr(num)
                            GoTo skip3
                        End If
                    Next num
skip3:              maxValuecompare = supCoolArr(SupCoolobject(supIdx).num)
                    If minValuecompare < minflux Then minflux = minValuecompare
                    If maxValuecompare > maxflux Then maxflux = maxValuecompare
                End If
            End If
        Next supIdx
        ' Index 0 is return temperature, 1 supply temperature and 2 cooling capacity, matching the
        ' captions set in the drawing pass. Any other index leaves global_min, global_max and
        ' global_value at 0.
        Select Case postEntityXDO.SelectedIndex
            Case 0
                global_min = minrtTemp
                global_max = maxrtTemp
                ' global_value keeps the raw maximum for the legend, because global_max is about
                ' to become the width of the range.
                global_value = maxrtTemp
                ' global_max becomes max - min so that (v - min) / global_max maps the range onto
                ' 0 to 1. Example: min 18 and max 30 give 12, and a cell at 24 scales to (24 - 18)
                ' / 12 = 0.5. When min equals max, global_max keeps that value and serves as the
                ' divisor unchanged.
                If global_min <> global_max Then
                    global_max = global_max - global_min
                End If
            Case 1
                global_min = minspTemp
                global_max = maxspTemp
                global_value = maxspTemp
                If global_min <> global_max Then
                    global_max = global_max - global_min
                End If
            Case 2
                global_min = minflux
                global_max = maxflux
                global_value = maxflux
                If global_min <> global_max Then
                    global_max = global_max - global_min
                End If
        End Select
        ' Drawing pass: same unit filter as the scans, with the array re-sized per unit to hold
        ' one fraction per cell.
        For supIdx = 0 To count_entities
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDO Then
                    num_entities = True
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    ' Each unit's cells start at its graphic's top-left corner and together fill
                    ' its rectangle.
                    gX = SupCoolobject(supIdx).SupCoolGraphicobject.X
                    gY = SupCoolobject(supIdx).SupCoolGraphicobject.Y

                    ' align 0 lays the cells side by side across the width; any other value stacks
                    ' them down the height. Example: a 120-wide, 40-high graphic with num 4 and
                    ' align 0 gives 30-by-40 cells at X, X + 30, X + 60 and X + 90.
                    If SupCoolobject(supIdx).align = 0 Then
                        gW = SupCoolobject(supIdx).SupCoolGraphicobject.Width / SupCoolobject(supIdx).num
                        gH = SupCoolobject(supIdx).SupCoolGraphicobject.Height
                    Else
                        gW = SupCoolobject(supIdx).SupCoolGraphicobject.Width
                        gH = SupCoolobject(supIdx).SupCoolGraphicobject.Height / SupCoolobject(supIdx).num

                    End If
                    For ic = 0 To SupCoolobject(supIdx).num - 1
                        ' The selection is read again for every cell, so the unit routine and both
                        ' captions run once per cell and the last cell drawn leaves its text in
                        ' place.
                        Select Case postEntityXDO.SelectedIndex
                            Case 0
                                ' disXDOtempunit is called with the current temperature unit
                                ' before minXDOunit.Text is read into the caption.
                                disXDOtempunit(tmUnit)
                                ' Here the raw value is scaled by the raw range with no unit
                                ' conversion and no clamping; a value below global_min, such as a
                                ' zero skipped by the minimum search, gives a fraction under 0
                                ' that goes to getColor as it is.
                                supCoolArr(ic) = (SupCoolobject(supIdx).XDO.rtTemp(ic) - global_min) / global_max
                                cracLbText.Text = ("XDO Average Return Temperature" & " (" & minXDOunit.Text & ")")
                                legtext.Text = ("XDO Average Return Temperature" & " (" & minXDOunit.Text & ")")
                            Case 1
                                disXDOtempunit(tmUnit)
                                supCoolArr(ic) = (SupCoolobject(supIdx).XDO.spTemp(ic) - global_min) / global_max
                                cracLbText.Text = ("XDO Average Supply Temperature" & " (" & minXDOunit.Text & "F)")
                                legtext.Text = ("XDO Average Supply Temperature" & " (" & minXDOunit.Text & "F)")
                            Case 2
                                ' Capacity cells call disXDOccapunit with cpUnit rather than the
                                ' temperature routine before the caption reads minXDOunit.Text.
                                disXDOccapunit(cpUnit)
                                supCoolArr(ic) = (SupCoolobject(supIdx).XDO.flux(ic) - global_min) / global_max
                                cracLbText.Text = ("XDO Cooling Capacity" & " (" & minXDOunit.Text & ")")
                                legtext.Text = ("XDO Cooling Capacity" & " (" & minXDOunit.Text & ")")
                        End Select
                        ' Plain drawing runs when ParaSimFlag is 0, or when trials exist and
                        ' Trial0 is selected; any other selected trial goes to the branch that
                        ' checks that trial's unit list.
                        If ParaSimFlag = 0 Or (ArrAllParaSim.Count > 0 And cmbParaSimForCV.SelectedItem = "Trial0") Then
                            ' inds False reads fan and coil status from entry 0 for every cell of
                            ' the unit; True reads each cell's own entry at ic.
                            If (SupCoolobject(supIdx).inds = False) Then
                                ' Running fan and running coil give only the colour; coil off
                                ' keeps the colour and adds the coil cross and coil symbol for
                                ' cell ic; fan off paints the cell white with the status cross and
                                ' symbol, whatever the coil says.
                                If SupCoolobject(supIdx).fanstatus(0) = True Then
                                    If SupCoolobject(supIdx).coilstatus(0) = True Then
                                        drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                    Else
                                        drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                        ' Overlay objects are added to drawingObjects after the
                                        ' cell is drawn, and Invalidate makes the surface repaint
                                        ' with them.
                                        DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_coilobject(ic))
                                        DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).coilObject(ic))
                                        DesignSurface2.Invalidate()
                                    End If
                                Else
                                    ' With the fan off the cell is drawn white instead of from its
                                    ' value, and the status cross and symbol for cell ic go on
                                    ' top.
                                    drawRec(gX, gY, gW, gH, Color.White, cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_statobject(ic))
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).statObject(ic))
                                    DesignSurface2.Invalidate()
                                End If
                            Else
                                ' Same three outcomes as above, but fan and coil are read at ic,
                                ' so cells of one unit can show different states.
                                If SupCoolobject(supIdx).fanstatus(ic) = True Then
                                    If SupCoolobject(supIdx).coilstatus(ic) = True Then
                                        drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                    Else
                                        drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                        DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_coilobject(ic))
                                        DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).coilObject(ic))
                                        DesignSurface2.Invalidate()
                                    End If
                                Else
                                    drawRec(gX, gY, gW, gH, Color.White, cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_statobject(ic))
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).statObject(ic))
                                    DesignSurface2.Invalidate()
                                End If
                            End If
                        Else
                            Dim i As New Integer()
                            Dim paraSimObject As New ParaSimVO
                            Dim AllSupForParaSim As New ArrayList
                            ' The trial number is the text after the first five characters of the
                            ' selected item, so "Trial3" gives 3 and selects ArrAllParaSim(2);
                            ' CInt raises an exception if that remainder isn't numeric.
                            Dim PSName As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                            Dim paraSimNo As Integer
                            paraSimNo = CInt(PSName)
                            paraSimObject = ArrAllParaSim(paraSimNo - 1)
                            ' ArrSup is taken from the chosen trial and compared by name with this
                            ' unit in the loop below.
                            AllSupForParaSim = paraSimObject.ArrSup
                            ' Each entry in the trial's unit list up to the matching name causes
                            ' one draw of this cell. A matching name draws it by fan and coil
                            ' status and ends the search, and any other name draws it black.
                            For i = 0 To AllSupForParaSim.Count - 1
                                ' Entries are compared through ToString, so any entry matches by
                                ' its text alone.
                                If AllSupForParaSim(i).ToString = SupCoolobject(supIdx).name Then
                                    ' On a match the cell follows the same fan and coil rules as
                                    ' the non-trial branch.
                                    If (SupCoolobject(supIdx).inds = False) Then
                                        If SupCoolobject(supIdx).fanstatus(0) = True Then
                                            If SupCoolobject(supIdx).coilstatus(0) = True Then
                                                drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                            Else
                                                drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_coilobject(ic))
                                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).coilObject(ic))
                                                DesignSurface2.Invalidate()
                                            End If
                                        Else
                                            drawRec(gX, gY, gW, gH, Color.White, cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                            DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_statobject(ic))
                                            DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).statObject(ic))
                                            DesignSurface2.Invalidate()
                                        End If
                                    Else
                                        If SupCoolobject(supIdx).fanstatus(ic) = True Then
                                            If SupCoolobject(supIdx).coilstatus(ic) = True Then
                                                drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                            Else
                                                drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_coilobject(ic))
                                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).coilObject(ic))
                                                DesignSurface2.Invalidate()
                                            End If
                                        Else
                                            drawRec(gX, gY, gW, gH, Color.White, cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                            DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_statobject(ic))
                                            DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).statObject(ic))
                                            DesignSurface2.Invalidate()
                                        End If
                                    End If
                                    ' Leaving at the first match means entries after it add no
                                    ' further draws for this cell.
                                    Exit For
                                Else
                                    drawRec(gX, gY, gW, gH, Color.Black, cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                End If

                            Next
                        End If
                        ' Steps to the next cell's corner along the unit's alignment using the
                        ' cell size set above.
                        If SupCoolobject(supIdx).align = 0 Then
                            gX = gX + gW
                        Else
                            gY = gY + gH
                        End If
                        ' cellcount keeps rising across all units so each drawn cell position gets
                        ' its own index.
                        cellcount = cellcount + 1
                    Next ic


                End If
            End If
        Next supIdx

        ' Capacity is multiplied by 1000 before conversion, and temperatures pass through
        ' returntokelvinAbsolute with 0 before returntempusingUnitAbsolute. This is the same path the per-cell
        ' values take in the local plots.
        If postEntityXDO.SelectedIndex = 2 Then
            ' Only global_min and global_value are converted here; global_max, now the width of
            ' the range, is not used again.
            global_min = returnCCapUsingUnit(global_min * 1000, cpUnit)
            global_value = returnCCapUsingUnit(global_value * 1000, cpUnit)
        Else
            global_min = returntempusingUnitAbsolute(returntokelvinAbsolute(global_min, 0), tmUnit)
            global_value = returntempusingUnitAbsolute(returntokelvinAbsolute(global_value, 0), tmUnit)
        End If
        ' putthelabel receives the converted low end and the converted raw maximum as the legend
        ' limits.
        putthelabel(global_min, global_value)
    End Function
    ''' <summary>
    ''' Local XDV plot: runs the same three scans over flagged XDV units, but the colour range used
    ''' comes from the minXDV and maxXDV boxes, and each cell value is converted with tmUnit or
    ''' cpUnit before being scaled and clamped to 0 to 1. It has no parallel-simulation branch, so
    ''' every XDV cell is drawn by fan and coil status alone.
    ''' </summary>
    Public Function plotXDVlocdata()

        Dim supCoolArr() As Double
        Dim minrtTemp As Double = 10000
        Dim maxrtTemp As Double = -10000
        Dim minspTemp As Double = 10000
        Dim maxspTemp As Double = -10000
        Dim minflux As Double = 10000
        Dim maxflux As Double = -10000
        Dim minValuecompare As Double
        Dim maxValuecompare As Double '上下限
        Dim global_min As Double
        Dim global_max As Double
        Dim global_value As Double
        Dim gX As Double
        Dim gY As Double
        Dim gW As Double
        Dim gH As Double
        Dim cellcount As Integer = 0
        Dim count_entities As Integer
        Dim num_entities As Boolean
        Dim num As Integer

        count_entities = SupCool_count - 1
        ' Same scan as in the global routine, filtered on make XDV and reading the XDV arrays.
        For supIdx = 0 To count_entities
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDV Then
                    num_entities = True
                    ' As before, the spare last slot stays 0 and sorts in with the data.
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    For num = 0 To SupCoolobject(supIdx).num - 1
                        supCoolArr(num) = SupCoolobject(supIdx).XDV.rtTemp(num)
                    Next num
                    Array.Sort(supCoolArr)
                    For num = 0 To SupCoolobject(supIdx).num
                        If supCoolArr(num) <> 0 Then
                            minValuecompare = supCoolArr(num)
                            GoTo skip1
                        End If
                    Next num
' This unit's lowest non-zero and highest entry update the running XDV extremes.
skip1:              maxValuecompare = supCoolArr(SupCoolobject(supIdx).num)
                    If minValuecompare < minrtTemp Then minrtTemp = minValuecompare
                    If maxValuecompare > maxrtTemp Then maxrtTemp = maxValuecompare
                End If
            End If
        Next supIdx
        '/* find the minimum and maximum of supply temperature */
        For supIdx = 0 To count_entities
            ' Supply-temperature scan over the XDV units, same shape as the pass above.
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDV Then
                    num_entities = True
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    For num = 0 To SupCoolobject(supIdx).num - 1
                        supCoolArr(num) = SupCoolobject(supIdx).XDV.spTemp(num)
                    Next num
                    Array.Sort(supCoolArr)
                    For num = 0 To SupCoolobject(supIdx).num
                        If supCoolArr(num) <> 0 Then
                            minValuecompare = supCoolArr(num)
                            GoTo skip2
                        End If
                    Next num
skip2:              maxValuecompare = supCoolArr(SupCoolobject(supIdx).num)
                    If minValuecompare < minspTemp Then minspTemp = minValuecompare
                    If maxValuecompare > maxspTemp Then maxspTemp = maxValuecompare
                End If
            End If
        Next supIdx

        '/* find the minimum and maximum of c_cap */

        For supIdx = 0 To count_entities
            ' Capacity scan over the XDV flux values.
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDV Then
                    num_entities = True
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    For num = 0 To SupCoolobject(supIdx).num - 1
                        supCoolArr(num) = SupCoolobject(supIdx).XDV.flux(num)
                    Next num
                    Array.Sort(supCoolArr)
                    For num = 0 To SupCoolobject(supIdx).num
                        If supCoolArr(num) <> 0 Then
                            minValuecompare = supCoolArr(num)
                            GoTo skip3
                        End If
                    Next num
skip3:              maxValuecompare = supCoolArr(SupCoolobject(supIdx).num)
                    If minValuecompare < minflux Then minflux = minValuecompare
                    If maxValuecompare > maxflux Then maxflux = maxValuecompare
                End If
            End If
        Next supIdx
        ' Chooses the scanned range for the quantity selected in postEntityXDV, with the same
        ' index meaning as for XDO.
        Select Case postEntityXDV.SelectedIndex
            Case 0
                global_min = minrtTemp
                global_max = maxrtTemp
                global_value = maxrtTemp
                If global_min <> global_max Then
                    global_max = global_max - global_min
                End If
            Case 1
                global_min = minspTemp
                global_max = maxspTemp
                global_value = maxspTemp
                If global_min <> global_max Then
                    global_max = global_max - global_min
                End If
            Case 2
                global_min = minflux
                global_max = maxflux
                global_value = maxflux
                If global_min <> global_max Then
                    global_max = global_max - global_min
                End If
        End Select
        ' These assignments replace what the selection above produced: the colour range is the
        ' text of minXDV and maxXDV rounded to two decimals, and CDbl raises an exception if
        ' either box holds text that isn't a number.
        global_min = Math.Round(CDbl(minXDV.Text), 2)
        global_max = Math.Round(CDbl(maxXDV.Text), 2)
        ' global_value is the rounded box maximum, so the legend's top shows what the box holds.
        global_value = global_max
        ' Same width step as before: box values 18 and 30 give a divisor of 12, and equal values
        ' keep the value itself as the divisor.
        If global_min <> global_max Then
            global_max = global_max - global_min
        End If


        ' Drawing pass for XDV units, laid out cell by cell as in the global routine.
        For supIdx = 0 To count_entities
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDV Then
                    num_entities = True
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    gX = SupCoolobject(supIdx).SupCoolGraphicobject.X
                    gY = SupCoolobject(supIdx).SupCoolGraphicobject.Y
                    ' align 0 divides the width by num, any other value the height.
                    If SupCoolobject(supIdx).align = 0 Then
                        gW = SupCoolobject(supIdx).SupCoolGraphicobject.Width / SupCoolobject(supIdx).num
                        gH = SupCoolobject(supIdx).SupCoolGraphicobject.Height
                    Else
                        gW = SupCoolobject(supIdx).SupCoolGraphicobject.Width
                        gH = SupCoolobject(supIdx).SupCoolGraphicobject.Height / SupCoolobject(supIdx).num
                    End If
                    For ic = 0 To SupCoolobject(supIdx).num - 1
                        Select Case postEntityXDV.SelectedIndex
                            Case 0
                                disXDVtempunit(tmUnit)
                                ' The raw value passes through returntokelvinAbsolute with 0 and
                                ' then returntempusingUnitAbsolute with tmUnit before it is
                                ' compared with the box limits.
                                Dim returntemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(supIdx).XDV.rtTemp(ic), 0), tmUnit)
                                ' Example: limits 18 and 30 give a divisor of 12, so a converted
                                ' 27 scales to (27 - 18) / 12 = 0.75.
                                supCoolArr(ic) = (returntemp - global_min) / global_max
                                cracLbText.Text = ("XDV Average Return Temperature" & " (" & minXDVunit.Text & ")")
                                legtext.Text = ("XDV Average Return Temperature" & " (" & minXDVunit.Text & ")")
                            Case 1
                                disXDVtempunit(tmUnit)
                                Dim returntemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(supIdx).XDV.spTemp(ic), 0), tmUnit)
                                supCoolArr(ic) = (returntemp - global_min) / global_max
                                cracLbText.Text = ("XDV Average Supply Temperature" & " (" & minXDVunit.Text & ")")
                                legtext.Text = ("XDV Average Supply Temperature" & " (" & minXDVunit.Text & ")")
                            Case 2
                                disXDVccapunit(cpUnit)
                                ' Capacity is multiplied by 1000 and converted with cpUnit, the
                                ' same path the global routine uses for its legend ends.
                                Dim returnccap As Double = returnCCapUsingUnit(SupCoolobject(supIdx).XDV.flux(ic) * 1000, cpUnit)
                                supCoolArr(ic) = (returnccap - global_min) / global_max
                                cracLbText.Text = ("XDV Cooling Capacity" & " (" & minXDVunit.Text & ")")
                                legtext.Text = ("XDV Cooling Capacity" & " (" & minXDVunit.Text & ")")
                        End Select
                        ' Values outside the box range are clamped: with limits 18 and 30, a
                        ' converted 33 gives 1.25 and is drawn as 1.
                        If supCoolArr(ic) > 1 Then supCoolArr(ic) = 1
                        If supCoolArr(ic) < 0 Then supCoolArr(ic) = 0
                        ' Fan and coil status decide the cell as in the global routine: inds False
                        ' reads entry 0 for every cell, True reads entry ic; fan off gives white
                        ' with the status overlay, coil off adds the coil overlay over the colour.
                        If (SupCoolobject(supIdx).inds = False) Then
                            If SupCoolobject(supIdx).fanstatus(0) = True Then
                                If SupCoolobject(supIdx).coilstatus(0) = True Then
                                    drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                Else
                                    drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_coilobject(ic))
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).coilObject(ic))
                                    DesignSurface2.Invalidate()
                                End If
                            Else
                                drawRec(gX, gY, gW, gH, Color.White, cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_statobject(ic))
                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).statObject(ic))
                                DesignSurface2.Invalidate()
                            End If
                        Else
                            If SupCoolobject(supIdx).fanstatus(ic) = True Then
                                If SupCoolobject(supIdx).coilstatus(ic) = True Then
                                    drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                Else
                                    drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_coilobject(ic))
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).coilObject(ic))
                                    DesignSurface2.Invalidate()
                                End If
                            Else
                                drawRec(gX, gY, gW, gH, Color.White, cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_statobject(ic))
                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).statObject(ic))
                                DesignSurface2.Invalidate()
                            End If
                        End If
                        ' Moves to the next cell along the alignment; cellcount continues across
                        ' units.
                        If SupCoolobject(supIdx).align = 0 Then
                            gX = gX + gW
                        Else
                            gY = gY + gH
                        End If
                        cellcount = cellcount + 1
                    Next ic
                End If
            End If
        Next supIdx

        ' The legend shows the rounded box values, not the scanned data extremes.
        putthelabel(global_min, global_value)
    End Function
    ''' <summary>
    ''' Local XDO plot: the XDO counterpart of plotXDVlocdata, reading the XDO arrays, postEntityXDO
    ''' and the minXDO and maxXDO boxes, with the same per-cell conversion, scaling and clamping and
    ''' no parallel-simulation branch.
    ''' </summary>
    Public Function plotXDOlocdata()

        Dim supCoolArr() As Double
        Dim minrtTemp As Double = 10000
        Dim maxrtTemp As Double = -10000
        Dim minspTemp As Double = 10000
        Dim maxspTemp As Double = -10000
        Dim minflux As Double = 10000
        Dim maxflux As Double = -10000
        Dim minValuecompare As Double
        Dim maxValuecompare As Double '上下限
        Dim global_min As Double
        Dim global_max As Double
        Dim global_value As Double
        Dim gX As Double
        Dim gY As Double
        Dim gW As Double
        Dim gH As Double
        Dim cellcount As Integer = 0
        Dim count_entities As Integer
        Dim num_entities As Boolean
        Dim num As Integer

        count_entities = SupCool_count - 1
        ' Return-temperature scan over flagged XDO units, with the spare zero slot and the
        ' non-zero minimum search as in the global routine.
        For supIdx = 0 To count_entities
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDO Then
                    num_entities = True
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    For num = 0 To SupCoolobject(supIdx).num - 1
                        supCoolArr(num) = SupCoolobject(supIdx).XDO.rtTemp(num)
                    Next num
                    Array.Sort(supCoolArr)
                    For num = 0 To SupCoolobject(supIdx).num
                        If supCoolArr(num) <> 0 Then
                            minValuecompare = supCoolArr(num)
                            GoTo skip1
                        End If
                    Next num
skip1:              maxValuecompare = supCoolArr(SupCoolobject(supIdx).num)
                    If minValuecompare < minrtTemp Then minrtTemp = minValuecompare
                    If maxValuecompare > maxrtTemp Then maxrtTemp = maxValuecompare
                End If
            End If
        Next supIdx
        '/* find the minimum and maximum of supply temperature */
        For supIdx = 0 To count_entities
            ' Supply-temperature scan of the same form.
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDO Then
                    num_entities = True
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    For num = 0 To SupCoolobject(supIdx).num - 1
                        supCoolArr(num) = SupCoolobject(supIdx).XDO.spTemp(num)
                    Next num
                    Array.Sort(supCoolArr)
                    For num = 0 To SupCoolobject(supIdx).num
                        If supCoolArr(num) <> 0 Then
                            minValuecompare = supCoolArr(num)
                            GoTo skip2
                        End If
                    Next num
skip2:              maxValuecompare = supCoolArr(SupCoolobject(supIdx).num)
                    If minValuecompare < minspTemp Then minspTemp = minValuecompare
                    If maxValuecompare > maxspTemp Then maxspTemp = maxValuecompare
                End If
            End If
        Next supIdx

        '/* find the minimum and maximum of c_cap */

        For supIdx = 0 To count_entities
            ' Capacity scan over XDO flux.
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDO Then
                    num_entities = True
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    For num = 0 To SupCoolobject(supIdx).num - 1
                        supCoolArr(num) = SupCoolobject(supIdx).XDO.flux(num)
                    Next num
                    Array.Sort(supCoolArr)
                    For num = 0 To SupCoolobject(supIdx).num
                        If supCoolArr(num) <> 0 Then
                            minValuecompare = supCoolArr(num)
                            GoTo skip3
                        End If
                    Next num
skip3:              maxValuecompare = supCoolArr(SupCoolobject(supIdx).num)
                    If minValuecompare < minflux Then minflux = minValuecompare
                    If maxValuecompare > maxflux Then maxflux = maxValuecompare
                End If
            End If
        Next supIdx
        ' Chooses the scanned range for the quantity selected in postEntityXDO.
        Select Case postEntityXDO.SelectedIndex
            Case 0
                global_min = minrtTemp
                global_max = maxrtTemp
                global_value = maxrtTemp
                If global_min <> global_max Then
                    global_max = global_max - global_min
                End If
            Case 1
                global_min = minspTemp
                global_max = maxspTemp
                global_value = maxspTemp
                If global_min <> global_max Then
                    global_max = global_max - global_min
                End If
            Case 2
                global_min = minflux
                global_max = maxflux
                global_value = maxflux
                If global_min <> global_max Then
                    global_max = global_max - global_min
                End If
        End Select
        ' Replaced by the minXDO and maxXDO box values rounded to two decimals; text that isn't a
        ' number makes CDbl throw.
        global_min = Math.Round(CDbl(minXDO.Text), 2)
        global_max = Math.Round(CDbl(maxXDO.Text), 2)
        global_value = global_max
        ' Turns the box maximum into the width of the range unless both boxes hold the same value.
        If global_min <> global_max Then
            global_max = global_max - global_min
        End If


        ' Drawing pass for XDO units.
        For supIdx = 0 To count_entities
            If SupCoolobject(supIdx).flag = True Then
                If SupCoolobject(supIdx).make = SupCoolList.XDO Then
                    num_entities = True
                    ReDim supCoolArr(SupCoolobject(supIdx).num)
                    gX = SupCoolobject(supIdx).SupCoolGraphicobject.X
                    gY = SupCoolobject(supIdx).SupCoolGraphicobject.Y
                    ' Cell size follows the unit's alignment as above.
                    If SupCoolobject(supIdx).align = 0 Then
                        gW = SupCoolobject(supIdx).SupCoolGraphicobject.Width / SupCoolobject(supIdx).num
                        gH = SupCoolobject(supIdx).SupCoolGraphicobject.Height
                    Else
                        gW = SupCoolobject(supIdx).SupCoolGraphicobject.Width
                        gH = SupCoolobject(supIdx).SupCoolGraphicobject.Height / SupCoolobject(supIdx).num
                    End If
                    For ic = 0 To SupCoolobject(supIdx).num - 1
                        Select Case postEntityXDO.SelectedIndex
                            Case 0
                                disXDOtempunit(tmUnit)
                                ' Converted with tmUnit before scaling so the value and the box
                                ' limits are compared on the same footing.
                                Dim returntemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(supIdx).XDO.rtTemp(ic), 0), tmUnit)
                                supCoolArr(ic) = (returntemp - global_min) / global_max
                                cracLbText.Text = ("XDO Average Return Temperature" & " (" & minXDOunit.Text & ")")
                                legtext.Text = ("XDO Average Return Temperature" & " (" & minXDOunit.Text & ")")
                            Case 1
                                disXDOtempunit(tmUnit)
                                Dim returntemp As Double = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(supIdx).XDO.spTemp(ic), 0), tmUnit)
                                supCoolArr(ic) = (returntemp - global_min) / global_max
                                cracLbText.Text = ("XDO Average Supply Temperature" & " (" & minXDOunit.Text & ")")
                                legtext.Text = ("XDO Average Supply Temperature" & " (" & minXDOunit.Text & ")")
                            Case 2
                                disXDOccapunit(cpUnit)
                                ' Capacity goes through the factor 1000 and cpUnit before scaling.
                                Dim returnccap As Double = returnCCapUsingUnit(SupCoolobject(supIdx).XDO.flux(ic) * 1000, cpUnit)
                                supCoolArr(ic) = (returnccap - global_min) / global_max
                                cracLbText.Text = ("XDO Cooling Capacity" & " (" & minXDOunit.Text & ")")
                                legtext.Text = ("XDO Cooling Capacity" & " (" & minXDOunit.Text & ")")
                        End Select
                        ' Clamping keeps out-of-range cells at the ends of the scale: with limits
                        ' 18 and 30 a converted 15 gives -0.25 and is drawn as 0.
                        If supCoolArr(ic) > 1 Then supCoolArr(ic) = 1
                        If supCoolArr(ic) < 0 Then supCoolArr(ic) = 0
                        ' Same fan and coil rules as the XDV routine, with overlays for cell ic
                        ' added to drawingObjects.
                        If (SupCoolobject(supIdx).inds = False) Then
                            If SupCoolobject(supIdx).fanstatus(0) = True Then
                                If SupCoolobject(supIdx).coilstatus(0) = True Then
                                    drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                Else
                                    drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_coilobject(ic))
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).coilObject(ic))
                                    DesignSurface2.Invalidate()
                                End If
                            Else
                                drawRec(gX, gY, gW, gH, Color.White, cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_statobject(ic))
                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).statObject(ic))
                                DesignSurface2.Invalidate()
                            End If
                        Else
                            If SupCoolobject(supIdx).fanstatus(ic) = True Then
                                If SupCoolobject(supIdx).coilstatus(ic) = True Then
                                    drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                Else
                                    drawRec(gX, gY, gW, gH, getColor(supCoolArr(ic)), cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_coilobject(ic))
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).coilObject(ic))
                                    DesignSurface2.Invalidate()
                                End If
                            Else
                                drawRec(gX, gY, gW, gH, Color.White, cellcount, True, Color.Black, 2, "supcool", SupCoolobject(supIdx).name)
                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).cross_statobject(ic))
                                DesignSurface2.drawingObjects.Add(SupCoolobject(supIdx).statObject(ic))
                                DesignSurface2.Invalidate()
                            End If
                        End If
                        ' Advances to the next cell position; cellcount runs on across units.
                        If SupCoolobject(supIdx).align = 0 Then
                            gX = gX + gW
                        Else
                            gY = gY + gH
                        End If
                        cellcount = cellcount + 1
                    Next ic
                End If
            End If
        Next supIdx

        ' Legend limits are the rounded minXDO value and the rounded maxXDO value.
        putthelabel(global_min, global_value)
    End Function
End Class
