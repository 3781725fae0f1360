' Rounds the position and size fields of the selected design-surface object to the grid, and
' copies pending inlet and outlet settings into one crackObject entry. Each snap routine runs only
' when DesignSurface1 has a selection whose Type matches its own string. It reads the object's
' text boxes through CDbl and converts each value to feet with the paired unit combo box index. It
' then shifts the value by an axis offset (sdx, sdy or sdz divided by convertGraphLength), passes
' it to snapToGrid with an axis index, converts the result back with returnUsingUnit and writes it
' into the same text box. specinout depends on Crac_id and the inlet_ and outlet_ values being set
' before it is called.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unit selector for the diffuser start Z field; snapThesupcool reads its SelectedIndex both to
    ''' convert that field to feet and to convert the snapped value back.
    ''' </summary>
    Friend WithEvents editDiffStartZunit As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Unit selector for the diffuser start X field, used the same way as the Z selector above.
    ''' </summary>
    Friend WithEvents editDiffStartXunit As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' Copies the staged inlet_ and outlet_ counts, offsets, sizes and units into
    ''' crackObject(Crac_id), so Crac_id must already point at the target entry.
    ''' </summary>
    Sub specinout()
        crackObject(Crac_id).inl.num = inlet_num
        crackObject(Crac_id).out.num = outlet_num
        ' ReDim discards any earlier offsets. With an upper bound of num, each array gets num + 1
        ' slots, so for inlet_num = 3 the indices run 0 to 3.
        ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num), crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
        ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num), crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
        ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num), crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)
        ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num), crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)


        ' Copies only indices 0 to num - 1, so the source inlet_ and outlet_ arrays need at least
        ' num entries. When num is 0 neither loop runs.
        For i As Integer = 0 To crackObject(Crac_id).inl.num - 1
            crackObject(Crac_id).inl.offx(i) = inlet_offx(i)
            crackObject(Crac_id).inl.offxu(i) = inlet_offxu(i)
            crackObject(Crac_id).inl.offz(i) = inlet_offz(i)
            crackObject(Crac_id).inl.offzu(i) = inlet_offzu(i)
        Next
        For i As Integer = 0 To crackObject(Crac_id).out.num - 1
            crackObject(Crac_id).out.offx(i) = outlet_offx(i)
            crackObject(Crac_id).out.offxu(i) = outlet_offxu(i)
            crackObject(Crac_id).out.offz(i) = outlet_offz(i)
            crackObject(Crac_id).out.offzu(i) = outlet_offzu(i)
        Next
        ' Sizes and their unit indices are copied as plain scalars after the offset arrays.
        crackObject(Crac_id).inl.len = inlet_len
        crackObject(Crac_id).inl.wid = inlet_wid
        crackObject(Crac_id).inl.lunit = inlet_lunit
        crackObject(Crac_id).inl.wunit = inlet_wunit
        crackObject(Crac_id).out.len = outlet_len
        crackObject(Crac_id).out.wid = outlet_wid
        crackObject(Crac_id).out.lunit = outlet_lunit
        crackObject(Crac_id).out.wunit = outlet_wunit

    End Sub


    ''' <summary>
    ''' Snaps the crack position, length, width and height fields. CDbl throws if any of these boxes
    ''' holds non-numeric or empty text.
    ''' </summary>
    Sub snapTheCrac()

        ' Checking for Nothing first keeps the Type access below from failing when nothing is
        ' selected.
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "CRAC" Then
                ' Every value is converted to feet first, so the offset and snapping work in one
                ' unit whatever each combo box shows.
                Dim x As Double = returntofeetindex(CDbl(editCrackXInput.Text), editCrackXUnit.SelectedIndex)
                Dim z As Double = returntofeetindex(CDbl(editCrackYInput.Text), editCrackYUnit.SelectedIndex)
                Dim w As Double = returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex)
                Dim d As Double = returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex)
                Dim h As Double = returntofeetindex(CDbl(editCrackHghInput.Text), editCrackHghUnit.SelectedIndex)


                ' The offset is subtracted before snapping. With sdx = 6 and convertGraphLength =
                ' 2, an entered 10 feet reaches snapToGrid as 7. Axis index 0 goes with sdx.
                x = snapToGrid(x - (sdx / convertGraphLength), 0)
                x = returnUsingUnit(x, editCrackXUnit.SelectedIndex)
                ' The converted value goes back through its own field's unit index, so each box
                ' keeps the unit the user picked.
                editCrackXInput.Text = x

                ' The Y input is treated as the floor-plane Z axis here: it uses sdz and axis
                ' index 2, not sdy.
                z = snapToGrid(z - (sdz / convertGraphLength), 2)
                z = returnUsingUnit(z, editCrackYUnit.SelectedIndex)
                editCrackYInput.Text = z

                ' Length is shifted by the same sdx offset as the X position before snapping, and
                ' width by sdz below.
                w = snapToGrid(w - (sdx / convertGraphLength), 0)
                w = returnUsingUnit(w, editCracklenUnit.SelectedIndex)
                editCrackLenInput.Text = w

                d = snapToGrid(d - (sdz / convertGraphLength), 2)
                d = returnUsingUnit(d, editCrackWidUnit.SelectedIndex)
                editCrackWidInput.Text = d

                ' Height is the only crack value that uses sdy and axis index 1.
                h = snapToGrid(h - (sdy / convertGraphLength), 1)
                h = returnUsingUnit(h, editCrackHghUnit.SelectedIndex)
                editCrackHghInput.Text = h
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles a selected "TILE" and snaps only its X and Z distances; tiles have no size fields
    ''' here.
    ''' </summary>
    Sub snapTheTile()

        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "TILE" Then
                Dim x As Double = returntofeetindex(CDbl(editTileXDistInput.Text), editTileXDistUnit.SelectedIndex)
                Dim z As Double = returntofeetindex(CDbl(editTileZDistInput.Text), editTileZDistUnit.SelectedIndex)


                ' Uses the same subtract-then-snap order and axis pairing as the crack routine:
                ' index 0 with sdx, index 2 with sdz.
                x = snapToGrid(x - (sdx / convertGraphLength), 0)
                x = returnUsingUnit(x, editTileXDistUnit.SelectedIndex)
                editTileXDistInput.Text = x


                z = snapToGrid(z - (sdz / convertGraphLength), 2)
                z = returnUsingUnit(z, editTileZDistUnit.SelectedIndex)
                editTileZDistInput.Text = z
            End If
        End If
    End Sub

    ''' <summary>
    ''' Snaps a selected "GRILL". Its start X and Z are processed and written back before its length
    ''' and width are read.
    ''' </summary>
    Sub snapTheGril()

        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "GRILL" Then
                Dim x As Double = returntofeetindex(CDbl(editGrilStartX.Text), editGrilStartXunit.SelectedIndex)
                Dim z As Double = returntofeetindex(CDbl(editGrilStartZ.Text), editGrilStartZunit.SelectedIndex)


                x = snapToGrid(x - (sdx / convertGraphLength), 0)
                x = returnUsingUnit(x, editGrilStartXunit.SelectedIndex)
                editGrilStartX.Text = x


                z = snapToGrid(z - (sdz / convertGraphLength), 2)
                z = returnUsingUnit(z, editGrilStartZunit.SelectedIndex)
                editGrilStartZ.Text = z

                ' Length and width are read only after the start fields have been rewritten, so a
                ' parse failure here leaves the start boxes already snapped.
                Dim w As Double = returntofeetindex(CDbl(editGrilLen.Text), editGrillunit.SelectedIndex)
                Dim d As Double = returntofeetindex(CDbl(editGrilWid.Text), editGrilwunit.SelectedIndex)

                w = snapToGrid(w - (sdx / convertGraphLength), 0)
                w = returnUsingUnit(w, editGrillunit.SelectedIndex)
                editGrilLen.Text = w

                d = snapToGrid(d - (sdz / convertGraphLength), 2)
                d = returnUsingUnit(d, editGrilwunit.SelectedIndex)
                editGrilWid.Text = d
            End If
        End If
    End Sub

    ''' <summary>
    ''' Snaps a selected "RACK" across five fields, using the same axis pairing as the crack
    ''' routine.
    ''' </summary>
    Sub snapTheRack()

        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "RACK" Then
                Dim x As Double = returntofeetindex(CDbl(editRackXDistInput.Text), editRackXDistUnit.SelectedIndex)
                Dim z As Double = returntofeetindex(CDbl(editRackZDistInput.Text), editRackZDistUnit.SelectedIndex)
                Dim w As Double = returntofeetindex(CDbl(editRackLen.Text), editRacklunit.SelectedIndex)
                Dim d As Double = returntofeetindex(CDbl(editRackWid.Text), editRackwunit.SelectedIndex)
                Dim h As Double = returntofeetindex(CDbl(editRackHgh.Text), editRackhunit.SelectedIndex)


                ' All five rack values were parsed above, so a bad entry in any box stops the
                ' routine before anything is rewritten.
                x = snapToGrid(x - (sdx / convertGraphLength), 0)
                x = returnUsingUnit(x, editRackXDistUnit.SelectedIndex)
                editRackXDistInput.Text = x

                z = snapToGrid(z - (sdz / convertGraphLength), 2)
                z = returnUsingUnit(z, editRackZDistUnit.SelectedIndex)
                editRackZDistInput.Text = z

                w = snapToGrid(w - (sdx / convertGraphLength), 0)
                w = returnUsingUnit(w, editRacklunit.SelectedIndex)
                editRackLen.Text = w

                d = snapToGrid(d - (sdz / convertGraphLength), 2)
                d = returnUsingUnit(d, editRackwunit.SelectedIndex)
                editRackWid.Text = d

                ' Height uses sdy with axis index 1, which keeps rack heights on the vertical
                ' grid.
                h = snapToGrid(h - (sdy / convertGraphLength), 1)
                h = returnUsingUnit(h, editRackhunit.SelectedIndex)
                editRackHgh.Text = h
            End If
        End If
    End Sub

    ''' <summary>
    ''' Which fields are snapped depends on the make and model combo boxes as well as on the
    ''' "supcool" type.
    ''' </summary>
    Sub snapThesupcool()
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "supcool" Then

                ' Make index 0 chooses between two start-only field sets by model index. Any other
                ' make uses the diffuser fields with size and height.
                If editSupMake.SelectedIndex = 0 Then

                    If editSupModel.SelectedIndex = 0 Then
                        Dim x As Double = returntofeetindex(CDbl(editXDVStartX.Text), editXDVStartXunit.SelectedIndex)
                        Dim z As Double = returntofeetindex(CDbl(editXDVStartZ.Text), editXDVStartZunit.SelectedIndex)


                        x = snapToGrid(x - (sdx / convertGraphLength), 0)
                        x = returnUsingUnit(x, editXDVStartXunit.SelectedIndex)
                        editXDVStartX.Text = x

                        z = snapToGrid(z - (sdz / convertGraphLength), 2)
                        z = returnUsingUnit(z, editXDVStartZunit.SelectedIndex)
                        editXDVStartZ.Text = z


                    End If
                    ' Model index 1 uses the XDO fields. A model index other than 0 or 1 under
                    ' make 0 changes nothing.
                    If editSupModel.SelectedIndex = 1 Then
                        Dim x As Double = returntofeetindex(CDbl(editXDOStartX.Text), editXDOStartXunit.SelectedIndex)
                        Dim z As Double = returntofeetindex(CDbl(editXDOStartZ.Text), editXDOStartZunit.SelectedIndex)


                        x = snapToGrid(x - (sdx / convertGraphLength), 0)
                        x = returnUsingUnit(x, editXDOStartXunit.SelectedIndex)
                        editXDOStartX.Text = x

                        z = snapToGrid(z - (sdz / convertGraphLength), 2)
                        z = returnUsingUnit(z, editXDOStartZunit.SelectedIndex)
                        editXDOStartZ.Text = z


                    End If

                Else
                    ' For a make other than 0, position, length, width and height are all snapped,
                    ' each with its own unit combo box.
                    Dim x As Double = returntofeetindex(CDbl(editDiffStartX.Text), editDiffStartXunit.SelectedIndex)
                    Dim z As Double = returntofeetindex(CDbl(editDiffStartZ.Text), editDiffStartZunit.SelectedIndex)
                    Dim w As Double = returntofeetindex(CDbl(editDiffLen.Text), editDiffLenunit.SelectedIndex)
                    Dim d As Double = returntofeetindex(CDbl(editDiffWid.Text), editDiffWidunit.SelectedIndex)
                    Dim h As Double = returntofeetindex(CDbl(editDiffHgh.Text), editDiffHghunit.SelectedIndex)


                    x = snapToGrid(x - (sdx / convertGraphLength), 0)
                    x = returnUsingUnit(x, editDiffStartXunit.SelectedIndex)
                    editDiffStartX.Text = x

                    z = snapToGrid(z - (sdz / convertGraphLength), 2)
                    z = returnUsingUnit(z, editDiffStartZunit.SelectedIndex)
                    editDiffStartZ.Text = z

                    w = snapToGrid(w - (sdx / convertGraphLength), 0)
                    w = returnUsingUnit(w, editDiffLenunit.SelectedIndex)
                    editDiffLen.Text = w

                    d = snapToGrid(d - (sdz / convertGraphLength), 2)
                    d = returnUsingUnit(d, editDiffWidunit.SelectedIndex)
                    editDiffWid.Text = d

                    ' Height again pairs sdy with axis index 1.
                    h = snapToGrid(h - (sdy / convertGraphLength), 1)
                    h = returnUsingUnit(h, editDiffHghunit.SelectedIndex)
                    editDiffHgh.Text = h


                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Snaps a selected "CABLE" position and footprint. There is no height field.
    ''' </summary>
    Sub snapTheCable()

        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "CABLE" Then
                Dim x As Double = returntofeetindex(CDbl(editCableXDist.Text), editCableXUnit.SelectedIndex)
                Dim z As Double = returntofeetindex(CDbl(editCableZDist.Text), editCableZUnit.SelectedIndex)
                Dim w As Double = returntofeetindex(CDbl(editCableLen.Text), editCableLenunit.SelectedIndex)
                Dim d As Double = returntofeetindex(CDbl(editCableWid.Text), editCableWidunit.SelectedIndex)


                ' The X distance and the length use sdx with axis 0; the Z distance and the width
                ' use sdz with axis 2.
                x = snapToGrid(x - (sdx / convertGraphLength), 0)
                x = returnUsingUnit(x, editCableXUnit.SelectedIndex)
                editCableXDist.Text = x

                z = snapToGrid(z - (sdz / convertGraphLength), 2)
                z = returnUsingUnit(z, editCableZUnit.SelectedIndex)
                editCableZDist.Text = z

                w = snapToGrid(w - (sdx / convertGraphLength), 0)
                w = returnUsingUnit(w, editCableLenunit.SelectedIndex)
                editCableLen.Text = w

                d = snapToGrid(d - (sdz / convertGraphLength), 2)
                d = returnUsingUnit(d, editCableWidunit.SelectedIndex)
                editCableWid.Text = d

            End If
        End If
    End Sub

    ''' <summary>
    ''' Snaps both endpoints of a selected "BAFFLE". Unlike the other routines, it subtracts the
    ''' offset after snapping.
    ''' </summary>
    Sub snapTheBaffle()

        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BAFFLE" Then

                ' Here the Y fields pair with axis 1 and sdy, and the Z fields with axis 2 and
                ' sdz, which differs from the crack and tile fields.
                Dim x As Double = returntofeetindex(CDbl(editbafflestartX.Text), editbafflestartXUnit.SelectedIndex)
                Dim z As Double = returntofeetindex(CDbl(editbafflestartY.Text), editbafflestartYUnit.SelectedIndex)
                Dim h As Double = returntofeetindex(CDbl(editbafflestartZ.Text), editbafflestartZUnit.SelectedIndex)

                Dim w As Double = returntofeetindex(CDbl(editbaffleEndX.Text), editbaffleEndXUnit.SelectedIndex)
                Dim d As Double = returntofeetindex(CDbl(editbaffleEndY.Text), editbaffleEndYUnit.SelectedIndex)
                Dim ch As Double = returntofeetindex(CDbl(editbaffleEndZ.Text), editbaffleEndZUnit.SelectedIndex)


                ' Because the shift follows the snap, the stored value is the snapped value minus
                ' the offset. With sdx = 6, convertGraphLength = 2 and a snapped value of 8, the
                ' result is 5.
                x = snapToGrid(x, 0) - (sdx / convertGraphLength)
                x = returnUsingUnit(x, editbafflestartXUnit.SelectedIndex)
                editbafflestartX.Text = x

                ' Start Y is snapped on axis 1 and shifted by sdy.
                z = snapToGrid(z, 1) - (sdy / convertGraphLength)
                z = returnUsingUnit(z, editbafflestartYUnit.SelectedIndex)
                editbafflestartY.Text = z

                h = snapToGrid(h, 2) - (sdz / convertGraphLength)
                h = returnUsingUnit(h, editbafflestartZUnit.SelectedIndex)
                editbafflestartZ.Text = h

                ' The end point repeats the start point's axis pairing, so both corners move by
                ' the same offsets.
                w = snapToGrid(w, 0) - (sdx / convertGraphLength)
                w = returnUsingUnit(w, editbaffleEndXUnit.SelectedIndex)
                editbaffleEndX.Text = w

                d = snapToGrid(d, 1) - (sdy / convertGraphLength)
                d = returnUsingUnit(d, editbaffleEndYUnit.SelectedIndex)
                editbaffleEndY.Text = d

                ' The end Z value is kept in ch so that h remains the start Z.
                ch = snapToGrid(ch, 2) - (sdz / convertGraphLength)
                ch = returnUsingUnit(ch, editbaffleEndZUnit.SelectedIndex)
                editbaffleEndZ.Text = ch

            End If
        End If
    End Sub

End Class 'MainWindow
