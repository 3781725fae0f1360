' Colours each flagged rack and each flagged XDV cooler on the design surface by one result
' quantity chosen in a combo box, and sets the legend to match. Each function first scans every
' flagged unit's per-slot arrays, keeping the smallest nonzero value and the largest value seen
' for every quantity it supports. It then takes the span of the chosen quantity and scales every
' slot's value into it. Each slot is drawn as a coloured cell through getColor and drawRec. Last,
' both ends of the legend are converted to the display unit and passed to putthelabel. Both
' functions read the shared unit fields tmUnit, pwUnit and cpUnit, and write the same caption into
' cracLbText and legtext.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports Welvoro.Comm.Graphics
Imports VB = Microsoft.VisualBasic

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Legend caption label; both plotting functions write into it the same title they give
    ''' cracLbText.
    ''' </summary>
    Friend WithEvents legtext As System.Windows.Forms.Label

    ''' <summary>
    ''' Runs five scans over the flagged racks, one for each quantity: minimum, maximum and average
    ''' inlet temperature, exit temperature and heat flux. The entry chosen in postEntityRack then
    ''' picks one range and one array, and each rack's graphic is split into num cells, each
    ''' coloured by its scaled value. Returns Nothing, and is called only for its drawing and label
    ''' side effects.
    ''' </summary>
    Public Function plotrackglobdata()
        Dim sort_list(), sort_min, sort_max As Double
        Dim i, index As Integer
        ' Minimums start at 10000 and maximums at -10000, so the first flagged rack with real data
        ' replaces both.
        Dim min_tem As Double = 10000, max_tem As Double = -10000, min_rtemp As Double = 10000, max_rtemp As Double = -10000 _
              , min_ltemp As Double = 10000, max_ltemp As Double = -10000, min_htemp As Double = 10000, max_htemp As Double = -10000, min_heatf As Double = 10000, max_heatf As Double = -10000
        Dim toplt_temp, prev_x, prev_y, select_min, select_max, w, h As Double
        Dim col As Integer

        ' col numbers the drawn cells; only the reset just before the drawing pass affects what
        ' drawRec receives.
        col = 0

        ' First scan: the global range of min_itemp over all flagged racks.
        For index = 0 To rack_count - 1
            If (rackObject(index).flag) Then
                ' ReDim to num gives num+1 slots, 0..num; only 0..num-1 are filled, so the last
                ' slot stays 0 and is sorted in with the data.
                ReDim sort_list(rackObject(index).num)
                For n = 0 To rackObject(index).num - 1
                    sort_list(n) = rackObject(index).min_itemp(n)
                Next
                ' After the ascending sort, the first nonzero entry becomes this rack's minimum,
                ' so zero readings and the padding slot are both skipped. If every entry is zero,
                ' sort_min keeps the running minimum and nothing changes.
                Array.Sort(sort_list)
                sort_min = min_tem
                For i = 0 To rackObject(index).num
                    If (sort_list(i) <> 0) Then
                        sort_min = sort_list(i)
                        Exit For
                    End If
                Next i
                ' The last sorted slot is the largest value, and the padding zero takes part. With
                ' readings -2 and -1 the sorted list is -2, -1, 0, giving sort_max 0 and sort_min
                ' -2.
                sort_max = sort_list(rackObject(index).num)


                If (sort_min < min_tem) Then
                    min_tem = sort_min
                End If
                If (sort_max > max_tem) Then
                    max_tem = sort_max
                End If
            End If
        Next index


        col = 0
        Dim i3, n3 As Integer

        ' Second scan, the same steps applied to max_itemp, into min_rtemp and max_rtemp.
        For index = 0 To rack_count - 1
            If (rackObject(index).flag) Then
                ReDim sort_list(rackObject(index).num)
                For n3 = 0 To rackObject(index).num - 1
                    sort_list(n3) = rackObject(index).max_itemp(n3)
                Next
                Array.Sort(sort_list)
                sort_min = min_rtemp
                For i3 = 0 To rackObject(index).num
                    If (sort_list(i3) <> 0) Then
                        sort_min = sort_list(i3)
                        Exit For
                    End If
                Next i3
                sort_max = sort_list(rackObject(index).num)


                If (sort_min < min_rtemp) Then
                    min_rtemp = sort_min
                End If
                If (sort_max > max_rtemp) Then
                    max_rtemp = sort_max
                End If
            End If
        Next index


        col = 0
        Dim i9, n9 As Integer
        ' Third scan, over ave_itemp, into min_ltemp and max_ltemp.
        For index = 0 To rack_count - 1
            If (rackObject(index).flag) Then
                ReDim sort_list(rackObject(index).num)
                For n9 = 0 To rackObject(index).num - 1
                    sort_list(n9) = rackObject(index).ave_itemp(n9)
                Next
                Array.Sort(sort_list)
                sort_min = min_ltemp
                For i9 = 0 To rackObject(index).num
                    If (sort_list(i9) <> 0) Then
                        sort_min = sort_list(i9)
                        Exit For
                    End If
                Next i9
                sort_max = sort_list(rackObject(index).num)


                If (sort_min < min_ltemp) Then
                    min_ltemp = sort_min
                End If
                If (sort_max > max_ltemp) Then
                    max_ltemp = sort_max
                End If
            End If
        Next index

        col = 0
        Dim i4, n4 As Integer
        ' Fourth scan, over outlet_temp, into min_htemp and max_htemp.
        For index = 0 To rack_count - 1
            If (rackObject(index).flag) Then
                ReDim sort_list(rackObject(index).num)
                For n4 = 0 To rackObject(index).num - 1
                    sort_list(n4) = rackObject(index).outlet_temp(n4)
                Next
                Array.Sort(sort_list)
                sort_min = min_htemp
                For i4 = 0 To rackObject(index).num
                    If (sort_list(i4) <> 0) Then
                        sort_min = sort_list(i4)
                        Exit For
                    End If
                Next i4
                sort_max = sort_list(rackObject(index).num)
                If (sort_min < min_htemp) Then
                    min_htemp = sort_min
                End If
                If (sort_max > max_htemp) Then
                    max_htemp = sort_max
                End If
            End If
        Next index

        col = 0
        Dim i5, n5 As Integer
        ' Fifth scan, over heat_flux, into min_heatf and max_heatf.
        For index = 0 To rack_count - 1
            If (rackObject(index).flag) Then
                ReDim sort_list(rackObject(index).num)
                For n5 = 0 To rackObject(index).num - 1
                    sort_list(n5) = rackObject(index).heat_flux(n5)
                Next
                Array.Sort(sort_list)
                sort_min = min_heatf
                For i5 = 0 To rackObject(index).num
                    If (sort_list(i5) <> 0) Then
                        sort_min = sort_list(i5)
                        Exit For
                    End If
                Next i5
                sort_max = sort_list(rackObject(index).num)
                If (sort_min < min_heatf) Then
                    min_heatf = sort_min
                End If
                If (sort_max > max_heatf) Then
                    max_heatf = sort_max
                End If
            End If
        Next index
        col = 0

        Dim postIndexofCombo As Integer
        ' Entries 0 to 4 choose minimum inlet, maximum inlet, average inlet, exit temperature and
        ' power, in the same order as the five scans above.
        postIndexofCombo = postEntityRack.SelectedIndex

        'Added for unit conversion.
        disRackTempUnit(tmUnit)
        ' select_max becomes the span that divides each value, while toplt_temp keeps the raw
        ' maximum for the legend. With min 18 and max 27, select_max is 9, so a slot at 22.5
        ' scales to (22.5-18)/9 = 0.5. When min equals max, select_max keeps that value itself. An
        ' index outside 0 to 4 leaves all three at 0.
        Select Case postIndexofCombo
            Case 0
                select_min = min_tem
                select_max = max_tem
                toplt_temp = max_tem
                If select_min <> select_max Then
                    select_max = select_max - select_min
                End If
            Case 1
                select_min = min_rtemp
                select_max = max_rtemp
                toplt_temp = max_rtemp
                If select_min <> select_max Then
                    select_max = select_max - select_min
                End If
            Case 2
                select_min = min_ltemp
                select_max = max_ltemp
                toplt_temp = max_ltemp
                If select_min <> select_max Then
                    select_max = select_max - select_min
                End If
            Case 3
                select_min = min_htemp
                select_max = max_htemp
                toplt_temp = max_htemp
                If select_min <> select_max Then
                    select_max = select_max - select_min
                End If

            Case 4

                ' Power also calls the power unit routine, after disRackTempUnit has already run
                ' for every case.
                disRackPowerUnit(pwUnit)
                select_min = min_heatf
                select_max = max_heatf
                toplt_temp = max_heatf
                If select_min <> select_max Then
                    select_max = select_max - select_min
                End If

        End Select


        ' Drawing pass, which visits the flagged racks in the same order as the scans.
        For index = 0 To rack_count - 1
            If (rackObject(index).flag) Then
                ' sort_list is reused here to hold scaled values, one per slot, instead of sorted
                ' readings.
                ReDim sort_list(rackObject(index).num)
                prev_x = rackObject(index).rackGraphicobject.X
                prev_y = rackObject(index).rackGraphicobject.Y
                ' rackAlign 0 splits the rack's box side by side along its width, and any other
                ' value stacks it along its height. A box 120 wide with num 4 gives cells 30 wide
                ' at X, X+30, X+60 and X+90.
                If (rackObject(index).rackAlign = 0) Then
                    w = rackObject(index).rackGraphicobject.Width / rackObject(index).num
                    h = rackObject(index).rackGraphicobject.Height
                Else
                    w = rackObject(index).rackGraphicobject.Width
                    h = rackObject(index).rackGraphicobject.Height / rackObject(index).num
                End If
                For i = 0 To rackObject(index).num - 1
                    ' Each case scales the slot's value into the chosen range: 0 at the global
                    ' minimum and 1 at the global maximum when they differ. A zero reading, which
                    ' the scan skipped for the minimum, can scale below 0.
                    Select Case postIndexofCombo
                        Case 0
                            Dim rksupplyTemp As Double
                            rksupplyTemp = rackObject(index).min_itemp(i)
                            sort_list(i) = (rksupplyTemp - select_min) / select_max
                            ' The caption is set again for every cell with the same text. Its unit
                            ' suffix is read from minRackUnit.Text after the unit routines above
                            ' have run.
                            cracLbText.Text = "Minimum Rack Inlet Temperature (" + minRackUnit.Text + ")"
                            legtext.Text = "Minimum Rack Inlet Temperature (" + minRackUnit.Text + ")"
                        Case 1
                            Dim rkAvgretTemp As Double
                            rkAvgretTemp = rackObject(index).max_itemp(i)
                            sort_list(i) = (rkAvgretTemp - select_min) / select_max
                            cracLbText.Text = "Maximum Rack Inlet Temperature (" + minRackUnit.Text + ")"
                            legtext.Text = "Maximum Rack Inlet Temperature (" + minRackUnit.Text + ")"
                        Case 2
                            Dim rkAvgInletTemp As Double
                            rkAvgInletTemp = rackObject(index).ave_itemp(i)
                            sort_list(i) = (rkAvgInletTemp - select_min) / select_max
                            cracLbText.Text = "Average Rack Inlet Temperature (" + minRackUnit.Text + ")"
                            legtext.Text = "Average Rack Inlet Temperature (" + minRackUnit.Text + ")"
                        Case 3
                            Dim rkAvgcoolairTemp As Double
                            rkAvgcoolairTemp = rackObject(index).outlet_temp(i)
                            sort_list(i) = (rkAvgcoolairTemp - select_min) / select_max
                            cracLbText.Text = "Rack Exit Temperature (" + minRackUnit.Text + ")"
                            legtext.Text = "Rack Exit Temperature (" + minRackUnit.Text + ")"
                        Case 4
                            Dim rkpower As Double
                            rkpower = rackObject(index).heat_flux(i)
                            sort_list(i) = (rkpower - select_min) / select_max
                            cracLbText.Text = "Rack Power (" + minRackUnit.Text + ")"
                            legtext.Text = "Rack Power (" + minRackUnit.Text + ")"
                    End Select
                    ' drawRec receives the cell's rectangle, the colour getColor gives for the
                    ' scaled value, the running cell number, the "RACK" tag and the rack's name.
                    drawRec(prev_x, prev_y, w, h, getColor(sort_list(i)), col, True, Color.Black, 2, "RACK", rackObject(index).name)
                    If (rackObject(index).rackAlign = 0) Then
                        prev_x = prev_x + w
                    Else
                        prev_y = prev_y + h
                    End If
                    ' col is never reset between racks, so the cell numbers continue across all
                    ' flagged racks.
                    col = col + 1
                Next i
            End If
        Next index

        ' Only the legend ends are converted to display units, and colours were computed from
        ' stored values. Changing units therefore alters the labels but not the colours. Power is
        ' multiplied by 1000 before returnCCapUsingUnit; temperatures go through returntokelvinAbsolute
        ' with 0 and then to tmUnit.
        If (postIndexofCombo = 4) Then
            select_min = returnCCapUsingUnit(select_min * 1000, pwUnit)
            toplt_temp = returnCCapUsingUnit(toplt_temp * 1000, pwUnit)
        Else
            select_min = returntempusingUnitAbsolute(returntokelvinAbsolute(select_min, 0), tmUnit)
            toplt_temp = returntempusingUnitAbsolute(returntokelvinAbsolute(toplt_temp, 0), tmUnit)
        End If

        ' The legend receives the converted minimum and the converted raw maximum, not the span
        ' held in select_max.
        Call putthelabel(select_min, toplt_temp)
        ' The function has no declared return type, so it returns Object, always Nothing here.
        Return Nothing
    End Function


    ''' <summary>
    ''' Does the same work as the rack plot for coolers whose make is SupCoolList.XDV, with three
    ''' quantities: return temperature, supply temperature and flux. While drawing, it also shows
    ''' fan and coil status by changing the cell colour and adding overlay objects to
    ''' DesignSurface2. When a parallel simulation trial other than Trial0 is selected, only coolers
    ''' listed in that trial are drawn normally.
    ''' </summary>
    Public Function plotXDVglobdata()
        Dim sort_list(), sort_min, sort_max As Double
        Dim col, i, index As Integer


        ' Three sentinel pairs, one for each quantity scanned below, with the same start values as
        ' the rack plot.
        Dim min_tem As Double = 10000, max_tem As Double = -10000, min_rtemp As Double = 10000, max_rtemp As Double = -10000 _
              , min_ltemp As Double = 10000, max_ltemp As Double = -10000
        Dim select_min, select_max, toplt_temp, prev_y, prev_x, prev_w, prev_h As Double


        col = 0

        ' First scan: the global range of rtTemp over flagged XDV coolers; coolers of any other
        ' make are skipped in every pass.
        For index = 0 To SupCool_count - 1
            If SupCoolobject(index).flag Then
                If SupCoolobject(index).make = SupCoolList.XDV Then
                    ReDim sort_list(SupCoolobject(index).num)
                    For i = 0 To SupCoolobject(index).num - 1
                        sort_list(i) = SupCoolobject(index).XDV.rtTemp(i)
                    Next
                    Array.Sort(sort_list)
                    ' Here sort_min is not reset before the search. If every entry is zero, it
                    ' keeps whatever the previous cooler or scan left in it, which is 0 on the
                    ' very first.
                    For i = 0 To SupCoolobject(index).num
                        If (sort_list(i) <> 0) Then
                            sort_min = sort_list(i)
                            Exit For
                        End If
                    Next i
                    ' As in the rack scans, the padding zero takes part, so sort_max is the larger
                    ' of 0 and the biggest reading.
                    sort_max = sort_list(SupCoolobject(index).num)
                    If (sort_min < min_tem) Then
                        min_tem = sort_min
                    End If
                    If (sort_max > max_tem) Then
                        max_tem = sort_max
                    End If
                End If
            End If
        Next index


        ' Second scan, over spTemp, into min_rtemp and max_rtemp.
        For index = 0 To SupCool_count - 1
            If SupCoolobject(index).flag Then
                If SupCoolobject(index).make = SupCoolList.XDV Then
                    ReDim sort_list(SupCoolobject(index).num)
                    For i = 0 To SupCoolobject(index).num - 1
                        sort_list(i) = SupCoolobject(index).XDV.spTemp(i)
                    Next
                    Array.Sort(sort_list)
                    For i = 0 To SupCoolobject(index).num
                        If (sort_list(i) <> 0) Then
                            sort_min = sort_list(i)
                            Exit For
                        End If
                    Next i
                    sort_max = sort_list(SupCoolobject(index).num)
                    If (sort_min < min_rtemp) Then
                        min_rtemp = sort_min
                    End If
                    If (sort_max > max_rtemp) Then
                        max_rtemp = sort_max
                    End If
                End If
            End If
        Next index


        ' Third scan, over flux, into min_ltemp and max_ltemp.
        For index = 0 To SupCool_count - 1
            If SupCoolobject(index).flag Then
                If SupCoolobject(index).make = SupCoolList.XDV Then
                    Dim hltemp As Boolean = True
                    ReDim sort_list(SupCoolobject(index).num)
                    For i = 0 To SupCoolobject(index).num - 1
                        sort_list(i) = SupCoolobject(index).XDV.flux(i)
                    Next
                    Array.Sort(sort_list)
                    For i = 0 To SupCoolobject(index).num
                        If (sort_list(i) <> 0) Then
                            sort_min = sort_list(i)
                            Exit For
                        End If
                    Next i
                    sort_max = sort_list(SupCoolobject(index).num)
                    If (sort_min < min_ltemp) Then
                        min_ltemp = sort_min
                    End If
                    If (sort_max > max_ltemp) Then
                        max_ltemp = sort_max
                    End If
                End If
            End If
        Next index

        Dim postIndexofCombo As Integer
        ' Entries 0 to 2 choose return temperature, supply temperature and cooling capacity,
        ' matching the three scans.
        postIndexofCombo = postEntityXDV.SelectedIndex

        ' The same span rule as the rack plot: select_max becomes max minus min unless they are
        ' equal, and toplt_temp keeps the raw maximum.
        Select Case postIndexofCombo
            Case 0

                select_min = min_tem
                select_max = max_tem
                toplt_temp = max_tem
                If select_min <> select_max Then
                    select_max = select_max - select_min
                End If
            Case 1
                select_min = min_rtemp
                select_max = max_rtemp
                toplt_temp = max_rtemp
                If select_min <> select_max Then
                    select_max = select_max - select_min
                End If
            Case 2
                select_min = min_ltemp
                select_max = max_ltemp
                toplt_temp = max_ltemp
                If select_min <> select_max Then
                    select_max = select_max - select_min
                End If
        End Select

        ' Drawing pass, which visits the flagged XDV coolers in the same order as the scans.
        For index = 0 To SupCool_count - 1
            If SupCoolobject(index).flag Then
                If SupCoolobject(index).make = SupCoolList.XDV Then
                    Dim hltemp As Boolean = True
                    ReDim sort_list(SupCoolobject(index).num)
                    prev_x = SupCoolobject(index).SupCoolGraphicobject.X
                    prev_y = SupCoolobject(index).SupCoolGraphicobject.Y
                    ' align 0 splits the cooler's box into num cells along its width, and any
                    ' other value splits it along its height.
                    If (SupCoolobject(index).align = 0) Then
                        prev_w = SupCoolobject(index).SupCoolGraphicobject.Width / SupCoolobject(index).num
                        prev_h = SupCoolobject(index).SupCoolGraphicobject.Height
                    Else
                        prev_w = SupCoolobject(index).SupCoolGraphicobject.Width
                        prev_h = SupCoolobject(index).SupCoolGraphicobject.Height / SupCoolobject(index).num
                    End If
                    For i = 0 To SupCoolobject(index).num - 1
                        ' The unit display routine runs for every cell before the caption reads
                        ' minXDVunit.Text. Temperatures use tmUnit and capacity uses cpUnit.
                        Select Case postIndexofCombo
                            Case 0
                                disXDVtempunit(tmUnit)
                                sort_list(i) = (SupCoolobject(index).XDV.rtTemp(i) - select_min) / select_max
                                cracLbText.Text = "XDV Average Return Temperature (" + minXDVunit.Text + ")"
                                legtext.Text = "XDV Average Return Temperature (" + minXDVunit.Text + ")"
                            Case 1
                                disXDVtempunit(tmUnit)
                                sort_list(i) = (SupCoolobject(index).XDV.spTemp(i) - select_min) / select_max
                                cracLbText.Text = "XDV Average Supply Temperature (" + minXDVunit.Text + ")"
                                legtext.Text = "XDV Average Supply Temperature (" + minXDVunit.Text + ")"
                            Case 2
                                disXDVccapunit(cpUnit)
                                sort_list(i) = (SupCoolobject(index).XDV.flux(i) - select_min) / select_max
                                cracLbText.Text = "XDV Cooling Capacity (" + minXDVunit.Text + ")"
                                legtext.Text = "XDV Cooling Capacity (" + minXDVunit.Text + ")"

                        End Select
                        ' VB Or and And evaluate both sides, so the selected trial item is
                        ' compared even when ParaSimFlag is 0. This branch draws every cooler
                        ' normally: when there is no parallel run, or when Trial0 is chosen.
                        If ParaSimFlag = 0 Or (ArrAllParaSim.Count > 0 And cmbParaSimForCV.SelectedItem = "Trial0") Then
                            ' With inds set, each slot uses its own fanstatus and coilstatus
                            ' entry.
                            If SupCoolobject(index).inds = True Then
                                If SupCoolobject(index).fanstatus(i) = True Then
                                    If SupCoolobject(index).coilstatus(i) = True Then
                                        ' Fan and coil both on: a plain coloured cell.
                                        drawRec(prev_x, prev_y, prev_w, prev_h, getColor(sort_list(i)), col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                    Else
                                        drawRec(prev_x, prev_y, prev_w, prev_h, getColor(sort_list(i)), col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                        ' Coil off: the coloured cell plus that slot's coil cross
                                        ' and coil marker, added to DesignSurface2's drawing list.
                                        ' Invalidate is then called so the surface repaints with
                                        ' them.
                                        DesignSurface2.drawingObjects.Add(SupCoolobject(index).cross_coilobject(i))
                                        DesignSurface2.drawingObjects.Add(SupCoolobject(index).coilObject(i))
                                        DesignSurface2.Invalidate()
                                    End If
                                Else
                                    ' Fan off: the cell is drawn white instead of coloured, and
                                    ' the slot's status cross and marker are added.
                                    drawRec(prev_x, prev_y, prev_w, prev_h, Color.White, col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(index).cross_statobject(i))
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(index).statObject(i))
                                    DesignSurface2.Invalidate()
                                End If
                            Else
                                ' Without inds, element 0 of both status arrays decides every
                                ' slot. The overlays still take the slot's own index i.
                                If SupCoolobject(index).fanstatus(0) = True Then
                                    If SupCoolobject(index).coilstatus(0) = True Then
                                        drawRec(prev_x, prev_y, prev_w, prev_h, getColor(sort_list(i)), col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                    Else
                                        drawRec(prev_x, prev_y, prev_w, prev_h, getColor(sort_list(i)), col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                        DesignSurface2.drawingObjects.Add(SupCoolobject(index).cross_coilobject(i))
                                        DesignSurface2.drawingObjects.Add(SupCoolobject(index).coilObject(i))
                                        DesignSurface2.Invalidate()
                                    End If
                                Else
                                    drawRec(prev_x, prev_y, prev_w, prev_h, Color.White, col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(index).cross_statobject(i))
                                    DesignSurface2.drawingObjects.Add(SupCoolobject(index).statObject(i))
                                    DesignSurface2.Invalidate()
                                End If
                            End If
                        Else
                            ' This branch runs for a trial other than Trial0: only coolers named
                            ' in that trial's ArrSup list get the status drawing.
                            Dim Selconfigindex As Integer
                            Dim SelpVO As New ParaSimVO
                            Dim SelectedSup As New ArrayList
                            Dim SelectedIndex1 As String
                            ' Everything after the first five characters of the item is taken as
                            ' the trial number; "Trial3" gives "3", and CInt then makes it 3.
                            SelectedIndex1 = cmbParaSimForCV.SelectedItem.ToString().Substring(5, cmbParaSimForCV.SelectedItem.ToString().Length - 5)
                            Selconfigindex = CInt(SelectedIndex1)
                            ' Trial numbers are one-based, so trial 3 reads ArrAllParaSim(2).
                            SelpVO = ArrAllParaSim(Selconfigindex - 1)
                            SelectedSup = SelpVO.ArrSup
                            ' The list is searched in order. An empty list draws nothing for this
                            ' cell.
                            For b = 0 To SelectedSup.Count - 1
                                If SelectedSup(b).ToString() = SupCoolobject(index).name Then
                                    If SupCoolobject(index).inds = True Then
                                        If SupCoolobject(index).fanstatus(i) = True Then
                                            If SupCoolobject(index).coilstatus(i) = True Then
                                                drawRec(prev_x, prev_y, prev_w, prev_h, getColor(sort_list(i)), col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                            Else
                                                drawRec(prev_x, prev_y, prev_w, prev_h, getColor(sort_list(i)), col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                                DesignSurface2.drawingObjects.Add(SupCoolobject(index).cross_coilobject(i))
                                                DesignSurface2.drawingObjects.Add(SupCoolobject(index).coilObject(i))
                                                DesignSurface2.Invalidate()

                                            End If
                                        Else
                                            ' In this branch a slot whose fan is off is filled
                                            ' black rather than white.
                                            drawRec(prev_x, prev_y, prev_w, prev_h, Color.Black, col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                            DesignSurface2.drawingObjects.Add(SupCoolobject(index).cross_statobject(i))
                                            DesignSurface2.drawingObjects.Add(SupCoolobject(index).statObject(i))
                                            DesignSurface2.Invalidate()
                                        End If
                                    Else
                                        If SupCoolobject(index).fanstatus(0) = True Then
                                            If SupCoolobject(index).coilstatus(0) = True Then
                                                drawRec(prev_x, prev_y, prev_w, prev_h, getColor(sort_list(i)), col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                            Else
                                                drawRec(prev_x, prev_y, prev_w, prev_h, getColor(sort_list(i)), col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                                DesignSurface2.drawingObjects.Add(SupCoolobject(index).cross_coilobject(i))
                                                DesignSurface2.drawingObjects.Add(SupCoolobject(index).coilObject(i))
                                                DesignSurface2.Invalidate()

                                            End If
                                        Else
                                            drawRec(prev_x, prev_y, prev_w, prev_h, Color.Black, col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                            DesignSurface2.drawingObjects.Add(SupCoolobject(index).cross_statobject(i))
                                            DesignSurface2.drawingObjects.Add(SupCoolobject(index).statObject(i))
                                            DesignSurface2.Invalidate()
                                        End If
                                    End If
                                    ' After the matching entry is drawn, the search stops, so
                                    ' later entries are not checked.
                                    Exit For
                                Else
                                    ' Each entry before the match, or every entry when the cooler
                                    ' is not listed, draws a black cell at the same position.
                                    drawRec(prev_x, prev_y, prev_w, prev_h, Color.Black, col, True, Color.Black, 2, "supcool", SupCoolobject(index).name)
                                End If
                            Next
                        End If
                        ' The next slot starts one cell further along, along the axis chosen by
                        ' align.
                        If (SupCoolobject(index).align = 0) Then
                            prev_x = prev_x + prev_w
                        Else
                            prev_y = prev_y + prev_h
                        End If
                        ' The cell number runs on across all drawn XDV coolers.
                        col = col + 1
                    Next i
                End If
            End If
        Next index

        ' Only the legend ends are converted. Capacity is multiplied by 1000 and converted with
        ' cpUnit, and temperatures go through returntokelvinAbsolute with 0 and then to tmUnit.
        If (postIndexofCombo = 2) Then
            select_min = returnCCapUsingUnit(select_min * 1000, cpUnit)
            toplt_temp = returnCCapUsingUnit(toplt_temp * 1000, cpUnit)
        Else
            select_min = returntempusingUnitAbsolute(returntokelvinAbsolute(select_min, 0), tmUnit)
            toplt_temp = returntempusingUnitAbsolute(returntokelvinAbsolute(toplt_temp, 0), tmUnit)
        End If

        ' The legend receives the converted minimum and the converted raw maximum. The function
        ' then returns Nothing, like the rack plot.
        Call putthelabel(select_min, toplt_temp)
        Return Nothing
    End Function
End Class
