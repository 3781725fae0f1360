' Two edit-panel routines for the main window: one writes a baffle's edited values back into the
' baffle list and redraws it, the other loads the selected cable's stored values into the cable
' edit controls. The baffle path runs from the edit controls into arlBaffleObject(Baffle_id). It
' then adjusts coordinates by location and plane, converts the start and end X and Z to feet and
' graph scale, and replaces the old shapes on DesignSurface1 with new ones. Both routines link
' drawn shapes to array entries through the shape's Count: the baffle routine stores Baffle_id
' there, and the cable routine reads Count back as the cable index. Baffle_id, the cable arrays
' and the surface's selection are shared form state, so the right index or selection must be in
' place before either call.
Imports System.IO.StringReader
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports Welvoro.RSFLib
Imports System.Drawing.Drawing2D
Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the edit fields into the baffle at Baffle_id, then applies the location and plane
    ''' rules and redraws it. CDbl raises an exception on empty or non-numeric text, and because
    ''' fields are assigned in order, a bad value in a later box leaves the earlier fields already
    ''' stored.
    ''' </summary>
    Public Sub recentBaffleUpdate(ByVal org_x As Double, ByVal org_y As Double)

        arlBaffleObject(Baffle_id).name = editbaffleName.Text
        arlBaffleObject(Baffle_id).loc = Me.editbaffleLocation.SelectedIndex
        arlBaffleObject(Baffle_id).plane = Me.editbafflePlane.SelectedIndex
        arlBaffleObject(Baffle_id).SxUnit = Me.editbafflestartXUnit.SelectedIndex
        arlBaffleObject(Baffle_id).ExUnit = Me.editbaffleEndXUnit.SelectedIndex
        arlBaffleObject(Baffle_id).SyUnit = Me.editbafflestartYUnit.SelectedIndex
        arlBaffleObject(Baffle_id).EyUnit = Me.editbaffleEndYUnit.SelectedIndex
        arlBaffleObject(Baffle_id).SzUnit = Me.editbafflestartZUnit.SelectedIndex
        arlBaffleObject(Baffle_id).EzUnit = Me.editbaffleEndZUnit.SelectedIndex
        arlBaffleObject(Baffle_id).Sx = CDbl(Me.editbafflestartX.Text)
        arlBaffleObject(Baffle_id).Ex = CDbl(Me.editbaffleEndX.Text)
        arlBaffleObject(Baffle_id).Sy = CDbl(Me.editbafflestartY.Text)
        arlBaffleObject(Baffle_id).Ey = CDbl(Me.editbaffleEndY.Text)
        arlBaffleObject(Baffle_id).Sz = CDbl(Me.editbafflestartZ.Text)
        arlBaffleObject(Baffle_id).Ez = CDbl(Me.editbaffleEndZ.Text)
        arlBaffleObject(Baffle_id).allowFlow = Me.editbaffleAllowFlowInput.CheckState
        arlBaffleObject(Baffle_id).percentOpenArea = CDbl(Me.editBafflePerOpenAreaInput.Text)
        arlBaffleObject(Baffle_id).POAUnit = Me.editBafflePerOpenAreaUnit.SelectedIndex
        arlBaffleObject(Baffle_id).Fill = Me.editBaffleFill.CheckState
        arlBaffleObject(Baffle_id).Visible = Me.editBaffleVisible.CheckState
        arlBaffleObject(Baffle_id).color = Me.editBaffleColor.BackColor

        ' Location 0 with plane 0 lies flat in X-Y, so end Z is collapsed onto start Z in the
        ' object and in the form. Passing the text through CDbl also normalises it, so "5.0"
        ' becomes "5".
        If Me.editbaffleLocation.SelectedIndex = 0 And Me.editbafflePlane.SelectedIndex = 0 Then ' X-Y Plane
            arlBaffleObject(Baffle_id).Ez = arlBaffleObject(Baffle_id).Sz
            arlBaffleObject(Baffle_id).EzUnit = arlBaffleObject(Baffle_id).SzUnit
            Me.editbaffleEndZ.Text = CDbl(Me.editbafflestartZ.Text)
            Me.editbaffleEndZUnit.SelectedIndex = Me.editbafflestartZUnit.SelectedIndex
        End If
        ' In the Y-Z plane end X is forced to start X in the object, and the end X box and unit
        ' follow the start ones.
        If Me.editbaffleLocation.SelectedIndex = 0 And Me.editbafflePlane.SelectedIndex = 1 Then ' Y-Z Plane
            arlBaffleObject(Baffle_id).Ex = arlBaffleObject(Baffle_id).Sx

            Me.editbaffleEndX.Text = CDbl(Me.editbafflestartX.Text)
            Me.editbaffleEndXUnit.SelectedIndex = Me.editbafflestartXUnit.SelectedIndex
        End If
        ' In the X-Z plane end Y is forced to start Y, and the form's end Y box and unit are
        ' synced to the start ones.
        If Me.editbaffleLocation.SelectedIndex = 0 And Me.editbafflePlane.SelectedIndex = 2 Then ' X-Z Plane
            arlBaffleObject(Baffle_id).ey = arlBaffleObject(Baffle_id).sy


            Me.editbaffleEndY.Text = CDbl(Me.editbafflestartY.Text)
            Me.editbaffleEndYUnit.SelectedIndex = Me.editbafflestartYUnit.SelectedIndex
        End If

        ' if plenum and also plane is equal to X-Y
        If Me.editbaffleLocation.SelectedIndex = 1 And Me.editbafflePlane.SelectedIndex = 0 Then ' X-Y Plane
            arlBaffleObject(Baffle_id).Ez = arlBaffleObject(Baffle_id).Sz
            arlBaffleObject(Baffle_id).EzUnit = arlBaffleObject(Baffle_id).SzUnit


            Me.editbaffleEndZ.Text = CDbl(Me.editbafflestartZ.Text)
            Me.editbaffleEndZUnit.SelectedIndex = Me.editbafflestartZUnit.SelectedIndex
            ' Location 1 replaces the typed Y span with the plenum band, Sy = -PlenumHeight and Ey
            ' = 0, so a PlenumHeight of 2 gives -2 to 0. The form's Y boxes are not changed to
            ' match.
            arlBaffleObject(Baffle_id).Sy = -objRoom.PlenumHeight
            arlBaffleObject(Baffle_id).Ey = 0
            ' The Y units follow the room's RoomPUnit string, mapped as feet 0, inch 1, m 2, cm 3,
            ' mm 4, the same indexes the unit combos store; any other string leaves the units read
            ' from the form.
            If objRoom.RoomPUnit = "feet" Then
                arlBaffleObject(Baffle_id).SyUnit = 0
                arlBaffleObject(Baffle_id).EyUnit = 0
            End If
            If objRoom.RoomPUnit = "inch" Then
                arlBaffleObject(Baffle_id).SyUnit = 1
                arlBaffleObject(Baffle_id).EyUnit = 1
            End If
            If objRoom.RoomPUnit = "m" Then
                arlBaffleObject(Baffle_id).SyUnit = 2
                arlBaffleObject(Baffle_id).EyUnit = 2
            End If
            If objRoom.RoomPUnit = "cm" Then
                arlBaffleObject(Baffle_id).SyUnit = 3
                arlBaffleObject(Baffle_id).EyUnit = 3
            End If
            If objRoom.RoomPUnit = "mm" Then
                arlBaffleObject(Baffle_id).SyUnit = 4
                arlBaffleObject(Baffle_id).EyUnit = 4
            End If
        End If
        ' if plenum and also plane is equal to Y-Z
        If Me.editbaffleLocation.SelectedIndex = 1 And Me.editbafflePlane.SelectedIndex = 1 Then ' Y-Z Plane
            arlBaffleObject(Baffle_id).Ex = arlBaffleObject(Baffle_id).Sx

            Me.editbaffleEndX.Text = CDbl(Me.editbafflestartX.Text)
            Me.editbaffleEndXUnit.SelectedIndex = Me.editbafflestartXUnit.SelectedIndex

            ' Same plenum Y band and unit mapping as the X-Y case, with X collapsed instead of Z.
            arlBaffleObject(Baffle_id).Sy = -objRoom.PlenumHeight
            arlBaffleObject(Baffle_id).Ey = 0
            If objRoom.RoomPUnit = "feet" Then
                arlBaffleObject(Baffle_id).SyUnit = 0
                arlBaffleObject(Baffle_id).EyUnit = 0
            End If
            If objRoom.RoomPUnit = "inch" Then
                arlBaffleObject(Baffle_id).SyUnit = 1
                arlBaffleObject(Baffle_id).EyUnit = 1
            End If
            If objRoom.RoomPUnit = "m" Then
                arlBaffleObject(Baffle_id).SyUnit = 2
                arlBaffleObject(Baffle_id).EyUnit = 2
            End If
            If objRoom.RoomPUnit = "cm" Then
                arlBaffleObject(Baffle_id).SyUnit = 3
                arlBaffleObject(Baffle_id).EyUnit = 3
            End If
            If objRoom.RoomPUnit = "mm" Then
                arlBaffleObject(Baffle_id).SyUnit = 4
                arlBaffleObject(Baffle_id).EyUnit = 4
            End If
        End If
        ' if plenum and also plane is equal to X-Z 
        If Me.editbaffleLocation.SelectedIndex = 1 And Me.editbafflePlane.SelectedIndex = 2 Then ' X-Z Plane
            ' Ey first takes Sy, then both are re-read from the boxes; since the end Y box was
            ' just set to the start Y text, Sy and Ey both end up as the typed start Y. The units
            ' come from RoomPUnit rather than the form.
            arlBaffleObject(Baffle_id).Ey = arlBaffleObject(Baffle_id).Sy
            Me.editbaffleEndY.Text = CDbl(Me.editbafflestartY.Text)
            Me.editbaffleEndYUnit.SelectedIndex = Me.editbafflestartYUnit.SelectedIndex


            arlBaffleObject(Baffle_id).Sy = CDbl(Me.editbafflestartY.Text)
            arlBaffleObject(Baffle_id).Ey = CDbl(Me.editbaffleEndY.Text)
            If objRoom.RoomPUnit = "feet" Then
                arlBaffleObject(Baffle_id).SyUnit = 0
                arlBaffleObject(Baffle_id).EyUnit = 0
            End If
            If objRoom.RoomPUnit = "inch" Then
                arlBaffleObject(Baffle_id).SyUnit = 1
                arlBaffleObject(Baffle_id).EyUnit = 1
            End If
            If objRoom.RoomPUnit = "m" Then
                arlBaffleObject(Baffle_id).SyUnit = 2
                arlBaffleObject(Baffle_id).EyUnit = 2
            End If
            If objRoom.RoomPUnit = "cm" Then
                arlBaffleObject(Baffle_id).SyUnit = 3
                arlBaffleObject(Baffle_id).EyUnit = 3
            End If
            If objRoom.RoomPUnit = "mm" Then
                arlBaffleObject(Baffle_id).SyUnit = 4
                arlBaffleObject(Baffle_id).EyUnit = 4
            End If
        End If
        ' If Ceiling and also plane is equal to X-Y
        If Me.editbaffleLocation.SelectedIndex = 2 And Me.editbafflePlane.SelectedIndex = 0 Then ' X-Y Plane
            ' Location 2 only collapses the flat axis and does not override Y; in the X-Z case the
            ' end Y unit is copied from the start as well.
            arlBaffleObject(Baffle_id).Ez = arlBaffleObject(Baffle_id).Sz
            arlBaffleObject(Baffle_id).EzUnit = arlBaffleObject(Baffle_id).SzUnit


            Me.editbaffleEndZ.Text = CDbl(Me.editbafflestartZ.Text)
            Me.editbaffleEndZUnit.SelectedIndex = Me.editbafflestartZUnit.SelectedIndex
        End If
        ' If Ceiling and also plane is equal to y-Z
        If Me.editbaffleLocation.SelectedIndex = 2 And Me.editbafflePlane.SelectedIndex = 1 Then ' Y-Z Plane
            arlBaffleObject(Baffle_id).Ex = arlBaffleObject(Baffle_id).Sx

            Me.editbaffleEndX.Text = CDbl(Me.editbafflestartX.Text)
            Me.editbaffleEndXUnit.SelectedIndex = Me.editbafflestartXUnit.SelectedIndex
        End If
        ' If Ceiling and also plane is equal to x-Z Plane
        If Me.editbaffleLocation.SelectedIndex = 2 And Me.editbafflePlane.SelectedIndex = 2 Then ' X-Z Plane
            arlBaffleObject(Baffle_id).Ey = arlBaffleObject(Baffle_id).Sy
            arlBaffleObject(Baffle_id).EyUnit = arlBaffleObject(Baffle_id).SyUnit
            Me.editbaffleEndY.Text = CDbl(Me.editbafflestartY.Text)
            Me.editbaffleEndYUnit.SelectedIndex = Me.editbafflestartYUnit.SelectedIndex
        End If

        Dim xone, yone As Double
        Dim xten, yten As Double

        ' The drawn outline uses X and Z only, so Y has no effect on the shape on the surface.
        xone = arlBaffleObject(Baffle_id).Sx
        xten = arlBaffleObject(Baffle_id).Ex

        yone = arlBaffleObject(Baffle_id).Sz
        yten = arlBaffleObject(Baffle_id).Ez


        ' The units come from the form's combos rather than the object; the earlier syncing of the
        ' end combos keeps them in step for the collapsed axis.
        xone = returntofeetindex(xone, editbafflestartXUnit.SelectedIndex)

        xten = returntofeetindex(xten, editbaffleEndXUnit.SelectedIndex)

        yone = returntofeetindex(yone, editbafflestartZUnit.SelectedIndex)
        yten = returntofeetindex(yten, editbaffleEndZUnit.SelectedIndex)
        ' Mapping: change to required scale
        xone = xone * convertGraphLength
        xten = xten * convertGraphLength
        yone = yone * convertGraphLength
        yten = yten * convertGraphLength

        ' The old shapes are removed before new ones are made, so the baffle is not drawn twice on
        ' the surface.
        DesignSurface1.DeleteObject(arlBaffleObject(Baffle_id).baffleGraphicObject)
        DesignSurface1.DeleteObject(arlBaffleObject(Baffle_id).bafflerecObject)


        ' The lines after this call take gObject and sobject as the shapes it made.
        createBaffleObject(xone, yone, xten, yten, arlBaffleObject(Baffle_id).color, arlBaffleObject(Baffle_id).name)

        ' Count stores the array index on each shape, so a selected shape can be traced back to
        ' its arlBaffleObject entry; editcableUpdate reads Count the same way for cables.
        gObject.Count = Baffle_id
        sobject.Count = Baffle_id

        arlBaffleObject(Baffle_id).baffleGraphicObject = gObject
        arlBaffleObject(Baffle_id).bafflerecObject = sobject
        arlBaffleObject(Baffle_id).flag = True
        ' Assigning selected object to the global variable 
        DesignSurface1.SelectedObject = arlBaffleObject(Baffle_id).bafflerecObject
    End Sub

    ''' <summary>
    ''' Fills the cable edit panel from the cable whose index is the selected shape's Count. A shape
    ''' must be selected, because with no selection the read of Count fails.
    ''' </summary>
    Sub editcableUpdate()
        Dim i As Integer
        Dim i_orig As GraphicObject

        ' The name list is rebuilt on each call. Only entries from 0 to cable_count - 1 with both
        ' flag and visibility True are listed, so a hidden cable is left out of the list even
        ' though the selected one is still loaded below.
        editsubobjInput.Items.Clear()
        For i = 0 To cable_count - 1
            If cableObject(i).flag = True Then
                If cableObject(i).visibility = True Then ' Load into combo box only if visibility is true
                    Me.editsubobjInput.Items.Add(cableObject(i).name)
                End If
            End If
        Next

        i = Me.DesignSurface1.SelectedObject.Count
        Cable_id = i
        ' The selection is saved and cleared while the controls are filled, then put back at the
        ' end, so the surface keeps the same selected shape after the call.
        i_orig = Me.DesignSurface1.SelectedObject ' Saving original selected object
        Me.DesignSurface1.SelectedObject = Nothing
        Me.editsubobjInput.SelectedItem = cableObject(i).name ' editsubobjInput object init with selected id
        Me.editCableName.Text = cableObject(i).name
        Me.dummyCableName.Text = cableObject(i).name

        Me.editCableXUnit.SelectedIndex = cableObject(i).xunit
        Me.editCableZUnit.SelectedIndex = cableObject(i).zunit
        Me.editCableLenunit.SelectedIndex = cableObject(i).lenunit
        Me.editCableWidunit.SelectedIndex = cableObject(i).widunit

        ' Values are shown rounded, four decimals for positions and sizes and three for the
        ' opening, so 2.123456 shows as 2.1235; the stored values are not changed.
        Me.editCableXDist.Text = Math.Round(cableObject(i).x, 4)
        Me.editCableZDist.Text = Math.Round(cableObject(i).z, 4)
        Me.editCableLen.Text = Math.Round(cableObject(i).len, 4)
        Me.editCableWid.Text = Math.Round(cableObject(i).wid, 4)
        Me.editCableOpen.Text = Math.Round(cableObject(i).open, 3)
        Me.editCableOpenunit.SelectedIndex = cableObject(i).openunit
        Me.editCableColor.BackColor = cableObject(i).clr
        Me.DesignSurface1.SelectedObject = i_orig
    End Sub

End Class
