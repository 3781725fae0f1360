' Drives the post-processing controls of the main form. They pick which kind of object's results
' to show and set the value range the colour legend spans. Choosing an object kind in postObj
' shows that kind's option panel, resets its quantity list and checks its global-range option. The
' quantity-list handlers then read the shared object arrays (crackObject, rackObject, cableObject)
' and convert values to the chosen display unit. They write the rounded minimum and maximum into
' the range boxes, using only objects whose flag is set. The global option locks those boxes, the
' local and clip options leave them editable, and the CRAC display button rebuilds the room and
' plots according to whichever options are checked.
Imports System.Math
Imports Welvoro.Comm
Imports Welvoro.CoolSim
Imports Welvoro.Comm.Gui

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the results panel for the chosen object kind and hides the other seven. It then resets
    ''' that panel's quantity list to its default entry and checks its global-range option, so the
    ''' range boxes start read-only. Positions 0 to 2 map straight to the CRAC, rack and tile
    ''' panels; from position 3 on, the panel is picked by the item's text instead of its position.
    ''' </summary>
    Private Sub postObj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles postObj.SelectedIndexChanged
        Select Case postObj.SelectedIndex

            Case 0 'CRAC/CRAH
                postCRAC.Visible = True
                postRack.Visible = False
                postTile.Visible = False
                postGrill.Visible = False
                postXDV.Visible = False
                postXDO.Visible = False
                postDiff.Visible = False
                POSTCABLE.Visible = False
                postEntityCrac.SelectedIndex = 0
                cracGlob1.Checked = True
            Case 1 'RACK
                postCRAC.Visible = False
                postRack.Visible = True
                postTile.Visible = False
                postGrill.Visible = False
                postXDV.Visible = False
                postXDO.Visible = False
                postDiff.Visible = False
                POSTCABLE.Visible = False
                ' Unlike the other panels, the rack quantity list starts at position 1, not 0.
                postEntityRack.SelectedIndex = 1 'Intake
                rackGlob.Checked = True
            Case 2 'Tile
                postCRAC.Visible = False
                postRack.Visible = False
                postTile.Visible = True
                postGrill.Visible = False
                postXDV.Visible = False
                postXDO.Visible = False
                postDiff.Visible = False
                POSTCABLE.Visible = False
                postEntityTile.SelectedIndex = 0
                tileGlob.Checked = True
            Case 3 'Rack with Cooling Device - GRILL
                ' From position 3 on, a chain of If tests on the item text decides the panel; a
                ' text that matches none of the tests leaves every panel as it was.
                If postObj.SelectedItem = "GRILL" Then
                    postGrill.Visible = True
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityGrill.SelectedIndex = 0
                    grillGlob.Checked = True
                End If
                If postObj.SelectedItem = "XDV" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = True
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityXDV.SelectedIndex = 0
                    XDVGlob.Checked = True
                End If
                If postObj.SelectedItem = "XDO" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = True
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityXDO.SelectedIndex = 0
                    XDOGlob.Checked = True
                End If
                If postObj.SelectedItem = "DIFF" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = True
                    POSTCABLE.Visible = False
                    postEntityDiff.SelectedIndex = 0
                    DiffGlob.Checked = True
                End If
                If postObj.SelectedItem = "CABLE CUTOUT" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = True
                    postentitycable.SelectedIndex = 0
                    ' Setting SelectedIndex to the value it already has raises no
                    ' SelectedIndexChanged, so the handler is called directly; this refills the
                    ' cable range boxes even when the list was already at 0.
                    postEntitycable_SelectedIndexChanged(sender, e)
                    cableglob.Checked = True
                End If
            ' Positions 4, 5 and 6 repeat the same text tests as position 3, so the panel shown
            ' depends only on the item's text, not on where it sits in the list.
            Case 4 'Rack with Cooling Device - XDV
                If postObj.SelectedItem = "GRILL" Then
                    postGrill.Visible = True
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityGrill.SelectedIndex = 0
                    grillGlob.Checked = True
                End If
                If postObj.SelectedItem = "XDV" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = True
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityXDV.SelectedIndex = 0
                    XDVGlob.Checked = True
                End If
                If postObj.SelectedItem = "XDO" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = True
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityXDO.SelectedIndex = 0
                    XDOGlob.Checked = True
                End If
                If postObj.SelectedItem = "DIFF" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = True
                    POSTCABLE.Visible = False
                    postEntityDiff.SelectedIndex = 0
                    DiffGlob.Checked = True
                End If
                If postObj.SelectedItem = "CABLE CUTOUT" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = True
                    postentitycable.SelectedIndex = 0
                    postEntitycable_SelectedIndexChanged(sender, e)
                    cableglob.Checked = True
                End If
            Case 5 'Rack with Cooling Device - XDO
                If postObj.SelectedItem = "GRILL" Then
                    postGrill.Visible = True
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityGrill.SelectedIndex = 0
                    grillGlob.Checked = True
                End If
                If postObj.SelectedItem = "XDV" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = True
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityXDV.SelectedIndex = 0
                    XDVGlob.Checked = True
                End If
                If postObj.SelectedItem = "XDO" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = True
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityXDO.SelectedIndex = 0
                    XDOGlob.Checked = True
                End If
                If postObj.SelectedItem = "DIFF" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = True
                    POSTCABLE.Visible = False
                    postEntityDiff.SelectedIndex = 0
                    DiffGlob.Checked = True
                End If
                If postObj.SelectedItem = "CABLE CUTOUT" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = True
                    postentitycable.SelectedIndex = 0
                    postEntitycable_SelectedIndexChanged(sender, e)
                    cableglob.Checked = True
                End If
            Case 6 'Rack with Cooling Device - DIFF
                If postObj.SelectedItem = "GRILL" Then
                    postGrill.Visible = True
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityGrill.SelectedIndex = 0
                    grillGlob.Checked = True
                End If
                If postObj.SelectedItem = "XDV" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = True
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityXDV.SelectedIndex = 0
                    XDVGlob.Checked = True
                End If
                If postObj.SelectedItem = "XDO" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = True
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityXDO.SelectedIndex = 0
                    XDOGlob.Checked = True
                End If
                If postObj.SelectedItem = "DIFF" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = True
                    POSTCABLE.Visible = False
                    postEntityDiff.SelectedIndex = 0
                    DiffGlob.Checked = True
                End If
                If postObj.SelectedItem = "CABLE CUTOUT" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = True
                    ' Here the handler runs before the index is reset, so it computes with the
                    ' list's previous position. If that position was not 0, the assignment below
                    ' raises SelectedIndexChanged and the handler runs a second time with position
                    ' 0.
                    postEntitycable_SelectedIndexChanged(sender, e)
                    postentitycable.SelectedIndex = 0
                    cableglob.Checked = True
                End If
            ' Under this position the text tests cover GRILL, XDV, XDO and CABLE CUTOUT only.
            Case 7 'CABLE CUTOUT
                If postObj.SelectedItem = "GRILL" Then
                    postGrill.Visible = True
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityGrill.SelectedIndex = 0
                    grillGlob.Checked = True
                End If
                If postObj.SelectedItem = "XDV" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = True
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityXDV.SelectedIndex = 0
                    XDVGlob.Checked = True
                End If
                If postObj.SelectedItem = "XDO" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = True
                    postDiff.Visible = False
                    POSTCABLE.Visible = False
                    postEntityXDO.SelectedIndex = 0
                    XDOGlob.Checked = True
                End If
                If postObj.SelectedItem = "CABLE CUTOUT" Then
                    postGrill.Visible = False
                    postCRAC.Visible = False
                    postRack.Visible = False
                    postTile.Visible = False
                    postXDV.Visible = False
                    postXDO.Visible = False
                    postDiff.Visible = False
                    POSTCABLE.Visible = True
                    postentitycable.SelectedIndex = 0
                    postEntitycable_SelectedIndexChanged(sender, e)
                    cableglob.Checked = True
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Fills the cable-cutout range boxes when list position 0 is chosen. It takes the cooling flow
    ''' of every flagged free-standing cable cutout and of every cable cutout slot in a flagged
    ''' rack, converts each to the flow unit frUnit, and tracks the smallest and largest. The pair
    ''' is also kept in mincfm_cable and maxcfm_cable. For other list positions only the counting
    ''' pass runs and nothing is changed.
    ''' </summary>
    Private Sub postEntitycable_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles postentitycable.SelectedIndexChanged
        Dim plotOption As Integer
        Dim foundCable As Boolean
        Dim tmp() As Double
        ' Start values for the running minimum and maximum: the first flow seen replaces both. If
        ' no cable cutout is found they keep these start values, and those are what get shown.
        Dim cfm As Double = 10 ^ 10
        Dim clcfm As Double = -1 * 10 ^ 10
        Dim i, j As Integer
        Dim k As Integer
        Dim cableCount As Integer = 0


        ' Only list position 0 is handled below.
        plotOption = postentitycable.SelectedIndex


        ' The first pass counts rack-mounted cable cutouts, so the array for the second pass can
        ' be sized. A rack with num slots carries one cable flag per slot in cable.cable(j).
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                For j = 0 To rackObject(i).num - 1

                    If rackObject(i).cable.cable(j) Then
                        foundCable = True
                        cableCount = cableCount + 1
                    Else

                    End If
                Next j
            End If
        Next i

        If foundCable = True Then

        End If
        foundCable = False
        k = 0
        If plotOption = 0 Then ' Cable Cutout - Global 
            discableFlowunit(frUnit)
            ' ReDim gives cable_count + 1 slots (indexes 0 to cable_count), and slot i holds the
            ' flow of cableObject(i). Slots of unflagged objects stay 0 but never enter the
            ' min/max comparison.
            ReDim tmp(cable_count)

            For i = 0 To cable_count - 1

                If cableObject(i).flag Then
                    foundCable = True
                    ' Example: two flagged cutouts giving 120 and 80 after conversion, plus one
                    ' unflagged one, end this loop with cfm = 80 and clcfm = 120.
                    tmp(i) = returnFlowUsingUnit(cableObject(i).coolcfm, frUnit)
                    If tmp(i) < cfm Then
                        cfm = tmp(i)
                    End If

                    If tmp(i) > clcfm Then
                        clcfm = tmp(i)
                    End If
                Else

                End If
            Next i

            If foundCable = True Then
            End If


            ' The array is reused for rack-mounted cutouts and indexed by the running counter k,
            ' so entries are packed one after another; the cableCount + 1 slots hold every cutout
            ' counted in the first pass. cfm and clcfm are not reset, so the final minimum and
            ' maximum span both kinds of cutout together.
            ReDim tmp(cableCount)
            For i = 0 To rack_count - 1
                If rackObject(i).flag Then
                    For j = 0 To rackObject(i).num - 1

                        If rackObject(i).cable.cable(j) Then
                            ' coolscfm(j) is the flow of the cutout in slot j of this rack, read
                            ' at the same index as its cable flag.
                            tmp(k) = returnFlowUsingUnit(rackObject(i).cable.coolscfm(j), frUnit)
                            If tmp(k) < cfm Then
                                cfm = tmp(k)
                            End If

                            If tmp(k) > clcfm Then
                                clcfm = tmp(k)
                            End If
                            k = k + 1
                        Else

                        End If
                    Next j
                End If
            Next i

            ' Kept in form-level fields so the range outlives this handler.
            mincfm_cable = cfm
            maxcfm_cable = clcfm


            ' All three range options write the same rounded values and differ only in whether the
            ' user may then edit the boxes: the global option locks them, while local and clip
            ' leave them open.
            If cableglob.Checked = True Then
                ' Math.Round with two digits rounds halves to even, so 2.125 shows as 2.12.
                mincable.Text = Round(cfm, 2)
                maxcable.Text = Round(clcfm, 2)
                mincable.Enabled = False
                maxcable.Enabled = False

            End If

            If cableloc.Checked = True Then
                mincable.Text = Round(cfm, 2)
                maxcable.Text = Round(clcfm, 2)
                mincable.Enabled = True
                maxcable.Enabled = True
            End If

            If cableclip.Checked = True Then
                mincable.Text = Round(cfm, 2)
                maxcable.Text = Round(clcfm, 2)
                mincable.Enabled = True
                maxcable.Enabled = True

            End If


        End If
    End Sub

    ''' <summary>
    ''' Fills the CRAC range boxes for the chosen quantity: return temperature (0), supply
    ''' temperature (1) or cooling capacity (2). Each case writes the values of flagged units into
    ''' an array and sorts it. The first non-zero entry becomes the minimum and the last entry the
    ''' maximum, and the rounded pair goes into minCrac and maxCrac.
    ''' </summary>
    Private Sub postEntityCrac_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles postEntityCrac.SelectedIndexChanged
        Dim tmp() As Double
        Dim minn, maxx As Double
        Dim i As Integer


        Select Case postEntityCrac.SelectedIndex
            Case 0  'Temp-in (rt)
                disCRACTempunit(tmUnit)
                ' ReDim tmp(crack_count) makes crack_count + 1 slots, one more than there are
                ' units. The extra slot and the slots of unflagged units stay 0 and are passed
                ' over by the zero test below.
                ReDim tmp(crack_count)
                For i = 0 To crack_count - 1
                    If crackObject(i).flag = True Then
                        ' The stored temperature is taken to kelvin with unit code 0 and then to
                        ' the display unit tmUnit, so the range is in the same unit as the legend.
                        tmp(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).rtTemp, 0), tmUnit)
                    End If
                Next i
                ' After sorting, zeros sit ahead of positive values. Example with crack_count = 3
                ' and units flagged, unflagged, flagged holding 22.5 and 24: {22.5, 0, 24, 0}
                ' sorts to {0, 0, 22.5, 24}, giving minimum 22.5 and maximum 24.
                Array.Sort(tmp)
                ' A value of exactly 0 is skipped like an empty slot; if every slot is 0, minn is
                ' never set and keeps its default of 0.
                For i = 0 To crack_count
                    If tmp(i) = 0 Then
                    Else
                        minn = tmp(i)
                        Exit For
                    End If
                Next i
                maxx = tmp(crack_count)
                ' With one unit the sorted array is {0, v}, so both bounds equal v.
                If crack_count = 1 Then minn = maxx

                ' As for cables, only the global option locks the boxes; local and clip show the
                ' same values but leave them editable.
                If cracGlob1.Checked = True Then
                    minCrac.Text = Round(minn, 2)
                    maxCrac.Text = Round(maxx, 2)
                    minCrac.Enabled = False
                    maxCrac.Enabled = False
                End If
                If cracLoc.Checked = True Then
                    minCrac.Text = Round(minn, 2)
                    maxCrac.Text = Round(maxx, 2)
                    minCrac.Enabled = True
                    maxCrac.Enabled = True
                End If

                If cracClip.Checked = True Then
                    minCrac.Text = Round(minn, 2)
                    maxCrac.Text = Round(maxx, 2)
                    minCrac.Enabled = True
                    maxCrac.Enabled = True

                End If

            Case 1  'Temp-supply(sp)
                disCRACTempunit(tmUnit)
                ReDim tmp(crack_count)
                For i = 0 To crack_count - 1
                    If crackObject(i).flag = True Then
                        tmp(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).spTemp, 0), tmUnit)
                    End If
                Next i
                Array.Sort(tmp)
                For i = 0 To crack_count
                    If tmp(i) = 0 Then
                    Else
                        minn = tmp(i)
                        Exit For
                    End If
                Next i
                maxx = tmp(crack_count)
                If crack_count = 1 Then minn = maxx

                If cracGlob1.Checked = True Then
                    minCrac.Text = Round(minn, 2)
                    maxCrac.Text = Round(maxx, 2)
                    minCrac.Enabled = False
                    maxCrac.Enabled = False
                End If
                If cracLoc.Checked = True Then
                    minCrac.Text = Round(minn, 2)
                    maxCrac.Text = Round(maxx, 2)
                    minCrac.Enabled = True
                    maxCrac.Enabled = True
                End If

                If cracClip.Checked = True Then
                    minCrac.Text = Round(minn, 2)
                    maxCrac.Text = Round(maxx, 2)
                    minCrac.Enabled = True
                    maxCrac.Enabled = True

                End If


            Case 2  'Cooling Capacity (CRAC)
                disCRACCCapunit(cpUnit)
                ReDim tmp(crack_count)
                For i = 0 To crack_count - 1
                    If crackObject(i).flag = True Then
                        ' With ccSpec 0 the capacity is the stored heat rejection, taken to watts
                        ' from its own unit. Otherwise it is mass_rate × cp × (return − supply,
                        ' both in kelvin). For example, mass_rate 2 and cp 1000 with 308.15 K and
                        ' 288.15 K give 2 × 1000 × 20 = 40000 before conversion.
                        If crackObject(i).ccSpec = 0 Then
                            ' returnCCapUsingUnit then converts the watt value into the display
                            ' unit cpUnit.
                            tmp(i) = returnCCapUsingUnit(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit), cpUnit)
                        Else
                            tmp(i) = returnCCapUsingUnit(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0)), cpUnit)
                        End If
                    End If
                Next i
                Array.Sort(tmp)
                For i = 0 To crack_count
                    If tmp(i) = 0 Then
                    Else
                        minn = tmp(i)
                        Exit For
                    End If
                Next i
                maxx = tmp(crack_count)
                If crack_count = 1 Then minn = maxx

                If cracGlob1.Checked = True Then
                    minCrac.Text = Round(minn, 2)
                    maxCrac.Text = Round(maxx, 2)
                    minCrac.Enabled = False
                    maxCrac.Enabled = False
                End If
                If cracLoc.Checked = True Then
                    minCrac.Text = Round(minn, 2)
                    maxCrac.Text = Round(maxx, 2)
                    minCrac.Enabled = True
                    maxCrac.Enabled = True
                End If

                If cracClip.Checked = True Then
                    minCrac.Text = Round(minn, 2)
                    maxCrac.Text = Round(maxx, 2)
                    minCrac.Enabled = True
                    maxCrac.Enabled = True

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Global-range refresh for CRAC, acting only while plot_mode is set. It locks the range boxes,
    ''' gathers return temperature, supply temperature and capacity for all flagged units in one
    ''' pass, and shows the range of the quantity currently chosen in postEntityCrac. Temperatures
    ''' are used as stored, without the kelvin and tmUnit conversion of
    ''' postEntityCrac_SelectedIndexChanged.
    ''' </summary>
    Private Sub cracGlob_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim rt(), sp(), cc() As Double
        Dim minrt, maxrt, minsp, maxsp, mincc, maxcc As Double
        Dim i As Integer

        If plot_mode = True Then

            'Create a temp to send the max values at plot legend
            'Switch case is for Temp_in, temp_out and cooling capacity (CRAC)
            minCrac.Enabled = False
            maxCrac.Enabled = False
            ' Three parallel arrays of crack_count + 1 slots. They use the same zero-skipping
            ' minimum and last-slot maximum as postEntityCrac_SelectedIndexChanged.
            ReDim rt(crack_count), sp(crack_count), cc(crack_count)
            For i = 0 To crack_count - 1
                If crackObject(i).flag = True Then
                    rt(i) = crackObject(i).rtTemp
                    sp(i) = crackObject(i).spTemp

                    If crackObject(i).ccSpec = 0 Then
                        ' Capacity is converted to tons here, whatever cpUnit is set to.
                        cc(i) = returntoTon(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit))
                    Else

                        ' Same capacity formula as in the quantity-list handler, but the result
                        ' goes through returntoTon instead of returnCCapUsingUnit.
                        cc(i) = returntoTon(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0)))
                    End If

                End If
            Next i

            ' Each array is sorted on its own, so after sorting an index no longer refers to the
            ' same unit in rt, sp and cc; only the bounds are read from them.
            Array.Sort(rt)
            Array.Sort(sp)
            Array.Sort(cc)


            For i = 0 To crack_count
                If rt(i) = 0 Then
                Else
                    minrt = rt(i)
                    Exit For
                End If
            Next i

            maxrt = rt(crack_count)

            For i = 0 To crack_count
                If sp(i) = 0 Then
                Else
                    minsp = sp(i)
                    Exit For
                End If
            Next i

            maxsp = sp(crack_count)

            For i = 0 To crack_count
                If cc(i) = 0 Then
                Else
                    mincc = cc(i)
                    Exit For
                End If
            Next i
            maxcc = cc(crack_count)

            ' All three ranges are computed, but only the selected quantity's range is displayed;
            ' any other list position leaves the boxes' text as it was.
            Select Case postEntityCrac.SelectedIndex
                Case 0
                    minCrac.Text = Round(minrt, 2)
                    maxCrac.Text = Round(maxrt, 2)
                Case 1
                    minCrac.Text = Round(minsp, 2)
                    maxCrac.Text = Round(maxsp, 2)
                Case 2
                    minCrac.Text = Round(mincc, 2)
                    maxCrac.Text = Round(maxcc, 2)

            End Select

        End If
    End Sub
    Private Sub cracLoc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


    ''' <summary>
    ''' Display button for CRAC results. It clears with delRec and rebuilds the room view with
    ''' show1CRAC set to 1, while the other show flags keep their current values. It then calls the
    ''' plot routine of each checked range option and refreshes the colour labels.
    ''' </summary>
    Private Sub cracDis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cracDis.Click
        Dim i As Integer = 0

        delRec()
        Dim num_z As Integer = 1
        ' show1CRAC is a form-level field, so the value 1 stays set after this click.
        show1CRAC = 1
        Call roomUpdate_new(num_z, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)
        ' Each option is tested on its own, so every checked option runs its plot routine, in the
        ' order global, local, clip.
        If cracGlob1.Checked = True Then

            plotCRACglobdata()
        End If


        If cracLoc.Checked = True Then

            plotCRAClocdata()

        End If


        If cracClip.Checked = True Then

            plotCRACclipdata()

        End If

        colorLabel()

        ' The XDV and XDO plot flags are cleared after a CRAC plot.
        xdv_plot = False
        xdo_plot = False

    End Sub

    ''' <summary>
    ''' Works like cracGlob_CheckedChanged, but leaves the boxes editable. Here the minimum scan
    ''' runs to crack_count, and the maximum comes from the last slot.
    ''' </summary>
    Private Sub cracClip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim rt(), sp(), cc() As Double
        Dim minrt, maxrt, minsp, maxsp, mincc, maxcc As Double
        Dim i As Integer


        ' Like the global refresh, this acts only in plot_mode, but it enables the boxes so the
        ' user can overwrite the range.
        If plot_mode = True Then

            'Create a temp to send the max values at plot legend
            'Switch case is for Temp_in, temp_out and cooling capacity (CRAC)
            minCrac.Enabled = True
            maxCrac.Enabled = True
            ReDim rt(crack_count), sp(crack_count), cc(crack_count)
            For i = 0 To crack_count - 1
                If crackObject(i).flag = True Then
                    ' Temperatures are again used as stored, with no conversion to tmUnit.
                    rt(i) = crackObject(i).rtTemp
                    sp(i) = crackObject(i).spTemp

                    If crackObject(i).ccSpec = 0 Then
                        cc(i) = returntoTon(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit))
                    Else

                        cc(i) = returntoTon(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0)))
                    End If

                End If
            Next i

            Array.Sort(rt)
            Array.Sort(sp)
            Array.Sort(cc)


            ' A value of exactly 0 counts as an empty slot here as well.
            For i = 0 To crack_count
                If rt(i) = 0 Then
                Else
                    minrt = rt(i)
                    Exit For
                End If
            Next i

            maxrt = rt(crack_count)

            For i = 0 To crack_count
                If sp(i) = 0 Then
                Else
                    minsp = sp(i)
                    Exit For
                End If
            Next i

            maxsp = sp(crack_count)

            For i = 0 To crack_count
                If cc(i) = 0 Then
                Else
                    mincc = cc(i)
                    Exit For
                End If
            Next i
            maxcc = cc(crack_count)

            ' The shown range only pre-fills the boxes; because they stay enabled, a user edit
            ' replaces it.
            Select Case postEntityCrac.SelectedIndex
                Case 0
                    minCrac.Text = Round(minrt, 2)
                    maxCrac.Text = Round(maxrt, 2)
                Case 1
                    minCrac.Text = Round(minsp, 2)
                    maxCrac.Text = Round(maxsp, 2)
                Case 2
                    minCrac.Text = Round(mincc, 2)
                    maxCrac.Text = Round(maxcc, 2)

            End Select
        End If
        ' The room colour is set to white on every call, even when plot_mode is off and nothing
        ' else in this handler runs.
        objRoom.Roomcolor = Color.White


    End Sub

End Class
