' Handles form events for two jobs: estimating a rack's airflow from its heat load and expected
' temperature rise, and setting up the 2-D plot of units whose make is SupCoolList.XDV. The
' airflow and fan handlers edit controls, call updateBttn_Click, and then put back the selector
' index they read at entry. The plot handlers share one scan: for each flagged XDV unit they sort
' its readings, take the smallest nonzero value and the largest value, and widen a running range
' that fills minXDV and maxXDV. postEntityXDV decides which series is ranged, and the XDVGlob,
' XDVLoc and XDVClip checks decide whether the range boxes can be edited. disXDV_Click redraws the
' room and then calls the plot routine for whichever mode is checked.
Imports System.Math
Imports System.Drawing.SystemIcons
Imports Welvoro

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Recomputes the rack airflow text from the expected rise and heat-load boxes, and turns the
    ''' rise controls on or off according to the rack's thermalCond.
    ''' </summary>
    Private Sub estimateCFMforRack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles estimateCFMforRack.Click
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            ' Saved so the rack selector can be set back to it after the airflow update.
            Dim ind As Integer = editRackNumber.SelectedIndex
            ' A thermalCond of zero keeps the rise controls and the estimate button enabled. Any
            ' other value disables them, but the airflow text is still recomputed from whatever
            ' the rise and heat-load boxes hold.
            If rackObject(Rack_id).thermalCond = 0 Then
                Label306.Enabled = True
                editRackExpectRise.Enabled = True
                editRackExpectRiseUnit.Enabled = True

                ' computetheCFM receives the rise converted by returntoDeltaF and the load
                ' converted by returntoWatt, each built from its box text and chosen unit index.
                ' Its result is written straight into the airflow box.
                editRackAirFlowInput.Text = computetheCFM(returntoDeltaF(editRackExpectRise.Text, editRackExpectRiseUnit.SelectedIndex), returntoWatt(editRackHeatLoadInput.Text, editRackHeatLoadUnit.SelectedIndex))
                ' The estimate is written in the base unit first. When the airflow unit list is on
                ' index 1, the text is passed through returntomsec with index 0 to restate it in
                ' that unit.
                If (editRackAirFlowUnit.SelectedIndex = 1) Then editRackAirFlowInput.Text = returntomsec(editRackAirFlowInput.Text, 0)
                estimateCFMforRack.Enabled = True
                ' Only this branch pushes the new airflow through updateBttn_Click; the other
                ' branch changes only the box text.
                updateBttn_Click(sender, e)
            Else
                estimateCFMforRack.Enabled = False
                Label306.Enabled = False
                editRackExpectRise.Enabled = False
                editRackExpectRiseUnit.Enabled = False

                editRackAirFlowInput.Text = computetheCFM(returntoDeltaF(editRackExpectRise.Text, editRackExpectRiseUnit.SelectedIndex), returntoWatt(editRackHeatLoadInput.Text, editRackHeatLoadUnit.SelectedIndex))
                If (editRackAirFlowUnit.SelectedIndex = 1) Then editRackAirFlowInput.Text = returntomsec(editRackAirFlowInput.Text, 0)
            End If
            ' Reassigned after the update so the rack selector ends on the rack it showed when the
            ' button was pressed.
            editRackNumber.SelectedIndex = ind
        Else
            ' With nothing selected, the rise box and its unit list are hidden rather than just
            ' disabled, and no airflow is computed.
            Label306.Enabled = False
            editRackExpectRise.Visible = False
            editRackExpectRiseUnit.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Reacts to the fan toggle. It relabels the toggle and ties the coil checkbox to the fan
    ''' state, and when an object is selected on DesignSurface1 it commits the change with
    ''' updateBttn_Click.
    ''' </summary>
    Private Sub editsupcoolOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editsupcoolOn.CheckedChanged

        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            Dim checkStatus As Boolean = editsupcoolCoilStatus.Checked
            ' The supply unit index is captured so it can be restored once the update has run.
            Dim ind As Integer = editSupindNum.SelectedIndex
            If (editsupcoolOn.Checked) Then
                editsupcoolOn.Text = "Fan:   ON"
            Else
                editsupcoolOn.Text = "Fan:   OFF"
            End If
            ' The selected object is held aside and the selection is cleared while the coil
            ' checkbox changes. The same object is then selected again before the update, so the
            ' update still applies to it.
            Dim tempObj As GraphicObjects.GraphicObject = DesignSurface1.SelectedObject
            DesignSurface1.SelectedObject = Nothing
            ' Turning the fan on forces the coil on and makes it editable. Turning the fan off
            ' only locks the coil checkbox and leaves its checked value as it was.
            If (editsupcoolOn.Checked) Then
                editsupcoolCoilStatus.Checked = True
                editsupcoolCoilStatus.Enabled = True
            Else
                editsupcoolCoilStatus.Enabled = False
            End If
            DesignSurface1.SelectedObject = tempObj
            updateBttn_Click(sender, e)
            editSupindNum.SelectedIndex = ind
        End If

        ' Runs whether or not anything is selected, so once the handler ends, the coil checkbox's
        ' enabled state matches the fan toggle.
        If editsupcoolOn.Checked Then
            editsupcoolCoilStatus.Enabled = True
        Else
            editsupcoolCoilStatus.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Recomputes the displayed range when the plotted quantity changes. Index 0 ranges XDV.rtTemp
    ''' and index 1 ranges XDV.spTemp, both in the temperature unit tmUnit; index 2 ranges XDV.flux
    ''' in the capacity unit cpUnit.
    ''' </summary>
    Private Sub postEntityXDV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles postEntityXDV.SelectedIndexChanged

        Dim i, j As Integer
        Dim tempxy() As Double
        ' Starting values for the running range. If no flagged XDV unit exists, they are shown
        ' unchanged as 10000 and -10000.
        Dim min1xdv As Double = 10000.0
        Dim max1xdv As Double = -10000.0
        ' Per-unit minimum and maximum. min2xdv keeps its previous value when all of a unit's
        ' readings are zero.
        Dim min2xdv As Double
        Dim max2xdv As Double

        Select Case postEntityXDV.SelectedIndex
            Case 0
                ' For this quantity the unit labels are first set to F, and then disXDVtempunit is
                ' called with the current temperature unit.
                minXDVunit.Text = "F"
                maxXDVunit.Text = "F"
                disXDVtempunit(tmUnit)
                For i = 0 To SupCool_count - 1
                    If SupCoolobject(i).flag Then
                        If SupCoolobject(i).make = SupCoolList.XDV Then
                            ' ReDim makes num+1 slots but only num readings are stored, so the
                            ' last slot stays 0.0. After sorting, the top slot is therefore never
                            ' below zero, and with positive readings the zero sits at the low end.
                            ReDim tempxy(SupCoolobject(i).num)
                            For j = 0 To SupCoolobject(i).num - 1

                                ' Each reading goes through returntokelvinAbsolute with unit index
                                ' 0 and then through returntempusingUnitAbsolute for tmUnit, so
                                ' the range is in the display unit.
                                tempxy(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDV.rtTemp(j), 0), tmUnit)
                            Next
                            Array.Sort(tempxy)
                            ' Zeros are skipped when picking the minimum. Example: readings 68.5,
                            ' 72.1 and 70.0 give {68.5, 72.1, 70.0, 0}, which sorts to {0, 68.5,
                            ' 70.0, 72.1}. The minimum is 68.5, and the maximum, taken from slot
                            ' num, is 72.1.
                            For j = 0 To SupCoolobject(i).num
                                If tempxy(j) <> 0 Then
                                    min2xdv = tempxy(j)
                                    Exit For
                                End If
                            Next
                            max2xdv = tempxy(SupCoolobject(i).num)
                            ' The unit's own range widens the running range across all flagged XDV
                            ' units.
                            If min2xdv < min1xdv Then min1xdv = min2xdv
                            If max2xdv > max1xdv Then max1xdv = max2xdv
                        End If
                    End If
                Next
                ' All three modes show the same rounded range; global mode locks the boxes, while
                ' local and clipped modes leave them editable. If none of the three is checked,
                ' the boxes keep their old text.
                If (XDVGlob.Checked) Then
                    ' Rounded to two decimals, and the assignment converts the Double to text.
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                    minXDV.Enabled = False
                    maxXDV.Enabled = False
                End If
                If (XDVLoc.Checked) Then
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                    minXDV.Enabled = True
                    maxXDV.Enabled = True
                End If
                If (XDVClip.Checked) Then
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                    minXDV.Enabled = True
                    maxXDV.Enabled = True
                End If

            Case 1
                ' Same scan as the first case but over XDV.spTemp, and the unit labels are not
                ' reset to F first.
                disXDVtempunit(tmUnit)
                For i = 0 To SupCool_count - 1
                    If SupCoolobject(i).flag Then
                        If SupCoolobject(i).make = SupCoolList.XDV Then
                            ReDim tempxy(SupCoolobject(i).num)
                            For j = 0 To SupCoolobject(i).num - 1

                                tempxy(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDV.spTemp(j), 0), tmUnit)
                            Next
                            Array.Sort(tempxy)
                            For j = 0 To SupCoolobject(i).num
                                If tempxy(j) <> 0 Then
                                    min2xdv = tempxy(j)
                                    Exit For
                                End If
                            Next
                            max2xdv = tempxy(SupCoolobject(i).num)
                            If min2xdv < min1xdv Then min1xdv = min2xdv
                            If max2xdv > max1xdv Then max1xdv = max2xdv
                        End If
                    End If
                Next
                If (XDVGlob.Checked) Then
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                    minXDV.Enabled = False
                    maxXDV.Enabled = False
                End If
                If (XDVLoc.Checked) Then
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                    minXDV.Enabled = True
                    maxXDV.Enabled = True
                End If
                If (XDVClip.Checked) Then
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                    minXDV.Enabled = True
                    maxXDV.Enabled = True
                End If
            Case 2
                disXDVccapunit(cpUnit)
                For i = 0 To SupCool_count - 1
                    If SupCoolobject(i).flag Then
                        If SupCoolobject(i).make = SupCoolList.XDV Then
                            ReDim tempxy(SupCoolobject(i).num)
                            For j = 0 To SupCoolobject(i).num - 1

                                ' Flux is multiplied by 1000.0 before returnCCapUsingUnit converts
                                ' it to cpUnit. The zero-skip and top-slot rules are the same as
                                ' for temperatures.
                                tempxy(j) = returnCCapUsingUnit(SupCoolobject(i).XDV.flux(j) * 1000.0, cpUnit)
                            Next
                            Array.Sort(tempxy)
                            For j = 0 To SupCoolobject(i).num
                                If tempxy(j) <> 0 Then
                                    min2xdv = tempxy(j)
                                    Exit For
                                End If
                            Next
                            max2xdv = tempxy(SupCoolobject(i).num)
                            If min2xdv < min1xdv Then min1xdv = min2xdv
                            If max2xdv > max1xdv Then max1xdv = max2xdv
                        End If
                    End If
                Next
                If (XDVGlob.Checked) Then
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                    minXDV.Enabled = False
                    maxXDV.Enabled = False
                End If
                If (XDVLoc.Checked) Then
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                    minXDV.Enabled = True
                    maxXDV.Enabled = True
                End If
                If (XDVClip.Checked) Then
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                    minXDV.Enabled = True
                    maxXDV.Enabled = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Global mode. Only while plot_mode is set, it locks the range boxes and refreshes them with
    ''' the full range of the quantity postEntityXDV shows.
    ''' </summary>
    Private Sub XDVGlob_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XDVGlob.CheckedChanged
        If plot_mode Then

            Dim i, j As Integer
            Dim tempxy() As Double
            Dim min1xdv As Double = 10000.0
            Dim max1xdv As Double = -10000.0
            Dim min2xdv As Double
            Dim max2xdv As Double

            minXDV.Enabled = False
            maxXDV.Enabled = False

            min1xdv = 10000.0
            max1xdv = -10000.0
            ' Each quantity keeps its own running range: min1xdv/max1xdv for rtTemp,
            ' min1xdo/max1xdo for spTemp and min1xdf/max1xdf for flux.
            Dim min1xdo As Double = 10000.0
            Dim max1xdo As Double = -10000.0

            Dim min1xdf As Double = 10000.0
            Dim max1xdf As Double = -10000.0

            ' All three ranges are computed on each call, though only one is displayed. Each scan
            ' follows the same sort, zero-skip and top-slot rules as
            ' postEntityXDV_SelectedIndexChanged.
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        ReDim tempxy(SupCoolobject(i).num)
                        For j = 0 To SupCoolobject(i).num - 1

                            tempxy(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDV.rtTemp(j), 0), tmUnit)
                        Next
                        Array.Sort(tempxy)
                        For j = 0 To SupCoolobject(i).num
                            If tempxy(j) <> 0 Then
                                min2xdv = tempxy(j)
                                Exit For
                            End If
                        Next
                        max2xdv = tempxy(SupCoolobject(i).num)
                        If min2xdv < min1xdv Then min1xdv = min2xdv
                        If max2xdv > max1xdv Then max1xdv = max2xdv
                    End If
                End If
            Next
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        ReDim tempxy(SupCoolobject(i).num)
                        For j = 0 To SupCoolobject(i).num - 1

                            tempxy(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDV.spTemp(j), 0), tmUnit)
                        Next
                        Array.Sort(tempxy)
                        For j = 0 To SupCoolobject(i).num
                            If tempxy(j) <> 0 Then
                                min2xdv = tempxy(j)
                                Exit For
                            End If
                        Next
                        max2xdv = tempxy(SupCoolobject(i).num)
                        If min2xdv < min1xdo Then min1xdo = min2xdv
                        If max2xdv > max1xdo Then max1xdo = max2xdv
                    End If
                End If
            Next
            ' The third scan fills the flux range, scaled by 1000.0 before unit conversion, as in
            ' the flux case of the quantity selector.
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        ReDim tempxy(SupCoolobject(i).num)
                        For j = 0 To SupCoolobject(i).num - 1

                            tempxy(j) = returnCCapUsingUnit(SupCoolobject(i).XDV.flux(j) * 1000.0, cpUnit)
                        Next
                        Array.Sort(tempxy)
                        For j = 0 To SupCoolobject(i).num
                            If tempxy(j) <> 0 Then
                                min2xdv = tempxy(j)
                                Exit For
                            End If
                        Next
                        max2xdv = tempxy(SupCoolobject(i).num)
                        If min2xdv < min1xdf Then min1xdf = min2xdv
                        If max2xdv > max1xdf Then max1xdf = max2xdv
                    End If
                End If
            Next
            ' Only the range that matches the current quantity is written, and the matching
            ' unit-label routine runs first.
            Select Case postEntityXDV.SelectedIndex
                Case 0
                    disXDVtempunit(tmUnit)
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                Case 1
                    disXDVtempunit(tmUnit)
                    minXDV.Text = System.Math.Round(min1xdo, 2)
                    maxXDV.Text = System.Math.Round(max1xdo, 2)
                Case 2
                    disXDVccapunit(cpUnit)
                    minXDV.Text = System.Math.Round(min1xdf, 2)
                    maxXDV.Text = System.Math.Round(max1xdf, 2)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Local mode runs the same range refresh as global mode, but it enables the range boxes
    ''' instead of locking them.
    ''' </summary>
    Private Sub XDVLoc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XDVLoc.CheckedChanged
        If plot_mode Then


            Dim i, j As Integer
            Dim tempxy() As Double
            Dim min1xdv As Double = 10000.0
            Dim max1xdv As Double = -10000.0
            Dim min2xdv As Double
            Dim max2xdv As Double

            minXDV.Enabled = True
            maxXDV.Enabled = True

            min1xdv = 10000.0
            max1xdv = -10000.0
            Dim min1xdo As Double = 10000.0
            Dim max1xdo As Double = -10000.0

            Dim min1xdf As Double = 10000.0
            Dim max1xdf As Double = -10000.0

            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        ReDim tempxy(SupCoolobject(i).num)
                        For j = 0 To SupCoolobject(i).num - 1

                            tempxy(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDV.rtTemp(j), 0), tmUnit)
                        Next
                        Array.Sort(tempxy)
                        For j = 0 To SupCoolobject(i).num
                            If tempxy(j) <> 0 Then
                                min2xdv = tempxy(j)
                                Exit For
                            End If
                        Next
                        max2xdv = tempxy(SupCoolobject(i).num)
                        If min2xdv < min1xdv Then min1xdv = min2xdv
                        If max2xdv > max1xdv Then max1xdv = max2xdv
                    End If
                End If
            Next
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        ReDim tempxy(SupCoolobject(i).num)
                        For j = 0 To SupCoolobject(i).num - 1

                            tempxy(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDV.spTemp(j), 0), tmUnit)
                        Next
                        Array.Sort(tempxy)
                        For j = 0 To SupCoolobject(i).num
                            If tempxy(j) <> 0 Then
                                min2xdv = tempxy(j)
                                Exit For
                            End If
                        Next
                        max2xdv = tempxy(SupCoolobject(i).num)
                        If min2xdv < min1xdo Then min1xdo = min2xdv
                        If max2xdv > max1xdo Then max1xdo = max2xdv
                    End If
                End If
            Next
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        ReDim tempxy(SupCoolobject(i).num)
                        For j = 0 To SupCoolobject(i).num - 1

                            tempxy(j) = returnCCapUsingUnit(SupCoolobject(i).XDV.flux(j) * 1000.0, cpUnit)
                        Next
                        Array.Sort(tempxy)
                        For j = 0 To SupCoolobject(i).num
                            If tempxy(j) <> 0 Then
                                min2xdv = tempxy(j)
                                Exit For
                            End If
                        Next
                        max2xdv = tempxy(SupCoolobject(i).num)
                        If min2xdv < min1xdf Then min1xdf = min2xdv
                        If max2xdv > max1xdf Then max1xdf = max2xdv
                    End If
                End If
            Next
            Select Case postEntityXDV.SelectedIndex
                Case 0
                    disXDVtempunit(tmUnit)
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                Case 1
                    disXDVtempunit(tmUnit)
                    minXDV.Text = System.Math.Round(min1xdo, 2)
                    maxXDV.Text = System.Math.Round(max1xdo, 2)
                Case 2
                    disXDVccapunit(cpUnit)
                    minXDV.Text = System.Math.Round(min1xdf, 2)
                    maxXDV.Text = System.Math.Round(max1xdf, 2)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Clipped mode computes exactly what local mode does. The two differ only when disXDV_Click
    ''' chooses a plot routine by which check is set.
    ''' </summary>
    Private Sub XDVClip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XDVClip.CheckedChanged
        ' Outside plot_mode nothing happens, not even enabling the boxes.
        If plot_mode Then

            Dim i, j As Integer
            Dim tempxy() As Double
            Dim min1xdv As Double = 10000.0
            Dim max1xdv As Double = -10000.0
            Dim min2xdv As Double
            Dim max2xdv As Double

            minXDV.Enabled = True
            maxXDV.Enabled = True

            min1xdv = 10000.0
            max1xdv = -10000.0
            Dim min1xdo As Double = 10000.0
            Dim max1xdo As Double = -10000.0

            Dim min1xdf As Double = 10000.0
            Dim max1xdf As Double = -10000.0

            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        ReDim tempxy(SupCoolobject(i).num)
                        For j = 0 To SupCoolobject(i).num - 1

                            tempxy(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDV.rtTemp(j), 0), tmUnit)
                        Next
                        Array.Sort(tempxy)
                        For j = 0 To SupCoolobject(i).num
                            If tempxy(j) <> 0 Then
                                min2xdv = tempxy(j)
                                Exit For
                            End If
                        Next
                        max2xdv = tempxy(SupCoolobject(i).num)
                        If min2xdv < min1xdv Then min1xdv = min2xdv
                        If max2xdv > max1xdv Then max1xdv = max2xdv
                    End If
                End If
            Next
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        ReDim tempxy(SupCoolobject(i).num)
                        For j = 0 To SupCoolobject(i).num - 1

                            tempxy(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).XDV.spTemp(j), 0), tmUnit)
                        Next
                        Array.Sort(tempxy)
                        For j = 0 To SupCoolobject(i).num
                            If tempxy(j) <> 0 Then
                                min2xdv = tempxy(j)
                                Exit For
                            End If
                        Next
                        max2xdv = tempxy(SupCoolobject(i).num)
                        If min2xdv < min1xdo Then min1xdo = min2xdv
                        If max2xdv > max1xdo Then max1xdo = max2xdv
                    End If
                End If
            Next
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        ReDim tempxy(SupCoolobject(i).num)
                        For j = 0 To SupCoolobject(i).num - 1

                            tempxy(j) = returnCCapUsingUnit(SupCoolobject(i).XDV.flux(j) * 1000.0, cpUnit)
                        Next
                        Array.Sort(tempxy)
                        For j = 0 To SupCoolobject(i).num
                            If tempxy(j) <> 0 Then
                                min2xdv = tempxy(j)
                                Exit For
                            End If
                        Next
                        max2xdv = tempxy(SupCoolobject(i).num)
                        If min2xdv < min1xdf Then min1xdf = min2xdv
                        If max2xdv > max1xdf Then max1xdf = max2xdv
                    End If
                End If
            Next
            Select Case postEntityXDV.SelectedIndex
                Case 0
                    disXDVtempunit(tmUnit)
                    minXDV.Text = System.Math.Round(min1xdv, 2)
                    maxXDV.Text = System.Math.Round(max1xdv, 2)
                Case 1
                    disXDVtempunit(tmUnit)
                    minXDV.Text = System.Math.Round(min1xdo, 2)
                    maxXDV.Text = System.Math.Round(max1xdo, 2)
                Case 2
                    disXDVccapunit(cpUnit)
                    minXDV.Text = System.Math.Round(min1xdf, 2)
                    maxXDV.Text = System.Math.Round(max1xdf, 2)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Builds the XDV view on DesignSurface2 from scratch: every object is removed and the dummy
    ''' references are cleared before roomUpdate_new redraws the room.
    ''' </summary>
    Private Sub disXDV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles disXDV.Click
        Dim room_2d_geometry_type As Integer
        DesignSurface2.DeleteAllObjects()
        dummysupcool1 = Nothing
        dummyrack1 = Nothing
        ' The geometry type is fixed at 6 and show1XDV is set to 1 here; the other show flags are
        ' passed with their current values.
        room_2d_geometry_type = 6
        show1XDV = 1

        roomUpdate_new(room_2d_geometry_type, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)
        ' Each checked mode calls its own plot routine. These are separate Ifs, so if more than
        ' one check were set, each routine would run in turn.
        If XDVGlob.Checked Then
            plotXDVglobdata()
        End If
        If XDVLoc.Checked Then
            plotXDVlocdata()
        End If
        If XDVClip.Checked Then
            plotXDVclipdata()
        End If
        ' colorLabel runs only after the plot data has been drawn.
        colorLabel()
        ' These flags record that the XDV plot, not the XDO plot, is the one on display.
        xdv_plot = True
        xdo_plot = False
    End Sub


End Class
