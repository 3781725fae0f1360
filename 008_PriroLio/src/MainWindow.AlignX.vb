' Rotates the object selected on the design surface: for racks, diffusers, grilles, cables and
' cuboid blocks it swaps the length and width entries and their unit selectors when the object's
' alignment value is 1 or its length is the smaller side, and for tiles, baffles and horizontal
' cylinders it resets the alignment or plane selector. Most swap branches then apply the change by
' calling updateBttn_Click. A CRAC with Len < Wid takes a longer path. Its inlet and outlet
' offsets are mirrored, its geometry is staged in CracInletSpeciModule, and the update and
' reverse-flow handlers run. Afterwards the saved inlet and outlet sizes and offsets are written
' back with their axes exchanged. The branches read and write the edit controls and the object
' arrays indexed by the current Rack_id, SupCool_id, Gril_id, Crac_id, Cable_id and Block_id, so
' those controls must already show the selected object.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    Dim loc As Integer

#End Region

    ''' <summary>
    ''' Length and width inputs with their unit selectors for cuboid blocks and for the diffuser
    ''' grille; the align handler swaps each text and unit pair together, so a value always stays
    ''' next to the unit it was entered in.
    ''' </summary>
    Friend WithEvents editblockWidUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editblockWidInput As System.Windows.Forms.TextBox
    Friend WithEvents editblockLenInput As System.Windows.Forms.TextBox
    Friend WithEvents editblockLenUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editDiffLen As System.Windows.Forms.TextBox
    Friend WithEvents editDiffLenunit As System.Windows.Forms.ComboBox
    Friend WithEvents editDiffWidunit As System.Windows.Forms.ComboBox
    Friend WithEvents editDiffWid As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Each type test is a separate If rather than ElseIf, but an object has one Type, so one
    ''' branch does the work. The only early exit is the first GRILL test, which leaves after its
    ''' swap.
    ''' </summary>
    Private Sub alignXBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles alignXBttn.Click

        ' With nothing selected the click does nothing.
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "RACK" Then
                ' Racks swap only when rackAlign is 1. For example, length 8 with unit index 0 and
                ' width 3 with unit index 2 become length 3 with unit index 2 and width 8 with
                ' unit index 0. Unlike the grille, cable and block branches, this branch does not
                ' call updateBttn_Click.
                If rackObject(Rack_id).rackAlign = 1 Then
                    ' The old length and its unit index are held before either box is overwritten;
                    ' without them the width box would get the new length back. The text passes
                    ' through a Double, so it must parse as a number.
                    Dim OLDENTRY_RACKDIM_L As Double = editRackLen.Text
                    Dim oldunit As Integer = editRacklunit.SelectedIndex
                    editRacklunit.SelectedIndex = editRackwunit.SelectedIndex
                    editRackLen.Text = editRackWid.Text
                    editRackwunit.SelectedIndex = oldunit
                    editRackWid.Text = OLDENTRY_RACKDIM_L
                    editRackAlign.SelectedIndex = 0
                End If
            End If

            If DesignSurface1.SelectedObject.Type = "supcool" Then
                If SupCoolobject(SupCool_id).align = 1 Then
                    ' For make index 0 with model index 0 or 1, only the alignment selector is
                    ' reset and the diffuser sizes are left as they are. Any other make swaps the
                    ' diffuser length and width below.
                    If editSupMake.SelectedIndex = 0 Then
                        If editSupModel.SelectedIndex = 0 Then
                            editSupAlign.SelectedIndex = 0

                        End If
                        If editSupModel.SelectedIndex = 1 Then
                            editSupAlign.SelectedIndex = 0

                        End If
                    Else
                        If SupCoolobject(SupCool_id).align = 1 Then
                            Dim OLDENTRY_GRIL_L As Double = editDiffLen.Text
                            Dim oldunit As Integer = editDiffLenunit.SelectedIndex
                            editDiffLenunit.SelectedIndex = editDiffWidunit.SelectedIndex
                            editDiffWidunit.SelectedIndex = oldunit
                            ' The width text is read through CDbl before it is stored as the new
                            ' length. The old length, already held as a Double, becomes the new
                            ' width.
                            editDiffLen.Text = CDbl(editDiffWid.Text)
                            editDiffWid.Text = OLDENTRY_GRIL_L
                            editSupAlign.SelectedIndex = 0
                        End If
                    End If
                End If
            End If

            ' This first grille test compares the shape's drawn Height and Width on the surface,
            ' not the stored dimensions. When it swaps, it applies the change and exits, so the
            ' stored-dimension grille test further down does not run.
            If DesignSurface1.SelectedObject.Type = "GRILL" Then
                Dim OLDENTRY_GRIL_L As Double
                If DesignSurface1.SelectedObject.Height > DesignSurface1.SelectedObject.Width Then
                    OLDENTRY_GRIL_L = editGrilLen.Text
                    Dim oldunit As Integer = editGrillunit.SelectedIndex
                    editGrillunit.SelectedIndex = editGrilwunit.SelectedIndex
                    editGrilLen.Text = editGrilWid.Text
                    editGrilwunit.SelectedIndex = oldunit
                    editGrilWid.Text = OLDENTRY_GRIL_L
                    updateBttn_Click(sender, e)
                    Exit Sub
                End If
            End If
            ' Tiles and baffles have no dimensions swapped here; only their alignment or plane
            ' selector goes back to the first entry.
            If DesignSurface1.SelectedObject.Type = "TILE" Then
                editTileAlign.SelectedIndex = 0
            End If

            If DesignSurface1.SelectedObject.Type = "BAFFLE" Then
                editbafflePlane.SelectedIndex = 0
            End If

            ' The CRAC path runs only when the stored Len is below Wid. Both values are in graph
            ' units, and the code divides them by convertGraphLength before passing them to
            ' returnUsingUnit.
            If DesignSurface1.SelectedObject.Type = "CRAC" Then
                If crackObject(Crac_id).Len < crackObject(Crac_id).Wid Then
                    ' Outlet offsets are mirrored for flow types 0 and 2; inlet offsets are
                    ' mirrored only for flow type 0.
                    If crackObject(Crac_id).FlowType = 0 Or crackObject(Crac_id).FlowType = 2 Then

                        Dim Nums_inlet1 As Integer = crackObject(Crac_id).out.num
                        Dim Nums_outlet1 As Integer = 0
                        For Nums_outlet1 = 0 To Nums_inlet1 - 1
                            ' When FrontFlowdir is "-X", the loop leaves on its first pass, so no
                            ' outlet offset changes.
                            If crackObject(Crac_id).FrontFlowdir = "-X" Then
                                Exit For
                            End If
                            If crackObject(Crac_id).Len <= crackObject(Crac_id).Wid Then

                                ' The offset is measured again from the opposite end of the unit's
                                ' length, in the offset's own unit: unit length − outlet length −
                                ' old offset. Example: Len worth 6 ft, outlet 2 ft long, offset 1
                                ' ft gives 6 − 2 − 1 = 3 ft, so the outlet keeps its distance from
                                ' the other end.
                                crackObject(Crac_id).out.offx(Nums_outlet1) = returnUsingUnit(crackObject(Crac_id).Len / convertGraphLength, crackObject(Crac_id).out.offxu(Nums_outlet1)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).out.len, crackObject(Crac_id).out.lunit), crackObject(Crac_id).out.offxu(Nums_outlet1)) - crackObject(Crac_id).out.offx(Nums_outlet1)
                            Else

                                crackObject(Crac_id).out.offz(Nums_outlet1) = returnUsingUnit(crackObject(Crac_id).Wid / convertGraphLength, crackObject(Crac_id).out.offzu(Nums_outlet1)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).out.wid, crackObject(Crac_id).out.wunit), crackObject(Crac_id).out.offzu(Nums_outlet1)) - crackObject(Crac_id).out.offz(Nums_outlet1)
                            End If
                        Next
                    End If

                    If crackObject(Crac_id).FlowType = 0 Then
                        Dim Nums_inlet As Integer = crackObject(Crac_id).inl.num
                        Dim Nums_outlet As Integer = 0
                        ' Inlets get the same mirror as the outlets above: the unit's length minus
                        ' the inlet length minus the old offset. The loop likewise leaves at once
                        ' when FrontFlowdir is "-X".
                        For Nums_outlet = 0 To Nums_inlet - 1
                            If crackObject(Crac_id).FrontFlowdir = "-X" Then
                                Exit For
                            End If
                            If crackObject(Crac_id).Len <= crackObject(Crac_id).Wid Then

                                crackObject(Crac_id).inl.offx(Nums_outlet) = returnUsingUnit(crackObject(Crac_id).Len / convertGraphLength, crackObject(Crac_id).inl.offxu(Nums_outlet)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).inl.len, crackObject(Crac_id).inl.lunit), crackObject(Crac_id).inl.offxu(Nums_outlet)) - crackObject(Crac_id).inl.offx(Nums_outlet)

                            Else
                                crackObject(Crac_id).inl.offz(Nums_outlet) = returnUsingUnit(crackObject(Crac_id).Wid / convertGraphLength, crackObject(Crac_id).inl.offzu(Nums_outlet)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).inl.wid, crackObject(Crac_id).inl.wunit), crackObject(Crac_id).inl.offzu(Nums_outlet)) - crackObject(Crac_id).inl.offz(Nums_outlet)
                            End If
                        Next
                    End If


                    ' The two unit selectors are exchanged first, and then each text box is
                    ' refilled from the stored dimension converted into its new unit. The length
                    ' box gets Wid and the width box gets Len, so the numbers shown always match
                    ' the units shown.
                    Dim temp As Integer
                    temp = editCracklenUnit.SelectedIndex
                    editCracklenUnit.SelectedIndex = editCrackWidUnit.SelectedIndex
                    editCrackWidUnit.SelectedIndex = temp
                    editCrackLenInput.Text = returnUsingUnit(crackObject(Crac_id).Wid / convertGraphLength, editCracklenUnit.SelectedIndex)
                    editCrackWidInput.Text = returnUsingUnit(crackObject(Crac_id).Len / convertGraphLength, temp)
                    Dim newLen As Double
                    Dim newWid As Double
                    Dim n As Integer
                    Dim m As Integer
                    ' The new length text is kept in newLen so it can be compared with the length
                    ' field after the update calls.
                    newLen = editCrackLenInput.Text
                    newWid = editCrackWidInput.Text
                    ' The CRAC position, size and port counts are staged in CracInletSpeciModule.
                    ' The size is the same Len/Wid over convertGraphLength value that is passed
                    ' elsewhere, multiplied by 12, and every size and position unit index is set
                    ' to 1.
                    CracInletSpeciModule.crx = crackObject(Crac_id).XPos
                    CracInletSpeciModule.cry = crackObject(Crac_id).YPos
                    CracInletSpeciModule.crlen = crackObject(Crac_id).Len * 12 / convertGraphLength
                    CracInletSpeciModule.crwid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                    CracInletSpeciModule.crxu = 1
                    CracInletSpeciModule.cryu = 1
                    CracInletSpeciModule.crlenu = 1
                    CracInletSpeciModule.crwidu = 1
                    CracInletSpeciModule.inlet_num = crackObject(Crac_id).inl.num
                    CracInletSpeciModule.outlet_num = crackObject(Crac_id).out.num
                    n = crackObject(Crac_id).inl.num
                    m = crackObject(Crac_id).out.num
                    ' ReDim with upper bound num gives num+1 slots. The loops below fill only
                    ' indexes 0 to num−1.
                    ReDim CracInletSpeciModule.inlet_offx(crackObject(Crac_id).inl.num)
                    ReDim CracInletSpeciModule.inlet_offxu(crackObject(Crac_id).inl.num)
                    ReDim CracInletSpeciModule.outlet_offx(crackObject(Crac_id).out.num)
                    ReDim CracInletSpeciModule.outlet_offxu(crackObject(Crac_id).out.num)
                    ReDim CracInletSpeciModule.inlet_offz(crackObject(Crac_id).inl.num)
                    ReDim CracInletSpeciModule.inlet_offzu(crackObject(Crac_id).inl.num)
                    ReDim CracInletSpeciModule.outlet_offz(crackObject(Crac_id).out.num)
                    ReDim CracInletSpeciModule.outlet_offzu(crackObject(Crac_id).out.num)
                    ' Local copies of every inlet and outlet offset and unit are taken after the
                    ' mirroring above and before the update handlers run. The restore step further
                    ' down reads these copies, because by then the object's own arrays have been
                    ' re-created empty.
                    Dim oriinlx(), orizinly(), orioutx(), orioutny() As Double
                    Dim orizinlxu(), orizinlyu(), orioutxu(), orioutyu() As Integer
                    ReDim oriinlx(crackObject(Crac_id).inl.num)
                    ReDim orizinly(crackObject(Crac_id).inl.num)
                    ReDim orizinlxu(crackObject(Crac_id).inl.num)
                    ReDim orizinlyu(crackObject(Crac_id).inl.num)
                    ReDim orioutx(crackObject(Crac_id).out.num)
                    ReDim orioutny(crackObject(Crac_id).out.num)
                    ReDim orioutxu(crackObject(Crac_id).out.num)
                    ReDim orioutyu(crackObject(Crac_id).out.num)
                    Dim q As Integer
                    For q = 0 To crackObject(Crac_id).inl.num - 1

                        CracInletSpeciModule.inlet_offx(q) = crackObject(Crac_id).inl.offx(q)
                        CracInletSpeciModule.inlet_offxu(q) = crackObject(Crac_id).inl.offxu(q)
                        CracInletSpeciModule.inlet_offz(q) = crackObject(Crac_id).inl.offz(q)
                        CracInletSpeciModule.inlet_offzu(q) = crackObject(Crac_id).inl.offzu(q)
                        oriinlx(q) = crackObject(Crac_id).inl.offx(q)
                        orizinlxu(q) = crackObject(Crac_id).inl.offxu(q)
                        orizinly(q) = crackObject(Crac_id).inl.offz(q)
                        orizinlyu(q) = crackObject(Crac_id).inl.offzu(q)

                    Next
                    For q = 0 To crackObject(Crac_id).out.num - 1

                        CracInletSpeciModule.outlet_offx(q) = crackObject(Crac_id).out.offx(q)
                        CracInletSpeciModule.outlet_offxu(q) = crackObject(Crac_id).out.offxu(q)
                        CracInletSpeciModule.outlet_offz(q) = crackObject(Crac_id).out.offz(q)
                        CracInletSpeciModule.outlet_offzu(q) = crackObject(Crac_id).out.offzu(q)
                        orioutx(q) = crackObject(Crac_id).out.offx(q)
                        orioutxu(q) = crackObject(Crac_id).out.offxu(q)
                        orioutny(q) = crackObject(Crac_id).out.offz(q)
                        orioutyu(q) = crackObject(Crac_id).out.offzu(q)

                    Next
                    ' Inlet and outlet sizes and units are copied into locals as well as into the
                    ' module, so the values from before the update handlers are still available
                    ' when the restore swaps them.
                    CracInletSpeciModule.inlet_len = crackObject(Crac_id).inl.len
                    CracInletSpeciModule.inlet_wid = crackObject(Crac_id).inl.wid
                    CracInletSpeciModule.inlet_lunit = crackObject(Crac_id).inl.lunit
                    CracInletSpeciModule.inlet_wunit = crackObject(Crac_id).inl.wunit
                    Dim inlet_leng As Double
                    Dim inlet_wid As Double
                    Dim inlet_lunit As Integer
                    Dim inlet_wunit As Integer
                    inlet_leng = CracInletSpeciModule.inlet_len
                    inlet_wid = CracInletSpeciModule.inlet_wid
                    inlet_lunit = CracInletSpeciModule.inlet_lunit
                    inlet_wunit = CracInletSpeciModule.inlet_wunit

                    CracInletSpeciModule.outlet_len = crackObject(Crac_id).out.len
                    CracInletSpeciModule.outlet_wid = crackObject(Crac_id).out.wid
                    CracInletSpeciModule.outlet_lunit = crackObject(Crac_id).out.lunit
                    CracInletSpeciModule.outlet_wunit = crackObject(Crac_id).out.wunit
                    Dim outlet_leng As Double
                    Dim outlet_wid As Double
                    Dim outlet_lunit As Integer
                    Dim outlet_wunit As Integer
                    outlet_leng = CracInletSpeciModule.outlet_len
                    outlet_wid = CracInletSpeciModule.outlet_wid
                    outlet_lunit = CracInletSpeciModule.outlet_lunit
                    outlet_wunit = CracInletSpeciModule.outlet_wunit

                    Dim temploc As Integer
                    temploc = crackObject(Crac_id).loc

                    ' The CRAC's loc is set to 1 before the two handlers run; its previous value
                    ' is read into temploc first.
                    crackObject(Crac_id).loc = 1
                    ' The update handler runs with the swapped length and width text, and then the
                    ' reverse-flow handler runs. The check that follows depends on what these
                    ' calls leave in the length box.
                    updateBttn_Click(sender, e)
                    revFlow_Click(sender, e)

                    ' The restore runs only if the length box still matches the swapped value to
                    ' within 0.001 after both handlers. Example: newLen 10 and box 10.0004 goes
                    ' ahead; a box showing 9.5 skips it and leaves the CRAC as the handlers left
                    ' it.
                    If (Math.Abs(newLen - editCrackLenInput.Text) < 0.001) Then

                        ' Port counts from before the handlers are written back to both the object
                        ' and the module. Every offset array is then re-created at that size,
                        ' which empties it before it is refilled from the saved copies.
                        CracInletSpeciModule.inlet_num = n
                        CracInletSpeciModule.outlet_num = m
                        crackObject(Crac_id).inl.num = n
                        crackObject(Crac_id).out.num = m
                        ReDim CracInletSpeciModule.inlet_offx(crackObject(Crac_id).inl.num)
                        ReDim CracInletSpeciModule.inlet_offxu(crackObject(Crac_id).inl.num)
                        ReDim CracInletSpeciModule.outlet_offx(crackObject(Crac_id).out.num)
                        ReDim CracInletSpeciModule.outlet_offxu(crackObject(Crac_id).out.num)
                        ReDim CracInletSpeciModule.inlet_offz(crackObject(Crac_id).inl.num)
                        ReDim CracInletSpeciModule.inlet_offzu(crackObject(Crac_id).inl.num)
                        ReDim CracInletSpeciModule.outlet_offz(crackObject(Crac_id).out.num)
                        ReDim CracInletSpeciModule.outlet_offzu(crackObject(Crac_id).out.num)

                        ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                        ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                        ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                        ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)
                        ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                        ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                        ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                        ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)
                        ' Inlet length and width trade places along with their units. For example,
                        ' 2 with unit index 0 by 1 with unit index 3 becomes 1 with unit index 3
                        ' by 2 with unit index 0. The module receives the same values so the two
                        ' stay in step.
                        crackObject(Crac_id).inl.len = inlet_wid
                        crackObject(Crac_id).inl.wid = inlet_leng
                        crackObject(Crac_id).inl.lunit = inlet_wunit
                        crackObject(Crac_id).inl.wunit = inlet_lunit

                        CracInletSpeciModule.inlet_len = inlet_wid
                        CracInletSpeciModule.inlet_wid = inlet_leng
                        CracInletSpeciModule.inlet_lunit = inlet_wunit
                        CracInletSpeciModule.inlet_wunit = inlet_lunit

                        ' Outlet length and width are exchanged with their units in the same way,
                        ' in both the object and the module.
                        crackObject(Crac_id).out.len = outlet_wid
                        crackObject(Crac_id).out.wid = outlet_leng
                        crackObject(Crac_id).out.lunit = outlet_wunit
                        crackObject(Crac_id).out.wunit = outlet_lunit

                        CracInletSpeciModule.outlet_len = outlet_wid
                        CracInletSpeciModule.outlet_wid = outlet_leng
                        CracInletSpeciModule.outlet_lunit = outlet_wunit
                        CracInletSpeciModule.outlet_wunit = outlet_lunit

                        ' n is reloaded with the restored inlet count, because the loops below use
                        ' it as their bound.
                        n = crackObject(Crac_id).inl.num
                        If crackObject(Crac_id).FlowType <> 2 Then
                            Dim j As Integer
                            ' Each inlet's x offset takes its saved z offset and z unit, and its z
                            ' offset takes the saved x offset and unit. For example, saved x 3 and
                            ' z 0.5 become x 0.5 and z 3. Each result is copied into the module
                            ' arrays as well.
                            For j = 0 To n - 1

                                crackObject(Crac_id).inl.offx(j) = orizinly(j)
                                crackObject(Crac_id).inl.offxu(j) = orizinlyu(j)
                                crackObject(Crac_id).inl.offz(j) = oriinlx(j)
                                crackObject(Crac_id).inl.offzu(j) = orizinlxu(j)

                                CracInletSpeciModule.inlet_offx(j) = crackObject(Crac_id).inl.offx(j)
                                CracInletSpeciModule.inlet_offxu(j) = crackObject(Crac_id).inl.offxu(j)
                                CracInletSpeciModule.inlet_offz(j) = crackObject(Crac_id).inl.offz(j)
                                CracInletSpeciModule.inlet_offzu(j) = crackObject(Crac_id).inl.offzu(j)
                            Next
                            n = crackObject(Crac_id).out.num
                            ' Outlets are rotated the same way: the new x offset is the saved z
                            ' offset, the new z offset is the saved x offset, each with its unit,
                            ' and each is mirrored into the module.
                            For j = 0 To n - 1
                                crackObject(Crac_id).out.offx(j) = orioutny(j)
                                crackObject(Crac_id).out.offxu(j) = orioutyu(j)
                                crackObject(Crac_id).out.offz(j) = orioutx(j)
                                crackObject(Crac_id).out.offzu(j) = orioutxu(j)

                                CracInletSpeciModule.outlet_offx(j) = crackObject(Crac_id).out.offx(j)
                                CracInletSpeciModule.outlet_offxu(j) = crackObject(Crac_id).out.offxu(j)
                                CracInletSpeciModule.outlet_offz(j) = crackObject(Crac_id).out.offz(j)
                                CracInletSpeciModule.outlet_offzu(j) = crackObject(Crac_id).out.offzu(j)
                            Next
                        Else
                            ' The flow type 2 path writes the inlet and outlet offsets with the
                            ' same exchange of x and z.
                            Dim j As Integer
                            For j = 0 To n - 1
                                crackObject(Crac_id).inl.offx(j) = orizinly(j)
                                crackObject(Crac_id).inl.offxu(j) = orizinlyu(j)
                                crackObject(Crac_id).inl.offz(j) = oriinlx(j)
                                crackObject(Crac_id).inl.offzu(j) = orizinlxu(j)

                                CracInletSpeciModule.inlet_offx(j) = crackObject(Crac_id).inl.offx(j)
                                CracInletSpeciModule.inlet_offxu(j) = crackObject(Crac_id).inl.offxu(j)
                                CracInletSpeciModule.inlet_offz(j) = crackObject(Crac_id).inl.offz(j)
                                CracInletSpeciModule.inlet_offzu(j) = crackObject(Crac_id).inl.offzu(j)
                            Next
                            n = crackObject(Crac_id).out.num
                            For j = 0 To n - 1
                                crackObject(Crac_id).out.offx(j) = orioutny(j)
                                crackObject(Crac_id).out.offxu(j) = orioutyu(j)
                                crackObject(Crac_id).out.offz(j) = orioutx(j)
                                crackObject(Crac_id).out.offzu(j) = orioutxu(j)

                                CracInletSpeciModule.outlet_offx(j) = crackObject(Crac_id).out.offx(j)
                                CracInletSpeciModule.outlet_offxu(j) = crackObject(Crac_id).out.offxu(j)
                                CracInletSpeciModule.outlet_offz(j) = crackObject(Crac_id).out.offz(j)
                                CracInletSpeciModule.outlet_offzu(j) = crackObject(Crac_id).out.offzu(j)
                            Next
                        End If
                    End If

                End If

                ' A flow type 2 CRAC gets one more update call. This happens outside the Len < Wid
                ' test, so it runs even when nothing was swapped.
                If crackObject(Crac_id).FlowType = 2 Then
                    updateBttn_Click(sender, e)
                End If
            End If
            If DesignSurface1.SelectedObject.Type = "CABLE" Then
                ' Both sides are converted to feet before comparing, so mixed units compare
                ' correctly. For example, length 24 in against width 5 ft compares 2 with 5 and
                ' swaps: the length box shows 5 ft in the width's old unit, and the width box
                ' shows 2 ft in the length's old unit.
                If returntofeetindex(cableObject(Cable_id).len, cableObject(Cable_id).lenunit) < returntofeetindex(cableObject(Cable_id).wid, cableObject(Cable_id).widunit) Then
                    Dim oldunit As Integer = editCableLenunit.SelectedIndex
                    editCableLenunit.SelectedIndex = editCableWidunit.SelectedIndex
                    editCableWidunit.SelectedIndex = oldunit
                    editCableLen.Text = returnUsingUnit(returntofeetindex(cableObject(Cable_id).wid, cableObject(Cable_id).widunit), editCableLenunit.SelectedIndex)
                    editCableWid.Text = returnUsingUnit(returntofeetindex(cableObject(Cable_id).len, cableObject(Cable_id).lenunit), oldunit)
                    updateBttn_Click(sender, e)
                End If
            End If
            If DesignSurface1.SelectedObject.Type = "GRILL" Then
                ' This grille test uses the stored length and width converted to feet. It is
                ' reached only when the drawn-shape test above did not swap and exit.
                If returntofeetindex(grilobject(Gril_id).len, grilobject(Gril_id).lunit) < returntofeetindex(grilobject(Gril_id).wid, grilobject(Gril_id).wunit) Then
                    Dim OLDENTRY_GRIL_L As Double = editGrilLen.Text
                    Dim oldunit As Integer = editGrillunit.SelectedIndex
                    editGrillunit.SelectedIndex = editGrilwunit.SelectedIndex
                    editGrilLen.Text = editGrilWid.Text
                    editGrilwunit.SelectedIndex = oldunit
                    editGrilWid.Text = OLDENTRY_GRIL_L
                    updateBttn_Click(sender, e)
                End If

            End If
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                ' Cuboid blocks follow the cable pattern. When the length in feet is below the
                ' width, the unit selectors are exchanged, each box is refilled from the stored
                ' dimension in its new unit, and the update handler applies the result.
                If blockObject(Block_id).type = [CType].cub Then
                    If returntofeetindex(blockObject(Block_id).cub.length, blockObject(Block_id).cub.lUnit) < returntofeetindex(blockObject(Block_id).cub.width, blockObject(Block_id).cub.wUnit) Then
                        Dim oldunit As Integer = editblockLenUnit.SelectedIndex
                        editblockLenUnit.SelectedIndex = editblockWidUnit.SelectedIndex
                        editblockWidUnit.SelectedIndex = oldunit
                        editblockLenInput.Text = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.width, blockObject(Block_id).cub.wUnit), editblockLenUnit.SelectedIndex)
                        editblockWidInput.Text = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.length, blockObject(Block_id).cub.lUnit), oldunit)
                        updateBttn_Click(sender, e)
                    End If
                End If
                ' Cylinders are not resized. A cylinder whose vert flag is False gets plane
                ' selector index 1, and a vertical cylinder is left unchanged.
                If blockObject(Block_id).type = [CType].cyl Then

                    If blockObject(Block_id).cyl.vert = False Then
                        editblockplane.SelectedIndex = 1
                    End If

                End If
            End If
        End If
    End Sub

End Class
