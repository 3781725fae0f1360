' Rebuilds the whole room drawing after a room or scale change and places every object again at
' its edited position. It clears the arrow, text, row and column label graphics. When objectid is
' 0 it rebuilds the room and grid from the room edit fields. It then walks each object collection
' (CRAC, racks, cable cutouts, grills, vent tiles, baffles, supplemental cooling, blocks); for
' each one it selects the graphic, shows its edit tab, runs its edit-update routine and passes
' surface coordinates to its recent...update routine. convertGraphLength, Origin_x/Origin_y, the
' *_id indices, SelectedObject and the edit controls act as shared working state, so the order of
' the steps matters.
Imports System
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Resources
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Point
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Timers
Imports PriroLio.GraphicObjects

Imports System.Data.DataTableReader
Imports System.Data.DataRowView

Imports System.Data.OleDb
Imports System.Drawing
Imports Welvoro.RsfLib

Partial Public Class MainWindow
    Inherits Form

    ''' <summary>
    ''' Declared without a return type and never assigns a result, so callers get Nothing and use it
    ''' only for its effects. The room branch has no Try, so a CDbl failure on a room edit field
    ''' leaves the routine and goes to the caller.
    ''' </summary>
    Public Function updateGraphics()
        Dim i As Integer
        ' savedGraphLength holds the scale from before the room is rebuilt. currentGraphLength
        ' holds the scale afterwards. Each object swaps between the two around its edit-update
        ' call.
        Dim savedGraphLength As Double
        Dim currentGraphLength As Double


        ' These four overlay graphics are removed on every call, whichever object is selected.
        DesignSurface1.DeleteObject(arrowObject1)
        DesignSurface1.DeleteObject(arrowObject2)
        DesignSurface1.DeleteObject(textObject1)
        DesignSurface1.DeleteObject(textObject2)

        Dim tempObj As GraphicObject

        ' BesidesCrac and BesidesRack serve as the x/z pair handed to every recent...update call,
        ' whatever the object type. For CRAC units they hold model distances; for the other types
        ' they hold surface coordinates.
        Dim BesidesCrac As Double, BesidesRack As Double
        Dim id As Integer
        ' Removes the row label graphics. The Contains check means an entry that is already off
        ' the surface is skipped and not deleted a second time.
        For i = 0 To (arlRowObject.Count - 2)
            tempObj = CType(arlRowObject(i), GraphicObject)
            If Not tempObj Is Nothing Then
                If DesignSurface1.drawingObjects.Contains(tempObj) Then
                    DesignSurface1.DeleteObject(tempObj)
                End If
            End If
        Next

        ' The same clean-up for the column label graphics.
        For i = 0 To (arlColObject.Count - 2)
            tempObj = CType(arlColObject(i), GraphicObject)
            If Not tempObj Is Nothing Then
                If DesignSurface1.drawingObjects.Contains(tempObj) Then
                    DesignSurface1.DeleteObject(tempObj)
                End If

            End If
        Next
        ' The scale is captured before CreateobjRoom/CreateGrid run. The per-object loops below
        ' then read edit fields at this old scale.
        savedGraphLength = convertGraphLength


        ' Only a selected object with objectid 0 rebuilds the room. Ids 1 to 10, any other id, or
        ' no selection fall through to the object loops with the room left as it is.
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            id = objectid
            Select Case id
                Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10

                Case 0
                    Dim Temp As GraphicObject
                    ' Grid entries with an empty Name are kept. The others are deleted only if
                    ' their own Container still holds them.
                    For i = 0 To (arlGridObject1.Count - 2)
                        If Not (arlGridObject1.Item(i) Is Nothing) Then
                            Temp = CType(arlGridObject1(i), GraphicObject)
                            If Temp.Name <> "" Then
                                If (Temp.Container.Contains(Temp)) Then
                                    DesignSurface1.DeleteObject(Temp)
                                End If
                            End If
                        End If
                    Next

                    ' The grid, column and row counters restart at zero before CreateGrid fills
                    ' them again.
                    gridObjectCount = 0
                    colObjectCount = 0
                    rowObjectCount = 0

                    ' Copies the room edit panel into objRoom. CDbl throws if any numeric text box
                    ' holds text that is not a number.
                    objRoom.RoomName = editroomName.Text
                    objRoom.RoomLayout = gridLayout.SelectedIndex
                    objRoom.RoomLength = CDbl(editroomlen.Text)
                    objRoom.RoomWidth = CDbl(editroomWid.Text)
                    objRoom.RoomHeight = CDbl(editroomHgh.Text)
                    objRoom.PlenumHeight = CDbl(editroompt.Text)
                    objRoom.RoomLUnit = CStr(editroomlenUnit.SelectedItem)
                    objRoom.RoomWUnit = CStr(editroomWidUnit.SelectedItem)
                    objRoom.RoomHUnit = CStr(editroomHghUnit.SelectedItem)
                    objRoom.RoomPUnit = CStr(editroomptUnit.SelectedItem)
                    objRoom.Roomcolor = editRoomColor.BackColor
                    ' CheckState converts to Boolean by its enum value: Unchecked gives False, and
                    ' both Checked and Indeterminate give True.
                    objRoom.IsroomFill = CType(editRoomFill.CheckState, Boolean)
                    objRoom.IsroomVisibility = CType(editRoomVisible.CheckState, Boolean)
                    objRoom.RaisedFloor = raisedFloor.Checked
                    objRoom.Retplenum = celReturn.Checked
                    objRoom.RetPlenumhtinput = CDbl(returnPlenht.Text)
                    objRoom.RetPlenumhtunit = returnPlenhtunit.SelectedIndex
                    ' RoomLength and RoomWidth were first stored as typed. They are now replaced
                    ' by their returntofeetindex conversions, so these two fields end up in
                    ' converted form.
                    objRoom.RoomLength = returntofeetindex(objRoom.RoomLength, editroomlenUnit.SelectedIndex)
                    objRoom.RoomWidth = returntofeetindex(objRoom.RoomWidth, editroomWidUnit.SelectedIndex)
                    objRoom.Tileoffsetxunit = tileoffsetxunit.SelectedIndex

                    objRoom.Tileoffsetx = CDbl(tileoffsetx.Text)
                    objRoom.Tileoffsetzunit = tileoffsetzunit.SelectedIndex
                    objRoom.Tileoffsetz = CDbl(tileoffsetz.Text)

                    ' The selected room graphic is deleted before CreateobjRoom draws its
                    ' replacement.
                    DesignSurface1.DeleteSelectedObject()

                    ' Length and width are snapped in their converted form. Height is converted by
                    ' returnToFeet before it is snapped, then converted back to the unit chosen in
                    ' editroomHghUnit. So RoomHeight stays in the user's unit while length and
                    ' width do not.
                    objRoom.RoomLength = snapTheRoom(objRoom.RoomLength, 0)
                    objRoom.RoomWidth = snapTheRoom(objRoom.RoomWidth, 1)
                    objRoom.RoomHeight = snapTheRoom(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit), 2)
                    objRoom.RoomHeight = returnUsingUnit(objRoom.RoomHeight, editroomHghUnit.SelectedIndex)

                    Dim header As String
                    ' With the ceiling return on, the header text passed to CreateobjRoom marks
                    ' the room as a ceiling plenum return.
                    If objRoom.Retplenum Then
                        header = "(Ceiling Plenum Return)"
                    Else : header = ""
                    End If
                    ' Every space in the room name becomes an underscore before the name is used
                    ' for the room graphic and for the sub-object list at the end.
                    objRoom.RoomName = objRoom.RoomName.Replace(" ", "_")
                    CreateobjRoom(objRoom.RoomLength, objRoom.RoomWidth, objRoom.Roomcolor, objRoom.RoomName, header)
                    ' The room region is built from Pat only after CreateobjRoom has run, so it
                    ' picks up whatever Pat holds after that call.
                    objRoom.Reg = New Region(Pat)
                    temp1 = objRoom.RoomLUnit
                    temp2 = objRoom.RoomWUnit
                    temp3 = objRoom.RoomWUnit
                    temp4 = objRoom.RoomPUnit

                    CreateGrid(objRoom.RoomLength, objRoom.RoomWidth, Color.Green, True)
            End Select
        End If

        ' The selection is cleared so that each loop below starts from no selection.
        ' currentGraphLength now holds the scale left by any room rebuild.
        DesignSurface1.SelectedObject = Nothing
        currentGraphLength = convertGraphLength

        ' CRAC units are placed again only when either raisedFloor or nonRaisedFloor is checked.
        ' If neither is checked, none are touched.
        If raisedFloor.Checked Then
            For i = 0 To crack_count - 1
                If crackObject(i).flag Then
                    If crackObject(i).visiblility Then
                        ' The Try covers only visible, flagged units. The catch puts the current
                        ' scale back, because a failure inside editCrackUpdate would otherwise
                        ' leave the old scale in convertGraphLength for everything after it.
                        Try
                            editPanel.Visible = True
                            editCrackTabControl.Visible = True
                            editRoomTabControl.Visible = False
                            DesignSurface1.SelectedObject = crackObject(i).crackGraphicObject
                            ' The graphic Name and the stored name both go through changetheName,
                            ' so the two stay consistent.
                            crackObject(i).crackGraphicObject.Name = changetheName(crackObject(i).crackGraphicObject.Name)
                            crackObject(i).name = changetheName(crackObject(i).name)
                            editobjTypeInput.SelectedItem = "CRAC"

                            ' The swap sequence repeated for every object type: switch to the old
                            ' scale, run the edit-update so the panel reads the object at the
                            ' scale it was drawn with, then restore the new scale before computing
                            ' positions.
                            currentGraphLength = convertGraphLength
                            convertGraphLength = savedGraphLength
                            editCrackUpdate()
                            convertGraphLength = currentGraphLength
                            Crac_id = i

                            ' Turns the graphic's surface position back into a model distance at
                            ' the new scale. With X = 250, Origin_x = 50 and a scale of 20,
                            ' BesidesCrac = 10.
                            BesidesCrac = (DesignSurface1.SelectedObject.X - Origin_x) / (convertGraphLength)
                            BesidesRack = (DesignSurface1.SelectedObject.Y - Origin_y) / (convertGraphLength)

                            ' Crac_id was just set to i, so every one of these deletes targets the
                            ' same unit. Its status, direction, rectangle and make-text graphics
                            ' are removed from the surface before recentCrackUpdate runs with the
                            ' new position.
                            If Not crackObject(Crac_id).statObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If
                            If Not crackObject(i).dirObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(i).dirObject)
                            End If
                            If Not crackObject(Crac_id).recObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If
                            If Not crackObject(Crac_id).makeText Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If

                            recentCrackUpdate(BesidesCrac, BesidesRack)
                        Catch ex As Exception
                            convertGraphLength = currentGraphLength
                            MsgBox(ex.Message)
                        End Try
                    End If
                End If
            Next
        Else
            ' Same steps as the raised-floor loop. Here the Try wraps the whole iteration, so a
            ' failure on any flagged unit is reported and the loop continues.
            If (nonRaisedFloor.Checked = True) Then
                For i = 0 To crack_count - 1
                    Try
                        If crackObject(i).flag Then
                            If crackObject(i).visiblility Then
                                editPanel.Visible = True
                                editCrackTabControl.Visible = True
                                editRoomTabControl.Visible = False
                                DesignSurface1.SelectedObject = crackObject(i).crackGraphicObject
                                crackObject(i).crackGraphicObject.Name = changetheName(crackObject(i).crackGraphicObject.Name)
                                crackObject(i).name = changetheName(crackObject(i).name)
                                editobjTypeInput.SelectedItem = "CRAC"

                                currentGraphLength = convertGraphLength
                                convertGraphLength = savedGraphLength
                                editCrackUpdate()
                                convertGraphLength = currentGraphLength
                                Crac_id = i

                                BesidesCrac = (DesignSurface1.SelectedObject.X - Origin_x) / (convertGraphLength)
                                BesidesRack = (DesignSurface1.SelectedObject.Y - Origin_y) / (convertGraphLength)

                                If Not crackObject(Crac_id).statObject Is Nothing Then
                                    DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                                End If
                                If Not crackObject(i).dirObject Is Nothing Then
                                    DesignSurface1.DeleteObject(crackObject(i).dirObject)
                                End If
                                If Not crackObject(Crac_id).recObject Is Nothing Then
                                    DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                                End If
                                If Not crackObject(Crac_id).makeText Is Nothing Then
                                    DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                                End If

                                recentCrackUpdate(BesidesCrac, BesidesRack)
                            End If
                        End If
                    Catch ex1 As Exception
                        convertGraphLength = currentGraphLength
                        MsgBox(ex1.Message)
                    End Try
                Next
            End If
        End If

        ' First rack pass: after the scale swap, Rack_id is set and editrackUpdate runs a second
        ' time with the restored scale. The X/Z edit fields then give the new surface position.
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                If rackObject(i).visibility Then
                    editPanel.Visible = True
                    editRackTabControl.Visible = True
                    editRoomTabControl.Visible = False
                    DesignSurface1.SelectedObject = rackObject(i).rackGraphicobject
                    rackObject(i).rackGraphicobject.Name = changetheName(rackObject(i).rackGraphicobject.Name)
                    rackObject(i).name = changetheName(rackObject(i).name)
                    editobjTypeInput.SelectedItem = "ROW OF RACK"

                    currentGraphLength = convertGraphLength
                    convertGraphLength = savedGraphLength
                    editrackUpdate()
                    convertGraphLength = currentGraphLength
                    Rack_id = i

                    editrackUpdate()

                    ' The edit distance is converted by returntofeetindex, scaled, and offset by
                    ' the origin. A field that converts to 4, with a scale of 20 and Origin_x 50,
                    ' gives 130.
                    BesidesCrac = (returntofeetindex(CDbl(editRackXDistInput.Text), editRackXDistUnit.SelectedIndex) * (convertGraphLength)) + Origin_x
                    BesidesRack = (returntofeetindex(CDbl(editRackZDistInput.Text), editRackZDistUnit.SelectedIndex) * (convertGraphLength)) + Origin_y

                    recentrackupdate(BesidesCrac, BesidesRack)

                End If
            End If
        Next

        ' Recomputes the vertical exhaust duct length of each flagged rack that has one. It
        ' collects the names of make-0 racks whose converted length passes 59 into mystring and
        ' counts them.
        Dim temp_VEDLength As Double
        Dim counter As Integer
        Dim mystring As String
        counter = 0
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                If rackObject(i).VED Then
                    If celReturn.Checked Then
                        ' With the ceiling return on, the length is room height minus rack height,
                        ' both converted. Without it, a further 1.5 is subtracted. For example, 12
                        ' and 7 give 5 with the return and 3.5 without, stored in the rack's
                        ' VEDLengthunit.
                        rackObject(i).VEDLength = returnUsingUnit((returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)) - returntofeetindex(rackObject(i).height, rackObject(i).hunit), rackObject(i).VEDLengthunit)
                    Else
                        rackObject(i).VEDLength = returnUsingUnit((returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)) - returntofeetindex(rackObject(i).height, rackObject(i).hunit) - 1.5, rackObject(i).VEDLengthunit)
                    End If
                    ' The length is converted again through returntofeetindex into unit index 1
                    ' before it is compared with 59. Only make 0 is checked against that limit.
                    If rackObject(i).VEDLength > 0.0 Then
                        temp_VEDLength = returnUsingUnit(returntofeetindex(rackObject(i).VEDLength, rackObject(i).VEDLengthunit), 1)
                        If rackObject(i).make = 0 Then
                            If temp_VEDLength > 59.0 Then
                                mystring = mystring & rackObject(i).name & vbLf & vbCr
                                counter = counter + 1
                            End If
                        End If
                    Else
                        ' A non-positive length switches the duct off, sets the unit back to
                        ' UnitModule.ldUnit and resets type 0 for make 0. A separate message box
                        ' appears for each such rack.
                        rackObject(i).VED = False
                        rackObject(i).VEDLength = 0.0
                        rackObject(i).VEDLengthunit = UnitModule.ldUnit
                        If rackObject(i).make = 0 Then
                            rackObject(i).type = 0
                        End If
                        MsgBox("Room height is too short to place vertical exhaust duct. Please change the height of the rack or height of the room.", MsgBoxStyle.Information, "CoolSim")
                    End If
                End If
            End If
        Next


        ' Second rack pass, after the VED values above may have changed. There is no scale swap
        ' and no renaming here; it only updates and places each visible rack again.
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                If rackObject(i).visibility Then
                    editPanel.Visible = True
                    editRackTabControl.Visible = True
                    editRoomTabControl.Visible = False
                    DesignSurface1.SelectedObject = rackObject(i).rackGraphicobject
                    editobjTypeInput.SelectedItem = "ROW OF RACK"
                    Rack_id = i
                    editrackUpdate()

                    BesidesCrac = returntofeetindex(CDbl(editRackXDistInput.Text), editRackXDistUnit.SelectedIndex) * convertGraphLength + Origin_x
                    BesidesRack = returntofeetindex(CDbl(editRackZDistInput.Text), editRackZDistUnit.SelectedIndex) * convertGraphLength + Origin_y

                    recentrackupdate(BesidesCrac, BesidesRack)

                End If
            End If
        Next

        ' The summary appears only while fopenBool is False. A string that was never assigned
        ' compares equal to "" in VB, so no rack over the limit means no message. counter chooses
        ' the singular or plural wording.
        If fopenBool = False Then
            If mystring <> "" Then
                If counter > 1 Then
                    MsgBox("For the following cabinets, Vertical Exhaust Duct length exceeds standard specifications: " & vbLf & vbCr & mystring, MsgBoxStyle.Information, "CoolSim")
                Else
                    MsgBox("For the following cabinet, Vertical Exhaust Duct length exceeds standard specifications: " & vbLf & vbCr & mystring, MsgBoxStyle.Information, "CoolSim")
                End If
            End If
        End If

        'cablegraphic object
        For i = 0 To cable_count - 1
            ' Cable cutouts follow the rack pattern but have no visibility check: every flagged
            ' cutout is placed again.
            If cableObject(i).flag Then
                editPanel.Visible = True
                editCableTabcontrol.Visible = True
                editRoomTabControl.Visible = False
                DesignSurface1.SelectedObject = cableObject(i).cablegraphicobject
                cableObject(i).cablegraphicobject.Name = changetheName(cableObject(i).cablegraphicobject.Name)
                cableObject(i).name = changetheName(cableObject(i).name)
                editobjTypeInput.SelectedItem = "CABLE CUTOUT"
                currentGraphLength = convertGraphLength
                convertGraphLength = savedGraphLength
                editcableUpdate()
                convertGraphLength = currentGraphLength
                Cable_id = i
                editcableUpdate()
                BesidesCrac = returntofeetindex(CDbl(editCableXDist.Text), editCableXUnit.SelectedIndex) * convertGraphLength + Origin_x
                BesidesRack = returntofeetindex(CDbl(editCableZDist.Text), editCableZUnit.SelectedIndex) * convertGraphLength + Origin_y
                recentCableupdate(BesidesCrac, BesidesRack)
            End If
        Next


        'grilLayer
        For i = 0 To gril_count - 1
            ' Grills follow the same pattern, reading their start X/Z fields.
            If grilobject(i).flag Then
                editPanel.Visible = True
                editGrilTabcontrol.Visible = True
                editRoomTabControl.Visible = False
                DesignSurface1.SelectedObject = grilobject(i).grilGraphicobject
                grilobject(i).grilGraphicobject.Name = changetheName(grilobject(i).grilGraphicobject.Name)
                grilobject(i).name = changetheName(grilobject(i).name)
                editobjTypeInput.SelectedItem = "GRILL"
                currentGraphLength = convertGraphLength
                convertGraphLength = savedGraphLength
                editGrilUpdate()
                convertGraphLength = currentGraphLength
                Gril_id = i

                editGrilUpdate()

                BesidesCrac = returntofeetindex(CDbl(editGrilStartX.Text), editGrilStartXunit.SelectedIndex) * convertGraphLength + Origin_x
                BesidesRack = returntofeetindex(CDbl(editGrilStartZ.Text), editGrilStartZunit.SelectedIndex) * convertGraphLength + Origin_y
                recentgrilupdate(BesidesCrac, BesidesRack)

            End If
        Next


        'For tileLayer
        Dim xin As Double
        Dim zin As Double

        ' Vent tiles go through the same swap and update. Their position is then snapped to the
        ' tile grid before recenttileupdate.
        For i = 0 To tile_count - 1
            If tileobject(i).flag Then
                editPanel.Visible = True
                editTileTabControl.Visible = True
                editRoomTabControl.Visible = False
                DesignSurface1.SelectedObject = tileobject(i).tileGraphicobject
                tileobject(i).tileGraphicobject.Name = changetheName(tileobject(i).tileGraphicobject.Name)
                tileobject(i).name = changetheName(tileobject(i).name)
                editobjTypeInput.SelectedItem = "VENT TILES"
                currentGraphLength = convertGraphLength
                convertGraphLength = savedGraphLength
                editTileUpdate()
                convertGraphLength = currentGraphLength
                Tile_id = i
                editTileUpdate()
                BesidesCrac = returntofeetindex(CDbl(editTileXDistInput.Text), editTileXDistUnit.SelectedIndex) * convertGraphLength + Origin_x
                BesidesRack = returntofeetindex(CDbl(editTileZDistInput.Text), editTileZDistUnit.SelectedIndex) * convertGraphLength + Origin_y

                xin = BesidesCrac
                zin = BesidesRack

                ' Back to model distance, with the origin and the sdx/sdz shift taken out. For
                ' example, (290 - 50 - 0) / 20 = 12.
                xin = (xin - Origin_x - sdx) / convertGraphLength
                zin = (zin - Origin_y - sdz) / convertGraphLength


                ' When snapping is on, the OFF_X/OFF_Z offset is removed and the value floored. It
                ' is rounded to the nearest multiple of TILE_SIZE and the offset is added back, so
                ' tiles line up with the shifted grid.
                If DO_TILE_SNAP Then
                    xin = xin - OFF_X / convertGraphLength
                    zin = zin - OFF_Z / convertGraphLength
                    xin = Math.Floor(xin)
                    zin = Math.Floor(zin)

                    ' For TILE_SIZE below 2, the tile size and positions are rounded in unit index
                    ' 3. An unaligned axis is worked out again from the unfloored surface
                    ' position. TILE_SIZE is a shared field, so it must be converted back at the
                    ' end of this branch.
                    If (TILE_SIZE < 2) Then


                        TILE_SIZE = returnUsingUnit(TILE_SIZE, 3)
                        If (returnUsingUnit(xin, 3) Mod TILE_SIZE <> 0) Then
                            xin = returnUsingUnit(((BesidesCrac - CDbl(Origin_x)) - OFF_X) / convertGraphLength, 3)
                            If (xin Mod TILE_SIZE < TILE_SIZE / 2) Then
                                xin = xin - (xin Mod TILE_SIZE)
                            Else
                                xin = xin + (TILE_SIZE - (xin Mod TILE_SIZE))
                            End If
                            xin = returntofeetindex(xin, 3)
                        End If
                        If (returnUsingUnit(zin, 3) Mod TILE_SIZE <> 0) Then
                            zin = returnUsingUnit(((BesidesRack - CDbl(Origin_y)) - OFF_Z) / convertGraphLength, 3)
                            If (zin Mod TILE_SIZE < TILE_SIZE / 2) Then
                                zin = zin - (zin Mod TILE_SIZE)
                            Else
                                zin = zin + (TILE_SIZE - (zin Mod TILE_SIZE))
                            End If
                            zin = returntofeetindex(zin, 3)
                        End If
                        TILE_SIZE = returntofeetindex(TILE_SIZE, 3)

                    Else
                        ' Rounds to the nearest multiple; an exact half goes up. With TILE_SIZE 4,
                        ' xin 5 has remainder 1 and drops to 4, while xin 7 has remainder 3 and
                        ' rises to 8.
                        If (xin Mod TILE_SIZE <> 0) Then
                            If (xin Mod TILE_SIZE < TILE_SIZE / 2) Then
                                xin = xin - (xin Mod TILE_SIZE)
                            Else
                                xin = xin + (TILE_SIZE - (xin Mod TILE_SIZE))
                            End If
                        End If
                        If (zin Mod TILE_SIZE <> 0) Then
                            If (zin Mod TILE_SIZE < TILE_SIZE / 2) Then
                                zin = zin - (zin Mod TILE_SIZE)
                            Else
                                zin = zin + (TILE_SIZE - (zin Mod TILE_SIZE))
                            End If

                        End If
                    End If


                    xin = xin + OFF_X / convertGraphLength
                    zin = zin + OFF_Z / convertGraphLength
                End If

                ' The snapped model position is turned back into surface coordinates, with origin
                ' and sdx/sdz put back. xin 12 at scale 20 with Origin_x 50 gives 290.
                BesidesCrac = xin * convertGraphLength + Origin_x + sdx
                BesidesRack = zin * convertGraphLength + Origin_y + sdz

                recenttileupdate(BesidesCrac, BesidesRack)

            End If
        Next


        ' Baffles are placed only when they have a rectangle graphic. A flagged baffle without one
        ' loses its flag and is skipped in later passes.
        For i = 0 To arlBaffleObject.Count - 1
            If arlBaffleObject(i).flag Then
                If Not arlBaffleObject(i).bafflerecObject Is Nothing Then
                    editPanel.Visible = True
                    editbaffleTabControl.Visible = True
                    editRoomTabControl.Visible = False
                    DesignSurface1.SelectedObject = arlBaffleObject(i).bafflerecObject
                    arlBaffleObject(i).baffleGraphicObject.Name = changetheName(arlBaffleObject(i).baffleGraphicObject.Name)
                    arlBaffleObject(i).name = changetheName(arlBaffleObject(i).name)
                    editobjTypeInput.SelectedItem = "BAFFLE"
                    currentGraphLength = convertGraphLength
                    convertGraphLength = savedGraphLength
                    editBaffleupdate()
                    convertGraphLength = currentGraphLength
                    Baffle_id = i
                    ' For loc 2, an end height Ey above the room height (both converted for
                    ' comparison) is clamped to the room height in the baffle's own EyUnit. With
                    ' room 10 and Ey 12, Ey becomes 10.
                    If arlBaffleObject(i).loc = 2 Then
                        If (returntofeetindex(arlBaffleObject(i).Ey, arlBaffleObject(i).EyUnit)) > (returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)) Then
                            arlBaffleObject(i).Ey = returnUsingUnit((returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)), arlBaffleObject(i).EyUnit)
                        End If
                    End If
                    ' Runs again so the edit fields show the clamped Ey before the start position
                    ' is read from them.
                    editBaffleupdate()
                    BesidesCrac = returntofeetindex(CDbl(editbafflestartX.Text), editbafflestartXUnit.SelectedIndex) * convertGraphLength + Origin_x
                    BesidesRack = returntofeetindex(CDbl(editbafflestartZ.Text), editbafflestartZUnit.SelectedIndex) * convertGraphLength + Origin_y

                    recentBaffleUpdate(BesidesCrac, BesidesRack)
                Else
                    arlBaffleObject(i).flag = False
                End If
            End If

        Next

        ' Supplemental cooling units follow the same swap pattern. Their position comes from the
        ' edit panel that matches their make.
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag Then
                editPanel.Visible = True
                editSupCoolTabControl.Visible = True
                editRoomTabControl.Visible = False
                DesignSurface1.SelectedObject = SupCoolobject(i).SupCoolGraphicobject
                SupCoolobject(i).SupCoolGraphicobject.Name = changetheName(SupCoolobject(i).SupCoolGraphicobject.Name)
                SupCoolobject(i).name = changetheName(SupCoolobject(i).name)
                editobjTypeInput.SelectedItem = "Supplemental Cooling"
                currentGraphLength = convertGraphLength
                convertGraphLength = savedGraphLength
                editSupCoolUpdate()
                convertGraphLength = currentGraphLength
                SupCool_id = i
                editSupCoolUpdate()
                ' XDV and XDO each have their own start fields. Every other make reads the
                ' editDiff start fields.
                If SupCoolobject(i).make = SupCoolList.XDV Then
                    BesidesCrac = returntofeetindex(CDbl(editXDVStartX.Text), editXDVStartXunit.SelectedIndex) * convertGraphLength + Origin_x
                    BesidesRack = returntofeetindex(CDbl(editXDVStartZ.Text), editXDVStartZunit.SelectedIndex) * convertGraphLength + Origin_y
                ElseIf SupCoolobject(i).make = SupCoolList.XDO Then
                    BesidesCrac = returntofeetindex(CDbl(editXDOStartX.Text), editXDOStartXunit.SelectedIndex) * convertGraphLength + Origin_x
                    BesidesRack = returntofeetindex(CDbl(editXDOStartZ.Text), editXDOStartZunit.SelectedIndex) * convertGraphLength + Origin_y
                Else
                    BesidesCrac = returntofeetindex(CDbl(editDiffStartX.Text), editDiffStartXunit.SelectedIndex) * convertGraphLength + Origin_x
                    BesidesRack = returntofeetindex(CDbl(editDiffStartZ.Text), editDiffStartZunit.SelectedIndex) * convertGraphLength + Origin_y
                End If
                recentsupcoolupdate(BesidesCrac, BesidesRack)


            End If
        Next

        ' Blocks keep the old scale longer than the other types. It stays in place through
        ' editblockupdate and the height adjustments below, and is restored only before positions
        ' are computed.
        For i = 0 To block_count - 1
            ' Each block sits in its own Try, so an exception for one block does not stop
            ' the blocks after it.
            Try
                If blockObject(i).flag Then
                    If Not blockObject(i).blockgraphicobject Is Nothing Then
                        editPanel.Visible = True
                        editblockTabControl.Visible = True
                        editCrackTabControl.Visible = False
                        editRoomTabControl.Visible = False
                        DesignSurface1.SelectedObject = blockObject(i).blockgraphicobject
                        blockObject(i).blockgraphicobject.Name = changetheName(blockObject(i).blockgraphicobject.Name)
                        blockObject(i).name = changetheName(blockObject(i).name)
                        editobjTypeInput.SelectedItem = "BLOCK"
                        currentGraphLength = convertGraphLength
                        convertGraphLength = savedGraphLength
                        Block_id = i

                        editblockupdate()
                        ' loc 1 leaves the fields as they are. loc 2 stretches the block from the
                        ' floor of the plenum to the room top.
                        Select Case blockObject(Block_id).loc
                            Case 1


                            Case 2
                                If blockObject(Block_id).type = [CType].cub Then

                                    ' The Y start is set to minus the plenum height, and the
                                    ' height becomes room height plus plenum height (plus the
                                    ' return plenum height when on), in unit index 0. Room 10,
                                    ' plenum 2 and return 3 give Y -2 and height 15.
                                    editBlockYDistUnit.SelectedItem = objRoom.RoomPUnit
                                    editBlockYDistInput.Text = -(objRoom.PlenumHeight)
                                    editblockHghUnit.SelectedIndex = 0
                                    If objRoom.Retplenum Then
                                        editblockHghInput.Text = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                                    Else
                                        editblockHghInput.Text = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                    End If

                                End If
                                If blockObject(Block_id).type = [CType].cyl Then
                                    If editVertCyl.Checked Then

                                        editBlockYcentUnit.SelectedItem = objRoom.RoomPUnit
                                        editBlockYcent.Text = -(objRoom.PlenumHeight)
                                        editBlockHghCylUnit.SelectedIndex = 0
                                        If objRoom.Retplenum Then
                                            editBlockHgh.Text = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                                        Else
                                            editBlockHgh.Text = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                        End If

                                    End If
                                End If
                                If blockObject(Block_id).type = [CType].poly Then
                                    If regularPoly.Checked Then
                                        editBlockSYUnit.SelectedItem = objRoom.RoomPUnit
                                        editBlockstartY.Text = -(objRoom.PlenumHeight)
                                        editBlockHghregUnit.SelectedIndex = 0
                                        If objRoom.Retplenum Then
                                            editblockReghgh.Text = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                                        Else
                                            editblockReghgh.Text = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                                        End If
                                    End If
                                    If irregularPoly.Checked Then
                                        editBlockIrregYUnit.SelectedItem = objRoom.RoomPUnit
                                        editBlockIrregY.Text = -(objRoom.PlenumHeight)
                                        editBlockIrregHghUnit.SelectedIndex = 0
                                        If objRoom.Retplenum Then
                                            editBlockIrregHgh.Text = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                                        Else
                                            editBlockIrregHgh.Text = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                                        End If
                                    End If
                                End If
                        End Select

                        ' From here the block position uses the new scale.
                        convertGraphLength = currentGraphLength
                        If (editBlockType.SelectedIndex = 0) Then
                            ' Block fields go through CDbl with no unit conversion before scaling.
                            ' SelectedIndex 1 picks the centre fields for vertical cylinders, and
                            ' otherwise the fields of plane 0 or plane 1.
                            BesidesCrac = (CDbl(editblockXDistInput.Text)) * convertGraphLength + Origin_x
                            BesidesRack = (CDbl(editblockZDistInput.Text)) * convertGraphLength + Origin_y
                        End If
                        If (editBlockType.SelectedIndex = 1) Then
                            If editVertCyl.Checked Then
                                BesidesCrac = (CDbl(editBlockXcent.Text)) * convertGraphLength + Origin_x
                                BesidesRack = (CDbl(editBlockZcent.Text)) * convertGraphLength + Origin_y
                            Else
                                If editblockplane.SelectedIndex = 0 Then
                                    BesidesCrac = (CDbl(editcylxyplanexinput.Text)) * convertGraphLength + Origin_x
                                    BesidesRack = (CDbl(editcylxyplanezinput.Text)) * convertGraphLength + Origin_y
                                End If
                                If editblockplane.SelectedIndex = 1 Then
                                    BesidesCrac = (CDbl(editcylyzplanexinput.Text)) * convertGraphLength + Origin_x
                                    BesidesRack = (CDbl(editcylyzplanezinput.Text)) * convertGraphLength + Origin_y
                                End If
                            End If

                        End If
                        If (editBlockType.SelectedIndex = 2) Then
                            BesidesCrac = (CDbl(editblockstartX.Text)) * convertGraphLength + Origin_x
                            BesidesRack = (CDbl(editBlockstartZ.Text)) * convertGraphLength + Origin_y
                        End If
                        recentBlockupdate(BesidesCrac, BesidesRack)
                    End If
                End If

            Catch ex As Exception
                ' Puts the new scale back, because a failure between the swap and the restore
                ' would otherwise leave the old scale for the blocks that follow.
                convertGraphLength = currentGraphLength
                MsgBox(ex.Message)
            End Try
        Next
        ' Removes the temporary dummyblock graphic once all blocks are placed.
        If Not dummyblock Is Nothing Then
            DesignSurface1.DeleteObject(dummyblock)
            dummyblock = Nothing
        End If
        ' Leaves the room selected with only the room edit tab visible, undoing the tab switches
        ' made in the loops.
        DesignSurface1.SelectedObject = roomGraphicobject
        editRoomTabControl.Visible = True
        editCrackTabControl.Visible = False
        editTileTabControl.Visible = False
        editRackTabControl.Visible = False
        editbaffleTabControl.Visible = False
        editblockTabControl.Visible = False
        editCableTabcontrol.Visible = False
        editGrilTabcontrol.Visible = False
        editSupCoolTabControl.Visible = False

        'Edit subobject
        editsubobjInput.Items.Clear()
        ' The sub-object list is reduced to the room name alone.
        editsubobjInput.Items.Add(objRoom.RoomName)
        ' The selection is held aside while both combo indices are set. Any SelectedIndexChanged
        ' handler fired by those assignments therefore sees no selected object; the room graphic
        ' is selected again afterwards.
        tempObj = DesignSurface1.SelectedObject
        DesignSurface1.SelectedObject = Nothing
        editsubobjInput.SelectedIndex = 0
        editobjTypeInput.SelectedIndex = 0
        DesignSurface1.SelectedObject = tempObj
        ' Fills the room edit panel from the final state, after all objects have been placed.
        editroomupdate()


    End Function


End Class
