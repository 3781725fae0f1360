' Drives the XDO results panel and the supplemental-cooler edit controls of the main window. Three
' handlers work out display ranges. For every flagged SupCoolobject entry whose make is XDO, they
' convert its per-point return temperatures, supply temperatures or flux values into the current
' display unit, take the smallest non-zero value and the largest value, and write the combined
' range, rounded to two places, into minXDO and maxXDO. disXDO_Click then redraws DesignSurface2
' with the plot routine that matches the checked range mode. The remaining handlers show or hide
' XDV and XDO objects, fill preset flow rates from the frequency and fan selections, and commit
' edits through updateBttn_Click while keeping editSupindNum's selection.
Imports System
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports PriroLio.GraphicObjects
Imports System.Threading.Thread
Imports System.Math

Partial Public Class MainWindow

    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Refreshes the unit label and the min/max boxes when the plotted quantity changes: index 0 is
    ''' return temperature, 1 is supply temperature and 2 is cooling capacity. Any other index
    ''' leaves the boxes untouched.
    ''' </summary>
    Private Sub postEntityXDO_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles postEntityXDO.SelectedIndexChanged

        Dim i As Integer
        Dim b() As Double
        ' These are sentinels for the running range. If no flagged XDO entry exists, they reach
        ' the boxes unchanged, so the boxes show 10000 and -10000.
        Dim minval As Double = 10000.0
        Dim maxval As Double = -10000.0
        ' min1 is not reset for each entry, so an entry whose readings are all zero keeps the
        ' minimum from the previous entry, or 0.0 before the first entry.
        Dim min1 As Double
        Dim max1 As Double

        Select Case postEntityXDO.SelectedIndex

            Case 0 ' select return temp
                ' Called with tmUnit, the same unit the readings below are converted into.
                disXDOtempunit(tmUnit)
                Dim c As Integer
                For c = 0 To SupCool_count - 1
                    If SupCoolobject(c).flag = True Then
                        If SupCoolobject(c).make = SupCoolList.XDO Then
                            ' ReDim b(num) allocates num + 1 slots, indexed 0 to num. Only 0 to
                            ' num - 1 are filled, so the last slot stays 0.0.
                            ReDim b(SupCoolobject(c).num)

                            For i = 0 To SupCoolobject(c).num - 1
                                ' Each stored reading is converted to kelvin with source unit code
                                ' 0, then back out into tmUnit, so the range is expressed in the
                                ' unit shown to the user.
                                b(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(c).XDO.rtTemp(i), 0), tmUnit)
                            Next
                            ' The sort places the extra 0.0 and any zero readings in ascending
                            ' order among the real values. For example, num = 3 with readings 20,
                            ' 18 and 25 gives {0, 18, 20, 25}.
                            Array.Sort(b)

                            ' The first non-zero element after sorting is taken as the minimum,
                            ' which is 18 in the example; zero readings are skipped like the
                            ' padding slot. If every element is zero, min1 keeps its earlier
                            ' value.
                            For i = 0 To SupCoolobject(c).num
                                If b(i) <> 0.0 Then
                                    min1 = b(i)
                                    Exit For
                                End If
                            Next
                            ' The last sorted element is taken as the maximum, which is 25 in the
                            ' example.
                            max1 = b(SupCoolobject(c).num)

                            ' Folds this entry's range into the totals across all XDO entries, so
                            ' the boxes cover every unit in the room.
                            If min1 < minval Then
                                minval = min1
                            End If

                            If max1 > maxval Then
                                maxval = max1
                            End If

                        End If
                    End If
                Next

                ' Global mode shows the full data range read-only. Local and clip modes write the
                ' same numbers but let the user edit them.
                If XDOGlob.Checked = True Then
                    minXDO.Text = Math.Round(minval, 2)
                    maxXDO.Text = Math.Round(maxval, 2)
                    minXDO.Enabled = False
                    maxXDO.Enabled = False
                End If

                ' Local mode writes the same range and makes both boxes editable.
                If XDOLoc.Checked = True Then
                    minXDO.Text = Math.Round(minval, 2)
                    maxXDO.Text = Math.Round(maxval, 2)
                    minXDO.Enabled = True
                    maxXDO.Enabled = True
                End If

                If XDOClip.Checked = True Then
                    minXDO.Text = Math.Round(minval, 2)
                    maxXDO.Text = Math.Round(maxval, 2)
                    minXDO.Enabled = True
                    maxXDO.Enabled = True
                End If

            Case 1 ' select supply temp
                disXDOtempunit(tmUnit)
                Dim c As Integer
                For c = 0 To SupCool_count - 1
                    If SupCoolobject(c).flag = True Then
                        If SupCoolobject(c).make = SupCoolList.XDO Then
                            ReDim b(SupCoolobject(c).num)

                            For i = 0 To SupCoolobject(c).num - 1
                                ' Supply temperatures go through the same kelvin round trip as
                                ' return temperatures.
                                b(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(c).XDO.spTemp(i), 0), tmUnit)
                            Next
                            Array.Sort(b)

                            For i = 0 To SupCoolobject(c).num
                                If b(i) <> 0.0 Then
                                    min1 = b(i)
                                    Exit For
                                End If
                            Next
                            max1 = b(SupCoolobject(c).num)

                            If min1 < minval Then
                                minval = min1
                            End If

                            If max1 > maxval Then
                                maxval = max1
                            End If

                        End If
                    End If
                Next

                If XDOGlob.Checked = True Then
                    minXDO.Text = Math.Round(minval, 2)
                    maxXDO.Text = Math.Round(maxval, 2)
                    minXDO.Enabled = False
                    maxXDO.Enabled = False
                End If

                If XDOLoc.Checked = True Then
                    minXDO.Text = Math.Round(minval, 2)
                    maxXDO.Text = Math.Round(maxval, 2)
                    minXDO.Enabled = True
                    maxXDO.Enabled = True
                End If

                If XDOClip.Checked = True Then
                    minXDO.Text = Math.Round(minval, 2)
                    maxXDO.Text = Math.Round(maxval, 2)
                    minXDO.Enabled = True
                    maxXDO.Enabled = True
                End If

            Case 2 ' select cooling capacity
                ' Capacity uses its own unit label and conversion, both driven by cpUnit.
                disXDOccapunit(cpUnit)
                Dim c As Integer
                For c = 0 To SupCool_count - 1
                    If SupCoolobject(c).flag = True Then
                        If SupCoolobject(c).make = SupCoolList.XDO Then
                            ReDim b(SupCoolobject(c).num)

                            For i = 0 To SupCoolobject(c).num - 1
                                ' flux is scaled by 1000 before returnCCapUsingUnit converts it
                                ' into cpUnit. The zero padding, sort and non-zero minimum then
                                ' work as for temperatures.
                                b(i) = returnCCapUsingUnit(SupCoolobject(c).XDO.flux(i) * 1000, cpUnit)
                            Next
                            Array.Sort(b)

                            For i = 0 To SupCoolobject(c).num
                                If b(i) <> 0.0 Then
                                    min1 = b(i)
                                    Exit For
                                End If
                            Next
                            max1 = b(SupCoolobject(c).num)

                            If min1 < minval Then
                                minval = min1
                            End If

                            If max1 > maxval Then
                                maxval = max1
                            End If

                        End If
                    End If
                Next

                If XDOGlob.Checked = True Then
                    minXDO.Text = Math.Round(minval, 2)
                    maxXDO.Text = Math.Round(maxval, 2)
                    minXDO.Enabled = False
                    maxXDO.Enabled = False
                End If

                If XDOLoc.Checked = True Then
                    minXDO.Text = Math.Round(minval, 2)
                    maxXDO.Text = Math.Round(maxval, 2)
                    minXDO.Enabled = True
                    maxXDO.Enabled = True
                End If

                If XDOClip.Checked = True Then
                    minXDO.Text = Math.Round(minval, 2)
                    maxXDO.Text = Math.Round(maxval, 2)
                    minXDO.Enabled = True
                    maxXDO.Enabled = True
                End If

        End Select
    End Sub


    ''' <summary>
    ''' Handles a change of XDOGlob in plot mode. It locks the boxes, recomputes the ranges of all
    ''' three quantities and shows the one matching postEntityXDO. Because it never tests
    ''' XDOGlob.Checked, it runs on both checking and unchecking, and the Enabled state ends up as
    ''' set by whichever mode handler runs last.
    ''' </summary>
    Private Sub XDOGlob_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles XDOGlob.CheckedChanged

        Dim i, c As Integer
        Dim b() As Double
        ' Each quantity gets its own min/max pair: 1 for return temperature, 2 for supply
        ' temperature and 3 for cooling capacity. All pairs start at the ±10000 sentinels.
        Dim minval1 As Double = 10000.0
        Dim maxval1 As Double = -10000.0
        Dim minval2 As Double = 10000.0
        Dim maxval2 As Double = -10000.0
        Dim minval3 As Double = 10000.0
        Dim maxval3 As Double = -10000.0
        Dim min1 As Double
        Dim max1 As Double

        ' Outside plot mode, nothing is changed.
        If plot_mode = True Then

            minXDO.Enabled = False
            maxXDO.Enabled = False

            ' This is the return temperature pass, with the same padding slot, sort and non-zero
            ' minimum as in postEntityXDO_SelectedIndexChanged.
            For c = 0 To SupCool_count - 1
                If SupCoolobject(c).flag = True Then
                    If SupCoolobject(c).make = SupCoolList.XDO Then
                        ReDim b(SupCoolobject(c).num)
                        For i = 0 To SupCoolobject(c).num - 1
                            b(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(c).XDO.rtTemp(i), 0), tmUnit)
                        Next
                        Array.Sort(b)

                        For i = 0 To SupCoolobject(c).num
                            If b(i) <> 0.0 Then
                                min1 = b(i)
                                Exit For
                            End If
                        Next
                        max1 = b(SupCoolobject(c).num)

                        If min1 < minval1 Then
                            minval1 = min1
                        End If

                        If max1 > maxval1 Then
                            maxval1 = max1
                        End If

                    End If
                End If
            Next

            ' This is the supply temperature pass, accumulated into minval2 and maxval2.
            For c = 0 To SupCool_count - 1
                If SupCoolobject(c).flag = True Then
                    If SupCoolobject(c).make = SupCoolList.XDO Then
                        ReDim b(SupCoolobject(c).num)
                        For i = 0 To SupCoolobject(c).num - 1
                            b(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(c).XDO.spTemp(i), 0), tmUnit)
                        Next
                        Array.Sort(b)

                        For i = 0 To SupCoolobject(c).num
                            If b(i) <> 0.0 Then
                                min1 = b(i)
                                Exit For
                            End If
                        Next
                        max1 = b(SupCoolobject(c).num)

                        If min1 < minval2 Then
                            minval2 = min1
                        End If

                        If max1 > maxval2 Then
                            maxval2 = max1
                        End If

                    End If
                End If
            Next

            ' This is the cooling capacity pass, with flux scaled by 1000 and converted with
            ' cpUnit.
            For c = 0 To SupCool_count - 1
                If SupCoolobject(c).flag = True Then
                    If SupCoolobject(c).make = SupCoolList.XDO Then
                        ReDim b(SupCoolobject(c).num)

                        For i = 0 To SupCoolobject(c).num - 1
                            b(i) = returnCCapUsingUnit(SupCoolobject(c).XDO.flux(i) * 1000, cpUnit)
                        Next
                        Array.Sort(b)

                        For i = 0 To SupCoolobject(c).num
                            If b(i) <> 0.0 Then
                                min1 = b(i)
                                Exit For
                            End If
                        Next
                        max1 = b(SupCoolobject(c).num)

                        If min1 < minval3 Then
                            minval3 = min1
                        End If

                        If max1 > maxval3 Then
                            maxval3 = max1
                        End If

                    End If
                End If
            Next

            ' Only the range of the selected quantity is written to the boxes; the other two pairs
            ' are not used here. An index outside 0 to 2 leaves the text unchanged.
            Select Case postEntityXDO.SelectedIndex

                Case 0 ' return temp
                    minXDO.Text = Math.Round(minval1, 2)
                    maxXDO.Text = Math.Round(maxval1, 2)

                Case 1 ' select supply temp
                    minXDO.Text = Math.Round(minval2, 2)
                    maxXDO.Text = Math.Round(maxval2, 2)

                Case 2 ' select cooling capacity
                    minXDO.Text = Math.Round(minval3, 2)
                    maxXDO.Text = Math.Round(maxval3, 2)

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Does the same recomputation as XDOGlob_CheckedChanged but leaves minXDO and maxXDO editable.
    ''' Each call replaces any values the user typed with the data range.
    ''' </summary>
    Private Sub XDOLoc_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles XDOLoc.CheckedChanged

        Dim i, c As Integer
        Dim b() As Double
        Dim minval1 As Double = 10000.0
        Dim maxval1 As Double = -10000.0
        Dim minval2 As Double = 10000.0
        Dim maxval2 As Double = -10000.0
        Dim minval3 As Double = 10000.0
        Dim maxval3 As Double = -10000.0
        Dim min1 As Double
        Dim max1 As Double

        If plot_mode = True Then

            ' Enabled is set before the passes run, so the boxes become editable even when no XDO
            ' entry exists.
            minXDO.Enabled = True
            maxXDO.Enabled = True

            ' This is the return temperature pass, identical to the one in XDOGlob_CheckedChanged.
            For c = 0 To SupCool_count - 1
                If SupCoolobject(c).flag = True Then
                    If SupCoolobject(c).make = SupCoolList.XDO Then
                        ReDim b(SupCoolobject(c).num)
                        For i = 0 To SupCoolobject(c).num - 1
                            b(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(c).XDO.rtTemp(i), 0), tmUnit)
                        Next
                        Array.Sort(b)

                        For i = 0 To SupCoolobject(c).num
                            If b(i) <> 0.0 Then
                                min1 = b(i)
                                Exit For
                            End If
                        Next
                        max1 = b(SupCoolobject(c).num)

                        If min1 < minval1 Then
                            minval1 = min1
                        End If

                        If max1 > maxval1 Then
                            maxval1 = max1
                        End If

                    End If
                End If
            Next

            ' This is the supply temperature pass.
            For c = 0 To SupCool_count - 1
                If SupCoolobject(c).flag = True Then
                    If SupCoolobject(c).make = SupCoolList.XDO Then
                        ReDim b(SupCoolobject(c).num)
                        For i = 0 To SupCoolobject(c).num - 1
                            b(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(c).XDO.spTemp(i), 0), tmUnit)
                        Next
                        Array.Sort(b)

                        For i = 0 To SupCoolobject(c).num
                            If b(i) <> 0.0 Then
                                min1 = b(i)
                                Exit For
                            End If
                        Next
                        max1 = b(SupCoolobject(c).num)

                        If min1 < minval2 Then
                            minval2 = min1
                        End If

                        If max1 > maxval2 Then
                            maxval2 = max1
                        End If

                    End If
                End If
            Next

            ' This is the cooling capacity pass, with flux scaled by 1000.
            For c = 0 To SupCool_count - 1
                If SupCoolobject(c).flag = True Then
                    If SupCoolobject(c).make = SupCoolList.XDO Then
                        ReDim b(SupCoolobject(c).num)

                        For i = 0 To SupCoolobject(c).num - 1
                            b(i) = returnCCapUsingUnit(SupCoolobject(c).XDO.flux(i) * 1000, cpUnit)
                        Next
                        Array.Sort(b)

                        For i = 0 To SupCoolobject(c).num
                            If b(i) <> 0.0 Then
                                min1 = b(i)
                                Exit For
                            End If
                        Next
                        max1 = b(SupCoolobject(c).num)

                        If min1 < minval3 Then
                            minval3 = min1
                        End If

                        If max1 > maxval3 Then
                            maxval3 = max1
                        End If

                    End If
                End If
            Next

            ' Writes the range of the selected quantity, rounded to two places.
            Select Case postEntityXDO.SelectedIndex

                Case 0 ' return temp
                    minXDO.Text = Math.Round(minval1, 2)
                    maxXDO.Text = Math.Round(maxval1, 2)

                Case 1 ' select supply temp
                    minXDO.Text = Math.Round(minval2, 2)
                    maxXDO.Text = Math.Round(maxval2, 2)

                Case 2 ' select cooling capacity
                    minXDO.Text = Math.Round(minval3, 2)
                    maxXDO.Text = Math.Round(maxval3, 2)

            End Select

        End If

    End Sub
    ''' <summary>
    ''' Matches XDOLoc_CheckedChanged step for step: it computes the three ranges and enables the
    ''' boxes. The two modes lead to different plot routines only in disXDO_Click.
    ''' </summary>
    Private Sub XDOClip_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles XDOClip.CheckedChanged
        Dim i, c As Integer
        Dim b() As Double
        Dim minval1 As Double = 10000.0
        Dim maxval1 As Double = -10000.0
        Dim minval2 As Double = 10000.0
        Dim maxval2 As Double = -10000.0
        Dim minval3 As Double = 10000.0
        Dim maxval3 As Double = -10000.0
        Dim min1 As Double
        Dim max1 As Double

        If plot_mode = True Then

            ' The boxes are editable in clip mode so the user can set the limits used by the plot.
            minXDO.Enabled = True
            maxXDO.Enabled = True

            ' This is the return temperature pass.
            For c = 0 To SupCool_count - 1
                If SupCoolobject(c).flag = True Then
                    If SupCoolobject(c).make = SupCoolList.XDO Then
                        ReDim b(SupCoolobject(c).num)
                        For i = 0 To SupCoolobject(c).num - 1
                            b(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(c).XDO.rtTemp(i), 0), tmUnit)
                        Next
                        Array.Sort(b)

                        For i = 0 To SupCoolobject(c).num
                            If b(i) <> 0.0 Then
                                min1 = b(i)
                                Exit For
                            End If
                        Next
                        max1 = b(SupCoolobject(c).num)

                        If min1 < minval1 Then
                            minval1 = min1
                        End If

                        If max1 > maxval1 Then
                            maxval1 = max1
                        End If

                    End If
                End If
            Next

            ' This is the supply temperature pass.
            For c = 0 To SupCool_count - 1
                If SupCoolobject(c).flag = True Then
                    If SupCoolobject(c).make = SupCoolList.XDO Then
                        ReDim b(SupCoolobject(c).num)
                        For i = 0 To SupCoolobject(c).num - 1
                            b(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(c).XDO.spTemp(i), 0), tmUnit)
                        Next
                        Array.Sort(b)

                        For i = 0 To SupCoolobject(c).num
                            If b(i) <> 0.0 Then
                                min1 = b(i)
                                Exit For
                            End If
                        Next
                        max1 = b(SupCoolobject(c).num)

                        If min1 < minval2 Then
                            minval2 = min1
                        End If

                        If max1 > maxval2 Then
                            maxval2 = max1
                        End If

                    End If
                End If
            Next

            ' This is the cooling capacity pass, with flux scaled by 1000.
            For c = 0 To SupCool_count - 1
                If SupCoolobject(c).flag = True Then
                    If SupCoolobject(c).make = SupCoolList.XDO Then
                        ReDim b(SupCoolobject(c).num)

                        For i = 0 To SupCoolobject(c).num - 1
                            b(i) = returnCCapUsingUnit(SupCoolobject(c).XDO.flux(i) * 1000, cpUnit)
                        Next
                        Array.Sort(b)

                        For i = 0 To SupCoolobject(c).num
                            If b(i) <> 0.0 Then
                                min1 = b(i)
                                Exit For
                            End If
                        Next
                        max1 = b(SupCoolobject(c).num)

                        If min1 < minval3 Then
                            minval3 = min1
                        End If

                        If max1 > maxval3 Then
                            maxval3 = max1
                        End If

                    End If
                End If
            Next

            ' As in the other mode handlers, only the range of the selected quantity is written.
            Select Case postEntityXDO.SelectedIndex

                Case 0 ' return temp
                    minXDO.Text = Math.Round(minval1, 2)
                    maxXDO.Text = Math.Round(maxval1, 2)

                Case 1 ' select supply temp
                    minXDO.Text = Math.Round(minval2, 2)
                    maxXDO.Text = Math.Round(maxval2, 2)

                Case 2 ' select cooling capacity
                    minXDO.Text = Math.Round(minval3, 2)
                    maxXDO.Text = Math.Round(maxval3, 2)

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Redraws the XDO result on DesignSurface2. It clears every object, drops the dummy
    ''' supply-cooler and rack references, marks XDO objects for display and rebuilds the room
    ''' before plotting.
    ''' </summary>
    Private Sub disXDO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles disXDO.Click
        DesignSurface2.DeleteAllObjects()
        dummysupcool1 = Nothing
        dummyrack1 = Nothing
        show1XDO = 1
        ' roomUpdate_new receives the current show flags, with show1XDO just set to 1. The show
        ' and hide handlers below pass -1 as the first argument instead of 7.
        Call roomUpdate_new(7, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)
        ' The mode checks are separate Ifs, so if more than one box is checked, each matching plot
        ' runs in turn. colorLabel runs after all plotting.
        If XDOGlob.Checked = True Then
            Call plotxdoglobdata()
        End If
        If XDOLoc.Checked = True Then
            Call plotXDOlocdata()
        End If
        If XDOClip.Checked = True Then
            Call plotXDOclipdata()
        End If
        Call colorLabel()
        ' These flags record that the current plot is the XDO one rather than the XDV one.
        xdv_plot = False
        xdo_plot = True
    End Sub

    ''' <summary>
    ''' Pressing Enter in the supply temperature box commits the edit of the selected object through
    ''' updateBttn_Click. Other keys and an empty selection do nothing.
    ''' </summary>
    Private Sub editSupSupTemp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editSupSupTemp.KeyDown
        If e.KeyValue = Keys.Enter Then
            If DesignSurface1.SelectedObject Is Nothing = False Then
                ' The index is saved and restored around updateBttn_Click so the same
                ' editSupindNum entry stays selected after the update.
                Dim i As Integer = editSupindNum.SelectedIndex
                Call updateBttn_Click(sender, e)
                editSupindNum.SelectedIndex = i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same Enter-to-commit pattern for the cooling capacity box, keeping the
    ''' editSupindNum selection.
    ''' </summary>
    Private Sub editSupCoolCap_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editSupCoolCap.KeyDown
        If e.KeyValue = Keys.Enter Then
            If DesignSurface1.SelectedObject Is Nothing = False Then
                Dim i As Integer = editSupindNum.SelectedIndex
                Call updateBttn_Click(sender, e)
                editSupindNum.SelectedIndex = i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same Enter-to-commit pattern for the temperature drop box.
    ''' </summary>
    Private Sub editSupTempDrop_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editSupTempDrop.KeyDown
        If e.KeyValue = Keys.Enter Then
            If DesignSurface1.SelectedObject Is Nothing = False Then
                Dim i As Integer = editSupindNum.SelectedIndex
                Call updateBttn_Click(sender, e)
                editSupindNum.SelectedIndex = i
            End If
        End If
    End Sub

    ''' <summary>
    ''' In edit mode, showXDV1 does the work and the selection and edit panel are cleared. In plot
    ''' mode, show1XDV is set to 1 and the room is rebuilt with the current show flags.
    ''' </summary>
    Private Sub showXDV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showXDV.Click
        If plot_mode = False Then
            Call showXDV1()
            showXDV.Checked = True
            hideXDV.Checked = False
            DesignSurface1.SelectedObject = Nothing
            editPanel.Visible = False
        Else
            showXDV.Checked = True
            hideXDV.Checked = False
            show1XDV = 1
            Call roomUpdate_new(-1, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors showXDV_Click. In plot mode, show1XDV is set to -1 before the rebuild, and the two
    ''' menu checks are kept opposite each other.
    ''' </summary>
    Private Sub hideXDV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hideXDV.Click
        If plot_mode = False Then
            Call hideXDV1()
            hideXDV.Checked = True
            showXDV.Checked = False
            DesignSurface1.SelectedObject = Nothing
            editPanel.Visible = False
        Else
            showXDV.Checked = False
            hideXDV.Checked = True
            show1XDV = -1
            Call roomUpdate_new(-1, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)
        End If
    End Sub

    ''' <summary>
    ''' Does the same as showXDV_Click for XDO objects, using showXDO1 in edit mode and show1XDO = 1
    ''' in plot mode.
    ''' </summary>
    Private Sub showXDO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showXDO.Click
        If plot_mode = False Then
            Call showXDO1()
            showXDO.Checked = True
            hideXDO.Checked = False
            DesignSurface1.SelectedObject = Nothing
            editPanel.Visible = False
        Else
            showXDO.Checked = True
            hideXDO.Checked = False
            show1XDO = 1
            Call roomUpdate_new(-1, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)
        End If
    End Sub
    ''' <summary>
    ''' Mirrors showXDO_Click, with hideXDO1 in edit mode and show1XDO = -1 in plot mode.
    ''' </summary>
    Private Sub hideXDO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hideXDO.Click
        If plot_mode = False Then
            Call hideXDO1()
            hideXDO.Checked = True
            showXDO.Checked = False
            DesignSurface1.SelectedObject = Nothing
            editPanel.Visible = False
        Else
            showXDO.Checked = False
            hideXDO.Checked = True
            show1XDO = -1
            Call roomUpdate_new(-1, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)
        End If
    End Sub


    ''' <summary>
    ''' Fills editSupFlowRate with a preset picked from the frequency and fan selections, then
    ''' commits. For XDV, the value depends on both: frequency 0 gives 417 or 500 and frequency 1
    ''' gives 833 or 1000, for fan index 0 or 1. For XDO, only the frequency counts, giving 2250 or
    ''' 2700. Any other combination of indexes leaves the text as it was.
    ''' </summary>
    Private Sub editsupcoolFanNum_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editsupcoolFanNum.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing = False Then
            ' The make of the entry at SupCool_id decides which table applies. Entries of other
            ' makes get no preset but are still committed below.
            If SupCoolobject(Me.SupCool_id).make = SupCoolList.XDV Then

                If editsupCoolFreq.SelectedIndex = 0 Then
                    Select Case editsupcoolFanNum.SelectedIndex
                        Case 0
                            Me.editSupFlowRate.Text = 417
                            ' The unit box is reset to its first entry every time a preset is
                            ' written, so the preset numbers are always read in that unit.
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                        Case 1
                            Me.editSupFlowRate.Text = 500
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                    End Select
                End If

                If editsupCoolFreq.SelectedIndex = 1 Then
                    Select Case editsupcoolFanNum.SelectedIndex
                        Case 0
                            Me.editSupFlowRate.Text = 833
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                        Case 1
                            Me.editSupFlowRate.Text = 1000
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                    End Select
                End If

            Else
                If SupCoolobject(Me.SupCool_id).make = SupCoolList.XDO Then

                    ' For XDO, the fan count selection is ignored, so changing only the fan index
                    ' writes the same preset again.
                    Select Case editsupCoolFreq.SelectedIndex
                        Case 0
                            Me.editSupFlowRate.Text = 2250
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                        Case 1
                            Me.editSupFlowRate.Text = 2700
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                    End Select

                End If

            End If
            ' The commit runs whenever an object is selected, even if no preset was written, and
            ' the editSupindNum selection is kept.
            Dim i As Integer = editSupindNum.SelectedIndex
            Call updateBttn_Click(sender, e)
            editSupindNum.SelectedIndex = i

        End If

    End Sub

    ''' <summary>
    ''' Toggling the coil box relabels it ON or OFF and commits immediately, keeping the
    ''' editSupindNum selection.
    ''' </summary>
    Private Sub editsupcoolCoilStatus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editsupcoolCoilStatus.CheckedChanged
        If DesignSurface1.SelectedObject Is Nothing = False Then
            Dim i As Integer = editSupindNum.SelectedIndex
            If editsupcoolCoilStatus.Checked = True Then
                editsupcoolCoilStatus.Text = "Coil:   ON"
            Else
                editsupcoolCoilStatus.Text = "Coil:   OFF"
            End If
            Call updateBttn_Click(sender, e)
            editSupindNum.SelectedIndex = i
        End If
    End Sub

    ''' <summary>
    ''' The label is rewritten only while the box is enabled, but updateBttn_Click runs for any
    ''' change while an object is selected. Unlike the supply-cooler handlers, this one does not
    ''' save editSupindNum.
    ''' </summary>
    Private Sub editCrackCoilStatus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCrackCoilStatus.CheckedChanged
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If editCrackCoilStatus.Enabled = True Then
                If editCrackCoilStatus.Checked = True Then
                    editCrackCoilStatus.Text = "Coil:   ON"
                Else
                    editCrackCoilStatus.Text = "Coil:   OFF"
                End If
            End If
            Call updateBttn_Click(sender, e)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Uses the same preset table as editsupcoolFanNum_SelectedIndexChanged, so changing either the
    ''' frequency or the fan count lands on the same flow rate. Any change to one table must be
    ''' repeated in the other.
    ''' </summary>
    Private Sub editsupCoolFreq_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editsupCoolFreq.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If Me.SupCoolobject(Me.SupCool_id).make = SupCoolList.XDV Then
                If editsupCoolFreq.SelectedIndex = 0 Then
                    Select Case editsupcoolFanNum.SelectedIndex
                        Case 0
                            Me.editSupFlowRate.Text = 417
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                        Case 1
                            Me.editSupFlowRate.Text = 500
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                    End Select
                End If

                If editsupCoolFreq.SelectedIndex = 1 Then
                    Select Case editsupcoolFanNum.SelectedIndex
                        Case 0
                            Me.editSupFlowRate.Text = 833
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                        Case 1
                            Me.editSupFlowRate.Text = 1000
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                    End Select
                End If
            Else
                If Me.SupCoolobject(Me.SupCool_id).make = SupCoolList.XDO Then
                    Select Case editsupCoolFreq.SelectedIndex
                        Case 0
                            Me.editSupFlowRate.Text = 2250
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                        Case 1
                            Me.editSupFlowRate.Text = 2700
                            Me.editSupFlowRateUnit.SelectedIndex = 0
                    End Select

                End If

            End If
            ' Keeps the editSupindNum selection across the commit, as the fan count handler does.
            Dim i As Integer = editSupindNum.SelectedIndex
            Call updateBttn_Click(sender, e)
            editSupindNum.SelectedIndex = i

        End If
    End Sub


End Class
