' Fills the rack range boxes (minRack, maxRack) and the tile range boxes (mintile, maxTile) with
' the lowest and highest value of a chosen result across every rack or tile object whose flag is
' True. Each routine copies an object's samples into an array one slot longer than its sample
' count, sorts it, takes the first nonzero entry as that object's minimum and a top slot as its
' maximum, and folds these into running limits that start at 10000 and -10000. The list-selection
' handlers pick the quantity from the selected index, then let the rackGlob/rackLoc/rackClip or
' tileGlob/tileLoc/tileClip states decide whether the boxes end up disabled or enabled. The
' checked-state routines do nothing unless plot_mode is True; when it is, they recompute ranges
' and write those of the currently selected index. Shared state read here includes rack_count,
' rackObject, tile_count, tileobject, the unit settings tmUnit, pwUnit and frUnit, and plot_mode.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the rack quantity list changes. Indices 0 to 3 read min_itemp, max_itemp,
    ''' ave_itemp and outlet_temp converted into tmUnit, index 4 reads heat_flux converted into
    ''' pwUnit, and any other index leaves the boxes unchanged. The five branches differ only in the
    ''' field read and the conversion applied, so a change to the min/max scan has to be repeated in
    ''' each of them.
    ''' </summary>
    Private Sub postEntityRack_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles postEntityRack.SelectedIndexChanged
        'Event For Rack Parameter Min & Max Selection
        Dim n As Integer
        Dim jj As Integer

        ' Reallocated for every flagged rack; ReDim without Preserve starts each copy from all
        ' zeros.
        Dim sortpres() As Double

        ' Running limits across racks. With no flagged rack the boxes show 10000 and -10000; a
        ' rack whose samples are all zero leaves the minimum untouched but raises the maximum to
        ' 0, because its top sorted slot is 0.
        Dim minvalue As Double = 10000.0
        Dim maxvalue As Double = -10000.0

        ' Limits of the rack currently being scanned, overwritten for each rack before being
        ' folded into minvalue and maxvalue.
        Dim minPresGlob As Double
        Dim maxPresGlob As Double
        Select Case postEntityRack.SelectedIndex

            Case 0
                disRackTempUnit(tmUnit)
                ' Racks whose flag is False are skipped and add nothing to either limit;
                ' rack_count bounds the scan, so rackObject must hold at least that many entries.
                For jj = 0 To rack_count - 1 'Check minimum and maximum values
                    If (rackObject(jj).flag = True) Then
                        ' ReDim gives num + 1 slots (0 to num) while the loop fills only 0 to num
                        ' - 1, so slot num stays 0.0 and is sorted along with the samples.
                        ' Example: num = 3 with samples 5, 0 and -2 gives {5, 0, -2, 0}.
                        ReDim sortpres(rackObject(jj).num)
                        For n = 0 To rackObject(jj).num - 1

                            ' Each sample goes through returntokelvinAbsolute and then
                            ' returntempusingUnitAbsolute, so the limits come out in tmUnit rather than
                            ' in the stored unit.
                            sortpres(n) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(jj).min_itemp(n), 0), tmUnit)

                        Next

                        ' Ascending sort, so {5, 0, -2, 0} becomes {-2, 0, 0, 5}.
                        Array.Sort(sortpres)

                        ' Seeding with the current running minimum means a rack with no nonzero
                        ' entry cannot lower minvalue.
                        minPresGlob = minvalue
                        ' The first nonzero entry after sorting is the rack's minimum; zeros,
                        ' including the spare slot, are passed over as no data. In the example the
                        ' scan stops at -2 on its first step.
                        For n = 0 To rackObject(jj).num
                            If (sortpres(n) <> 0.0) Then
                                minPresGlob = sortpres(n)
                                Exit For
                            End If
                        Next
                        ' The top slot is taken as the rack's maximum, 5 in the example. When
                        ' every sample is negative the spare 0 sorts last and this value is 0.
                        maxPresGlob = sortpres(rackObject(jj).num)

                        ' Racks are combined by keeping the lowest minimum and highest maximum
                        ' seen so far; with a second rack spanning 1 to 9, the example totals
                        ' become -2 and 9.
                        If (minPresGlob < minvalue) Then minvalue = minPresGlob
                        If (maxPresGlob > maxvalue) Then maxvalue = maxPresGlob
                    End If

                Next

                ' Global mode shows the combined range and disables both boxes so the range cannot
                ' be typed over.
                If (rackGlob.Checked = True) Then 'Set Min & Max values in between minimum & maximum value

                    ' Rounded to two places; the Double reaches Text through Visual Basic's
                    ' implicit conversion to String, which formats with the current culture.
                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = False
                    maxRack.Enabled = False

                End If

                ' Loc and Clip write the same rounded range but leave both boxes enabled for
                ' editing. The three checks are independent, so if more than one state is True the
                ' last matching block decides the final Enabled setting.
                If (rackLoc.Checked = True) Then '2D checking

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = True
                    maxRack.Enabled = True
                End If

                ' Writes the same text and Enabled values as the Loc block, so Loc and Clip differ
                ' only in what other code does with the boxes afterwards.
                If (rackClip.Checked = True) Then

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = True
                    maxRack.Enabled = True
                End If

            ' Same scan as index 0, reading max_itemp with the same two-step conversion into
            ' tmUnit.
            Case 1
                disRackTempUnit(tmUnit)
                For jj = 0 To rack_count - 1 'Check minimum and maximum values
                    If (rackObject(jj).flag = True) Then
                        ' The same spare zero slot appears at index num here and in every later
                        ' branch.
                        ReDim sortpres(rackObject(jj).num)
                        For n = 0 To rackObject(jj).num - 1

                            sortpres(n) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(jj).max_itemp(n), 0), tmUnit)

                        Next

                        ' After sorting, slot num holds the rack's largest value, or the spare 0
                        ' when every sample is negative.
                        Array.Sort(sortpres)

                        minPresGlob = minvalue
                        For n = 0 To rackObject(jj).num
                            If (sortpres(n) <> 0.0) Then
                                minPresGlob = sortpres(n)
                                Exit For
                            End If
                        Next
                        maxPresGlob = sortpres(rackObject(jj).num)

                        If (minPresGlob < minvalue) Then minvalue = minPresGlob
                        If (maxPresGlob > maxvalue) Then maxvalue = maxPresGlob
                    End If

                Next

                If (rackGlob.Checked = True) Then 'Set Min & Max values in between minimum & maximum value

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = False
                    maxRack.Enabled = False

                End If

                If (rackLoc.Checked = True) Then '2D checking

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = True
                    maxRack.Enabled = True
                End If

                If (rackClip.Checked = True) Then

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = True
                    maxRack.Enabled = True
                End If

            ' Same scan as index 0, reading ave_itemp converted into tmUnit.
            Case 2
                disRackTempUnit(tmUnit)
                For jj = 0 To rack_count - 1 'Check minimum and maximum values
                    If (rackObject(jj).flag = True) Then
                        ReDim sortpres(rackObject(jj).num)
                        For n = 0 To rackObject(jj).num - 1

                            ' Passing 0 as the second argument to returntokelvinAbsolute matches
                            ' every other temperature conversion in this file.
                            sortpres(n) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(jj).ave_itemp(n), 0), tmUnit)

                        Next

                        Array.Sort(sortpres)

                        minPresGlob = minvalue
                        For n = 0 To rackObject(jj).num
                            If (sortpres(n) <> 0.0) Then
                                minPresGlob = sortpres(n)
                                Exit For
                            End If
                        Next
                        maxPresGlob = sortpres(rackObject(jj).num)

                        If (minPresGlob < minvalue) Then minvalue = minPresGlob
                        If (maxPresGlob > maxvalue) Then maxvalue = maxPresGlob
                    End If

                Next

                If (rackGlob.Checked = True) Then 'Set Min & Max values in between minimum & maximum value

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = False
                    maxRack.Enabled = False

                End If

                If (rackLoc.Checked = True) Then '2D checking

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = True
                    maxRack.Enabled = True
                End If

                If (rackClip.Checked = True) Then

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = True
                    maxRack.Enabled = True
                End If

            ' Same scan as index 0, reading outlet_temp converted into tmUnit.
            Case 3
                disRackTempUnit(tmUnit)
                For jj = 0 To rack_count - 1 'Check minimum and maximum values
                    If (rackObject(jj).flag = True) Then
                        ReDim sortpres(rackObject(jj).num)
                        For n = 0 To rackObject(jj).num - 1

                            sortpres(n) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(jj).outlet_temp(n), 0), tmUnit)

                        Next

                        Array.Sort(sortpres)

                        minPresGlob = minvalue
                        ' The scan may run to slot num, which always exists because the array was
                        ' sized num + 1.
                        For n = 0 To rackObject(jj).num
                            If (sortpres(n) <> 0.0) Then
                                minPresGlob = sortpres(n)
                                Exit For
                            End If
                        Next
                        maxPresGlob = sortpres(rackObject(jj).num)

                        If (minPresGlob < minvalue) Then minvalue = minPresGlob
                        If (maxPresGlob > maxvalue) Then maxvalue = maxPresGlob
                    End If

                Next

                If (rackGlob.Checked = True) Then 'Set Min & Max values in between minimum & maximum value

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = False
                    maxRack.Enabled = False

                End If

                If (rackLoc.Checked = True) Then '2D checking

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = True
                    maxRack.Enabled = True
                End If

                If (rackClip.Checked = True) Then

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = True
                    maxRack.Enabled = True
                End If

            ' Heat flux uses the power unit instead: disRackPowerUnit receives pwUnit, and each
            ' sample is multiplied by 1000 before returnCCapUsingUnit converts it to pwUnit.
            Case 4
                disRackPowerUnit(pwUnit)
                For jj = 0 To rack_count - 1 'Check minimum and maximum values
                    If (rackObject(jj).flag = True) Then
                        ReDim sortpres(rackObject(jj).num)
                        For n = 0 To rackObject(jj).num - 1

                            ' Example: a stored heat_flux of 2.5 enters the conversion as 2500.
                            sortpres(n) = returnCCapUsingUnit(rackObject(jj).heat_flux(n) * 1000, pwUnit)

                        Next

                        Array.Sort(sortpres)

                        minPresGlob = minvalue
                        For n = 0 To rackObject(jj).num
                            If (sortpres(n) <> 0.0) Then
                                minPresGlob = sortpres(n)
                                Exit For
                            End If
                        Next
                        maxPresGlob = sortpres(rackObject(jj).num)

                        If (minPresGlob < minvalue) Then minvalue = minPresGlob
                        If (maxPresGlob > maxvalue) Then maxvalue = maxPresGlob
                    End If

                Next

                ' The Glob, Loc and Clip blocks below match those of the temperature branches;
                ' only the source of minvalue and maxvalue differs.
                If (rackGlob.Checked = True) Then 'Set Min & Max values in between minimum & maximum value

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = False
                    maxRack.Enabled = False

                End If

                If (rackLoc.Checked = True) Then '2D checking

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = True
                    maxRack.Enabled = True
                End If

                If (rackClip.Checked = True) Then

                    minRack.Text = Math.Round(minvalue, 2)
                    maxRack.Text = Math.Round(maxvalue, 2)
                    minRack.Enabled = True
                    maxRack.Enabled = True
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Recomputes all five rack ranges at once, then writes the one chosen in postEntityRack and
    ''' locks the boxes. These values are converted to the user's units as in
    ''' postEntityRack_SelectedIndexChanged.
    ''' </summary>
    Private Sub rackGlob_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Event For Rack Parameter Global Selection

        Dim n As Integer
        Dim jj As Integer
        ' One pair of running limits per list index: presInlet holds min_itemp, presOutlet holds
        ' max_itemp, tempInlet holds ave_itemp, tempOutlet holds outlet_temp, and heatFlux holds
        ' heat_flux.
        Dim minValuepresInlet As Double
        Dim maxValuepresInlet As Double
        Dim minValuepresOutlet As Double
        Dim maxValuepresOutlet As Double
        Dim minValuetempInlet As Double
        Dim maxValuetempInlet As Double
        Dim minValuetempOutlet As Double
        Dim maxValuetempOutlet As Double
        Dim minValueheatFlux As Double
        Dim maxValueheatFlux As Double

        Dim sortpres() As Double

        Dim minPresGlob As Double
        Dim maxPresGlob As Double
        ' While plot_mode is False nothing is changed, and both boxes keep their text and Enabled
        ' state.
        If (plot_mode = True) Then
            ' Disabled before any computation, matching the locked state the selection handler
            ' sets for Global mode.
            minRack.Enabled = False
            maxRack.Enabled = False

            ' Every pair is reseeded to the 10000 and -10000 sentinels on each call, so results
            ' from an earlier call do not carry over.
            minValuepresInlet = 10000.0
            maxValuepresInlet = -10000.0

            minValuepresOutlet = 10000.0
            maxValuepresOutlet = -10000.0

            minValuetempInlet = 10000.0
            maxValuetempInlet = -10000.0

            minValuetempOutlet = 10000.0
            maxValuetempOutlet = -10000.0

            minValueheatFlux = 10000.0
            maxValueheatFlux = -10000.0
            ' First pass: min_itemp of each flagged rack, with the same tmUnit conversion and
            ' spare-slot handling as index 0 of the selection handler.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(jj).min_itemp(n), 0), tmUnit)

                    Next

                    Array.Sort(sortpres)

                    ' Same nonzero scan as the selection handler; its result feeds the inlet pair
                    ' just below.
                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuepresInlet) Then minValuepresInlet = minPresGlob
                    If (maxPresGlob > maxValuepresInlet) Then maxValuepresInlet = maxPresGlob
                End If

            Next
            ' Second pass: max_itemp into the presOutlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(jj).max_itemp(n), 0), tmUnit)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuepresOutlet) Then minValuepresOutlet = minPresGlob
                    If (maxPresGlob > maxValuepresOutlet) Then maxValuepresOutlet = maxPresGlob
                End If

            Next
            ' Third pass: ave_itemp into the tempInlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(jj).ave_itemp(n), 0), tmUnit)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuetempInlet) Then minValuetempInlet = minPresGlob
                    If (maxPresGlob > maxValuetempInlet) Then maxValuetempInlet = maxPresGlob
                End If

            Next
            ' Fourth pass: outlet_temp into the tempOutlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(jj).outlet_temp(n), 0), tmUnit)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuetempOutlet) Then minValuetempOutlet = minPresGlob
                    If (maxPresGlob > maxValuetempOutlet) Then maxValuetempOutlet = maxPresGlob
                End If

            Next

            ' The heat_flux range is multiplied by 1000 and converted to pwUnit, as in the
            ' selection handler, and is shown for index 4.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = returnCCapUsingUnit(rackObject(jj).heat_flux(n) * 1000, pwUnit)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValueheatFlux) Then minValueheatFlux = minPresGlob
                    If (maxPresGlob > maxValueheatFlux) Then maxValueheatFlux = maxPresGlob
                End If

            Next

            ' Only the pair for the selected index reaches the boxes; the other four are computed
            ' and discarded. This routine does not call disRackTempUnit or disRackPowerUnit, so it
            ' writes numbers only.
            Select Case postEntityRack.SelectedIndex

                Case 0
                    minRack.Text = Math.Round(minValuepresInlet, 2)
                    maxRack.Text = Math.Round(maxValuepresInlet, 2)
                Case 1
                    minRack.Text = Math.Round(minValuepresOutlet, 2)
                    maxRack.Text = Math.Round(maxValuepresOutlet, 2)
                Case 2
                    minRack.Text = Math.Round(minValuetempInlet, 2)
                    maxRack.Text = Math.Round(maxValuetempInlet, 2)
                Case 3
                    minRack.Text = Math.Round(minValuetempOutlet, 2)
                    maxRack.Text = Math.Round(maxValuetempOutlet, 2)
                Case 4
                    minRack.Text = Math.Round(minValueheatFlux, 2)
                    maxRack.Text = Math.Round(maxValueheatFlux, 2)

            End Select 'Set Min & Max values in between minimum & maximum value

        End If


    End Sub

    ''' <summary>
    ''' Enables both rack boxes and runs the same five passes as rackGlob_CheckedChanged, but copies
    ''' each sample as stored, with no unit conversion and no scaling of heat_flux, and then writes
    ''' the range of the selected index. Nothing is done while plot_mode is False.
    ''' </summary>
    Private Sub rackloc1_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Event For Rack Parameter 2D Selection

        Dim n As Integer
        Dim jj As Integer
        Dim minValuepresInlet As Double
        Dim maxValuepresInlet As Double
        Dim minValuepresOutlet As Double
        Dim maxValuepresOutlet As Double
        Dim minValuetempInlet As Double
        Dim maxValuetempInlet As Double
        Dim minValuetempOutlet As Double
        Dim maxValuetempOutlet As Double
        Dim minValueheatFlux As Double
        Dim maxValueheatFlux As Double

        Dim sortpres() As Double

        Dim minPresGlob As Double
        Dim maxPresGlob As Double
        If (plot_mode = True) Then
            ' Enabled so the user can edit the range, unlike the global routine, which disables
            ' both boxes.
            minRack.Enabled = True
            maxRack.Enabled = True

            ' Sentinels reseeded on each call, as in the global routine.
            minValuepresInlet = 10000.0
            maxValuepresInlet = -10000.0

            minValuepresOutlet = 10000.0
            maxValuepresOutlet = -10000.0

            minValuetempInlet = 10000.0
            maxValuetempInlet = -10000.0

            minValuetempOutlet = 10000.0
            maxValuetempOutlet = -10000.0

            minValueheatFlux = 10000.0
            maxValueheatFlux = -10000.0
            ' min_itemp pass into the presInlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        ' Samples are copied as stored, with no unit conversion.
                        sortpres(n) = rackObject(jj).min_itemp(n)

                    Next

                    ' Sorting places the spare zero slot among the stored values, so a rack whose
                    ' values are all positive has its zero first and the scan below skips it.
                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuepresInlet) Then minValuepresInlet = minPresGlob
                    If (maxPresGlob > maxValuepresInlet) Then maxValuepresInlet = maxPresGlob
                End If

            Next
            ' max_itemp pass into the presOutlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = rackObject(jj).max_itemp(n)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuepresOutlet) Then minValuepresOutlet = minPresGlob
                    If (maxPresGlob > maxValuepresOutlet) Then maxValuepresOutlet = maxPresGlob
                End If

            Next
            ' ave_itemp pass into the tempInlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = rackObject(jj).ave_itemp(n)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuetempInlet) Then minValuetempInlet = minPresGlob
                    If (maxPresGlob > maxValuetempInlet) Then maxValuetempInlet = maxPresGlob
                End If

            Next
            ' outlet_temp pass into the tempOutlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = rackObject(jj).outlet_temp(n)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuetempOutlet) Then minValuetempOutlet = minPresGlob
                    If (maxPresGlob > maxValuetempOutlet) Then maxValuetempOutlet = maxPresGlob
                End If

            Next

            ' heat_flux pass into the heatFlux pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        ' heat_flux is copied as stored, without the multiplication by 1000 that
                        ' the global routine applies.
                        sortpres(n) = rackObject(jj).heat_flux(n)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValueheatFlux) Then minValueheatFlux = minPresGlob
                    If (maxPresGlob > maxValueheatFlux) Then maxValueheatFlux = maxPresGlob
                End If

            Next

            ' Writes the pair chosen by the rack quantity list, rounded to two places.
            Select Case postEntityRack.SelectedIndex

                Case 0
                    minRack.Text = Math.Round(minValuepresInlet, 2)
                    maxRack.Text = Math.Round(maxValuepresInlet, 2)
                Case 1
                    minRack.Text = Math.Round(minValuepresOutlet, 2)
                    maxRack.Text = Math.Round(maxValuepresOutlet, 2)
                Case 2
                    minRack.Text = Math.Round(minValuetempInlet, 2)
                    maxRack.Text = Math.Round(maxValuetempInlet, 2)
                Case 3
                    minRack.Text = Math.Round(minValuetempOutlet, 2)
                    maxRack.Text = Math.Round(maxValuetempOutlet, 2)

            End Select 'Set Min & Max values in between minimum & maximum value
        End If


    End Sub

    ''' <summary>
    ''' Same computation as rackloc1_Checked: both boxes enabled, samples taken as stored, five
    ''' passes, and the selected pair written, including the heat_flux pair for index 4. Nothing is
    ''' done while plot_mode is False.
    ''' </summary>
    Private Sub rackClip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Event For Rack Parameter Clip Selection

        Dim n As Integer
        Dim jj As Integer
        Dim minValuepresInlet As Double
        Dim maxValuepresInlet As Double
        Dim minValuepresOutlet As Double
        Dim maxValuepresOutlet As Double
        Dim minValuetempInlet As Double
        Dim maxValuetempInlet As Double
        Dim minValuetempOutlet As Double
        Dim maxValuetempOutlet As Double
        Dim minValueheatFlux As Double
        Dim maxValueheatFlux As Double

        Dim sortpres() As Double

        Dim minPresGlob As Double
        Dim maxPresGlob As Double
        If (plot_mode = True) Then
            ' Enabled, as in the Loc routine, so the written range can be edited.
            minRack.Enabled = True
            maxRack.Enabled = True

            minValuepresInlet = 10000.0
            maxValuepresInlet = -10000.0

            minValuepresOutlet = 10000.0
            maxValuepresOutlet = -10000.0

            minValuetempInlet = 10000.0
            maxValuetempInlet = -10000.0

            minValuetempOutlet = 10000.0
            maxValuetempOutlet = -10000.0

            minValueheatFlux = 10000.0
            maxValueheatFlux = -10000.0
            ' min_itemp pass into the presInlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = rackObject(jj).min_itemp(n)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuepresInlet) Then minValuepresInlet = minPresGlob
                    If (maxPresGlob > maxValuepresInlet) Then maxValuepresInlet = maxPresGlob
                End If

            Next
            ' max_itemp pass into the presOutlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = rackObject(jj).max_itemp(n)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuepresOutlet) Then minValuepresOutlet = minPresGlob
                    If (maxPresGlob > maxValuepresOutlet) Then maxValuepresOutlet = maxPresGlob
                End If

            Next
            ' ave_itemp pass into the tempInlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = rackObject(jj).ave_itemp(n)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuetempInlet) Then minValuetempInlet = minPresGlob
                    If (maxPresGlob > maxValuetempInlet) Then maxValuetempInlet = maxPresGlob
                End If

            Next
            ' outlet_temp pass into the tempOutlet pair.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = rackObject(jj).outlet_temp(n)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValuetempOutlet) Then minValuetempOutlet = minPresGlob
                    If (maxPresGlob > maxValuetempOutlet) Then maxValuetempOutlet = maxPresGlob
                End If

            Next

            ' heat_flux pass, values taken as stored.
            For jj = 0 To rack_count - 1 'Check minimum and maximum values
                If (rackObject(jj).flag = True) Then
                    ReDim sortpres(rackObject(jj).num)
                    For n = 0 To rackObject(jj).num - 1

                        sortpres(n) = rackObject(jj).heat_flux(n)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To rackObject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    maxPresGlob = sortpres(rackObject(jj).num)

                    If (minPresGlob < minValueheatFlux) Then minValueheatFlux = minPresGlob
                    If (maxPresGlob > maxValueheatFlux) Then maxValueheatFlux = maxPresGlob
                End If

            Next

            ' Only the selected pair reaches the boxes; other indices leave their text unchanged.
            Select Case postEntityRack.SelectedIndex

                Case 0
                    minRack.Text = Math.Round(minValuepresInlet, 2)
                    maxRack.Text = Math.Round(maxValuepresInlet, 2)
                Case 1
                    minRack.Text = Math.Round(minValuepresOutlet, 2)
                    maxRack.Text = Math.Round(maxValuepresOutlet, 2)
                Case 2
                    minRack.Text = Math.Round(minValuetempInlet, 2)
                    maxRack.Text = Math.Round(maxValuetempInlet, 2)
                Case 3
                    minRack.Text = Math.Round(minValuetempOutlet, 2)
                    maxRack.Text = Math.Round(maxValuetempOutlet, 2)
                Case 4
                    minRack.Text = Math.Round(minValueheatFlux, 2)
                    maxRack.Text = Math.Round(maxValueheatFlux, 2)

            End Select 'Set Min & Max values in between minimum & maximum value
        End If


    End Sub


    ''' <summary>
    ''' Tile counterpart of the rack selection handler with a single quantity. Index 0 reads
    ''' flowdata, converts it through returnFlowtoSi and then returnFlowUsingUnit into frUnit, and
    ''' writes the combined range; any other index changes nothing.
    ''' </summary>
    Private Sub postEntityTile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles postEntityTile.SelectedIndexChanged
        'Event For Tile Parameter Min & Max Selection
        Dim n As Integer
        Dim jj As Integer
        Dim sortpres() As Double
        ' Same sentinels as the rack handler: with no flagged tile the boxes show 10000 and
        ' -10000.
        Dim minvalue As Double = 10000.0
        Dim maxvalue As Double = -10000.0

        ' minPresGlob is not seeded before each tile here, so a tile with no nonzero flow passes
        ' on the value from the previous tile, or 0 for the first tile.
        Dim minPresGlob As Double
        Dim maxPresGlob As Double


        Select Case postEntityTile.SelectedIndex

            Case 0
                ' Called with frUnit, the same unit the flows below are converted into.
                disTileFlowunit(frUnit)
                ' Only tiles whose flag is True contribute; tile_count bounds the scan over
                ' tileobject.
                For jj = 0 To tile_count - 1 'Check minimum and maximum values
                    If (tileobject(jj).flag = True) Then
                        ' num + 1 slots, with the last one left at 0. Example: num = 2 with flows
                        ' -3 and -1 gives {-3, -1, 0}.
                        ReDim sortpres(tileobject(jj).num)
                        For n = 0 To tileobject(jj).num - 1

                            ' Passing 0 to returnFlowtoSi matches the global tile routine, so both
                            ' produce the same numbers for the same data.
                            sortpres(n) = returnFlowUsingUnit(returnFlowtoSi(tileobject(jj).flowdata(n), 0), frUnit)

                        Next

                        ' {-3, -1, 0} is already ascending, so it is unchanged here.
                        Array.Sort(sortpres)

                        ' Zero flow counts as no data and is skipped when choosing the minimum.
                        ' The maximum is the top slot after sorting, or the slot below it when
                        ' every reading is negative and the spare 0 sorts last.
                        For n = 0 To tileobject(jj).num
                            If (sortpres(n) <> 0.0) Then
                                minPresGlob = sortpres(n)
                                Exit For
                            End If
                        Next
                        ' With {-3, -1, 0} this returns -1, whereas taking the top slot alone
                        ' would return the spare 0.
                        maxPresGlob = largestTileFlow(sortpres, tileobject(jj).num)

                        ' Tiles are combined by keeping the lowest minimum and highest maximum
                        ' across all of them.
                        If (minPresGlob < minvalue) Then minvalue = minPresGlob
                        If (maxPresGlob > maxvalue) Then maxvalue = maxPresGlob
                    End If

                Next

                ' Global mode writes the combined flow range and disables both tile boxes.
                If (tileGlob.Checked = True) Then 'Set Min & Max values in between minimum & maximum value

                    mintile.Text = Math.Round(minvalue, 2)
                    maxTile.Text = Math.Round(maxvalue, 2)
                    mintile.Enabled = False
                    maxTile.Enabled = False

                End If

                ' Loc and Clip write the same range and enable the boxes; if more than one state
                ' is True, the last matching block sets Enabled.
                If (tileLoc.Checked = True) Then '2D checking

                    mintile.Text = Math.Round(minvalue, 2)
                    maxTile.Text = Math.Round(maxvalue, 2)
                    mintile.Enabled = True
                    maxTile.Enabled = True
                End If

                ' Same text and Enabled values as the Loc block.
                If (tileClip.Checked = True) Then

                    mintile.Text = Math.Round(minvalue, 2)
                    maxTile.Text = Math.Round(maxvalue, 2)
                    mintile.Enabled = True
                    maxTile.Enabled = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Runs when tileGlob's checked state changes, and only while plot_mode is True. It disables
    ''' both tile boxes, recomputes the flow range as the tile selection handler does, and writes it
    ''' only when index 0 is selected. The boxes are disabled even when tileGlob has just been
    ''' cleared, because the checked state itself is never read here.
    ''' </summary>
    Private Sub tileGlob_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tileGlob.CheckedChanged
        'Event For Tile Parameter Global Selection
        Dim n As Integer
        Dim jj As Integer
        Dim sortpres() As Double
        ' Declared without a value and seeded only inside the plot_mode gate, just before the
        ' scan.
        Dim minvalue As Double
        Dim maxvalue As Double

        Dim minPresGlob As Double
        Dim maxPresGlob As Double
        ' While plot_mode is False nothing changes, including the Enabled state of the boxes.
        If (plot_mode = True) Then
            mintile.Enabled = False 'Enable true/False
            maxTile.Enabled = False

            minvalue = 10000.0
            maxvalue = -10000.0


            ' Same per-tile scan as the selection handler: convert each flow into frUnit, sort,
            ' take the first nonzero entry and the largest flow.
            For jj = 0 To tile_count - 1 'Check minimum and maximum values
                If (tileobject(jj).flag = True) Then
                    ReDim sortpres(tileobject(jj).num)
                    For n = 0 To tileobject(jj).num - 1

                        sortpres(n) = returnFlowUsingUnit(returnFlowtoSi(tileobject(jj).flowdata(n), 0), frUnit)

                    Next

                    Array.Sort(sortpres)

                    For n = 0 To tileobject(jj).num
                        If (sortpres(n) <> 0.0) Then
                            minPresGlob = sortpres(n)
                            Exit For
                        End If
                    Next
                    ' Uses largestTileFlow, so a tile whose flows are all negative gives its
                    ' highest negative flow instead of the spare 0.
                    maxPresGlob = largestTileFlow(sortpres, tileobject(jj).num)

                    If (minPresGlob < minvalue) Then minvalue = minPresGlob
                    If (maxPresGlob > maxvalue) Then maxvalue = maxPresGlob
                End If

            Next
            ' disTileFlowunit is called only for index 0, just before that index's range is
            ' written; other indices leave the boxes' text unchanged.
            Select Case postEntityTile.SelectedIndex

                Case 0
                    disTileFlowunit(frUnit)

                    mintile.Text = Math.Round(minvalue, 2)
                    maxTile.Text = Math.Round(maxvalue, 2)

            End Select 'Set Min & Max values in between minimum & maximum value
        End If

    End Sub

    ''' <summary>
    ''' The largest flow of a tile's sorted readings, num of them plus the spare 0 slot: the last
    ''' slot, or the slot below it when every reading is negative and the spare 0 sorts last.
    ''' </summary>
    Private Function largestTileFlow(ByVal sorted() As Double, ByVal num As Integer) As Double
        ' AndAlso stops the test when num is 0, so sorted(num - 1) is never read at index -1; in
        ' that case the array is just {0} and 0 is returned. Example: flows 4, -1 and 2 sort to
        ' {-1, 0, 2, 4}; slot 3 holds 4, which is nonzero, so 4 is returned.
        If num > 0 AndAlso sorted(num) = 0 Then Return sorted(num - 1)
        ' Also reached when the top slot is a genuine flow; a largest flow of exactly 0 takes the
        ' branch above instead and still returns 0, since the slot below then also holds 0.
        Return sorted(num)
    End Function

End Class
