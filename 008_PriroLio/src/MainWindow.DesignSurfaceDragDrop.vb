' Turns a palette item dropped on DesignSurface1 into a new room object: a cable cutout, vent tile
' row, grill, supplemental cooler, rack row, CRAC, block or baffle. When dis_mode1 is 0 and
' dis_mode2 is not, the user first chooses between saving as a new model and dropping nothing, and
' while panning or window zooming no object is placed. Each kind converts the point to drawing
' units and snaps it. It then calls SaveTheScratch and its own update routine, which builds the
' object at the slot equal to its counter. Finally intersect tests overlap and room fit: a pass
' commits by advancing the counter, a failure deletes the new graphics.
Imports PriroLio.GraphicObjects
Imports PriroLio.Graphic
Imports COMTool

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Events"

    ''''''DRAG AND DROP COMPONENTS TO THE ROOM ''''''


    Private Sub designsurface1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DesignSurface1.DragDrop
        ' k drives the name checks. i, j, j1 and the branch-local j2 carry the new graphic's X, Y,
        ' Width and Height into the temporary rectangle that becomes the overlap region. They are
        ' shared by every branch, so each branch assigns them before reading them.
        Dim k As Integer
        Dim i, j, j1 As Double
        ' sg is only used by the cable branch, where it holds the rectangle built from the new
        ' cable's bounds.
        Dim sg As PriroLio.GraphicObjects.GraphicObject
        ' The save-as prompt applies only while dis_mode1 is 0 and dis_mode2 is non-zero. In every
        ' other mode the drop goes straight to the placement section.
        If dis_mode1 = 0 Then

            If dis_mode2 <> 0 Then
                ' Only OK enters the
                ' save-as path.
                Dim result As Integer = MsgBox("The model will be modified, do you want to save it as a new model?", vbOKCancel, "CoolSim")


                ' On OK the modes are set to 2 and 1 before saveAsMenu_Click runs, so that handler
                ' sees them. After it returns, execution falls through to the placement section
                ' whether or not a new file name was chosen.
                If result = MsgBoxResult.Ok Then
                    dis_mode2 = 2
                    dis_mode1 = 1


                    ' fname is captured before and after the save-as call. A different value
                    ' afterwards is how this handler tells that a new file name was chosen, since
                    ' saveAsMenu_Click returns nothing.
                    Dim tempFname As String = fname
                    DesignSurface1.SelectedObject = Nothing


                    ' SimName and SimLoc are emptied before saveAsMenu_Click and emptied again
                    ' when fname changed.
                    SimName = ""
                    SimLoc = ""

                    saveAsMenu_Click(sender, e)


                    Dim tempFname1 As String = fname

                    ' If the file name changed, both modes return to 0, so later drops skip the
                    ' prompt. If the user backed out, fname is unchanged and the modes stay at 2
                    ' and 1. A dis_mode1 of 1 also keeps later drops from prompting.
                    If Not (tempFname = tempFname1) Then
                        dis_mode2 = 0
                        dis_mode1 = 0


                        SimName = ""
                        SimLoc = ""

                    End If


                Else

                    ' Cancel path: the room becomes the selected object, only the room edit tab is
                    ' shown and editroomupdate refreshes it. dis_mode2 is set to 1 and any
                    ' leftover dummyblock preview is removed before returning. Nothing is created,
                    ' and the closing callTheUpdate is skipped.
                    DesignSurface1.SelectedObject = roomGraphicobject

                    editCrackTabControl.Visible = False
                    editblockTabControl.Visible = False
                    editbaffleTabControl.Visible = False
                    editTileTabControl.Visible = False
                    editRackTabControl.Visible = False
                    editCableTabcontrol.Visible = False
                    editSupCoolTabControl.Visible = False
                    editRoomTabControl.Visible = True
                    editroomupdate()

                    dis_mode2 = 1
                    If Not (dummyblock Is Nothing) Then
                        DesignSurface1.DeleteObject(dummyblock)
                        dummyblock = Nothing
                    End If
                    Exit Sub

                End If

            End If

        End If

        ' While panning or window zooming the whole placement section is skipped; only the closing
        ' callTheUpdate can still run. Each palette type below is tested with its own If rather
        ' than ElseIf, so a data object offering several of these formats would run several blocks
        ' in turn.
        If (pan = False) And (windowZoom = False) Then

            oldCopy = Nothing
            'As we are selecting using muldesign surface so deleted  the selection rectangle
            If DesignSurface1.drawingObjects.Contains(mselectrect) = True Then
                ' Both selection rectangles and the dummyblock preview are taken off the surface
                ' before any new object is built, so they do not remain in the drawing next to it.
                DesignSurface1.DeleteObject(mselectrect)
            End If
            If DesignSurface1.drawingObjects.Contains(selectRect) = True Then
                DesignSurface1.DeleteObject(selectRect)
            End If
            If Not (dummyblock Is Nothing) Then
                DesignSurface1.DeleteObject(dummyblock)
                dummyblock = Nothing
            End If

            ' Room drops are refused with a message. No room object is created and no other branch
            ' reacts to this format.
            If (e.Data.GetDataPresent(GetType(RoomVO))) Then

                MsgBox("More than one room is not allowed", vbInformation)

            End If

            If (e.Data.GetDataPresent(GetType(MainWindow.Cable))) Then
                Dim u As Double
                Dim w As Double
                ' DragEventArgs gives screen coordinates. PointToClient maps them onto the
                ' surface, and subtracting AutoScrollPosition (zero or negative when scrolled)
                ' adds back the scrolled-off distance. Dividing by Zoom removes the zoom. Example:
                ' client X 150, AutoScrollPosition.X -50 and Zoom 2 give u = (150 + 50) / 2 = 100
                ' drawing units. Every object type repeats this conversion.
                u = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).X - DesignSurface1.AutoScrollPosition.X) / (DesignSurface1.Zoom)
                w = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / (DesignSurface1.Zoom)

                ' The point is turned into room units by removing the origin and the sdx or sdz
                ' shift and dividing by convertGraphLength. It is snapped with snapToGrid_New,
                ' then scaled back with only the origin added. With Origin_x 10, sdx 0 and
                ' convertGraphLength 20, u = 130 becomes 6 before snapping. The second argument is
                ' 1 when TILE_SIZE is below 2 and 0 otherwise; the third is 0 for the x axis and 1
                ' for the other axis.
                If (TILE_SIZE < 2.0#) Then
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 1, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 1, 1) * (convertGraphLength) + Origin_y
                Else
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 0, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 0, 1) * (convertGraphLength) + Origin_y
                End If

                'Check Already existing cable name
                For k = 0 To cable_count - 1
                    ' One pass over the existing cables: if the pending name equals any of them,
                    ' it becomes Cable_ followed by cable_count + 1, and the remaining entries are
                    ' compared against that replacement. Example: with 2 cables and a pending name
                    ' equal to the first, the name becomes Cable_3.
                    If (createCableName.Text = cableObject(k).name) Then
                        createCableName.Text = "Cable_" & (cable_count + 1).ToString
                    End If
                Next


                ' SaveTheScratch runs before cableUpdate, so whatever it records precedes the new
                ' cable. Every object type below keeps this order.
                SaveTheScratch()

                ' The cable is built at index cable_count, and its graphic is then read from the
                ' form field gObject, so cableUpdate must have left the new graphic there and
                ' nothing may reassign gObject in between. The flag is set before the overlap
                ' test, so it is already set on the removal path too.
                cableUpdate(u, w)
                cableObject(cable_count).flag = True
                cableObject(cable_count).cablegraphicobject = gObject
                DesignSurface1.SelectedObject = cableObject(cable_count).cablegraphicobject

                ' The overlap test runs only when the selected object is of type CABLE. Otherwise
                ' the edit panel is hidden and cable_count is not advanced, so the next cable drop
                ' builds into the same slot.
                If ((DesignSurface1.SelectedObject IsNot Nothing) And (DesignSurface1.SelectedObject.Type = "CABLE")) Then
                    i = cableObject(cable_count).cablegraphicobject.X
                    j = cableObject(cable_count).cablegraphicobject.Y
                    j1 = cableObject(cable_count).cablegraphicobject.Width
                    Dim j2 As Double
                    j2 = cableObject(cable_count).cablegraphicobject.Height

                    ' The bounds go into a temporary rectangle and then a one-rectangle path. Pat
                    ' is reset first because the same path is reused by every type, and Reg is
                    ' rebuilt from it. CInt rounds each bound to the nearest integer, with halves
                    ' going to even, so 10.5 becomes 10 and 11.5 becomes 12.
                    sg = New PriroLio.GraphicObjects.RectangleGraphic(i, j, j1, j2)
                    Pat.Reset()
                    Pat.AddRectangle(New Rectangle(CInt(sg.X), _
                           CInt(sg.Y), CInt(sg.Width), CInt(sg.Height)))
                    Reg = New Region(Pat)

                    ' intersect gets the region and one index slot per object kind. Only the sixth
                    ' slot, for cables, holds the new index; the rest are -1. The other calls use
                    ' slot one for CRAC, two for block, three for baffle, four for rack, five for
                    ' tile, seven for grill and eight for supplemental cooling. True leads to the
                    ' room-fit check; False commits the cable directly.
                    If (intersect(Reg, -1, -1, -1, -1, -1, (cable_count), -1, -1, create_intersect) = True) Then
                        ' out_room is not set in this handler and is read right after intersect.
                        ' The cable is kept only if out_room is True and its width and height do
                        ' not exceed the room graphic's. Failing either sends it to the removal
                        ' branch.
                        If (out_room = True) And (cableObject(cable_count).cablegraphicobject.Width <= roomGraphicobject.Width) And (cableObject(cable_count).cablegraphicobject.Height <= roomGraphicobject.Height) Then
                            editPanel.Visible = True
                            editCrackTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editRoomTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editCableTabcontrol.Visible = True
                            editCableTabcontrol.SelectedIndex = 0
                            editobjTypeInput.SelectedItem = "CABLE CUTOUT"

                            ' Advancing cable_count is what commits the new cable; until then it
                            ' sits in the slot at the old count. The name box is rebuilt from the
                            ' new count, so a count of 3 gives Cable_3. placeInRoom runs only on
                            ' this path, not when intersect returned False.
                            cable_count = cable_count + 1
                            createCableName.Text = "Cable_" & cable_count.ToString
                            editcableUpdate()
                            placeInRoom()

                        Else
                            ' Removal deletes the cable graphic, selects the room and shows the
                            ' room tab. cable_count is left as it was, so the next cable
                            ' overwrites this slot. When no cable exists, CABLE CUTOUT is taken
                            ' out of the type list.
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", vbInformation)
                            DesignSurface1.DeleteObject(cableObject(cable_count).cablegraphicobject)
                            DesignSurface1.SelectedObject = Nothing

                            editPanel.Visible = True
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editRoomTabControl.Visible = True
                            editbaffleTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            editobjTypeInput.SelectedItem = "ROOM"
                            If cable_count = 0 Then
                                editobjTypeInput.Items.Remove("CABLE CUTOUT")
                            End If
                            editroomupdate()

                        End If

                    Else
                        ' intersect returned False: the cable is committed the same way, but
                        ' placeInRoom is not called.
                        editPanel.Visible = True


                        editCrackTabControl.Visible = False
                        editSupCoolTabControl.Visible = False
                        editRoomTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editTileTabControl.Visible = False
                        editCableTabcontrol.Visible = True
                        editCableTabcontrol.SelectedIndex = 0
                        editobjTypeInput.SelectedItem = "CABLE CUTOUT"

                        cable_count = cable_count + 1
                        createCableName.Text = "Cable_" & cable_count.ToString
                        editcableUpdate()

                    End If
                Else
                    editPanel.Visible = False
                End If
            End If

            If (e.Data.GetDataPresent(GetType(MainWindow.Tile))) Then
                Dim u As Double
                Dim w As Double
                ' Tiles use the same screen-to-drawing conversion. They then clear chkAdaptiveTile
                ' and work on the copies x0 and z0 before deciding on snapping.
                u = ((DesignSurface1.PointToClient(New Point(e.X, e.Y)).X - DesignSurface1.AutoScrollPosition.X) / (DesignSurface1.Zoom))
                w = ((DesignSurface1.PointToClient(New Point(e.X, e.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / (DesignSurface1.Zoom))
                '*****Check for invalid tiles postion****
                chkAdaptiveTile.Checked = False
                Dim x0, z0 As Double
                x0 = u
                z0 = w
                ' With DO_TILE_SNAP set, the point is moved into room units, shifted by the OFF_X
                ' or OFF_Z offset, floored, and rounded to a multiple of TILE_SIZE. The offset is
                ' then added back, so rows line up with the offset tile pattern rather than with
                ' the room origin.
                If (DO_TILE_SNAP = True) Then

                    x0 = (x0 - Origin_x - sdx) / convertGraphLength
                    z0 = (z0 - Origin_y - sdz) / convertGraphLength

                    x0 = x0 - OFF_X / convertGraphLength
                    z0 = z0 - OFF_Z / convertGraphLength

                    ' Flooring starts from the whole cell under the cursor, so 7.8 becomes 7
                    ' before rounding.
                    x0 = Math.Floor(x0)
                    z0 = Math.Floor(z0)

                    ' Below 2, TILE_SIZE is converted with returnUsingUnit in unit 3 and positions
                    ' are compared in that unit. TILE_SIZE is converted back with
                    ' returntofeetindex at the end of this branch. Between those two calls the
                    ' shared TILE_SIZE holds the converted value, so nothing in between may treat
                    ' it as the original.
                    If (TILE_SIZE < 2.0#) Then
                        TILE_SIZE = returnUsingUnit(TILE_SIZE, 3)

                        ' If the floored value, in unit 3, is not a whole multiple, it is rebuilt
                        ' from u with the origin and OFF_X removed, without sdx. It is then
                        ' rounded to the nearest multiple and converted back. With a converted
                        ' TILE_SIZE of 60: 130 Mod 60 = 10 is below 30, giving 120; 160 Mod 60 =
                        ' 40 gives 160 + 60 - 40 = 180.
                        If (returnUsingUnit(x0, 3) Mod TILE_SIZE) <> 0 Then

                            x0 = returnUsingUnit(((u - Origin_x - OFF_X) / convertGraphLength), 3)
                            If (x0 Mod TILE_SIZE) < (TILE_SIZE / 2.0#) Then
                                x0 = x0 - (x0 Mod TILE_SIZE)

                            Else
                                x0 = x0 + TILE_SIZE - (x0 Mod TILE_SIZE)
                            End If
                            x0 = returntofeetindex(x0, 3)

                        End If

                        ' The second axis repeats the same rounding from w, Origin_y and OFF_Z.
                        If (returnUsingUnit(z0, 3) Mod TILE_SIZE) <> 0 Then
                            z0 = returnUsingUnit(((w - Origin_y - OFF_Z) / convertGraphLength), 3)
                            If (z0 Mod TILE_SIZE) < (TILE_SIZE / 2.0#) Then
                                z0 = z0 - (z0 Mod TILE_SIZE)
                            Else
                                z0 = z0 + TILE_SIZE - (z0 Mod TILE_SIZE)
                            End If
                            z0 = returntofeetindex(z0, 3)

                        End If

                        TILE_SIZE = returntofeetindex(TILE_SIZE, 3)
                    Else
                        ' Whole-number tile sizes round directly in room units to the nearest
                        ' multiple, with ties going up. With TILE_SIZE 4: 5 Mod 4 = 1 is below 2,
                        ' so 5 becomes 4; 7 Mod 4 = 3, so 7 becomes 8; 6 Mod 4 = 2 is not below 2,
                        ' so 6 becomes 8.
                        If (x0 Mod TILE_SIZE) <> 0 Then
                            If (x0 Mod TILE_SIZE) < (TILE_SIZE / 2.0#) Then
                                x0 = x0 - (x0 Mod TILE_SIZE)
                            Else
                                x0 = x0 + TILE_SIZE - (x0 Mod TILE_SIZE)
                            End If

                        End If
                        If (z0 Mod TILE_SIZE) <> 0 Then
                            If (z0 Mod TILE_SIZE) < (TILE_SIZE / 2.0#) Then
                                z0 = z0 - (z0 Mod TILE_SIZE)
                            Else
                                z0 = z0 + TILE_SIZE - (z0 Mod TILE_SIZE)
                            End If

                        End If

                    End If
                    ' The offsets removed before rounding are restored, so the snapped values are
                    ' again measured from the room origin.
                    x0 = x0 + OFF_X / convertGraphLength
                    z0 = z0 + OFF_Z / convertGraphLength
                Else
                    ' Without tile snapping the position is only converted to room units;
                    ' snapToGrid_NewFromOffset below still snaps it.
                    x0 = (x0 - Origin_x - sdx) / convertGraphLength
                    z0 = (z0 - Origin_y - sdz) / convertGraphLength
                End If


                ' Converting back to drawing units adds sdx and sdz, so the subtraction in the
                ' next step gives back x0 and z0 before snapToGrid_NewFromOffset is applied.
                u = (x0 * (convertGraphLength) + Origin_x) + sdx
                w = (z0 * (convertGraphLength) + Origin_y) + sdz

                ' Tiles snap with snapToGrid_NewFromOffset instead of snapToGrid_New, using the
                ' same 1 or 0 choice on TILE_SIZE and the same 0 or 1 axis argument. The result
                ' goes back to drawing units with only the origin added.
                If (TILE_SIZE < 2.0#) Then
                    u = snapToGrid_NewFromOffset((((u - Origin_x - sdx) / convertGraphLength)), 1, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_NewFromOffset(((w - Origin_y - sdz) / convertGraphLength), 1, 1) * (convertGraphLength) + Origin_y
                Else
                    u = snapToGrid_NewFromOffset((((u - Origin_x - sdx) / convertGraphLength)), 0, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_NewFromOffset(((w - Origin_y - sdz) / convertGraphLength), 0, 1) * (convertGraphLength) + Origin_y
                End If


                ' Same one-pass name check as for cables, with the TileRow_ prefix and tile_count
                ' + 1.
                For k = 0 To tile_count - 1
                    If (tileName.Text = tileobject(k).name) Then
                        tileName.Text = "TileRow_" & (tile_count + 1).ToString
                    End If
                Next

                SaveTheScratch()

                ' tileUpdate builds the row at index tile_count. Unlike cables, its graphic is
                ' read from tileobject itself, and the selection test accepts both the TILE and
                ' TILES types.
                tileUpdate(u, w)
                tileobject(tile_count).flag = True
                DesignSurface1.SelectedObject = tileobject(tile_count).tileGraphicobject
                If ((DesignSurface1.SelectedObject IsNot Nothing) And ((DesignSurface1.SelectedObject.Type = "TILE") Or (DesignSurface1.SelectedObject.Type = "TILES"))) Then
                    i = tileobject(tile_count).tileGraphicobject.X
                    j = tileobject(tile_count).tileGraphicobject.Y
                    j1 = tileobject(tile_count).tileGraphicobject.Width
                    Dim j2 As Double
                    j2 = tileobject(tile_count).tileGraphicobject.Height
                    ' LineColor and LineWidth are set on the temporary rectangle, but only its
                    ' position and size reach the path.
                    Dim tempp As New PriroLio.GraphicObjects.RectangleGraphic(i, j, j1, j2)
                    tempp.LineColor = Color.Black
                    tempp.LineWidth = (line_width / 5.0#)

                    Pat.Reset()
                    ' The tile region is one unit narrower and shorter than the row. A row whose
                    ' far edge lies exactly on another object's edge therefore gives a region that
                    ' stops one unit short of it.
                    Pat.AddRectangle(New Rectangle(CInt(tempp.X), _
                           CInt(tempp.Y), CInt(tempp.Width - 1), CInt(tempp.Height - 1)))
                    Reg = New Region(Pat)

                    ' Only the fifth slot, for tiles, carries tile_count.
                    If (intersect(Reg, -1, -1, -1, -1, (tile_count), -1, -1, -1, create_intersect) = True) Then
                        If (out_room = True) And (tileobject(tile_count).tileGraphicobject.Width <= roomGraphicobject.Width) And (tileobject(tile_count).tileGraphicobject.Height <= roomGraphicobject.Height) Then

                            editPanel.Visible = True
                            editCrackTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editRoomTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editTileTabControl.Visible = True
                            editTileTabControl.SelectedIndex = 0
                            editobjTypeInput.SelectedItem = "VENT TILES"

                            ' Committing the row: tile_count advances and the name box gets
                            ' TileRow_ with the new count. The tile edit tab opens on its first
                            ' page, editTileUpdate fills it and placeInRoom runs.
                            tile_count = tile_count + 1
                            tileName.Text = "TileRow_" & tile_count.ToString
                            editTileUpdate()
                            placeInRoom()
                        Else
                            ' A rejected row has its lineobject2 lines, main graphic and
                            ' lineobject lines deleted from the surface in that order. tile_count
                            ' is not advanced, and VENT TILES leaves the type list if no row
                            ' exists.
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", vbInformation)

                            Dim y As Integer
                            For y = 0 To tileobject(tile_count).lineobject2.Length - 2
                                DesignSurface1.DeleteObject(tileobject(tile_count).lineobject2(y))
                            Next
                            DesignSurface1.DeleteObject(tileobject(tile_count).tileGraphicobject)
                            For y = 0 To tileobject(tile_count).lineobject.Length - 2
                                DesignSurface1.DeleteObject(tileobject(tile_count).lineobject(y))
                            Next
                            DesignSurface1.SelectedObject = Nothing

                            editPanel.Visible = True
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editRoomTabControl.Visible = True
                            editbaffleTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            editobjTypeInput.SelectedItem = "ROOM"
                            If tile_count = 0 Then
                                editobjTypeInput.Items.Remove("VENT TILES")
                            End If
                            editroomupdate()
                        End If
                    Else
                        ' intersect returned False: the row commits without placeInRoom.
                        editPanel.Visible = True

                        editCrackTabControl.Visible = False
                        editSupCoolTabControl.Visible = False
                        editRoomTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editTileTabControl.Visible = True
                        editTileTabControl.SelectedIndex = 0
                        editobjTypeInput.SelectedItem = "VENT TILES"

                        tile_count = tile_count + 1
                        tileName.Text = "TileRow_" & tile_count.ToString
                        editTileUpdate()
                    End If

                Else
                    editPanel.Visible = False
                End If
            End If
            If (e.Data.GetDataPresent(GetType(MainWindow.Gril))) Then
                Dim u As Double
                Dim w As Double
                ' Grills convert and snap the drop point exactly as cables do.
                u = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                w = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                Dim x0, z0 As Double
                x0 = u
                z0 = w

                If (TILE_SIZE < 2.0#) Then
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 1, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 1, 1) * (convertGraphLength) + Origin_y
                Else
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 0, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 0, 1) * (convertGraphLength) + Origin_y
                End If

                ' The pending grill name is held in GrillModule.name rather than in a text box. A
                ' clash turns it into GrilRow_ followed by gril_count + 1, while a committed grill
                ' resets it to Grill_ with the new count.
                For k = 0 To gril_count - 1
                    If (GrillModule.name = grilobject(k).name) Then
                        GrillModule.name = "GrilRow_" & (gril_count + 1).ToString
                    End If
                Next
                SaveTheScratch()

                ' grilUpdate builds the grill at index gril_count, and the seventh intersect slot
                ' carries that index.
                grilUpdate(u, w)
                grilobject(gril_count).flag = True
                DesignSurface1.SelectedObject = grilobject(gril_count).grilGraphicobject
                If ((DesignSurface1.SelectedObject IsNot Nothing) And ((DesignSurface1.SelectedObject.Type = "GRILL") Or (DesignSurface1.SelectedObject.Type = "GRILL"))) Then
                    i = grilobject(gril_count).grilGraphicobject.X
                    j = grilobject(gril_count).grilGraphicobject.Y
                    j1 = grilobject(gril_count).grilGraphicobject.Width
                    Dim j2 As Double
                    j2 = grilobject(gril_count).grilGraphicobject.Height
                    Dim tempp As New PriroLio.GraphicObjects.RectangleGraphic(i, j, j1, j2)
                    tempp.LineColor = Color.Black
                    tempp.LineWidth = (line_width / 5.0#)


                    Pat.Reset()
                    Pat.AddRectangle(New Rectangle(CInt(tempp.X), _
                           CInt(tempp.Y), CInt(tempp.Width - 1), CInt(tempp.Height - 1)))
                    Reg = New Region(Pat)

                    If (intersect(Reg, -1, -1, -1, -1, -1, -1, gril_count, -1, create_intersect) = True) Then

                        ' A grill that fits commits: the grill tab opens, gril_count advances,
                        ' editGrilUpdate runs and then placeInRoom runs.
                        If (out_room = True) And (grilobject(gril_count).grilGraphicobject.Width <= roomGraphicobject.Width) And (grilobject(gril_count).grilGraphicobject.Height <= roomGraphicobject.Height) Then

                            editPanel.Visible = True
                            editCrackTabControl.Visible = False
                            editRoomTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            editGrilTabcontrol.Visible = True
                            editGrilTabcontrol.SelectedIndex = 0
                            editobjTypeInput.SelectedItem = "GRILL"
                            gril_count = gril_count + 1
                            GrillModule.name = "Grill_" & gril_count.ToString
                            editGrilUpdate()
                            placeInRoom()

                        Else
                            ' A rejected grill has its lineobject2 lines, lineobject1 lines and
                            ' main graphic deleted. gril_count is unchanged, and GRILL leaves the
                            ' type list when none exist.
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", vbInformation)
                            Dim y As Integer
                            For y = 0 To grilobject(gril_count).lineobject2.Length - 1
                                DesignSurface1.DeleteObject(grilobject(gril_count).lineobject2(y))
                            Next
                            For y = 0 To grilobject(gril_count).lineobject1.Length - 1
                                DesignSurface1.DeleteObject(grilobject(gril_count).lineobject1(y))
                            Next
                            DesignSurface1.DeleteObject(grilobject(gril_count).grilGraphicobject)

                            DesignSurface1.SelectedObject = Nothing

                            editPanel.Visible = True
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editRoomTabControl.Visible = True
                            editbaffleTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editGrilTabcontrol.Visible = False
                            editCableTabcontrol.Visible = False
                            editobjTypeInput.SelectedItem = "ROOM"
                            If gril_count = 0 Then
                                editobjTypeInput.Items.Remove("GRILL")
                            End If
                            editroomupdate()

                        End If

                    Else

                        ' intersect returned False: the grill commits without placeInRoom.
                        editPanel.Visible = True

                        editCrackTabControl.Visible = False
                        editRoomTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editSupCoolTabControl.Visible = False
                        editGrilTabcontrol.Visible = True
                        editGrilTabcontrol.SelectedIndex = 0
                        editobjTypeInput.SelectedItem = "GRILL"
                        gril_count = gril_count + 1
                        GrillModule.name = "Grill_" & gril_count.ToString
                        editGrilUpdate()
                    End If
                Else
                    editPanel.Visible = False
                End If
            End If
            If (e.Data.GetDataPresent(GetType(MainWindow.SupCool))) Then

                Dim u As Double
                Dim w As Double
                ' Supplemental coolers convert and snap like cables. They skip the name check;
                ' after each commit the name box is rewritten as Sup_Cool_ with the new count.
                u = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                w = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom

                If (TILE_SIZE < 2.0#) Then
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 1, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 1, 1) * (convertGraphLength) + Origin_y
                Else
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 0, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 0, 1) * (convertGraphLength) + Origin_y
                End If

                'For make by make we dont need name check for supcool

                SaveTheScratch()

                ' SupCoolUpdate builds the cooler at index SupCool_count. It is recognised by the
                ' lowercase type supcool and goes in the eighth intersect slot.
                SupCoolUpdate(u, w)

                SupCoolobject(SupCool_count).flag = True
                DesignSurface1.SelectedObject = SupCoolobject(SupCool_count).SupCoolGraphicobject
                If ((DesignSurface1.SelectedObject IsNot Nothing) And (DesignSurface1.SelectedObject.Type = "supcool")) Then
                    i = SupCoolobject(SupCool_count).SupCoolGraphicobject.X
                    j = SupCoolobject(SupCool_count).SupCoolGraphicobject.Y
                    j1 = SupCoolobject(SupCool_count).SupCoolGraphicobject.Width
                    Dim j2 As Double
                    j2 = SupCoolobject(SupCool_count).SupCoolGraphicobject.Height
                    Dim tempp As New PriroLio.GraphicObjects.RectangleGraphic(i, j, j1, j2)
                    tempp.LineColor = Color.Black
                    tempp.LineWidth = (line_width / 5.0#)

                    Pat.Reset()
                    Pat.AddRectangle(New Rectangle(CInt(tempp.X), CInt(tempp.Y), CInt(tempp.Width - 1), CInt(tempp.Height - 1)))
                    Reg = New Region(Pat)
                    If (intersect(Reg, -1, -1, -1, -1, -1, -1, -1, SupCool_count, create_intersect) = True) Then

                        If (out_room = True) And (SupCoolobject(SupCool_count).SupCoolGraphicobject.Width <= roomGraphicobject.Width) And (SupCoolobject(SupCool_count).SupCoolGraphicobject.Height <= roomGraphicobject.Height) Then
                            editPanel.Visible = True
                            editCrackTabControl.Visible = False
                            editRoomTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = True
                            editSupCoolTabControl.SelectedIndex = 0
                            editobjTypeInput.SelectedItem = "Supplemental Cooling"
                            ' After SupCool_count advances, editSupCoolUpdate runs. The make
                            ' stored at the new SupCool_count index then picks an extra step:
                            ' findtheObject for XDV or findTheObjectForXDO for XDO, each followed
                            ' by another editSupCoolUpdate. A last editSupCoolUpdate runs for
                            ' every make before placeInRoom.
                            SupCool_count = SupCool_count + 1

                            createSupName.Text = "Sup_Cool_" & SupCool_count.ToString
                            editSupCoolUpdate()
                            If SupCoolobject(SupCool_count).make = SupCoolList.XDV Then
                                findtheObject()
                                editSupCoolUpdate()
                            End If
                            If SupCoolobject(SupCool_count).make = SupCoolList.XDO Then
                                findTheObjectForXDO()
                                editSupCoolUpdate()
                            End If
                            editSupCoolUpdate()
                            placeInRoom()
                        Else

                            ' Removal deletes every graphic a cooler can own: the main shape, num
                            ' - 1 line objects, and the optional arrow, XDV stack and lnobject.
                            ' For each of num units it also deletes the stat, cross stat, cross
                            ' coil, coil and three fan graphics when present; XDO coolers also
                            ' lose their XDO lines. A graphic added to coolers elsewhere must also
                            ' be deleted here or it stays on the surface.
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", vbInformation)
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).SupCoolGraphicobject)

                            Dim y As Integer
                            For y = 0 To SupCoolobject(SupCool_count).num - 2
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).lineobject(y))
                            Next

                            If (SupCoolobject(SupCool_count).arrowobject IsNot Nothing) Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).arrowobject)
                            End If
                            If (SupCoolobject(SupCool_count).XDV.stackobject IsNot Nothing) Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).XDV.stackobject)
                            End If
                            If (SupCoolobject(SupCool_count).lnobject IsNot Nothing) Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).lnobject)
                            End If
                            For y = 0 To SupCoolobject(SupCool_count).num - 1
                                If (SupCoolobject(SupCool_count).statObject(y) IsNot Nothing) Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).statObject(y))
                                End If

                            Next
                            For y = 0 To SupCoolobject(SupCool_count).num - 1
                                If (SupCoolobject(SupCool_count).cross_statobject(y) IsNot Nothing) Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).cross_statobject(y))
                                End If
                            Next
                            For y = 0 To SupCoolobject(SupCool_count).num - 1
                                If SupCoolobject(SupCool_count).cross_coilobject(y) IsNot Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).cross_coilobject(y))
                                End If
                            Next
                            For y = 0 To SupCoolobject(SupCool_count).num - 1
                                If SupCoolobject(SupCool_count).coilObject(y) IsNot Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).coilObject(y))
                                End If
                            Next
                            For y = 0 To SupCoolobject(SupCool_count).num - 1
                                If SupCoolobject(SupCool_count).fan1object(y) IsNot Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan1object(y))
                                End If
                            Next
                            For y = 0 To SupCoolobject(SupCool_count).num - 1
                                If SupCoolobject(SupCool_count).fan2object(y) IsNot Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan2object(y))
                                End If
                            Next
                            For y = 0 To SupCoolobject(SupCool_count).num - 1
                                If SupCoolobject(SupCool_count).fan3object(y) IsNot Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan3object(y))
                                End If
                            Next
                            If (SupCoolobject(SupCool_count).make) = SupCoolList.XDO Then
                                For y = 0 To SupCoolobject(SupCool_count).XDO.lineobject.Length - 1
                                    If SupCoolobject(SupCool_count).XDO.lineobject(y) IsNot Nothing Then
                                        DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).XDO.lineobject(y))
                                    End If
                                Next

                            End If

                            DesignSurface1.SelectedObject = Nothing

                            editPanel.Visible = True
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editRoomTabControl.Visible = True
                            editbaffleTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            editobjTypeInput.SelectedItem = "ROOM"
                            ' SupCool_count stays as it was, and Supplemental Cooling leaves the
                            ' type list when no cooler exists.
                            If SupCool_count = 0 Then
                                editobjTypeInput.Items.Remove("Supplemental Cooling")
                            End If
                            editroomupdate()
                        End If
                    Else
                        ' intersect returned False: the same commit sequence runs, including the
                        ' make-specific steps, but without placeInRoom.
                        editPanel.Visible = True


                        editCrackTabControl.Visible = False
                        editRoomTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editSupCoolTabControl.Visible = True
                        editSupCoolTabControl.SelectedIndex = 0
                        editobjTypeInput.SelectedItem = "Supplemental Cooling"
                        SupCool_count = SupCool_count + 1

                        createSupName.Text = "Sup_Cool_" & SupCool_count.ToString
                        editSupCoolUpdate()
                        If SupCoolobject(SupCool_count).make = SupCoolList.XDV Then
                            findtheObject()
                            editSupCoolUpdate()
                        End If
                        If SupCoolobject(SupCool_count).make = SupCoolList.XDO Then
                            findTheObjectForXDO()
                            editSupCoolUpdate()
                        End If
                        editSupCoolUpdate()

                    End If
                Else
                    editPanel.Visible = False
                End If
            End If

            If (e.Data.GetDataPresent(GetType(MainWindow.Rack))) Then

                ' Racks check the name before converting the drop point; a clash becomes RackRow_
                ' with rack_count + 1.
                For k = 0 To rack_count - 1
                    If (rackname.Text = rackObject(k).name) Then
                        rackname.Text = "RackRow_" & (rack_count + 1).ToString
                    End If
                Next

                Dim u As Double
                Dim w As Double
                u = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                w = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                If (TILE_SIZE < 2.0#) Then
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 1, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 1, 1) * (convertGraphLength) + Origin_y
                Else
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 0, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 0, 1) * (convertGraphLength) + Origin_y
                End If


                SaveTheScratch()
                ' rackUpdate builds the row at index rack_count, and the name from rackname is
                ' then written into it explicitly.
                rackUpdate(u, w)
                rackObject(rack_count).flag = True
                rackObject(rack_count).name = rackname.Text
                Dim selg As PriroLio.GraphicObjects.GraphicObject

                ' The selection is saved and cleared while editRacktype and editRackAlign are
                ' copied from the creation inputs, then restored. Any handler those combo boxes
                ' raise therefore runs with nothing selected rather than against the new rack.
                selg = DesignSurface1.SelectedObject
                DesignSurface1.SelectedObject = Nothing
                editRacktype.SelectedIndex = Racktype.SelectedIndex
                editRackAlign.SelectedIndex = RackAlignInput.SelectedIndex
                DesignSurface1.SelectedObject = selg

                ' Both the RACK and RACKS types pass this test, and the fourth intersect slot
                ' carries rack_count.
                If ((DesignSurface1.SelectedObject IsNot Nothing) And ((DesignSurface1.SelectedObject.Type = "RACK") Or (DesignSurface1.SelectedObject.Type = "RACKS"))) Then
                    i = rackObject(rack_count).rackGraphicobject.X
                    j = rackObject(rack_count).rackGraphicobject.Y
                    j1 = rackObject(rack_count).rackGraphicobject.Width
                    Dim j2 As Double
                    j2 = rackObject(rack_count).rackGraphicobject.Height
                    Dim tempp As New PriroLio.GraphicObjects.RectangleGraphic(i, j, j1, j2)
                    tempp.LineColor = Color.Black
                    tempp.LineWidth = (line_width / 5.0#)

                    Pat.Reset()
                    ' Unlike tiles, grills and coolers, the rack region uses the full width and
                    ' height.
                    Pat.AddRectangle(New Rectangle(CInt(tempp.X), _
                           CInt(tempp.Y), CInt(tempp.Width), CInt(tempp.Height)))
                    Reg = New Region(Pat)

                    If (intersect(Reg, -1, -1, -1, rack_count, -1, -1, -1, -1, create_intersect) = True) Then

                        If (out_room = True) And (rackObject(rack_count).rackGraphicobject.Width <= roomGraphicobject.Width) And (rackObject(rack_count).rackGraphicobject.Height <= roomGraphicobject.Height) Then

                            editPanel.Visible = True
                            editCrackTabControl.Visible = False
                            editRoomTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editRackTabControl.Visible = True
                            editRackTabControl.SelectedIndex = 0
                            editTileTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editobjTypeInput.SelectedItem = "ROW OF RACK"

                            ' A fitting rack commits: rack_count advances, the name box gets
                            ' RackRow_ with the new count, editrackUpdate runs and placeInRoom
                            ' runs.
                            rack_count = rack_count + 1
                            rackname.Text = "RackRow_" & rack_count.ToString
                            editrackUpdate()
                            placeInRoom()

                        Else
                            ' A rejected rack loses num - 1 line objects, its per-unit duct and
                            ' cable graphics when those arrays exist, the main graphic, the
                            ' optional text and the direction graphic. Here editroomupdate runs
                            ' before ROW OF RACK is removed for a zero rack_count.
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", vbInformation)
                            Dim y1 As Integer
                            For y1 = 0 To rackObject(rack_count).num - 2
                                DesignSurface1.DeleteObject(rackObject(rack_count).lineObject(y1))
                            Next

                            For y1 = 0 To rackObject(rack_count).num - 1
                                If rackObject(rack_count).ductGraphicObject IsNot Nothing Then
                                    DesignSurface1.DeleteObject(rackObject(rack_count).ductGraphicObject(y1))
                                End If
                            Next
                            For y1 = 0 To rackObject(rack_count).num - 1
                                If rackObject(rack_count).cableGraphicObject IsNot Nothing Then
                                    DesignSurface1.DeleteObject(rackObject(rack_count).cableGraphicObject(y1))

                                End If
                            Next
                            DesignSurface1.DeleteObject(rackObject(rack_count).rackGraphicobject)
                            If rackObject(rack_count).textObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(rackObject(rack_count).textObject)
                            End If
                            DesignSurface1.DeleteObject(rackObject(rack_count).dirObject)

                            DesignSurface1.SelectedObject = Nothing

                            editPanel.Visible = True
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editRoomTabControl.Visible = True
                            editbaffleTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editTileTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editobjTypeInput.SelectedItem = "ROOM"
                            editroomupdate()
                            If rack_count = 0 Then
                                editobjTypeInput.Items.Remove("ROW OF RACK")
                            End If
                        End If
                    Else
                        ' intersect returned False: the rack commits, and instead of placeInRoom
                        ' its stored position is snapped again and passed to recentrackupdate.
                        editPanel.Visible = True


                        editCrackTabControl.Visible = False
                        editRoomTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editRackTabControl.Visible = True
                        editRackTabControl.SelectedIndex = 0
                        editTileTabControl.Visible = False
                        editSupCoolTabControl.Visible = False
                        editobjTypeInput.SelectedItem = "ROW OF RACK"

                        rack_count = rack_count + 1
                        rackname.Text = "RackRow_" & rack_count.ToString
                        editrackUpdate()
                        ' The point is rebuilt from the rack at Rack_id, which this handler does
                        ' not assign, and each stored value goes through returntofeetindex with
                        ' its own unit. With flowDir 0 the near corner is snapped. Otherwise the
                        ' far edge is snapped and the size taken off again: along z using width
                        ' when rackAlign is 0, along x using length otherwise. Example: zPos 3.2
                        ' and width 2 give 5.2; if snapToGrid_New returns 5, w comes from 5 - 2 =
                        ' 3.
                        If (TILE_SIZE < 2.0#) Then
                            If rackObject(Rack_id).rackAlign = 0 Then
                                If rackObject(Rack_id).flowDir = 0 Then

                                    u = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 1, 0) * (convertGraphLength) + Origin_x
                                    w = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 1, 1) * (convertGraphLength) + Origin_y

                                Else
                                    u = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 1, 0) * (convertGraphLength) + Origin_x
                                    w = (snapToGrid_New((returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit) + returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)), 1, 1) - returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)) * (convertGraphLength) + Origin_y

                                End If
                            Else
                                If rackObject(Rack_id).flowDir = 0 Then
                                    u = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 1, 0) * (convertGraphLength) + Origin_x
                                    w = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 1, 1) * (convertGraphLength) + Origin_y
                                Else
                                    u = (snapToGrid_New((returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit) + returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)), 1, 0) - returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)) * (convertGraphLength) + Origin_x
                                    w = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 1, 1) * (convertGraphLength) + Origin_y
                                End If
                            End If
                        Else
                            ' For whole-number tile sizes the same four cases run with 0 as the
                            ' second snap argument.
                            If rackObject(Rack_id).rackAlign = 0 Then
                                If rackObject(Rack_id).flowDir = 0 Then

                                    u = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 0, 0) * (convertGraphLength) + Origin_x
                                    w = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 0, 1) * (convertGraphLength) + Origin_y

                                Else
                                    u = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 0, 0) * (convertGraphLength) + Origin_x
                                    w = (snapToGrid_New((returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit) + returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)), 0, 1) - returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)) * (convertGraphLength) + Origin_y

                                End If
                            Else
                                If rackObject(Rack_id).flowDir = 0 Then
                                    u = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 0, 0) * (convertGraphLength) + Origin_x
                                    w = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 0, 1) * (convertGraphLength) + Origin_y
                                Else
                                    u = (snapToGrid_New((returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit) + returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)), 0, 0) - returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)) * (convertGraphLength) + Origin_x
                                    w = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 0, 1) * (convertGraphLength) + Origin_y

                                End If
                            End If


                        End If
                        ' recentrackupdate receives the snapped drawing point. The X and Z boxes
                        ' are then filled from xPos and zPos of the rack at Rack_id, read after
                        ' that call.
                        recentrackupdate(u, w)
                        editRackXDistInput.Text = rackObject(Rack_id).xPos
                        editRackZDistInput.Text = rackObject(Rack_id).zPos
                    End If


                Else
                    editPanel.Visible = False
                End If
                ' These resets run after every rack drop, rejected or not. The RackBuilderFlag of
                ' the rack at Rack_id is cleared, chkRackBuilder is unchecked, and the rack type
                ' list, cable-under-rack option and two group boxes are enabled again.
                rackObject(Rack_id).RackBuilderFlag = 0
                chkRackBuilder.Checked = False
                editRacktype.Enabled = True
                GroupBox11.Enabled = True
                cableUnderRack.Enabled = True
                GroupBox31.Enabled = True
            End If


            If (e.Data.GetDataPresent(GetType(MainWindow.crack))) Then


                Dim u As Double
                Dim w As Double
                u = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                w = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom

                ' CRAC drops convert and snap the point like cables before the name check.
                If (TILE_SIZE < 2.0#) Then
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 1, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 1, 1) * (convertGraphLength) + Origin_y
                Else
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 0, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 0, 1) * (convertGraphLength) + Origin_y
                End If

                'Check Already existing Crack name
                For k = 0 To crack_count - 1
                    ' Same one-pass name check with the CRAC_ prefix and crack_count + 1.
                    If (crackName.Text = crackObject(k).name) Then
                        crackName.Text = "CRAC_" & (crack_count + 1).ToString
                    End If
                Next


                cracManf.Enabled = True


                SaveTheScratch()

                crackupdate(u, w)

                ' The plenum notice appears only for the first CRAC in a raised-floor room whose
                ' objRoom.Retplenum is set. It is checked after crackupdate but before the overlap
                ' test, so it shows even if this CRAC is then rejected.
                If crack_count = 0 Then
                    If raisedFloor.Checked = True Then
                        If objRoom.Retplenum = True Then
                            MsgBox("CRAC plenum extensions are added automatically.They may " & _
                                       "be removed using the interface at left, if desired.", MsgBoxStyle.Information, "CoolSim")
                        End If
                    End If
                End If
                ' changeMyCRAC runs after crackupdate and before crackGraphicObject is read, so
                ' the overlap region uses the bounds as they stand after that call.
                changeMyCRAC()
                Dim droppedGraphic As GraphicObjects.GraphicObject
                droppedGraphic = crackObject(crack_count).crackGraphicObject

                Pat.Reset()
                Pat.AddRectangle(New Rectangle(CInt(droppedGraphic.X), _
                       CInt(droppedGraphic.Y), CInt(droppedGraphic.Width), CInt(droppedGraphic.Height)))
                Reg = New Region(Pat)

                ' The first intersect slot carries crack_count.
                If (intersect(Reg, crack_count, -1, -1, -1, -1, -1, -1, -1, create_intersect) = True) Then
                    If (out_room = True) And (crackObject(crack_count).crackGraphicObject.Width <= roomGraphicobject.Width) And (crackObject(crack_count).crackGraphicObject.Height <= roomGraphicobject.Height) Then
                        ' CRAC is added to the edit type list only when a CRAC commits, and only
                        ' if it is not already there.
                        If editobjTypeInput.Items.Contains("CRAC") = False Then
                            editobjTypeInput.Items.Add("CRAC")
                        End If


                        ' XPos and YPos come from the snapped point minus the origin, without sdx
                        ' or sdz, divided by convertGraphLength. They are then scaled by the unit
                        ' code: 0 keeps the value, 1 multiplies by 12, 2 by 0.3048, 3 by 30.48 and
                        ' 4 by 304.8, the usual factors from feet to inches, metres, centimetres
                        ' and millimetres. Example: u 130, Origin_x 10 and convertGraphLength 20
                        ' give 6, stored as 1.8288 with Xunit 2. A code outside 0 to 4 leaves the
                        ' value unscaled.
                        crackObject(crack_count).XPos = (u - Origin_x) / convertGraphLength
                        crackObject(crack_count).YPos = (w - Origin_y) / convertGraphLength
                        Select Case crackObject(crack_count).Xunit

                            Case 0
                                crackObject(crack_count).XPos = 1.0# * crackObject(crack_count).XPos

                            Case 1
                                crackObject(crack_count).XPos = 12.0# * crackObject(crack_count).XPos

                            Case 2
                                crackObject(crack_count).XPos = 0.3048 * crackObject(crack_count).XPos

                            Case 3
                                crackObject(crack_count).XPos = 30.48 * crackObject(crack_count).XPos

                            Case 4
                                crackObject(crack_count).XPos = 304.8 * crackObject(crack_count).XPos

                        End Select
                        ' YPos is scaled by Yunit with the same factors.
                        Select Case crackObject(crack_count).Yunit

                            Case 0
                                crackObject(crack_count).YPos = 1.0# * crackObject(crack_count).YPos

                            Case 1
                                crackObject(crack_count).YPos = 12.0# * crackObject(crack_count).YPos

                            Case 2
                                crackObject(crack_count).YPos = 0.3048 * crackObject(crack_count).YPos

                            Case 3
                                crackObject(crack_count).YPos = 30.48 * crackObject(crack_count).YPos

                            Case 4
                                crackObject(crack_count).YPos = 304.8 * crackObject(crack_count).YPos

                        End Select

                        ' crack_count advances before the edit tab is filled, so editCrackUpdate
                        ' runs with the counter already past the new CRAC.
                        crack_count = crack_count + 1
                        crackName.Text = "CRAC_" & crack_count.ToString

                        ' The edit tab opens only when the new CRAC is the selected object;
                        ' otherwise the panel is hidden. selected is then reset to False and
                        ' placeInRoom runs.
                        If ((DesignSurface1.SelectedObject IsNot Nothing) And (DesignSurface1.SelectedObject.Type = "CRAC")) Then

                            editPanel.Visible = True
                            editCrackTabControl.Visible = True
                            editRoomTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editobjTypeInput.SelectedItem = "CRAC"
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editCrackTabControl.SelectedIndex = 0


                            editCrackUpdate()
                        Else
                            editPanel.Visible = False
                        End If
                        selected = False


                        placeInRoom()
                    Else
                        ' A rejected CRAC is removed with DeleteSelectedObject, which deletes
                        ' whatever is selected, expected here to be the new CRAC. Its optional
                        ' stat, direction, rectangle, make text and arrow graphics are deleted one
                        ' by one. crack_count is unchanged, and CRAC leaves the list if none
                        ' exist.
                        MsgBox("Object is either out of room or intersecting with other object, hence deleting the newly created object", vbInformation)

                        DesignSurface1.DeleteSelectedObject()
                        If Not crackObject(crack_count).statObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(crack_count).statObject)
                        End If
                        If Not crackObject(crack_count).dirObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(crack_count).dirObject)
                        End If
                        If Not crackObject(crack_count).recObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(crack_count).recObject)
                        End If
                        If Not crackObject(crack_count).makeText Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(crack_count).makeText)
                        End If
                        If Not crackObject(crack_count).arrow Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(crack_count).arrow)
                        End If
                        editPanel.Visible = True
                        DesignSurface1.SelectedObject = roomGraphicobject
                        editRoomTabControl.Visible = True
                        editbaffleTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editCrackTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editTileTabControl.Visible = False
                        editSupCoolTabControl.Visible = False
                        editobjTypeInput.SelectedItem = "ROOM"
                        If crack_count = 0 Then
                            editobjTypeInput.Items.Remove("CRAC")
                        End If

                        editroomupdate()
                    End If
                Else
                    ' intersect returned False: the CRAC commits as above without placeInRoom. On
                    ' a non-raised floor, updating_obj also runs after the edit tab is filled.
                    If editobjTypeInput.Items.Contains("CRAC") = False Then
                        editobjTypeInput.Items.Add("CRAC")
                    End If


                    crackObject(crack_count).XPos = (u - Origin_x) / convertGraphLength
                    crackObject(crack_count).YPos = (w - Origin_y) / convertGraphLength
                    Select Case crackObject(crack_count).Xunit

                        Case 0
                            crackObject(crack_count).XPos = 1.0# * crackObject(crack_count).XPos

                        Case 1
                            crackObject(crack_count).XPos = 12.0# * crackObject(crack_count).XPos

                        Case 2
                            crackObject(crack_count).XPos = 0.3048 * crackObject(crack_count).XPos

                        Case 3
                            crackObject(crack_count).XPos = 30.48 * crackObject(crack_count).XPos

                        Case 4
                            crackObject(crack_count).XPos = 304.8 * crackObject(crack_count).XPos

                    End Select
                    Select Case crackObject(crack_count).Yunit

                        Case 0
                            crackObject(crack_count).YPos = 1.0# * crackObject(crack_count).YPos

                        Case 1
                            crackObject(crack_count).YPos = 12.0# * crackObject(crack_count).YPos

                        Case 2
                            crackObject(crack_count).YPos = 0.3048 * crackObject(crack_count).YPos

                        Case 3
                            crackObject(crack_count).YPos = 30.48 * crackObject(crack_count).YPos

                        Case 4
                            crackObject(crack_count).YPos = 304.8 * crackObject(crack_count).YPos

                    End Select
                    crack_count = crack_count + 1
                    crackName.Text = "CRAC_" & crack_count.ToString

                    If ((DesignSurface1.SelectedObject IsNot Nothing) And (DesignSurface1.SelectedObject.Type = "CRAC")) Then

                        editPanel.Visible = True
                        editCrackTabControl.Visible = True
                        editRoomTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editobjTypeInput.SelectedItem = "CRAC"
                        editRackTabControl.Visible = False
                        editTileTabControl.Visible = False
                        editSupCoolTabControl.Visible = False
                        editCrackTabControl.SelectedIndex = 0
                        editCrackUpdate()
                        If nonRaisedFloor.Checked = True Then
                            updating_obj()
                        End If
                    Else
                        editPanel.Visible = False
                    End If
                    selected = False

                End If
            End If


            If (e.Data.GetDataPresent(GetType(MainWindow.block))) Then
                If Not (dummyblock Is Nothing) Then
                    DesignSurface1.DeleteObject(dummyblock)
                    dummyblock = Nothing
                End If

                editBlockType.Enabled = True

                ' Same one-pass name check with the Block_ prefix and block_count + 1, run before
                ' the drop point is converted.
                For k = 0 To block_count - 1
                    If (blockName.Text = blockObject(k).name) Then
                        blockName.Text = "Block_" & (block_count + 1).ToString
                    End If
                Next

                Dim u As Double
                Dim w As Double
                u = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                w = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                If (TILE_SIZE < 2.0#) Then
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 1, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 1, 1) * (convertGraphLength) + Origin_y
                Else
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 0, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 0, 1) * (convertGraphLength) + Origin_y
                End If


                SaveTheScratch()
                ' blockUpdate builds the block at index block_count. The overlap shape follows its
                ' type: a rectangle for cub, an ellipse inside the bounds for cyl, and the
                ' graphic's own points for poly. A type matching none leaves the path empty after
                ' Reset.
                blockUpdate(u, w)
                Dim droppedGraphic As GraphicObjects.GraphicObject
                droppedGraphic = blockObject(block_count).blockgraphicobject
                Pat.Reset()
                If blockObject(block_count).type = [CType].cub Then
                    Pat.AddRectangle(New Rectangle(CInt(droppedGraphic.X), _
                      CInt(droppedGraphic.Y), CInt(droppedGraphic.Width), CInt(droppedGraphic.Height)))
                End If
                If blockObject(block_count).type = [CType].cyl Then

                    Pat.AddEllipse(New Rectangle(CInt(droppedGraphic.X), CInt(droppedGraphic.Y), CInt(droppedGraphic.Width), CInt(droppedGraphic.Height)))
                End If
                If blockObject(block_count).type = [CType].poly Then
                    Pat.AddPolygon(droppedGraphic.pts)
                End If

                Reg = New Region(Pat)

                ' The second intersect slot carries block_count. On True each shape type is
                ' checked for room fit separately. A type other than cub, cyl or poly matches no
                ' branch, so nothing is committed or removed.
                If (intersect(Reg, -1, block_count, -1, -1, -1, -1, -1, -1, create_intersect) = True) Then
                    If blockObject(block_count).type = [CType].cub Then
                        ' A fitting cube commits. block_count advances before the edit tab is
                        ' filled, and placeInRoom runs even when the tab stays hidden.
                        If (out_room = True) And (blockObject(block_count).blockgraphicobject.Width <= roomGraphicobject.Width) And (blockObject(block_count).blockgraphicobject.Height <= roomGraphicobject.Height) Then

                            block_count = block_count + 1
                            blockName.Text = "Block_" & block_count.ToString

                            If ((DesignSurface1.SelectedObject IsNot Nothing) And (DesignSurface1.SelectedObject.Type = "BLOCK")) Then

                                editPanel.Visible = True
                                editCrackTabControl.Visible = False
                                editRoomTabControl.Visible = False
                                editblockTabControl.Visible = True
                                editRackTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editTileTabControl.Visible = False
                                editSupCoolTabControl.Visible = False
                                editobjTypeInput.SelectedItem = "BLOCK"
                                editblockTabControl.SelectedIndex = 0
                                editblockupdate()
                            Else
                                editPanel.Visible = False
                            End If
                            placeInRoom()
                        Else
                            ' Rejected blocks are removed with DeleteSelectedObject, so the new
                            ' block must still be the selection here; block_count is unchanged.
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", vbInformation)
                            DesignSurface1.DeleteSelectedObject()
                            editPanel.Visible = True
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editRoomTabControl.Visible = True
                            editbaffleTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editTileTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editobjTypeInput.SelectedItem = "ROOM"
                            If block_count = 0 Then
                                editobjTypeInput.Items.Remove("BLOCK")
                            End If

                            editroomupdate()
                        End If
                    End If
                    ' Cylinders use the same width and height test against the room as cubes.
                    If blockObject(block_count).type = [CType].cyl Then
                        If (out_room = True) And (blockObject(block_count).blockgraphicobject.Width <= roomGraphicobject.Width) And (blockObject(block_count).blockgraphicobject.Height <= roomGraphicobject.Height) Then
                            block_count = block_count + 1
                            blockName.Text = "Block_" & block_count.ToString

                            If ((DesignSurface1.SelectedObject IsNot Nothing) And (DesignSurface1.SelectedObject.Type = "BLOCK")) Then

                                editPanel.Visible = True
                                editCrackTabControl.Visible = False
                                editRoomTabControl.Visible = False
                                editblockTabControl.Visible = True
                                editRackTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editTileTabControl.Visible = False
                                editSupCoolTabControl.Visible = False
                                editobjTypeInput.SelectedItem = "BLOCK"
                                editblockTabControl.SelectedIndex = 0
                                editblockupdate()
                            Else
                                editPanel.Visible = False
                            End If
                            placeInRoom()
                        Else
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", vbInformation)
                            DesignSurface1.DeleteSelectedObject()
                            editPanel.Visible = True
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editRoomTabControl.Visible = True
                            editbaffleTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editTileTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editobjTypeInput.SelectedItem = "ROOM"
                            If block_count = 0 Then
                                editobjTypeInput.Items.Remove("BLOCK")
                            End If

                            editroomupdate()

                        End If
                    End If
                    ' Polygon blocks take their extent from the selected object's points: the X
                    ' and Y values are copied out, sorted, and the spread from first to last is
                    ' used. Example: points (2,5), (8,1) and (4,9) give bw = 8 - 2 = 6 and bh = 9
                    ' - 1 = 8. This reads SelectedObject.pts, so the new polygon must be the
                    ' selection.
                    If blockObject(block_count).type = [CType].poly Then
                        Dim bw As Double
                        Dim bh As Double
                        Dim px(DesignSurface1.SelectedObject.pts.Length - 1) As PointF
                        Dim py(DesignSurface1.SelectedObject.pts.Length - 1) As Double
                        Dim pz(DesignSurface1.SelectedObject.pts.Length - 1) As Double
                        px = DesignSurface1.SelectedObject.pts
                        Dim n As Integer
                        For n = 0 To px.Length - 1
                            py(n) = px(n).X
                            pz(n) = px(n).Y
                        Next
                        Array.Sort(Of Double)(py)
                        Array.Sort(Of Double)(pz)
                        bw = py(py.Length - 1) - py(0)
                        bh = pz(pz.Length - 1) - pz(0)


                        If (out_room = True) And (bw <= roomGraphicobject.Width) And (bh <= roomGraphicobject.Height) Then

                            block_count = block_count + 1
                            blockName.Text = "Block_" & block_count.ToString

                            If ((DesignSurface1.SelectedObject IsNot Nothing) And (DesignSurface1.SelectedObject.Type = "BLOCK")) Then

                                editPanel.Visible = True
                                editCrackTabControl.Visible = False
                                editRoomTabControl.Visible = False
                                editblockTabControl.Visible = True
                                editRackTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editTileTabControl.Visible = False
                                editSupCoolTabControl.Visible = False
                                editobjTypeInput.SelectedItem = "BLOCK"
                                editblockTabControl.SelectedIndex = 0
                                editblockupdate()
                            Else
                                editPanel.Visible = False
                            End If
                            placeInRoom()
                        Else

                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", vbInformation)
                            DesignSurface1.DeleteSelectedObject()

                            editPanel.Visible = True
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editRoomTabControl.Visible = True
                            editbaffleTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editTileTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editobjTypeInput.SelectedItem = "ROOM"
                            If block_count = 0 Then
                                editobjTypeInput.Items.Remove("BLOCK")
                            End If

                            editroomupdate()

                        End If
                    End If
                Else

                    ' intersect returned False: the block commits without placeInRoom, whatever
                    ' its shape.
                    block_count = block_count + 1
                    blockName.Text = "Block_" & block_count.ToString

                    If ((DesignSurface1.SelectedObject IsNot Nothing) And (DesignSurface1.SelectedObject.Type = "BLOCK")) Then

                        editPanel.Visible = True
                        editCrackTabControl.Visible = False
                        editRoomTabControl.Visible = False
                        editblockTabControl.Visible = True
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editTileTabControl.Visible = False
                        editSupCoolTabControl.Visible = False
                        editobjTypeInput.SelectedItem = "BLOCK"
                        editblockTabControl.SelectedIndex = 0
                        editblockupdate()
                    Else
                        editPanel.Visible = False
                    End If

                End If

            End If
            If (e.Data.GetDataPresent(GetType(BaffleVO))) Then

                ' Baffle names are checked against every entry of arlBaffleObject, and a clash
                ' becomes Baffle_ with baffle_count + 1.
                For k = 0 To arlBaffleObject.Count - 1
                    If (baffleName.Text = arlBaffleObject(k).name) Then
                        baffleName.Text = "Baffle_" & (baffle_count + 1).ToString
                    End If
                Next

                Dim u As Double
                Dim w As Double
                u = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                w = (DesignSurface1.PointToClient(New Point(e.X, e.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                If (TILE_SIZE < 2.0#) Then
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 1, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 1, 1) * (convertGraphLength) + Origin_y
                Else
                    u = snapToGrid_New(((u - Origin_x - sdx) / convertGraphLength), 0, 0) * (convertGraphLength) + Origin_x
                    w = snapToGrid_New((w - Origin_y - sdz) / convertGraphLength, 0, 1) * (convertGraphLength) + Origin_y
                End If


                ' BaffleDragFlag is 1 only while the selection is cleared and the plane list is
                ' set to its first entry, so handlers fired by those two changes can tell they
                ' come from a drop. It is back to 0 before the baffle is built.
                BaffleDragFlag = 1
                DesignSurface1.SelectedObject = Nothing
                editbafflePlane.SelectedIndex = 0
                BaffleDragFlag = 0

                SaveTheScratch()


                ' baffleUpdate builds the baffle at index baffle_count, and editBaffleupdate
                ' refreshes its fields before the overlap test reads the graphic from
                ' arlBaffleObject.
                baffleUpdate(u, w)

                editBaffleupdate()

                Dim po As GraphicObjects.GraphicObject = arlBaffleObject(baffle_count).baffleGraphicObject


                Dim pox As Double = po.Width
                Dim poy As Double = po.Height
                ' A baffle can have zero width or height. Such a side is widened to 3 for the
                ' overlap region only, so a 40 by 0 baffle is tested as 40 by 3; the room-fit
                ' check still uses the real size.
                If pox = 0 Then
                    pox = 3
                End If
                If poy = 0 Then
                    poy = 3
                End If

                Pat.Reset()
                Pat.AddRectangle(New Rectangle(CInt(po.X), _
                       CInt(po.Y), CInt(pox), CInt(poy)))
                Reg = New Region(Pat)

                ' The third intersect slot carries baffle_count.
                If (intersect(Reg, -1, -1, baffle_count, -1, -1, -1, -1, -1, create_intersect) = True) Then

                    If (out_room = True) And (arlBaffleObject(baffle_count).baffleGraphicObject.Width <= roomGraphicobject.Width) And (arlBaffleObject(baffle_count).baffleGraphicObject.Height <= roomGraphicobject.Height) Then

                        ' An accepted baffle advances baffle_count only when it is the selected
                        ' BAFFLE. Otherwise the panel is hidden and the counter stays, yet
                        ' placeInRoom still runs.
                        If (DesignSurface1.SelectedObject IsNot Nothing) And (DesignSurface1.SelectedObject.Type = "BAFFLE") Then
                            editPanel.Visible = True
                            editbaffleTabControl.Visible = True
                            editRoomTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editTileTabControl.Visible = False
                            editSupCoolTabControl.Visible = False
                            editbaffleTabControl.SelectedIndex = 0
                            editobjTypeInput.SelectedItem = "BAFFLE"

                            baffle_count = baffle_count + 1
                            baffleName.Text = "Baffle_" & baffle_count.ToString
                            editBaffleupdate()
                        Else
                            editPanel.Visible = False
                        End If
                        placeInRoom()

                    Else
                        ' A rejected baffle is deleted as the selected object. baffle_count is
                        ' unchanged, and BAFFLE leaves the type list when none exist.
                        MsgBox("The object is now out of the room. Please resize it before changing its orientation", vbInformation)
                        DesignSurface1.DeleteSelectedObject()
                        editPanel.Visible = True
                        DesignSurface1.SelectedObject = roomGraphicobject
                        editRoomTabControl.Visible = True
                        editbaffleTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editCrackTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editTileTabControl.Visible = False
                        editSupCoolTabControl.Visible = False
                        editobjTypeInput.SelectedItem = "ROOM"
                        If baffle_count = 0 Then
                            editobjTypeInput.Items.Remove("BAFFLE")
                        End If
                        editroomupdate()

                    End If
                Else
                    ' intersect returned False: the baffle commits only when it is the selected
                    ' BAFFLE, without placeInRoom.
                    If (DesignSurface1.SelectedObject IsNot Nothing) And (DesignSurface1.SelectedObject.Type = "BAFFLE") Then
                        editPanel.Visible = True
                        editbaffleTabControl.Visible = True
                        editRoomTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editCrackTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editTileTabControl.Visible = False
                        editSupCoolTabControl.Visible = False
                        editbaffleTabControl.SelectedIndex = 0
                        editobjTypeInput.SelectedItem = "BAFFLE"

                        baffle_count = baffle_count + 1
                        baffleName.Text = "Baffle_" & baffle_count.ToString
                        editBaffleupdate()
                    Else
                        editPanel.Visible = False
                    End If
                End If
            End If
        End If

        ' Whenever a drop leaves something selected, callTheUpdate runs once at the end, even for
        ' drops made in pan or zoom mode. Only the cancel choice of the save prompt returns
        ' earlier and skips it.
        If DesignSurface1.SelectedObject IsNot Nothing Then
            callTheUpdate()

        End If

    End Sub

#End Region



End Class
