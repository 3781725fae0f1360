' Colours cable cutouts on the floor plan by their airflow rate and resets the cooling-coil spec
' of qualifying crack objects. The two plot functions share one scheme: they read the range from
' the mincable and maxcable text boxes, scale each flow into 0..1 for getColor, and mark flows
' outside the range with -1 or 2, which are drawn white. They differ only in where the cutouts
' come from: slots inside flagged racks, or standalone flagged cable objects. Each then passes the
' rounded range to puttilelabel for the legend. changecrackccspec sets ccSpec 3 and a fixed supply
' temperature, and mirrors both into the edit controls.
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Color
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO.Ports
Imports System.Array
Imports System.Drawing.Imaging
Imports System.Threading.Thread

Partial Public Class MainWindow

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the cutouts held in rack slots. A first pass counts the cable slots to size the value
    ''' array. A second pass places one square cutout per cable slot, with l counting only cable
    ''' slots and j counting every slot.
    ''' </summary>
    Function plotcc_rackclipdata()

        Dim xcabcutout() As Double
        Dim i As Integer = 0
        Dim l As Integer
        Dim j As Integer
        Dim cce As Integer
        ' These starting values are replaced by the text box values before any use.
        Dim zMin As Double = 10000000000.0
        Dim zMax As Double = -10000000000.0
        Dim countr As Integer = 0 ' For identifying main color-grid for cable cutouts

        Dim cableCount As Integer = 0

        Dim rackX As Double
        Dim rackY As Double
        Dim rackWidth As Double
        Dim rackHeight As Double

        ' Counts every cable slot across flagged racks, so that xcabcutout has a slot for each
        ' cutout drawn later.
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                For j = 0 To rackObject(i).num - 1
                    If (rackObject(i).cable.cable(j)) Then

                        cableCount = cableCount + 1

                    Else

                    End If

                Next

            End If
        Next

        ' VB ReDim takes an upper bound, so this gives cableCount + 1 elements; only indices 0 to
        ' cableCount - 1 are filled.
        ReDim xcabcutout(cableCount)
        Dim mincableflo As Double
        l = 0

        cce = postentitycable.SelectedIndex

        ' Both bounds are rounded to 2 decimals, the same precision as each flow, so a flow equal
        ' to a bound compares as in range.
        zMin = Math.Round(CDbl(mincable.Text), 2)
        zMax = Math.Round(CDbl(maxcable.Text), 2)
        ' mincableflo keeps the upper bound, while zMax becomes the span used as the divisor. For
        ' example, min 100 and max 300 give a span of 200. When min equals max the span stays at
        ' the max value, and only a flow equal to it maps to (v - v) / v = 0.
        mincableflo = zMax
        If zMin <> zMax Then
            zMax = zMax - zMin
        End If
        rackX = 0
        rackY = 0
        rackWidth = 0.0
        rackHeight = 0.0
        l = 0

        For i = 0 To rack_count - 1
            If (rackObject(i).flag) Then
                rackX = rackObject(i).rackGraphicobject.X
                rackY = rackObject(i).rackGraphicobject.Y
                ' A vertical rack splits its width among its num slots, and a horizontal rack
                ' splits its height. For example, width 120 with 4 slots gives a slot width of 30.
                If (rackObject(i).rackAlign = RackAlignment.Vertical) Then
                    rackWidth = rackObject(i).rackGraphicobject.Width / rackObject(i).num
                    rackHeight = rackObject(i).rackGraphicobject.Height
                Else
                    rackWidth = rackObject(i).rackGraphicobject.Width
                    rackHeight = rackObject(i).rackGraphicobject.Height / rackObject(i).num
                End If

                For j = 0 To rackObject(i).num - 1
                    If (rackObject(i).cable.cable(j)) Then

                        ' Flows are only scaled when selection index 0 is chosen. Otherwise the
                        ' entry keeps its initial 0.
                        If cce = 0 Then
                            Dim temp_flow As Double = Math.Round(returnFlowUsingUnit(rackObject(i).cable.coolscfm(j), UnitModule.frUnit), 2)

                            If temp_flow >= zMin And temp_flow <= mincableflo Then

                                ' With min 100 and span 200, a flow of 250 maps to (250 - 100) /
                                ' 200 = 0.75.
                                xcabcutout(l) = (temp_flow - zMin) / zMax

                            Else
                                ' Sentinels lie outside 0..1: -1 for flows below the range and 2
                                ' for flows above it. For example, 50 gives -1 and 350 gives 2.
                                If temp_flow < zMin Then
                                    xcabcutout(l) = -1.0
                                End If
                                If temp_flow > mincableflo Then
                                    xcabcutout(l) = 2.0

                                End If
                            End If

                            cracLbText.Text = "Average flow rate though Cable Cutout's (" + mincableunit.Text + ")"
                            legtext.Text = "Average flow rate though Cable Cutout's (" + mincableunit.Text + ")"

                        Else

                        End If

                        ' The cutout is a square whose side is half of convertGraphLength, centred
                        ' across the slot.
                        Dim cabcutout2 = 0.5 * convertGraphLength

                        If (rackObject(i).rackAlign = RackAlignment.Vertical) Then

                            ' flowDir 0 puts the square near the slot's bottom edge, with its
                            ' lower side 0.2 of a side above the bottom. Any other value puts it
                            ' 0.2 of a side below the top.
                            If (rackObject(i).flowDir = 0) Then

                                If (xcabcutout(l) >= 0 And xcabcutout(l) <= 1) Then
                                    drawRec(rackX + 0.5 * (rackWidth - cabcutout2), rackY + rackHeight - 1.2 * cabcutout2, cabcutout2, cabcutout2, getColor(xcabcutout(l)), countr, True, Black, 2)
                                Else
                                    ' The -0.5 and 1.5 thresholds fall between the sentinels and
                                    ' the 0..1 range. This keeps the sentinels apart from real
                                    ' scaled values without testing for exact equality.
                                    If (xcabcutout(l) < -0.5) Then
                                        drawRec(rackX + 0.5 * (rackWidth - cabcutout2), rackY + rackHeight - 1.2 * cabcutout2, cabcutout2, cabcutout2, White, countr, True, Black, 2)
                                    Else
                                        If xcabcutout(l) > 1.5 Then drawRec(rackX + 0.5 * (rackWidth - cabcutout2), rackY + rackHeight - 1.2 * cabcutout2, cabcutout2, cabcutout2, White, countr, True, Black, 2)
                                    End If
                                End If

                            Else
                                If (xcabcutout(l) >= 0 And xcabcutout(l) <= 1) Then
                                    drawRec(rackX + 0.5 * (rackWidth - cabcutout2), rackY + 0.2 * cabcutout2, cabcutout2, cabcutout2, getColor(xcabcutout(l)), countr, True, Black, 2)
                                Else
                                    If (xcabcutout(l) < -0.5) Then
                                        drawRec(rackX + 0.5 * (rackWidth - cabcutout2), rackY + 0.2 * cabcutout2, cabcutout2, cabcutout2, White, countr, True, Black, 2)
                                    Else
                                        If xcabcutout(l) > 1.5 Then drawRec(rackX + 0.5 * (rackWidth - cabcutout2), rackY + 0.2 * cabcutout2, cabcutout2, cabcutout2, White, countr, True, Black, 2)
                                    End If
                                End If


                            End If

                        Else

                            ' In a horizontal rack, flowDir 0 puts the square near the slot's
                            ' right edge, and any other value near the left edge. In both cases it
                            ' is inset 0.2 of a side and centred vertically.
                            If (rackObject(i).flowDir = 0) Then
                                If (xcabcutout(l) >= 0 And xcabcutout(l) <= 1) Then
                                    drawRec(rackX + rackWidth - 1.2 * cabcutout2, rackY + 0.5 * (rackHeight - cabcutout2), cabcutout2, cabcutout2, getColor(xcabcutout(l)), countr, True, Black, 2)
                                Else
                                    If (xcabcutout(l) < -0.5) Then
                                        drawRec(rackX + rackWidth - 1.2 * cabcutout2, rackY + 0.5 * (rackHeight - cabcutout2), cabcutout2, cabcutout2, White, countr, True, Black, 2)
                                    Else
                                        If (xcabcutout(l) >= 1.5) Then drawRec(rackX + rackWidth - 1.2 * cabcutout2, rackY + 0.5 * (rackHeight - cabcutout2), cabcutout2, cabcutout2, White, countr, True, Black, 2)
                                    End If
                                End If
                            Else
                                If (xcabcutout(l) >= 0 And xcabcutout(l) <= 1) Then
                                    drawRec(rackX + 0.2 * cabcutout2, rackY + 0.5 * (rackHeight - cabcutout2), cabcutout2, cabcutout2, getColor(xcabcutout(l)), countr, True, Black, 2)
                                Else
                                    If (xcabcutout(l) < -0.5) Then
                                        drawRec(rackX + 0.2 * cabcutout2, rackY + 0.5 * (rackHeight - cabcutout2), cabcutout2, cabcutout2, White, countr, True, Black, 2)
                                    Else
                                        If (xcabcutout(l) >= 1.5) Then drawRec(rackX + 0.2 * cabcutout2, rackY + 0.5 * (rackHeight - cabcutout2), cabcutout2, cabcutout2, White, countr, True, Black, 2)
                                    End If
                                End If
                            End If

                        End If

                        ' countr advances once per cable slot and is handed to drawRec with each
                        ' rectangle. l moves on to the next filled array entry.
                        countr = countr + 1
                        l = l + 1

                    Else

                    End If

                    ' The position advances for every slot, cable or not, so each slot's origin
                    ' stays tied to its index j.
                    If (rackObject(i).rackAlign = RackAlignment.Vertical) Then
                        rackX = rackX + rackWidth

                    Else
                        rackY = rackY + rackHeight
                    End If

                Next

            Else

            End If

        Next

        ' When frUnit is 0 the legend bounds are whole numbers; otherwise they keep 2 decimals.
        If UnitModule.frUnit = 0 Then
            zMin = Math.Round(zMin, 0)
            mincableflo = Math.Round(mincableflo)
        Else
            zMin = Math.Round(zMin, 2)
            mincableflo = Math.Round(mincableflo, 2)

        End If
        ' mincableflo holds the upper bound here, so the legend receives min and max.
        puttilelabel(zMin, mincableflo)

    End Function

    ''' <summary>
    ''' Draws standalone cable objects, each filling its own graphic rectangle, using the same
    ''' scaling and sentinels as the rack version.
    ''' </summary>
    Function plotcableclipdata()
        Dim i As Integer
        Dim cce As Integer

        ' Indexed directly by cable index i rather than by a separate counter. It holds
        ' cable_count + 1 elements.
        Dim xcabcutout(cable_count) As Double

        Dim mincableflo As Double
        Dim cabX As Double
        Dim cabY As Double
        Dim cabWidth As Double
        Dim cabHeight As Double

        Dim zmin As Double
        Dim zmax As Double
        Dim countr As Integer = 0
        cce = postentitycable.SelectedIndex

        zmin = Math.Round(CDbl(mincable.Text), 2)
        zmax = Math.Round(CDbl(maxcable.Text), 2)
        mincableflo = zmax
        ' Same split as the rack version: mincableflo keeps the upper bound and zmax becomes the
        ' span.
        If zmin <> zmax Then
            zmax = zmax - zmin
        End If

        For i = 0 To cable_count - 1
            If cableObject(i).flag Then
                If cce = 0 Then

                    ' Called for each flagged cable when index 0 is selected, before the labels
                    ' are built from mincableunit.Text.
                    discableFlowunit(UnitModule.frUnit)
                    cracLbText.Text = "Average flow rate through Cable Cutouts (" + mincableunit.Text + ")"

                    legtext.Text = "Average flow rate through Cable Cutouts (" + mincableunit.Text + ")"
                    Dim temp_flow As Double = Math.Round(returnFlowUsingUnit(cableObject(i).coolcfm, UnitModule.frUnit), 2)

                    If temp_flow >= zmin And temp_flow <= mincableflo Then

                        ' For example, min 0, max 40 and a flow of 10 give 10 / 40 = 0.25.
                        xcabcutout(i) = (temp_flow - zmin) / zmax

                    Else
                        If temp_flow < zmin Then
                            xcabcutout(i) = -1.0
                        End If
                        If temp_flow > mincableflo Then
                            xcabcutout(i) = 2.0
                        End If
                    End If

                End If

                cabX = cableObject(i).cablegraphicobject.X
                cabY = cableObject(i).cablegraphicobject.Y
                cabWidth = cableObject(i).cablegraphicobject.Width
                cabHeight = cableObject(i).cablegraphicobject.Height

                ' countr advances only when a rectangle is actually drawn.
                If (xcabcutout(i) >= 0 And xcabcutout(i) <= 1) Then
                    drawRec(cabX, cabY, cabWidth, cabHeight, getColor(xcabcutout(i)), countr, True, Black, 2)
                    countr = countr + 1
                Else

                    If (xcabcutout(i) < -0.5) Then
                        drawRec(cabX, cabY, cabWidth, cabHeight, White, countr, True, Black, 2)
                        countr = countr + 1
                    End If
                    If (xcabcutout(i) > 1.5) Then
                        drawRec(cabX, cabY, cabWidth, cabHeight, White, countr, True, Black, 2)
                        countr = countr + 1
                    End If

                End If
            End If
        Next

        ' frUnit 0 rounds the bounds to whole numbers for the legend, and other units round to 2
        ' decimals.
        If UnitModule.frUnit = 0 Then
            zmin = Math.Round(zmin, 0)
            mincableflo = Math.Round(mincableflo)
        Else
            zmin = Math.Round(zmin, 2)
            mincableflo = Math.Round(mincableflo, 2)
        End If
        puttilelabel(zmin, mincableflo)

    End Function

    ''' <summary>
    ''' Walks the flagged crack objects. For FlowType 0, 1 or 2 with CrackStatus 0 and coilstat set,
    ''' it sets ccSpec 3 and the supply temperature. The three FlowType branches do the same work,
    ''' and other FlowType values are left unchanged.
    ''' </summary>
    Function changecrackccspec()

        Dim i As Integer

        ' The edit controls are overwritten at each match, so after the loop they show the last
        ' matching crack.
        For i = 0 To crack_count - 1
            If (crackObject(i).flag) Then

                If (crackObject(i).FlowType = 0) Then

                    If (crackObject(i).CrackStatus = 0) Then

                        If (crackObject(i).coilstat) Then
                            crackObject(i).ccSpec = 3
                            ' The value 60.0 in temperature unit 0 goes to absolute kelvin, then
                            ' into the current tmUnit, then is rounded to 2 decimals.
                            crackObject(i).supTemp = Math.Round(returntempusingUnitAbsolute(returntokelvinAbsolute(60.0, 0), UnitModule.tmUnit), 2)
                            editCrackCCspec.SelectedIndex = crackObject(i).ccSpec
                            editCrackSupTempInput.Text = crackObject(i).supTemp
                        End If

                    Else

                    End If

                ElseIf (crackObject(i).FlowType = 1) Then

                    If crackObject(i).CrackStatus = 0 Then

                        If (crackObject(i).coilstat) Then
                            crackObject(i).ccSpec = 3
                            crackObject(i).supTemp = Math.Round(returntempusingUnitAbsolute(returntokelvinAbsolute(60.0, 0), UnitModule.tmUnit), 2)
                            editCrackCCspec.SelectedIndex = crackObject(i).ccSpec
                            editCrackSupTempInput.Text = crackObject(i).supTemp
                        End If

                    Else

                    End If


                ElseIf crackObject(i).FlowType = 2 Then

                    If crackObject(i).CrackStatus = 0 Then

                        If crackObject(i).coilstat Then

                            ' Same assignment as the FlowType 0 and 1 branches, so a change to the
                            ' spec or temperature must be made in all three.
                            crackObject(i).ccSpec = 3

                            crackObject(i).supTemp = Math.Round(returntempusingUnitAbsolute(returntokelvinAbsolute(60.0, 0), UnitModule.tmUnit), 2)

                            editCrackCCspec.SelectedIndex = crackObject(i).ccSpec

                            editCrackSupTempInput.Text = crackObject(i).supTemp

                        End If

                    Else

                    End If

                End If
            End If

        Next

    End Function


End Class
