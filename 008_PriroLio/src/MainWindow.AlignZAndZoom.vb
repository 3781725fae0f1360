' Handles the main form's align and zoom toolbar commands. The align handler checks the selected
' object's Type string and swaps its length and width edit fields, together with their unit
' combos, or sets an alignment or plane combo. For grills, cables, cuboid blocks and CRAC units it
' then runs updateBttn_Click so the swapped fields are applied. The CRAC branch also mirrors inlet
' and outlet offsets and snapshots them into local arrays before the update, then uses the
' snapshot afterwards to exchange their X and Z values. The three zoom handlers act on
' DesignSurface2 when plot_mode is set and on DesignSurface1 otherwise; each changes Zoom,
' recomputes AutoScrollPosition, shows or closes the navigator according to menuNavigatorOn, and
' clears windowZoom.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Welvoro.CoolSim
Imports Welvoro.RSFLib
Imports GraphicObjects
Imports System.Math
Imports Microsoft.Win32
Imports System.Windows.Forms.DataVisualization.Charting
Imports Welvoro.Comm.Gui
Imports Welvoro.Comm
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports Welvoro.Comm.Graphics

Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Does nothing when the surface has no selection. Each branch compares the exact Type string,
    ''' so case matters ("supcool" is lower case, the others upper case). The rack, tile, baffle,
    ''' supcool and cylinder branches only change edit controls and make no update call here.
    ''' </summary>
    Private Sub alignZBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles alignZBttn.Click
        If DesignSurface1.SelectedObject IsNot Nothing Then

            ' Scratch holders for the swaps: wid keeps the old length value and id keeps the old
            ' unit index, so both survive being overwritten.
            Dim wid As Double
            Dim id As Integer
            If DesignSurface1.SelectedObject.Type = "RACK" Then
                ' Runs only while the rack's rackAlign is 0. Each number moves together with its
                ' own unit, so a length of 10 in unit A and a width of 4 in unit B become a length
                ' of 4 in unit B and a width of 10 in unit A. The align combo is then set to index
                ' 1.
                If rackObject(Rack_id).rackAlign = 0 Then

                    ' CDbl throws InvalidCastException if the length text is not numeric, and in
                    ' that case nothing has been changed yet.
                    wid = CDbl(editRackLen.Text)
                    id = editRacklunit.SelectedIndex
                    editRacklunit.SelectedIndex = editRackwunit.SelectedIndex
                    editRackLen.Text = editRackWid.Text

                    editRackwunit.SelectedIndex = id
                    ' With Option Strict Off, the Double is converted to text implicitly.
                    editRackWid.Text = wid
                    editRackAlign.SelectedIndex = 1
                End If
            End If
            If DesignSurface1.SelectedObject.Type = "supcool" Then
                If SupCoolobject(SupCool_id).align = 0 Then
                    ' For make index 0, only models 0 and 1 get alignment index 1, and their sizes
                    ' are not swapped. Every other make swaps the diffuser length and width along
                    ' with their units.
                    If editSupMake.SelectedIndex = 0 Then
                        If editSupModel.SelectedIndex = 0 Then
                            editSupAlign.SelectedIndex = 1
                        End If
                        If editSupModel.SelectedIndex = 1 Then
                            editSupAlign.SelectedIndex = 1
                        End If
                    Else
                        If SupCoolobject(SupCool_id).align = 0 Then
                            wid = CDbl(editDiffLen.Text)
                            id = editDiffLenunit.SelectedIndex
                            editDiffLenunit.SelectedIndex = editDiffWidunit.SelectedIndex
                            editDiffWidunit.SelectedIndex = id
                            ' The width text is round-tripped through CDbl before it is written
                            ' into the length field.
                            editDiffLen.Text = CDbl(editDiffWid.Text)
                            editDiffWid.Text = wid
                            editSupAlign.SelectedIndex = 1
                        End If
                    End If
                End If
            End If
            If DesignSurface1.SelectedObject.Type = "GRILL" Then
                ' A grill is swapped only when its graphic is wider than it is tall. A square or
                ' taller grill is left unchanged and no update runs.
                If DesignSurface1.SelectedObject.Width > DesignSurface1.SelectedObject.Height Then

                    ' The old length and its unit are saved first, because the next line
                    ' overwrites editGrilLen with the width.
                    wid = CDbl(editGrilLen.Text)
                    id = editGrillunit.SelectedIndex
                    ' Each value goes through returntofeetindex with its own original unit index
                    ' and then through returnUsingUnit with ldUnit. This is why both unit combos
                    ' are set to ldUnit afterwards, rather than being exchanged.
                    editGrilLen.Text = returnUsingUnit(returntofeetindex(CDbl(editGrilWid.Text), editGrilwunit.SelectedIndex), ldUnit)
                    editGrilWid.Text = returnUsingUnit(returntofeetindex(wid, id), ldUnit)

                    editGrillunit.SelectedIndex = ldUnit
                    editGrilwunit.SelectedIndex = ldUnit
                    ' Runs the update button's handler with the swapped grill fields already in
                    ' place.
                    updateBttn_Click(sender, e)
                End If
            End If
            If DesignSurface1.SelectedObject.Type = "TILE" Then
                ' For tiles and baffles only a combo index is set; no sizes are swapped and no
                ' update is called.
                editTileAlign.SelectedIndex = 1
            End If
            If DesignSurface1.SelectedObject.Type = "BAFFLE" Then
                editbafflePlane.SelectedIndex = 1
            End If
            If DesignSurface1.SelectedObject.Type = "CRAC" Then
                ' The CRAC branch runs only when Wid is smaller than Len. The block from here up
                ' to the update call captures all inlet and outlet geometry before
                ' updateBttn_Click runs.
                If crackObject(Crac_id).Wid < crackObject(Crac_id).Len Then
                    Dim inletnum As Integer
                    Dim outletnum As Integer
                    Dim inletcount As Integer
                    Dim outletcount As Integer
                    Dim inoffx() As Double
                    Dim outoffx() As Double
                    Dim inoffxu() As Integer
                    Dim outoffxu() As Integer
                    Dim inoffz() As Double
                    Dim outoffz() As Double
                    Dim inoffzu() As Integer
                    Dim outoffzu() As Integer
                    Dim inletcountm As Integer
                    Dim outletcountm As Integer
                    Dim inletnummm As Integer
                    Dim outletnummm As Integer
                    Dim lenma As Double
                    Dim widma As Double
                    Dim lunitma As Integer
                    Dim wunitma As Integer
                    Dim lenmaout As Double
                    Dim widmaout As Double
                    Dim lunitmaout As Integer
                    Dim wunitmaout As Integer
                    ' Outlets are mirrored when FlowType is 0 or 2, while inlets (below) are
                    ' mirrored only when FlowType is 0. Units whose front flow direction is "+Z"
                    ' keep their offsets.
                    If crackObject(Crac_id).FlowType = 0 Or crackObject(Crac_id).FlowType = 2 Then
                        outletnum = crackObject(Crac_id).out.num
						For outletcount = 0 To outletnum - 1

							If crackObject(Crac_id).Frontflowdir <> "+Z" Then
								If crackObject(Crac_id).Len <= crackObject(Crac_id).Wid Then
									crackObject(Crac_id).out.offx(outletcount) = returnUsingUnit(crackObject(Crac_id).Len / convertGraphLength, crackObject(Crac_id).out.offxu(outletcount)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).out.len, crackObject(Crac_id).out.lunit), crackObject(Crac_id).out.offxu(outletcount)) - crackObject(Crac_id).out.offx(outletcount)
								Else
									' Mirrors the outlet across the unit's width in the offset's
									' own unit: new offz = unit width - outlet width - old offz.
									' Example: a unit width of 6, an outlet width of 2 and an offz
									' of 1 give 6 - 2 - 1 = 3. So the distance from the near edge
									' becomes the distance from the far edge.
									crackObject(Crac_id).out.offz(outletcount) = returnUsingUnit(crackObject(Crac_id).Wid / convertGraphLength, crackObject(Crac_id).out.offzu(outletcount)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).out.wid, crackObject(Crac_id).out.wunit), crackObject(Crac_id).out.offzu(outletcount)) - crackObject(Crac_id).out.offz(outletcount)
								End If
							End If
						Next
                    End If
                    inletnum = crackObject(Crac_id).inl.num
                    inletcount = 0
                    If crackObject(Crac_id).FlowType = 0 Then
                        For inletcount = 0 To inletnum - 1
                            If crackObject(Crac_id).Frontflowdir <> "+Z" Then
                                If crackObject(Crac_id).Len <= crackObject(Crac_id).Wid Then
                                    crackObject(Crac_id).inl.offx(inletcount) = returnUsingUnit(crackObject(Crac_id).Len / convertGraphLength, crackObject(Crac_id).inl.offxu(inletcount)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).inl.len, crackObject(Crac_id).inl.lunit), crackObject(Crac_id).inl.offxu(inletcount)) - crackObject(Crac_id).inl.offx(inletcount)
                                Else
                                    ' Applies the same mirroring to each inlet's Z offset: unit
                                    ' width minus inlet width minus the old offset, all in the
                                    ' offset's unit index.
                                    crackObject(Crac_id).inl.offz(inletcount) = returnUsingUnit(crackObject(Crac_id).Wid / convertGraphLength, crackObject(Crac_id).inl.offzu(inletcount)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).inl.wid, crackObject(Crac_id).inl.wunit), crackObject(Crac_id).inl.offzu(inletcount)) - crackObject(Crac_id).inl.offz(inletcount)
                                End If
                            End If

                        Next
                    End If
                    ' tempst holds the old length unit, which becomes the width unit once the two
                    ' combos are exchanged.
                    Dim tempst As Integer
                    tempst = editCracklenUnit.SelectedIndex
					editCracklenUnit.SelectedIndex = editCrackWidUnit.SelectedIndex
                    editCrackWidUnit.SelectedIndex = tempst
                    ' The length field receives the object's Wid and the width field receives its
                    ' Len. Each is scaled by convertGraphLength and written in the unit its combo
                    ' now shows.
                    editCrackLenInput.Text = returnUsingUnit(crackObject(Crac_id).Wid / convertGraphLength, editCracklenUnit.SelectedIndex)
                    editCrackWidInput.Text = returnUsingUnit(crackObject(Crac_id).Len / convertGraphLength, tempst)
                    Dim lencrac As Double
                    Dim widcrac As Double
                    ' lencrac remembers the length just written. After the update it is compared
                    ' with the field again to decide whether the swap was applied.
                    lencrac = CDbl(editCrackLenInput.Text)
                    widcrac = CDbl(editCrackWidInput.Text)
                    crx = crackObject(Crac_id).XPos
                    cry = crackObject(Crac_id).YPos
                    ' Example: with Len 300 and convertGraphLength 30, crlen = 300 * 12 / 30 =
                    ' 120. The factor of 12 goes with the unit index 1 set just below.
                    crlen = crackObject(Crac_id).Len * 12 / convertGraphLength
                    crwid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                    crxu = 1
                    cryu = 1
                    crlenu = 1
                    crwidu = 1
                    inlet_num = crackObject(Crac_id).inl.num
                    outlet_num = crackObject(Crac_id).out.num

                    inletnummm = inlet_num
                    outletnummm = outlet_num
                    ' ReDim with num as the upper bound gives num + 1 slots, and the loops fill
                    ' only 0..num-1. Because ReDim has no Preserve, any earlier contents of these
                    ' arrays are discarded.
                    ReDim inlet_offx(crackObject(Crac_id).inl.num)
                    ReDim inlet_offxu(crackObject(Crac_id).inl.num)
                    ReDim outlet_offx(crackObject(Crac_id).out.num)
                    ReDim outlet_offxu(crackObject(Crac_id).out.num)
                    ReDim inlet_offz(crackObject(Crac_id).inl.num)
                    ReDim inlet_offzu(crackObject(Crac_id).inl.num)
                    ReDim outlet_offz(crackObject(Crac_id).out.num)
                    ReDim outlet_offzu(crackObject(Crac_id).out.num)
                    ReDim inoffx(crackObject(Crac_id).inl.num)
                    ReDim inoffz(crackObject(Crac_id).inl.num)
                    ReDim inoffxu(crackObject(Crac_id).inl.num)
                    ReDim inoffzu(crackObject(Crac_id).inl.num)
                    ReDim outoffx(crackObject(Crac_id).out.num)
                    ReDim outoffxu(crackObject(Crac_id).out.num)
                    ReDim outoffz(crackObject(Crac_id).out.num)
                    ReDim outoffzu(crackObject(Crac_id).out.num)

                    ' Each inlet's offsets and their units are copied twice: into the form-level
                    ' arrays read around the update, and into the local snapshot used for the
                    ' restore.
                    For inletcountm = 0 To crackObject(Crac_id).inl.num - 1
                        inlet_offx(inletcountm) = crackObject(Crac_id).inl.offx(inletcountm)
                        inlet_offxu(inletcountm) = crackObject(Crac_id).inl.offxu(inletcountm)
                        inlet_offz(inletcountm) = crackObject(Crac_id).inl.offz(inletcountm)
                        inlet_offzu(inletcountm) = crackObject(Crac_id).inl.offzu(inletcountm)
                        inoffx(inletcountm) = crackObject(Crac_id).inl.offx(inletcountm)
                        inoffxu(inletcountm) = crackObject(Crac_id).inl.offxu(inletcountm)
                        inoffz(inletcountm) = crackObject(Crac_id).inl.offz(inletcountm)
                        inoffzu(inletcountm) = crackObject(Crac_id).inl.offzu(inletcountm)
                    Next
                    For outletcountm = 0 To crackObject(Crac_id).out.num - 1
                        outlet_offx(outletcountm) = crackObject(Crac_id).out.offx(outletcountm)
                        outlet_offxu(outletcountm) = crackObject(Crac_id).out.offxu(outletcountm)
                        outlet_offz(outletcountm) = crackObject(Crac_id).out.offz(outletcountm)
                        outlet_offzu(outletcountm) = crackObject(Crac_id).out.offzu(outletcountm)
                        outoffx(outletcountm) = crackObject(Crac_id).out.offx(outletcountm)
                        outoffxu(outletcountm) = crackObject(Crac_id).out.offxu(outletcountm)
                        outoffz(outletcountm) = crackObject(Crac_id).out.offz(outletcountm)
                        outoffzu(outletcountm) = crackObject(Crac_id).out.offzu(outletcountm)
                    Next
                    ' Inlet size and units are saved in the same way. lenma and widma keep the
                    ' pre-update length and width for the swap below.
                    inlet_len = crackObject(Crac_id).inl.len
                    inlet_wid = crackObject(Crac_id).inl.wid
                    inlet_lunit = crackObject(Crac_id).inl.lunit
                    inlet_wunit = crackObject(Crac_id).inl.wunit
                    lenma = inlet_len
                    widma = inlet_wid
                    lunitma = inlet_lunit
                    wunitma = inlet_wunit
                    outlet_len = crackObject(Crac_id).out.len
                    outlet_wid = crackObject(Crac_id).out.wid
                    outlet_lunit = crackObject(Crac_id).out.lunit
                    outlet_wunit = crackObject(Crac_id).out.wunit

                    ' The outlet size and units are snapshotted into the *maout locals.
                    lenmaout = outlet_len
                    widmaout = outlet_wid
                    lunitmaout = outlet_lunit
                    wunitmaout = outlet_wunit

                    ' loc is set before the update call, so updateBttn_Click sees the new value.
                    crackObject(Crac_id).loc = 1
                    ' Applies the swapped length and width fields, together with the form-level
                    ' crx/cry/crlen/crwid and inlet/outlet values set above.
                    updateBttn_Click(sender, e)
                    ' The rest runs only if the length field still matches what was written,
                    ' within 0.001. If the update changed that text, the inlet and outlet data are
                    ' left as the update produced them.
                    If Abs(lencrac - CDbl(editCrackLenInput.Text)) < 0.001 Then
                        ' Counts are restored from the pre-update snapshot before any array is
                        ' resized, so the sizes below come from those counts.
                        inlet_num = inletnummm
                        outlet_num = outletnummm
                        crackObject(Crac_id).inl.num = inletnummm
                        crackObject(Crac_id).out.num = outletnummm
                        ' Each form-level and object offset array is recreated empty with num + 1
                        ' slots. Every slot used is then rewritten from the local snapshot in the
                        ' loops below.
                        ReDim inlet_offx(crackObject(Crac_id).inl.num)
                        ReDim inlet_offxu(crackObject(Crac_id).inl.num)
                        ReDim outlet_offx(crackObject(Crac_id).out.num)
                        ReDim outlet_offxu(crackObject(Crac_id).out.num)
                        ReDim inlet_offz(crackObject(Crac_id).inl.num)
                        ReDim inlet_offzu(crackObject(Crac_id).inl.num)
                        ReDim outlet_offz(crackObject(Crac_id).out.num)
                        ReDim outlet_offzu(crackObject(Crac_id).out.num)
                        ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                        ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                        ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                        ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)
                        ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                        ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                        ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                        ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)

                        ' Inlet length and width trade places together with their units, so each
                        ' number keeps its own unit. The form-level inlet_* values are set to the
                        ' same data.
                        crackObject(Crac_id).inl.len = widma
                        crackObject(Crac_id).inl.wid = lenma
                        crackObject(Crac_id).inl.lunit = wunitma
                        crackObject(Crac_id).inl.wunit = lunitma


                        inlet_len = widma
                        inlet_wid = lenma
                        inlet_lunit = wunitma
                        inlet_wunit = lunitma

                        ' Outlet length and width trade places in the same way, with their units.
                        crackObject(Crac_id).out.len = widmaout
                        crackObject(Crac_id).out.wid = lenmaout
                        crackObject(Crac_id).out.lunit = wunitmaout
                        crackObject(Crac_id).out.wunit = lunitmaout


                        outlet_len = widmaout
                        outlet_wid = lenmaout
                        outlet_lunit = wunitmaout
                        outlet_wunit = lunitmaout
                        ' For either FlowType outcome, each inlet and outlet offset receives its
                        ' snapshot X and Z exchanged, each with its own unit. Example: offx 1 in
                        ' unit A and offz 3 in unit B become offx 3 in unit B and offz 1 in unit
                        ' A. The form-level arrays are then refreshed from the object.
                        If crackObject(Crac_id).FlowType <> 2 Then
                            For inletcountm = 0 To crackObject(Crac_id).inl.num - 1
                                crackObject(Crac_id).inl.offx(inletcountm) = inoffz(inletcountm)
                                crackObject(Crac_id).inl.offxu(inletcountm) = inoffzu(inletcountm)
                                crackObject(Crac_id).inl.offz(inletcountm) = inoffx(inletcountm)
                                crackObject(Crac_id).inl.offzu(inletcountm) = inoffxu(inletcountm)
                                inlet_offx(inletcountm) = crackObject(Crac_id).inl.offx(inletcountm)
                                inlet_offxu(inletcountm) = crackObject(Crac_id).inl.offxu(inletcountm)
                                inlet_offz(inletcountm) = crackObject(Crac_id).inl.offz(inletcountm)
                                inlet_offzu(inletcountm) = crackObject(Crac_id).inl.offzu(inletcountm)
                            Next
                            For outletcountm = 0 To crackObject(Crac_id).out.num - 1
                                crackObject(Crac_id).out.offx(outletcountm) = outoffz(outletcountm)
                                crackObject(Crac_id).out.offxu(outletcountm) = outoffzu(outletcountm)
                                crackObject(Crac_id).out.offz(outletcountm) = outoffx(outletcountm)
                                crackObject(Crac_id).out.offzu(outletcountm) = outoffxu(outletcountm)
                                outlet_offx(outletcountm) = crackObject(Crac_id).out.offx(outletcountm)
                                outlet_offxu(outletcountm) = crackObject(Crac_id).out.offxu(outletcountm)
                                outlet_offz(outletcountm) = crackObject(Crac_id).out.offz(outletcountm)
                                outlet_offzu(outletcountm) = crackObject(Crac_id).out.offzu(outletcountm)
                            Next
                        Else
                            For inletcountm = 0 To crackObject(Crac_id).inl.num - 1
                                crackObject(Crac_id).inl.offx(inletcountm) = inoffz(inletcountm)
                                crackObject(Crac_id).inl.offxu(inletcountm) = inoffzu(inletcountm)
                                crackObject(Crac_id).inl.offz(inletcountm) = inoffx(inletcountm)
                                crackObject(Crac_id).inl.offzu(inletcountm) = inoffxu(inletcountm)
                                inlet_offx(inletcountm) = crackObject(Crac_id).inl.offx(inletcountm)
                                inlet_offxu(inletcountm) = crackObject(Crac_id).inl.offxu(inletcountm)
                                inlet_offz(inletcountm) = crackObject(Crac_id).inl.offz(inletcountm)
                                inlet_offzu(inletcountm) = crackObject(Crac_id).inl.offzu(inletcountm)
                            Next
                            For outletcountm = 0 To crackObject(Crac_id).out.num - 1
                                crackObject(Crac_id).out.offx(outletcountm) = outoffz(outletcountm)
                                crackObject(Crac_id).out.offxu(outletcountm) = outoffzu(outletcountm)
                                crackObject(Crac_id).out.offz(outletcountm) = outoffx(outletcountm)
                                crackObject(Crac_id).out.offzu(outletcountm) = outoffxu(outletcountm)
                                outlet_offx(outletcountm) = crackObject(Crac_id).out.offx(outletcountm)
                                outlet_offxu(outletcountm) = crackObject(Crac_id).out.offxu(outletcountm)
                                outlet_offz(outletcountm) = crackObject(Crac_id).out.offz(outletcountm)
                                outlet_offzu(outletcountm) = crackObject(Crac_id).out.offzu(outletcountm)
                            Next
                        End If
                    End If

                End If
            End If
            If DesignSurface1.SelectedObject.Type = "CABLE" Then


				' Width and length are each passed through returntofeetindex with their own unit,
				' so values stored in different units are compared on one scale. The swap happens
				' only when the width comes out smaller.
				If returntofeetindex(cableObject(Cable_id).wid, cableObject(Cable_id).widunit) < returntofeetindex(cableObject(Cable_id).len, cableObject(Cable_id).lenunit) Then
                    Dim tempo As Integer
                    ' tempo keeps the old length unit, which becomes the width unit after the
                    ' exchange.
                    tempo = editCableLenunit.SelectedIndex
                    editCableLenunit.SelectedIndex = editCableWidunit.SelectedIndex
                    editCableWidunit.SelectedIndex = tempo
                    ' The new length text is the old width, written in the unit now selected for
                    ' length, which is the old width unit. The new width text is the old length,
                    ' written in tempo.
                    editCableLen.Text = returnUsingUnit(returntofeetindex(cableObject(Cable_id).wid, cableObject(Cable_id).widunit), editCableLenunit.SelectedIndex)
                    editCableWid.Text = returnUsingUnit(returntofeetindex(cableObject(Cable_id).len, cableObject(Cable_id).lenunit), tempo)
                    ' Runs the update button's handler so the swapped cable fields are applied.
                    updateBttn_Click(sender, e)

                End If

            End If

            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                ' Cuboid blocks follow the same rule as cables: both sides are compared after
                ' returntofeetindex, and the swap happens only if the width is smaller.
                If blockObject(Block_id).type = [CType].cub Then
                    If returntofeetindex(blockObject(Block_id).cub.width, blockObject(Block_id).cub.wUnit) < returntofeetindex(blockObject(Block_id).cub.length, blockObject(Block_id).cub.lUnit) Then
                        Dim tempoo As Integer
                        ' tempoo keeps the old length unit, so the width field can be written in
                        ' it once the two unit combos are exchanged.
                        tempoo = editblockLenUnit.SelectedIndex
                        editblockLenUnit.SelectedIndex = editblockWidUnit.SelectedIndex
                        editblockWidUnit.SelectedIndex = tempoo
                        editblockLenInput.Text = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.width, blockObject(Block_id).cub.wUnit), editblockLenUnit.SelectedIndex)
                        editblockWidInput.Text = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.length, blockObject(Block_id).cub.lUnit), tempoo)
                        updateBttn_Click(sender, e)
                    End If
                End If
                ' A cylinder that is not vertical only has its plane combo set to index 0. No
                ' sizes change and no update runs.
                If blockObject(Block_id).type = [CType].cyl Then
                    If blockObject(Block_id).cyl.vert = False Then
                        editblockplane.SelectedIndex = 0
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resets the active surface to zoom 1 at the scroll origin, closes the navigator, and takes
    ''' base_l and base_w from the room graphic's width and height. The surface is chosen by
    ''' plot_mode.
    ''' </summary>
    Private Sub fitToScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fitToScreen.Click
        If Not plot_mode Then
            DesignSurface1.Zoom = 1
            DesignSurface1.AutoScrollPosition = New Point(0, 0)
            DesignSurface1.Invalidate()
			CloseTheNavigator()

            base_l = roomGraphicobject.Width
            base_w = roomGraphicobject.Height
            ' Leaves window-zoom mode, if it is active, and restores the cross cursor.
            If windowZoom Then
                windowZoom = False
                DesignSurface1.Cursor = Cursors.Cross
            End If
		Else
            DesignSurface2.Zoom = 1
            DesignSurface2.AutoScrollPosition = New Point(0, 0)
			CloseTheNavigator()

            base_l = roomGraphicobject.Width
            base_w = roomGraphicobject.Height
            DesignSurface2.Invalidate()
            If windowZoom Then
                windowZoom = False
                DesignSurface2.Cursor = Cursors.Cross
            End If
        End If
    End Sub
    ''' <summary>
    ''' Doubles the zoom of the active surface, but only while Zoom is below 20. Starting from 1,
    ''' the steps are 2, 4, 8, 16 and 32; at 32 further clicks do nothing.
    ''' </summary>
    Private Sub DoubleX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DoubleX.Click
        Dim x As Object
        x = DesignSurface1.BackColor
        If Not plot_mode Then
            Dim navshow As Boolean
            navshow = True
            ' When the zoom is already at or above 20, nothing changes on this surface, including
            ' windowZoom and the cursor.
            If DesignSurface1.Zoom < 20 Then
                DesignSurface1.Zoom = 2 * DesignSurface1.Zoom
                DesignSurface1.Invalidate()
                ' With a zoom above 1, the view is scrolled. A result of 1 or less, for example
                ' after doubling 0.5, goes back to the origin instead.
                If DesignSurface1.Zoom > 1 Then
                    Dim tp As Point
                    tp = New Point
					' The AutoScrollPosition getter returns negative offsets, so subtracting it
					' adds the current scroll. Example: at the new zoom 2 with Width 800 and the
					' view at the origin, X = 2 * 800 / 4 - 0 = 400. The Double is converted
					' implicitly into the integer Point field.
					tp.X = (DesignSurface1.Zoom * DesignSurface1.Width / 4.0) - DesignSurface1.AutoScrollPosition.X
					tp.Y = (DesignSurface1.Zoom * DesignSurface1.Height / 4.0) - DesignSurface1.AutoScrollPosition.Y
                    DesignSurface1.AutoScrollPosition = tp
                    ' When the menu option is checked, the navigator is shown at the same scroll
                    ' point just applied.
                    If menuNavigatorOn.Checked Then
                        ShowTheNavigator(tp.X, tp.Y)
                    Else
                        CloseTheNavigator()
                    End If

                    DesignSurface1.Invalidate()
                    If windowZoom Then
                        windowZoom = False
                        DesignSurface1.Cursor = Cursors.Cross
                    End If
                Else
                    If windowZoom Then
                        windowZoom = False
                        DesignSurface1.Cursor = Cursors.Cross
                    End If
					DesignSurface1.AutoScrollPosition = New Point(0, 0)

                End If

            End If
		Else
            ' In plot mode, windowZoom is cleared before the zoom check, so it is cleared even
            ' when the zoom is capped.
            Dim navshow As Boolean
            navshow = True
            If windowZoom Then
                windowZoom = False
                DesignSurface2.Cursor = Cursors.Cross
            End If
            If DesignSurface2.Zoom < 20 Then
                DesignSurface2.Zoom = 2 * DesignSurface2.Zoom
                DesignSurface2.Invalidate()

                If DesignSurface2.Zoom > 1 Then
                    Dim tp As Point
                    tp = New Point
					' Uses the same scroll formula on DesignSurface2: the new zoom times the size,
					' divided by 4, plus the current offset magnitude.
					tp.X = (DesignSurface2.Zoom * DesignSurface2.Width / 4.0) - DesignSurface2.AutoScrollPosition.X
					tp.Y = ((DesignSurface2.Zoom * DesignSurface2.Height) / 4.0) - DesignSurface2.AutoScrollPosition.Y
                    DesignSurface2.AutoScrollPosition = tp
                    If menuNavigatorOn.Checked Then
                        ShowTheNavigator(tp.X, tp.Y)
                    Else
                        CloseTheNavigator()
                    End If

                    DesignSurface2.Invalidate()
                Else
                    DesignSurface2.AutoScrollPosition = New Point(0, 0)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Halves the zoom while it is at least 2. Below 2, it instead resets to zoom 1, the origin,
    ''' the room-based base_l and base_w, and turns AutoScroll off.
    ''' </summary>
    Private Sub HalfX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HalfX.Click
        If Not plot_mode Then
            Dim navshow As Boolean
			navshow = True
			If windowZoom Then
				windowZoom = False
				DesignSurface1.Cursor = Cursors.Cross
			End If
            ' Example: a zoom of 4 becomes 2, which stays above 1 and scrolls; a zoom of 2 becomes
            ' 1, which goes back to the origin and closes the navigator.
            If DesignSurface1.Zoom >= 2 Then
                Dim s As Double
				s = DesignSurface1.Zoom
                DesignSurface1.Zoom = (0.5 * DesignSurface1.Zoom)
				s = s / DesignSurface1.Zoom
				DesignSurface1.Invalidate()
                If DesignSurface1.Zoom > 1 Then
                    Dim tp As Point
                    tp = New Point
					' The current offset magnitude is reduced by half the zoomed size. Example: at
					' the new zoom 2 with Width 800 and AutoScrollPosition.X of -1600, X = 1600 -
					' 800 = 800.
					tp.X = (-1.0 * DesignSurface1.AutoScrollPosition.X - (DesignSurface1.Zoom * DesignSurface1.Width) / 2.0)
					tp.Y = (-1.0 * DesignSurface1.AutoScrollPosition.Y - (DesignSurface1.Zoom * DesignSurface1.Height) / 2.0)
                    DesignSurface1.AutoScrollPosition = tp
                    DesignSurface1.AutoScrollPosition = tp
                    If menuNavigatorOn.Checked Then
                        ShowTheNavigator(tp.X, tp.Y)
                    Else
                        CloseTheNavigator()
                    End If
                Else
                    DesignSurface1.AutoScrollPosition = New Point(0, 0)
                    CloseTheNavigator()
                End If
                DesignSurface1.Invalidate()
            Else
				' The fallback for a zoom below 2 matches the fit-to-screen reset, plus disabling
				' AutoScroll on the surface.
				DesignSurface1.Zoom = 1
                DesignSurface1.AutoScrollPosition = New Point(0, 0)
                base_l = roomGraphicobject.Width
                base_w = roomGraphicobject.Height
                CloseTheNavigator()
				DesignSurface1.AutoScroll = False
				DesignSurface1.Invalidate()
            End If
		Else
            Dim navshow As Boolean
            navshow = True
            If windowZoom Then
                windowZoom = False
                DesignSurface2.Cursor = Cursors.Cross
            End If
            ' Plot-mode halving follows the same rule on DesignSurface2: halve while the zoom is
            ' at least 2, otherwise reset to 1.
            If DesignSurface2.Zoom >= 2 Then
                DesignSurface2.Zoom = (0.5 * DesignSurface2.Zoom)
				DesignSurface2.Invalidate()
                If DesignSurface2.Zoom > 1 Then
                    Dim tp As Point
                    tp = New Point
					' Uses the same scroll formula as the design-surface branch, applied to
					' DesignSurface2's size and offset.
					tp.X = (-1.0 * DesignSurface2.AutoScrollPosition.X - (DesignSurface2.Zoom * DesignSurface2.Width) / 2.0)
					tp.Y = (-1.0 * DesignSurface2.AutoScrollPosition.Y - (DesignSurface2.Zoom * DesignSurface2.Height) / 2.0)
                    DesignSurface2.AutoScrollPosition = tp
                    If menuNavigatorOn.Checked Then
                        ShowTheNavigator(tp.X, tp.Y)
                    Else
                        CloseTheNavigator()
                    End If
                Else
                    DesignSurface2.AutoScrollPosition = New Point(0, 0)
                    CloseTheNavigator()
                End If
            Else
                ' Resets DesignSurface2 like fit-to-screen and turns its AutoScroll off. Unlike
                ' the design branch, no Invalidate call follows here.
                DesignSurface2.Zoom = 1
                DesignSurface2.AutoScrollPosition = New Point(0, 0)
                base_l = roomGraphicobject.Width
				base_w = roomGraphicobject.Height
				CloseTheNavigator()
				DesignSurface2.AutoScroll = False
            End If
        End If
    End Sub
End Class
