' Writes the rack editor's values back into the rackObject entry at Rack_id, then redraws that
' rack on DesignSurface1 with its origin at the canvas point (org_x, org_y). Form fields are
' copied first, and the canvas position is turned into a distance scaled to the chosen X and Z
' units. Next the rack's old shapes are deleted and createRackObject draws it again with a cable
' list for each rack. The rack count read before the edit is kept, so that the cable arrays can
' then be cut down or extended to the new count. Rack_id must index an existing entry whose
' graphic and cable arrays are already allocated.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Public Sub recentrackupdate(ByVal org_x As Double, ByVal org_y As Double)
        ' j keeps the rack count from before the edit, because num is overwritten from the form
        ' below; the cable arrays still hold j entries until the resize at the end.
        Dim j As Integer = rackObject(Rack_id).num

        ' ----------------- store the edited rack data --------------------
        rackObject(Rack_id).name = editRackName.Text
        rackObject(Rack_id).make = editRackMake.SelectedIndex
        rackObject(Rack_id).model = editRackModel.SelectedIndex
        rackObject(Rack_id).VED = editRackVED.Checked
        rackObject(Rack_id).rackAlign = editRackAlign.SelectedIndex
        ' The text is parsed as a Double and then rounded by CInt, which rounds halves to even:
        ' "2.5" gives 2, "3.5" gives 4. Text that is not numeric throws here, after some fields
        ' have already been stored.
        rackObject(Rack_id).num = CInt(CDbl(editracknum.Text))
        rackObject(Rack_id).length = editRackLen.Text
        rackObject(Rack_id).width = editRackWid.Text
        rackObject(Rack_id).height = editRackHgh.Text
        ' The canvas offset from Origin is divided by convertGraphLength, which undoes the scaling
        ' applied to len and wid further down.
        rackObject(Rack_id).xPos = (org_x - Origin_x) / convertGraphLength
        rackObject(Rack_id).zPos = (org_y - Origin_y) / convertGraphLength
        rackObject(Rack_id).lunit = editRacklunit.SelectedIndex
        rackObject(Rack_id).wunit = editRackwunit.SelectedIndex
        rackObject(Rack_id).hunit = editRackhunit.SelectedIndex
        rackObject(Rack_id).xunit = editRackXDistUnit.SelectedIndex
        rackObject(Rack_id).zunit = editRackZDistUnit.SelectedIndex
        rackObject(Rack_id).type = editRacktype.SelectedIndex
        rackObject(Rack_id).flowDir = editRackAirflow.SelectedIndex
        rackObject(Rack_id).thermalCond = editRackThermalCond.SelectedIndex

        ' The chat height, width and depth selections are stored only when make index 0 is chosen;
        ' for other makes the old values are left as they were.
        If editRackMake.SelectedIndex = 0 Then
            rackObject(Rack_id).hid = editRackChatHeight.SelectedIndex
            rackObject(Rack_id).lid = editRackChatWidth.SelectedIndex
            rackObject(Rack_id).wid = editRackChatDepth.SelectedIndex
            rackObject(Rack_id).hidU = editRackChatHeightUnit.SelectedIndex
            rackObject(Rack_id).lidU = editRackChatWidthUnit.SelectedIndex
            rackObject(Rack_id).widU = editRackChatDepthUnit.SelectedIndex
        End If

        Dim rackNo As Integer
        ' In individual mode the values go into the slot picked in editRackNumber. Otherwise slot
        ' 0 holds the values shared by every rack.
        If editindividualRack.Checked Then
            rackNo = editRackNumber.SelectedIndex
            rackObject(Rack_id).inds = True
            rackObject(Rack_id).flowRate(rackNo) = editRackAirFlowInput.Text
            rackObject(Rack_id).flowRateUnit(rackNo) = editRackAirFlowUnit.SelectedIndex
            ' thermalCond 0 stores heat load and expected rise, and 1 stores temperature rise; any
            ' other index stores neither.
            If rackObject(Rack_id).thermalCond = 0 Then
                rackObject(Rack_id).heatload(rackNo) = editRackHeatLoadInput.Text
                rackObject(Rack_id).heatloadunit(rackNo) = editRackHeatLoadUnit.SelectedIndex
                rackObject(Rack_id).expectrise(rackNo) = editRackExpectRise.Text
                rackObject(Rack_id).expectriseunit(rackNo) = editRackExpectRiseUnit.SelectedIndex
            End If
            If rackObject(Rack_id).thermalCond = 1 Then
                rackObject(Rack_id).tempRise(rackNo) = editRackTempRiseInput.Text
                rackObject(Rack_id).tempRiseunit(rackNo) = editRackTempRiseUnit.SelectedIndex
            End If
        Else
            rackObject(Rack_id).inds = False
            rackObject(Rack_id).flowRate(0) = editRackAirFlowInput.Text
            rackObject(Rack_id).flowRateUnit(0) = editRackAirFlowUnit.SelectedIndex
            If rackObject(Rack_id).thermalCond = 0 Then
                rackObject(Rack_id).heatload(0) = editRackHeatLoadInput.Text
                rackObject(Rack_id).heatloadunit(0) = editRackHeatLoadUnit.SelectedIndex
                rackObject(Rack_id).expectrise(0) = editRackExpectRise.Text
                rackObject(Rack_id).expectriseunit(0) = editRackExpectRiseUnit.SelectedIndex
            End If
            If rackObject(Rack_id).thermalCond = 1 Then
                rackObject(Rack_id).tempRise(0) = editRackTempRiseInput.Text
                rackObject(Rack_id).tempRiseunit(0) = editRackTempRiseUnit.SelectedIndex
            End If
        End If

        rackObject(Rack_id).color = editRackColor.BackColor
        rackObject(Rack_id).flag = True

        ' Scales the distance to the selected unit; the factors 12, 0.3048, 30.48 and 304.8 are
        ' the foot-to-inch, metre, centimetre and millimetre ratios. For example, xPos 10 with
        ' index 2 becomes 3.048. An index outside 0 to 4 leaves the value unscaled.
        Select Case editRackXDistUnit.SelectedIndex
            Case 0
                rackObject(Rack_id).xPos = 1 * rackObject(Rack_id).xPos
            Case 1
                rackObject(Rack_id).xPos = 12 * rackObject(Rack_id).xPos
            Case 2
                rackObject(Rack_id).xPos = 0.3048 * rackObject(Rack_id).xPos
            Case 3
                rackObject(Rack_id).xPos = 30.48 * rackObject(Rack_id).xPos
            Case 4
                rackObject(Rack_id).xPos = 304.8 * rackObject(Rack_id).xPos
        End Select

        Select Case editRackZDistUnit.SelectedIndex
            Case 0
                rackObject(Rack_id).zPos = 1 * rackObject(Rack_id).zPos
            Case 1
                rackObject(Rack_id).zPos = 12 * rackObject(Rack_id).zPos
            Case 2
                rackObject(Rack_id).zPos = 0.3048 * rackObject(Rack_id).zPos
            Case 3
                rackObject(Rack_id).zPos = 30.48 * rackObject(Rack_id).zPos
            Case 4
                rackObject(Rack_id).zPos = 304.8 * rackObject(Rack_id).zPos
        End Select

        ' ----------------- redefine the rack on canvas --------------------
        Dim i As Integer
        Dim k As Integer
        ' The drawing origin stays in canvas coordinates, while xPos and zPos hold the converted
        ' distances.
        Dim xStart As Double = org_x
        Dim yStart As Double = org_y

        ' Length and width go through returntofeetindex with their unit indexes, then are
        ' multiplied by convertGraphLength to get canvas size.
        Dim len As Double = returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit) * convertGraphLength
        Dim wid As Double = returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit) * convertGraphLength

        ' The rack's existing shapes are removed from the surface before createRackObject draws
        ' replacements, so the old shapes are not left behind.
        For i = 0 To rackObject(Rack_id).lineObject.Length - 2
            DesignSurface1.DeleteObject(rackObject(Rack_id).lineObject(i))
        Next i

        DesignSurface1.DeleteObject(rackObject(Rack_id).rackGraphicobject)
        If Not rackObject(Rack_id).dirObject Is Nothing Then
            DesignSurface1.DeleteObject(rackObject(Rack_id).dirObject)
        End If
        If Not rackObject(Rack_id).textObject Is Nothing Then
            DesignSurface1.DeleteObject(rackObject(Rack_id).textObject)
        End If

        For i = 0 To rackObject(Rack_id).ductGraphicObject.Length - 1
            If Not rackObject(Rack_id).ductGraphicObject(i) Is Nothing Then
                DesignSurface1.DeleteObject(rackObject(Rack_id).ductGraphicObject(i))
            End If
        Next i

        For i = 0 To rackObject(Rack_id).cableGraphicObject.Length - 1
            If Not rackObject(Rack_id).cableGraphicObject(i) Is Nothing Then
                DesignSurface1.DeleteObject(rackObject(Rack_id).cableGraphicObject(i))
            End If
        Next i

        ' The duct slots are resized to the new count without Preserve, so every entry starts as
        ' Nothing.
        ReDim rackObject(Rack_id).ductGraphicObject(rackObject(Rack_id).num - 1)

        ' ---------------------------- update ved length -------------------------------
        If rackObject(Rack_id).VED = True Then
            rackObject(Rack_id).VEDLength = editRackVEDLength.Text
            rackObject(Rack_id).VEDLengthunit = editRackVEDLengthUnit.SelectedIndex
        Else
            rackObject(Rack_id).VEDLength = 0
            rackObject(Rack_id).VEDLengthunit = ldUnit
        End If

        ' ---- update the cable assignment on the rack in case rack number change -----
        Dim oldCable() As Boolean
        Dim c() As Double
        Dim a() As Double
        Dim b() As Boolean
        Dim d() As Double

        Dim cableAssign As New ArrayList
        cableAssign.Clear()
        Dim num As Integer

        ' Grows the cable flag array when racks were added, keeping existing flags and copying the
        ' last old flag into each new slot. For example, cable.num 2 with flags [True, False] and
        ' a new num of 4 gives [True, False, False, False].
        If rackObject(Rack_id).cable.num < rackObject(Rack_id).num Then
            ReDim oldCable(rackObject(Rack_id).num)
            For i = 0 To rackObject(Rack_id).cable.num - 1
                oldCable(i) = rackObject(Rack_id).cable.cable(i)
            Next i
            ReDim rackObject(Rack_id).cable.cable(rackObject(Rack_id).num - 1)
            For i = 0 To rackObject(Rack_id).cable.num - 1
                rackObject(Rack_id).cable.cable(i) = oldCable(i)
            Next i

            For i = rackObject(Rack_id).cable.num To rackObject(Rack_id).num - 1
                rackObject(Rack_id).cable.cable(i) = rackObject(Rack_id).cable.cable(rackObject(Rack_id).cable.num - 1)
            Next i
        End If

        ' Builds one cable flag for each rack for createRackObject: shared mode repeats cable(0),
        ' and individual mode takes each rack's own flag.
        For k = 0 To rackObject(Rack_id).num - 1
            If rackObject(Rack_id).cable.indCable = False Then
                cableAssign.Add(rackObject(Rack_id).cable.cable(0))
            Else
                cableAssign.Add(rackObject(Rack_id).cable.cable(k))
            End If
        Next k
        ' The cable graphic slots are reset to the new rack count before the redraw.
        ReDim rackObject(Rack_id).cableGraphicObject(rackObject(Rack_id).num - 1)

        createRackObject(xStart, yStart, len, wid, rackObject(Rack_id).num, rackObject(Rack_id).color, rackObject(Rack_id).name, Rack_id, rackObject(Rack_id).rackAlign, rackObject(Rack_id).type, rackObject(Rack_id).flowDir, rackObject(Rack_id).VED, cableAssign)

        ' ---- update the cable assignment on the rack in case rack number change -----
        ReDim b(j)
        ReDim a(j)
        ReDim c(j)
        ReDim d(j)

        For num = 0 To j - 1
            b(num) = rackObject(Rack_id).cable.cable(num)
            a(num) = rackObject(Rack_id).cable.perflow(num)
            c(num) = rackObject(Rack_id).cable.lofcab(num)
            d(num) = rackObject(Rack_id).cable.wofcab(num)
        Next num

        ' When the count shrank or stayed the same, the arrays are reallocated with upper bound
        ' num and only the first num old entries are copied back; entries for removed racks are
        ' dropped.
        If j >= rackObject(Rack_id).num Then
            rackObject(Rack_id).cable.num = rackObject(Rack_id).num
            ReDim rackObject(Rack_id).cable.cable(rackObject(Rack_id).cable.num)
            ReDim rackObject(Rack_id).cable.perflow(rackObject(Rack_id).cable.num)
            ReDim rackObject(Rack_id).cable.lofcab(rackObject(Rack_id).cable.num)
            ReDim rackObject(Rack_id).cable.wofcab(rackObject(Rack_id).cable.num)
            For num = 0 To rackObject(Rack_id).cable.num - 1
                rackObject(Rack_id).cable.cable(num) = b(num)
                rackObject(Rack_id).cable.perflow(num) = a(num)
                rackObject(Rack_id).cable.lofcab(num) = c(num)
                rackObject(Rack_id).cable.wofcab(num) = d(num)
            Next num
        Else
            ' When the count grew, the j old entries are copied and each new rack takes the flag
            ' of the last old rack, perflow 20, and 0.5 converted through returnUsingUnit for its
            ' length and width units. For example, j = 2 and num = 3 fills slot 2 from b(1).
            rackObject(Rack_id).cable.num = rackObject(Rack_id).num
            ReDim rackObject(Rack_id).cable.cable(rackObject(Rack_id).cable.num)
            ReDim rackObject(Rack_id).cable.perflow(rackObject(Rack_id).cable.num)
            ReDim rackObject(Rack_id).cable.lofcab(rackObject(Rack_id).cable.num)
            ReDim rackObject(Rack_id).cable.wofcab(rackObject(Rack_id).cable.num)
            For num = 0 To j - 1
                rackObject(Rack_id).cable.cable(num) = b(num)
                rackObject(Rack_id).cable.perflow(num) = a(num)
                rackObject(Rack_id).cable.lofcab(num) = c(num)
                rackObject(Rack_id).cable.wofcab(num) = d(num)
            Next num
            For num = j To rackObject(Rack_id).cable.num - 1
                rackObject(Rack_id).cable.cable(num) = b(j - 1)
                ' New racks start with a perflow of 20, whatever the earlier racks hold.
                rackObject(Rack_id).cable.perflow(num) = 20
                rackObject(Rack_id).cable.lofcab(num) = returnUsingUnit(0.5, rackObject(Rack_id).cable.lcu)
                rackObject(Rack_id).cable.wofcab(num) = returnUsingUnit(0.5, rackObject(Rack_id).cable.wcu)
            Next num
        End If
    End Sub
End Class
