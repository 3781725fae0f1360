Imports Hotkeys
Imports Welvoro.CoolSim
Imports System.Drawing.Imaging
Imports Welvoro.RSFLib
Imports System.Collections.Generic
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Handles mouse movement over the design surface. The passes run in this order: undo a large
    ''' accidental jump of the selection, draw the selection rectangle, draw the zoom rectangle,
    ''' update the status text, pan, and drag the selected object. Graph coordinates are (client
    ''' point - AutoScrollPosition) / Zoom.
    ''' </summary>
    Private Sub designsurface1_mousemove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DesignSurface1.MouseMove
        ' percentX and percentZ hold the selected object's position in room units for the jump
        ' check. tempx and tempy hold the cursor's position for the status text, first in room
        ' units and then in the chosen display units. Both pairs are recomputed on every event, so
        ' nothing in them carries over between mouse moves.
        Dim percentX, percentZ, tempx, tempy As Double
        Dim crackx, cracky, SupCoolDx, SupCoolDz, mouseX, mouseY, g_mouseX, g_mouseY As Double
        Dim mfeetindex, SupCoolDxft, SupCoolDzft, clickedX, clickedY As Double
        ' These hold the room width and height in the display units of the X and Z combos. They
        ' serve only as the upper bounds when deciding whether the cursor is inside the room for
        ' the status text. The lower bounds are zero, because tempx and tempy are measured from
        ' the room corner at that point.
        Dim roomrightf, roombottomf As Double
        ' SelectedObjectIndex is a local, so it restarts at 0 on each mouse move instead of
        ' keeping the previous event's case. The mapping block in the drag pass sets it again from
        ' the selected object's Type string every time, before the Select reads it.
        Dim SelectedObjectIndex, fict_index As Integer
        Dim fict_grahicObject As GraphicObjects.GraphicObject
        Dim fict_type, fict_name As String


        ' The selection is tested with Is Nothing, so GraphicObject is a reference type and this
        ' variable holds the same object as the selection rather than a copy. The snap-back paths
        ' therefore move the very object that jumped, even after the surface's selection has been
        ' changed or cleared.
        Dim Prev_SelectedObjectCordinates As GraphicObjects.GraphicObject
        Dim Prev_SelectedObjectType, Prev_SelectedObjectName As String
        Dim ClickMovePrevX, ClickMovePrevZ As Double

        ' The jump check only applies to a selected non-room object.
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' A selected room skips the whole jump check and goes straight on to the
            ' selection-rectangle pass. Only objects placed inside the room are snapped back after
            ' a sudden jump.
            If DesignSurface1.SelectedObject.Type <> "ROOM" Then
                ' Blocks are the only type that gets a position correction before the
                ' relative-jump test. Every other non-room type goes straight to the percentage
                ' conversion.
                If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                    ' The polygon test reads blockObject(Block_id), not the selected graphic, so
                    ' Block_id must already name the selected block whenever a BLOCK is selected.
                    ' Otherwise the correction would be judged on a different block's stored type.
                    If blockObject(Block_id).type = [CType].poly Then

                        ' A polygon block is only pulled onto the room corner while the
                        ' irregular-polygon option is checked. With the option unchecked, a
                        ' polygon block at or before the origin goes straight to the jump test
                        ' with its position unchanged.
                        If irregularPoly.Checked Then

                            ' A type 2 block drawn with irregPoly checked that sits at or before
                            ' the graph origin on both axes is moved to the room corner. This
                            ' check runs before the relative-jump test, so that test sees the
                            ' corrected position.
                            If DesignSurface1.SelectedObject.X <= 0 And DesignSurface1.SelectedObject.Y <= 0 Then
                                DesignSurface1.SelectedObject.X = Origin_x
                                DesignSurface1.SelectedObject.Y = Origin_y
                            End If

                        End If


                    End If
                End If

                ' Selected object position converted from graph coordinates to room units.
                ' Origin_x and Origin_y mark the room corner and convertGraphLength is graph units
                ' per room unit.
                percentX = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                ' The surface's Y axis carries the room's Z axis, so every Z value in this handler
                ' is taken from a graphic's or the cursor's Y. For example, an object at Y =
                ' Origin_y + 60 with 20 graph units per room unit gives percentZ = 3.
                percentZ = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength

                ' Only a left-button drag can trigger the snap-back. Plain hovering with a
                ' selection, or dragging with another button, leaves the object where it is, and
                ' the two percentages are simply not used.
                If (Control.MouseButtons = Windows.Forms.MouseButtons.Left) Then
                    ' A jump of more than 10% from old_cX or old_cZ on either axis while the left
                    ' button is held counts as an unwanted move and is undone below. For example,
                    ' with old_cX = 20 and percentX = 23 the ratio is 0.15, so the object snaps
                    ' back. If old_cX is 0, any nonzero move gives Infinity and counts as a jump,
                    ' while an unchanged 0 gives NaN, which compares false.
                    If (Math.Abs((percentX - old_cX) / old_cX) > 0.1 Or Math.Abs((percentZ - old_cZ) / old_cZ) > 0.1) Then

                        ' The selection, its type and its name are captured before outputIsThere()
                        ' runs. The branch below tests whether the selection became Nothing, and
                        ' if so rebuilds it from these values.
                        Prev_SelectedObjectCordinates = DesignSurface1.SelectedObject
                        Prev_SelectedObjectType = DesignSurface1.SelectedObject.Type
                        Prev_SelectedObjectName = DesignSurface1.SelectedObject.Name

                        ' outputIsThere() decides which restore path runs. On True the object is
                        ' only restored when the selection has become Nothing in the meantime. If
                        ' the selection is still set, nothing is undone and the handler carries on
                        ' into the later passes with the jumped position.
                        If outputIsThere() Then

                            If DesignSurface1.SelectedObject Is Nothing Then
                                ' The two writes that follow go through
                                ' DesignSurface1.SelectedObject, so they depend on this call
                                ' leaving a selection in place. The captured reference, type and
                                ' name are the only data it is given for that.
                                Call selectObjectfromType(Prev_SelectedObjectCordinates, Prev_SelectedObjectType, Prev_SelectedObjectName)
                                ' This is the inverse of the percentX and percentZ formula. It
                                ' puts the object back at old_cX and old_cZ in graph coordinates
                                ' before the selection is dropped.
                                DesignSurface1.SelectedObject.X = old_cX * convertGraphLength + Origin_x
                                DesignSurface1.SelectedObject.Y = old_cZ * convertGraphLength + Origin_y
                                ' Clearing the selection ends this drag. On later moves the jump
                                ' check, the room test in the rectangle pass and every drag case
                                ' see no selection, so the restored object stays at old_cX and
                                ' old_cZ.
                                DesignSurface1.SelectedObject = Nothing
                                ' Leaving here skips the rectangle, zoom, status, pan and drag
                                ' passes for this event. None of them can act on the object
                                ' between its restore and the selection being dropped.
                                Exit Sub
                            End If
                        Else
                            ' When outputIsThere() is false, the same snap-back is applied and the
                            ' edit panel is hidden. The handler then returns, so no selection, pan
                            ' or drag work runs on this move.
                            DesignSurface1.SelectedObject = Prev_SelectedObjectCordinates
                            DesignSurface1.SelectedObject.X = old_cX * convertGraphLength + Origin_x
                            DesignSurface1.SelectedObject.Y = old_cZ * convertGraphLength + Origin_y
                            DesignSurface1.SelectedObject = Nothing
                            ' Within this handler only this branch hides editPanel. The rebuild
                            ' path in the True branch leaves the panel's visibility as it was.
                            editPanel.Visible = False
                            Exit Sub

                        End If

                    End If
                End If
            End If
        End If
        'rectangular selection

        If Not pan And Not windowZoom And Control.MouseButtons = System.Windows.Forms.MouseButtons.Left And Not Control.ModifierKeys = Keys.Shift Then
            ' The selection rectangle only grows while the room itself, or nothing, is selected.
            ' Selecting any other object turns window select off.
            If Not DesignSurface1.SelectedObject Is Nothing Then
                If DesignSurface1.SelectedObject.Type = "ROOM" Then


                    ' Cursor in graph coordinates. Subtracting AutoScrollPosition, which is
                    ' negative when scrolled, adds back the scrolled distance before dividing out
                    ' the zoom.
                    Dim posX As Integer = CInt((DesignSurface1.PointToClient(Control.MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                    ' CInt rounds the graph position to the nearest whole unit, with halves going
                    ' to the even neighbour, so the rectangle's moving corner sits on integer
                    ' graph units: 12.5 becomes 12 and 13.5 becomes 14. The anchor group_on_x and
                    ' group_on_z is used exactly as stored.
                    Dim posY As Integer = CInt((DesignSurface1.PointToClient(Control.MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)

                    ' The rectangle runs from the anchor group_on_x and group_on_z to the cursor.
                    ' Dragging up or left gives a negative width or height.
                    Dim r As New GraphicObjects.RectangleGraphic(group_on_x, group_on_z, posX - group_on_x, posY - group_on_z)

                    ' A dark red outline with no fill marks a selection drag, so it reads
                    ' differently from the half-transparent filled grey rectangle used for zoom
                    ' dragging.
                    r.LineColor = Color.DarkRed

                    r.Rotation = 360.0F
                    r.Fill = False
                    ' Dividing line_width by the current Zoom stores the width in graph units, so
                    ' line_width 2 at Zoom 4 gives 0.5. The zoom rectangle below divides by a
                    ' fixed 5 instead, so its width does not follow Zoom.
                    r.LineWidth = line_width / DesignSurface1.Zoom
                    ' i_obj is the rectangle r seen through its base type, not a new object.
                    ' Setting its Type and adding it to drawingObjects therefore puts r itself on
                    ' the surface, with the colour, fill and width set above.
                    Dim i_obj As GraphicObjects.GraphicObject = r

                    ' Only one selection rectangle is kept on the surface. The previous one is
                    ' removed before each new one is added.
                    If mselectrect IsNot Nothing Then
                        DesignSurface1.DeleteObject(mselectrect)
                        mselectrect = Nothing
                    End If

                    ' SELECT2 is the Type string that the drag pass maps to case 10. If this
                    ' rectangle becomes the selection, it is moved as the multi-selection, through
                    ' mselectobject2 and SBox.
                    i_obj.Type = "SELECT2"

                    mselectrect = i_obj
                    ' Adding straight to drawingObjects relies on DeleteObject having just taken
                    ' the previous rectangle off the surface. Without that step, each mouse move
                    ' would leave another outline behind.
                    DesignSurface1.drawingObjects.Add(i_obj)
                    ' Invalidate only queues a repaint of the surface, so the new outline appears
                    ' at the next paint rather than while this handler runs.
                    DesignSurface1.Invalidate()
                    ' Window select is only armed when the drag went right and down. Otherwise the
                    ' previous win_select value is left as it was.
                    If mselectrect.Width > 0 And mselectrect.Height > 0 Then
                        win_select = True
                    End If

                Else
                    win_select = False
                End If
            Else
                ' With nothing selected, the same rectangle is drawn as in the room case. This
                ' block and the one above must stay in step.
                Dim posX As Integer = CInt((DesignSurface1.PointToClient(Control.MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                Dim posY As Integer = CInt((DesignSurface1.PointToClient(Control.MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)

                Dim r As New GraphicObjects.RectangleGraphic(group_on_x, group_on_z, posX - group_on_x, posY - group_on_z)

                r.LineColor = Color.DarkRed

                r.Rotation = 360.0F
                r.Fill = False
                r.LineWidth = line_width / DesignSurface1.Zoom
                Dim i_obj As GraphicObjects.GraphicObject = r

                If mselectrect IsNot Nothing Then
                    DesignSurface1.DeleteObject(mselectrect)
                    mselectrect = Nothing
                End If

                i_obj.Type = "SELECT2"

                mselectrect = i_obj
                DesignSurface1.drawingObjects.Add(i_obj)
                DesignSurface1.Invalidate()
                If mselectrect.Width > 0 And mselectrect.Height > 0 Then
                    win_select = True
                End If

            End If
        Else
            ' Any other button state, an active pan or zoom, or Shift held cancels window select.
            win_select = False
        End If

        ' Zoom drag: the window select flag is cleared so that the two rectangles never both
        ' apply.
        If windowZoom And Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then

            'XXXXXXXXXXXXXXXXXX Window Select XXXXXXXXXXXXXXXXXXXX

            win_select = False

            'XXXXXXXXXXXXXXXXXX Window Zoom XXXXXXXXXXXXXXXXXXXX

            Dim posX As Integer = CInt((DesignSurface1.PointToClient(Control.MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
            ' The cursor conversion matches the selection pass, including the CInt rounding to
            ' whole graph units, so both kinds of rectangle snap to the same integer grid.
            Dim posY As Integer = CInt((DesignSurface1.PointToClient(Control.MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)

            ' The zoom rectangle has its own anchor, zoom_on_x and zoom_on_z, separate from the
            ' group-select anchor. It is built on every left-button move in zoom mode, even when
            ' the size test then discards it.
            Dim r As New GraphicObjects.RectangleGraphic(zoom_on_x, zoom_on_z, posX - zoom_on_x, posY - zoom_on_z)
            ' The zoom rectangle is only replaced when dragged right and down. Otherwise the last
            ' one stays on the surface.
            If r.Width > 0 And r.Height > 0 Then


                ' Half-transparent fill (alpha 128), so the layout stays visible beneath it.
                r.LineColor = Color.FromArgb(128, Color.DarkGray.R, Color.DarkGray.G, Color.DarkGray.B)

                r.FillColor = Color.FromArgb(128, Color.DarkGray.R, Color.DarkGray.G, Color.DarkGray.B)

                r.Fill = True
                ' This width is divided by a fixed 5 rather than by Zoom, so its stored width in
                ' graph units is the same at every zoom level. For example, line_width 5 gives 1.
                r.LineWidth = line_width / 5
                Dim i_obj As GraphicObjects.GraphicObject = r

                ' The previous zoom rectangle is deleted before the new one is added. This handler
                ' therefore keeps a single zoom rectangle on the surface, and zoomRect points at
                ' the one most recently added.
                If zoomRect IsNot Nothing Then
                    DesignSurface1.DeleteObject(zoomRect)
                    zoomRect = Nothing
                End If

                ' ZOOM is not among the Type strings the drag pass maps to a case. If this
                ' rectangle were selected, the mapping would leave SelectedObjectIndex at 0 and
                ' nothing would be dragged.
                i_obj.Type = "ZOOM"

                zoomRect = i_obj
                DesignSurface1.drawingObjects.Add(i_obj)
                DesignSurface1.Invalidate()
            End If
        End If


        mouseX = (DesignSurface1.PointToClient(Control.MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
        mouseY = (DesignSurface1.PointToClient(Control.MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom

        ' justflag is set on every event that gets this far, including plain hovering with no
        ' button held. Only the two snap-back exits return before this line and leave it
        ' untouched.
        justflag = True


        ' A zero scale would make every graph-to-room division below fail, so 1 is stored as a
        ' fallback. This changes the field for later calls as well.
        If convertGraphLength = 0 Then
            convertGraphLength = 1
        End If

        ' Without a room there is nothing to measure against. The status text, panning and
        ' dragging are all skipped.
        If roomGraphicobject Is Nothing Then


            Exit Sub



        Else
            ' Cursor in room units, rounded to one decimal before conversion to the chosen display
            ' units.
            tempx = System.Math.Round(((DesignSurface1.PointToClient(Control.MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom - Origin_x) / convertGraphLength, 1)
            ' The cursor is rounded to one decimal in room units, before any unit conversion, so
            ' the shown precision depends on the unit. For example, 12.34 room units becomes 12.3,
            ' and returnUsingUnit then scales that rounded value.
            tempy = System.Math.Round(((DesignSurface1.PointToClient(Control.MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom - Origin_y) / convertGraphLength, 1)

            ' The room size is converted the same way so that the bounds test compares values in
            ' the same unit.
            roomrightf = roomGraphicobject.Width / convertGraphLength
            ' Width and Height are sizes rather than positions, so no origin is subtracted. A room
            ' 400 graph units wide at 20 graph units per room unit gives roomrightf 20 before the
            ' unit conversion.
            roombottomf = roomGraphicobject.Height / convertGraphLength

            ' X is converted with the room-length combo and Z with the room-width combo, so each
            ' axis can be shown in a different unit. returnUsingUnit is given the combo's index,
            ' while the label code below reads the combo's item text.
            tempx = returnUsingUnit(tempx, editroomlenUnit.SelectedIndex)
            tempy = returnUsingUnit(tempy, editroomWidUnit.SelectedIndex)
            roomrightf = returnUsingUnit(roomrightf, editroomlenUnit.SelectedIndex)
            roombottomf = returnUsingUnit(roombottomf, editroomWidUnit.SelectedIndex)


            ' Coordinates are shown only while the cursor is inside the room, edges included.
            If tempx >= 0 And tempy >= 0 And tempx <= roomrightf And tempy <= roombottomf Then
                ' The selected and unselected branches build the same coordinate text. The only
                ' difference is that a selected rack or tile in individual mode shows a hint in
                ' place of the coordinates.
                If Not DesignSurface1.SelectedObject Is Nothing Then

                    ' In individual-rack mode a hint is shown instead of coordinates.
                    If DesignSurface1.SelectedObject.Type = "RACK" And editindividualRack.Checked = True Then
                        showtext.Text = "To select individual Rack, hold control key and click on the rack or select from drop down list"
                    ElseIf DesignSurface1.SelectedObject.Type = "TILE" And editindividualtile.Checked = True Then
                        showtext.Text = "To select individual Tile, hold control key and click on the rack or select from drop down list"
                    Else
                        Dim unittypex, unittypey As String
                        ' Short unit labels for the status text. An item outside these five leaves
                        ' the label Nothing, which concatenates as an empty string.
                        Select Case editroomlenUnit.SelectedItem
                            Case "feet"
                                unittypex = "ft"
                            Case "inch"
                                unittypex = "in"
                            Case "cm"
                                unittypex = "cm"
                            Case "mm"
                                unittypex = "mm"
                            Case "m"
                                unittypex = "m"
                        End Select

                        ' The Z label comes from the room-width combo, the same combo tempy was
                        ' converted with, so for each axis the label and the number refer to the
                        ' same selection.
                        Select Case editroomWidUnit.SelectedItem
                            Case "feet"
                                unittypey = "ft"
                            Case "inch"
                                unittypey = "in"
                            Case "cm"
                                unittypey = "cm"
                            Case "mm"
                                unittypey = "mm"
                            Case "m"
                                unittypey = "m"
                        End Select

                        ' When the tile layout has an offset, the shown coordinate is measured
                        ' from the tile grid rather than the room corner. Each axis is only offset
                        ' when its distance is above zero.
                        If tilelayout_xoffsetdist > 0 And tilelayout_zoffsetdist > 0 Then
                            Dim intoffset_x, intoffset_z As Double
                            intoffset_x = 0
                            intoffset_z = 0
                            ' The offset is scaled by the same expression in every branch below.
                            ' All copies must match, or the shown position will differ between
                            ' selected and unselected states.
                            intoffset_x = returntofeetindex(tilelayout_xoffsetdist, tilelayout_xoffsetunit) / convertGraphLength
                            intoffset_x = intoffset_x * 6.104
                            Math.Round(intoffset_x, 3)
                            ' The offset is converted with the same combo as tempx, so the
                            ' subtraction happens in the displayed unit rather than in room units.
                            tempx = tempx - returnUsingUnit(intoffset_x, editroomlenUnit.SelectedIndex)

                            Math.Round(tempx, 3)

                            ' The Z offset uses its own stored distance and unit,
                            ' tilelayout_zoffsetdist and tilelayout_zoffsetunit, independent of
                            ' the X ones. It is converted with the room-width combo before being
                            ' taken off tempy.
                            intoffset_z = returntofeetindex(tilelayout_zoffsetdist, tilelayout_zoffsetunit) / convertGraphLength
                            intoffset_z = intoffset_z * 6.104
                            Math.Round(intoffset_z, 3)
                            tempy = tempy - returnUsingUnit(intoffset_z, editroomWidUnit.SelectedIndex)
                            Math.Round(tempy, 3)

                            ' findtheColumn and findtheRow take feet, so the shown values are
                            ' converted back with each axis's selected unit.
                            showtext.Text = "x=" + tempx.ToString("0.000") + " " + unittypex + ", z=" + tempy.ToString("0.000") + " " + unittypey + " (Col " + _
                        findtheColumn(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + _
                        ", Row " + findtheRow(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + ")"

                        Else
                            ' Only the X offset is set in this branch, so tempx is measured from
                            ' the tile grid while tempy is still measured from the room corner.
                            If tilelayout_xoffsetdist > 0 Then
                                Dim intoffset_x As Double
                                intoffset_x = 0
                                intoffset_x = returntofeetindex(tilelayout_xoffsetdist, tilelayout_xoffsetunit) / convertGraphLength
                                intoffset_x = intoffset_x * 6.104
                                Math.Round(intoffset_x, 3)
                                tempx = tempx - returnUsingUnit(intoffset_x, editroomlenUnit.SelectedIndex)

                                Math.Round(tempx, 3)
                                ' Col and Row are looked up from the offset-adjusted values
                                ' converted back to feet, so the grid position follows the tile
                                ' offset as well as the shown coordinates.
                                showtext.Text = "x=" + tempx.ToString("0.000") + " " + unittypex + ", z=" + tempy.ToString("0.000") + " " + unittypey + " (Col " + _
                            findtheColumn(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + _
                            ", Row " + findtheRow(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + ")"
                            Else
                                ' Only the Z offset is set here. tempx stays measured from the
                                ' room corner and tempy is measured from the tile grid.
                                If tilelayout_zoffsetdist > 0 Then
                                    Dim intoffset_z As Double
                                    intoffset_z = 0
                                    intoffset_z = returntofeetindex(tilelayout_zoffsetdist, tilelayout_zoffsetunit) / convertGraphLength
                                    intoffset_z = intoffset_z * 6.104
                                    Math.Round(intoffset_z, 3)
                                    tempy = tempy - returnUsingUnit(intoffset_z, editroomWidUnit.SelectedIndex)
                                    Math.Round(tempy, 3)

                                    showtext.Text = "x=" + tempx.ToString("0.000") + " " + unittypex + ", z=" + tempy.ToString("0.000") + " " + unittypey + " (Col " + _
                                findtheColumn(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + _
                                ", Row " + findtheRow(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + ")"

                                Else
                                    ' With no offset the values print with default formatting, not
                                    ' the fixed three decimals.
                                    showtext.Text = "x=" + tempx.ToString() + " " + unittypex + ", z=" + tempy.ToString() + " " + unittypey + " (Col " + _
                                    findtheColumn(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + _
                                    ", Row " + findtheRow(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + ")"

                                End If

                            End If
                        End If

                    End If
                Else
                    ' Same status text as above for when nothing is selected. These copies must be
                    ' changed together.
                    Dim unittypex, unittypey As String
                    Select Case editroomlenUnit.SelectedItem
                        Case "feet"
                            unittypex = "ft"
                        Case "inch"
                            unittypex = "in"
                        Case "cm"
                            unittypex = "cm"
                        Case "mm"
                            unittypex = "mm"
                        Case "m"
                            unittypex = "m"
                    End Select

                    Select Case editroomWidUnit.SelectedItem
                        Case "feet"
                            unittypey = "ft"
                        Case "inch"
                            unittypey = "in"
                        Case "cm"
                            unittypey = "cm"
                        Case "mm"
                            unittypey = "mm"
                        Case "m"
                            unittypey = "m"
                    End Select


                    ' This is the same four-way choice as in the selected branch: both offsets, X
                    ' only, Z only or none, each decided by whether its distance is above zero. A
                    ' zero or negative distance counts as no offset on that axis.
                    If tilelayout_xoffsetdist > 0 And tilelayout_zoffsetdist > 0 Then
                        Dim intoffset_x, intoffset_z As Double
                        intoffset_x = 0
                        intoffset_z = 0
                        intoffset_x = returntofeetindex(tilelayout_xoffsetdist, tilelayout_xoffsetunit) / convertGraphLength
                        intoffset_x = intoffset_x * 6.104
                        Math.Round(intoffset_x, 3)
                        tempx = tempx - returnUsingUnit(intoffset_x, editroomlenUnit.SelectedIndex)

                        Math.Round(tempx, 3)

                        intoffset_z = returntofeetindex(tilelayout_zoffsetdist, tilelayout_zoffsetunit) / convertGraphLength
                        intoffset_z = intoffset_z * 6.104
                        Math.Round(intoffset_z, 3)
                        tempy = tempy - returnUsingUnit(intoffset_z, editroomWidUnit.SelectedIndex)
                        Math.Round(tempy, 3)

                        showtext.Text = "x=" + tempx.ToString("0.000") + " " + unittypex + ", z=" + tempy.ToString("0.000") + " " + unittypey + " (Col " + _
                        findtheColumn(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + _
                        ", Row " + findtheRow(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + ")"

                    Else
                        If tilelayout_xoffsetdist > 0 Then
                            Dim intoffset_x As Double
                            intoffset_x = 0
                            intoffset_x = returntofeetindex(tilelayout_xoffsetdist, tilelayout_xoffsetunit) / convertGraphLength
                            intoffset_x = intoffset_x * 6.104
                            Math.Round(intoffset_x, 3)
                            tempx = tempx - returnUsingUnit(intoffset_x, editroomlenUnit.SelectedIndex)

                            Math.Round(tempx, 3)

                            showtext.Text = "x=" + tempx.ToString("0.000") + " " + unittypex + ", z=" + tempy.ToString("0.000") + " " + unittypey + " (Col " + _
                        findtheColumn(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + _
                        ", Row " + findtheRow(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + ")"
                        Else
                            If tilelayout_zoffsetdist > 0 Then
                                Dim intoffset_z As Double
                                intoffset_z = 0
                                intoffset_z = returntofeetindex(tilelayout_zoffsetdist, tilelayout_zoffsetunit) / convertGraphLength
                                intoffset_z = intoffset_z * 6.104
                                Math.Round(intoffset_z, 3)
                                tempy = tempy - returnUsingUnit(intoffset_z, editroomWidUnit.SelectedIndex)
                                Math.Round(tempy, 3)

                                showtext.Text = "x=" + tempx.ToString("0.000") + " " + unittypex + ", z=" + tempy.ToString("0.000") + " " + unittypey + " (Col " + _
                                    findtheColumn(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + _
                                    ", Row " + findtheRow(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + ")"

                            Else
                                ' Without any offset, tempx and tempy still carry the one-decimal
                                ' rounding and unit conversion applied before the bounds test. For
                                ' example, 3.27 room units is shown as 3.3 scaled by
                                ' returnUsingUnit.
                                showtext.Text = "x=" + tempx.ToString() + " " + unittypex + ", z=" + tempy.ToString() + " " + unittypey + " (Col " + _
                                findtheColumn(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + _
                                ", Row " + findtheRow(returnToFeet(tempx, editroomlenUnit.SelectedItem), returnToFeet(tempy, editroomWidUnit.SelectedItem)) + ")"

                            End If

                        End If
                    End If

                End If
            Else

                ' Outside the room, the coordinates are cleared but the individual-rack or
                ' individual-tile hint is kept.
                If Not DesignSurface1.SelectedObject Is Nothing Then

                    If DesignSurface1.SelectedObject.Type = "RACK" And editindividualRack.Checked = True Then
                        showtext.Text = "To select individual Rack, hold control key and click on the rack or select from drop down list"
                    ElseIf DesignSurface1.SelectedObject.Type = "TILE" And editindividualtile.Checked = True Then
                        showtext.Text = "To select individual Tile, hold control key and click on the rack or select from drop down list"
                    Else
                        ' Outside the room, any other selection clears the text, so coordinates
                        ' from the last inside position are not left showing.
                        showtext.Text = ""

                    End If
                Else
                    showtext.Text = ""
                End If
            End If
        End If
        'Panning Code
        Dim diffx, diffy As Integer
        ' Panning only happens in pan mode with the left button held.
        If pan And Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then

            ' Panning only applies when zoomed in. At zoom 1 or below the view is held at the
            ' top-left.
            If DesignSurface1.Zoom > 1 Then
                ' This uses screen coordinates (Control.MousePosition) rather than graph
                ' coordinates, so the pan distance is in pixels and does not depend on zoom.
                diffx = Control.MousePosition.X - mouse_x
                ' diffx and diffy are measured from mouse_x and mouse_y, which this handler reads
                ' but never writes. During a drag they are therefore the total travel from that
                ' stored point, not the step since the last move. scr_x and scr_y are likewise
                ' only read here.
                diffy = Control.MousePosition.Y - mouse_y
                ' Reading AutoScrollPosition gives negative offsets, but setting it expects
                ' positive ones. Math.Abs makes the stored scroll start positive whichever sign it
                ' was saved with, and subtracting the screen-space mouse delta scrolls opposite to
                ' the drag.
                DesignSurface1.AutoScrollPosition = New System.Drawing.Point(Math.Abs(scr_x) - diffx, Math.Abs(scr_y) - diffy)
                ' The repaint follows the scroll change so that the surface's content is drawn at
                ' the new offset.
                DesignSurface1.Invalidate()
            Else
                ' At Zoom 1 or less, any pan move resets the scroll to the top-left and drops
                ' whatever offset was left from a deeper zoom.
                DesignSurface1.AutoScrollPosition = New System.Drawing.Point(0, 0)

            End If
        End If

        'dragging tile/rack/room codes
        Dim moveDx, moveDz As Double
        ' selX and selZ hold the cursor in graph units for the single-selection move. After any
        ' clamp they are reduced by the overshoot and become the new down_x and down_z.
        Dim selX, selZ As Double
        Dim selIndex, ptIndex As Integer
        Dim selRegion As System.Drawing.Region
        Dim selGraphic As GraphicObjects.GraphicObject
        ' mselX and mselZ play the same role for the multi-selection move, where SBox is the box
        ' that is tested and clamped.
        Dim mselX, mselZ As Double
        Dim mselIndex As Integer
        Dim mselRegion As System.Drawing.Region
        Dim mselGraphic As GraphicObjects.GraphicObject
        ' crackMoveX and crackMoveZ are in room units, unlike the rack, cooler, tile, grille and
        ' cable positions, which stay in graph coordinates.
        Dim crackMoveX, crackMoveZ As Double
        Dim crackMoveRegion As System.Drawing.Region
        Dim crackMoveGraphic As GraphicObjects.GraphicObject
        Dim unitIndex As Object
        Dim rackMoveX, rackMoveZ As Double
        Dim rackMoveRegion As System.Drawing.Region
        Dim rackMoveGraphic As GraphicObjects.GraphicObject
        Dim rackMoveW, rackMoveH As Double
        Dim rackMoveRect As GraphicObjects.RectangleGraphic
        Dim supMoveX, supMoveZ As Double
        Dim supMoveRegion As System.Drawing.Region
        Dim supMoveGraphic As GraphicObjects.GraphicObject
        Dim supMoveW, supMoveH, supStartX, supStartZ As Double
        Dim supMoveRect As GraphicObjects.RectangleGraphic
        Dim tileMoveX, tileMoveZ As Double
        Dim tileMoveRegion As System.Drawing.Region
        Dim tileMoveGraphic As GraphicObjects.GraphicObject
        Dim tileMoveW, tileMoveH, tileStartX, tileStartZ As Double
        Dim tileMoveRect As GraphicObjects.RectangleGraphic
        Dim grilMoveX, grilMoveZ As Double
        Dim grilMoveRegion As System.Drawing.Region
        Dim grilMoveGraphic As GraphicObjects.GraphicObject
        Dim grilMoveW, grilMoveH, grilStartX, grilStartZ As Double
        Dim grilMoveRect As GraphicObjects.RectangleGraphic
        Dim cableMoveX, cableMoveZ As Double
        Dim cableMoveRegion As System.Drawing.Region
        Dim cableMoveGraphic As GraphicObjects.GraphicObject
        Dim cableUnitIndex As Integer
        Dim cableMoveW, cableMoveH As Double
        Dim cableMoveRect As GraphicObjects.RectangleGraphic
        Dim blockMoveX, blockMoveZ As Double
        Dim blockMoveRegion As System.Drawing.Region
        Dim blockMoveGraphic As GraphicObjects.GraphicObject
        ' The cylinder radii are converted to feet before being scaled by convertGraphLength.
        ' vertShiftX and vertShiftZ hold the irregular polygon's shift in feet.
        Dim blockRadius, cylXYRadius, cylYZRadius, vertShiftX, vertShiftZ As Double
        Dim vertIndex, vertListIndex As Integer
        ' vertOffsetX and vertOffsetZ hold that shift converted into one vertex's own unit,
        ' recomputed on each pass of the vertex loop.
        Dim vertOffsetX, vertOffsetZ As Double

        ' Dragging is disabled while zoom or pan mode is active.
        If Not windowZoom And Not pan Then
            moveDx = down_x - (DesignSurface1.PointToClient(Control.MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
            moveDz = down_z - (DesignSurface1.PointToClient(Control.MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom

            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' Maps the selected type to a case below. Each If overwrites the previous one, so
                ' the last matching line wins. A type that matches none leaves SelectedObjectIndex
                ' at 0 and falls into the empty ROOM case, so nothing is dragged.
                If DesignSurface1.SelectedObject.Type = "ROOM" Then SelectedObjectIndex = 0
                If DesignSurface1.SelectedObject.Type = "CRAC" Then SelectedObjectIndex = 1
                ' RACKS and TILES share cases 2 and 3 with RACK and TILE, so they are also moved
                ' through the records at Rack_id and Tile_id.
                If DesignSurface1.SelectedObject.Type = "RACK" Or DesignSurface1.SelectedObject.Type = "RACKS" Then SelectedObjectIndex = 2
                If DesignSurface1.SelectedObject.Type = "TILE" Or DesignSurface1.SelectedObject.Type = "TILES" Then SelectedObjectIndex = 3
                If DesignSurface1.SelectedObject.Type = "BLOCK" Then SelectedObjectIndex = 4
                If DesignSurface1.SelectedObject.Type = "BAFFLE" Or DesignSurface1.SelectedObject.Type = "BAFFLE" Then SelectedObjectIndex = 5
                If DesignSurface1.SelectedObject.Type = "CABLE" Then SelectedObjectIndex = 6
                If DesignSurface1.SelectedObject.Type = "GRILL" Then SelectedObjectIndex = 7
                If DesignSurface1.SelectedObject.Type = "supcool" Then SelectedObjectIndex = 8
                If DesignSurface1.SelectedObject.Type = "SELECT2" Then SelectedObjectIndex = 10
                ' SELECT maps to case 9. SELECT2, the type the selection-rectangle pass gives its
                ' outline, maps to case 10.
                If DesignSurface1.SelectedObject.Type = "SELECT" Then SelectedObjectIndex = 9
            End If

            ' The selection is tested again before the Select. With no selection,
            ' SelectedObjectIndex is never read and no drag case runs.
            If Not DesignSurface1.SelectedObject Is Nothing Then
                Select Case SelectedObjectIndex
                    ' This handler does not drag a selected room. A room selection only matters to
                    ' the selection-rectangle pass.
                    Case 0

                    ' Case 9 is the single selection box. Every member of selectobject2 moves by
                    ' the cursor travel since down_x and down_z. Polygons move point by point and
                    ' other shapes move by X and Y.
                    Case 9
                        ' Every drag case checks the left button itself, so a move with a
                        ' selection but no button held changes no position, field or rollback
                        ' value.
                        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                            ' Unlike the rectangle passes, the cursor here stays a Double with no
                            ' CInt rounding, so the selection follows fractional graph positions.
                            selX = (DesignSurface1.PointToClient(Control.MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                            selZ = (DesignSurface1.PointToClient(Control.MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                            ' Each member moves by the cursor travel since the last accepted move.
                            ' With down_x 100 and selX 104, every member shifts 4 graph units
                            ' right. An empty selectobject2 moves nothing.
                            For selIndex = 0 To selectobject2.Count - 1
                                If selectobject2(selIndex).polygon Then
                                    ' For a polygon member only its points are shifted, and its X
                                    ' and Y are left as they are.
                                    For ptIndex = 0 To selectobject2(selIndex).pts.Length - 1
                                        selectobject2(selIndex).pts(ptIndex).X = selectobject2(selIndex).pts(ptIndex).X + selX - down_x
                                        selectobject2(selIndex).pts(ptIndex).Y = selectobject2(selIndex).pts(ptIndex).Y + selZ - down_z
                                    Next
                                Else
                                    selectobject2(selIndex).X = selectobject2(selIndex).X + selX - down_x
                                    selectobject2(selIndex).Y = selectobject2(selIndex).Y + selZ - down_z
                                End If
                            Next
                            ' The box tested against the room is the selected graphic itself, read
                            ' after the members have moved.
                            selGraphic = DesignSurface1.SelectedObject
                            ' Pat is a path shared by all the drag cases, so it is reset before
                            ' each use. Otherwise, shapes from an earlier event would stay in the
                            ' new region.
                            Pat.Reset()
                            ' CInt rounds each coordinate and size to a whole graph unit, with
                            ' halves going to even, so the region can differ from the graphic by
                            ' up to half a unit on each edge.
                            Pat.AddRectangle(New Rectangle(CInt(selGraphic.X), CInt(selGraphic.Y), CInt(selGraphic.Width), CInt(selGraphic.Height)))
                            selRegion = New System.Drawing.Region(Pat)
                            ' The clamping below only runs when intersect_select reports true for
                            ' the box region. Each edge is handled separately, so a box past two
                            ' edges is pulled back on both axes.
                            If intersect_select(selRegion) Then
                                ' The box crossed the left edge. Every member and the box shift
                                ' right by the overshoot. For example, with the box at Origin_x -
                                ' 4, everything moves by +4 and the box lands on Origin_x.
                                If selGraphic.X < Origin_x Then
                                    ' The member loop and the selX correction both read the box's
                                    ' old X, so the box itself is moved only after them. Moving it
                                    ' first would make the members' shift zero.
                                    For selIndex = 0 To selectobject2.Count - 1
                                        If selectobject2(selIndex).polygon Then
                                            For ptIndex = 0 To selectobject2(selIndex).pts.Length - 1
                                                selectobject2(selIndex).pts(ptIndex).X = selectobject2(selIndex).pts(ptIndex).X - DesignSurface1.SelectedObject.X + Origin_x
                                            Next
                                        Else
                                            selectobject2(selIndex).X = selectobject2(selIndex).X - DesignSurface1.SelectedObject.X + Origin_x
                                        End If
                                    Next
                                    ' selX is reduced by the same overshoot. The new down_x then
                                    ' stays where the box really is, and the next move does not
                                    ' jump by the clamped amount.
                                    selX -= DesignSurface1.SelectedObject.X - Origin_x
                                    DesignSurface1.SelectedObject.X = Origin_x
                                End If
                                ' The top-edge clamp follows the same order as the left edge:
                                ' members first, then selZ, then the box.
                                If selGraphic.Y < Origin_y Then
                                    For selIndex = 0 To selectobject2.Count - 1
                                        If selectobject2(selIndex).polygon Then
                                            For ptIndex = 0 To selectobject2(selIndex).pts.Length - 1
                                                selectobject2(selIndex).pts(ptIndex).Y = selectobject2(selIndex).pts(ptIndex).Y - DesignSurface1.SelectedObject.Y + Origin_y
                                            Next
                                        Else
                                            selectobject2(selIndex).Y = selectobject2(selIndex).Y - DesignSurface1.SelectedObject.Y + Origin_y
                                        End If
                                    Next
                                    selZ -= DesignSurface1.SelectedObject.Y - Origin_y
                                    DesignSurface1.SelectedObject.Y = Origin_y
                                End If
                                ' Right-edge clamp: the box is placed so that its right side meets
                                ' the room's right side. Members move by the same amount, as at the
                                ' left edge.
                                If selGraphic.X + selGraphic.Width > roomGraphicobject.X + roomGraphicobject.Width Then
                                    ' The target X is the room's right side minus the box width.
                                    ' For example, room X 50, room width 400 and box width 60 give
                                    ' 390, and every member shifts by 390 minus the box's old X.
                                    For selIndex = 0 To selectobject2.Count - 1
                                        If selectobject2(selIndex).polygon Then
                                            For ptIndex = 0 To selectobject2(selIndex).pts.Length - 1
                                                selectobject2(selIndex).pts(ptIndex).X = selectobject2(selIndex).pts(ptIndex).X - DesignSurface1.SelectedObject.X + roomGraphicobject.X + roomGraphicobject.Width - selGraphic.Width
                                            Next
                                        Else
                                            selectobject2(selIndex).X = selectobject2(selIndex).X - DesignSurface1.SelectedObject.X + roomGraphicobject.X + roomGraphicobject.Width - selGraphic.Width
                                        End If
                                    Next
                                    selX -= DesignSurface1.SelectedObject.X - roomGraphicobject.X - roomGraphicobject.Width + selGraphic.Width
                                    ' The box is placed last, at the same target its members were
                                    ' shifted toward, so the box and its members stay in step.
                                    DesignSurface1.SelectedObject.X = roomGraphicobject.X + roomGraphicobject.Width - selGraphic.Width
                                End If
                                ' The bottom-edge clamp applies the right-edge rule to Y, using
                                ' the box height and the room's Height.
                                If selGraphic.Y + selGraphic.Height > roomGraphicobject.Y + roomGraphicobject.Height Then
                                    For selIndex = 0 To selectobject2.Count - 1
                                        If selectobject2(selIndex).polygon Then
                                            For ptIndex = 0 To selectobject2(selIndex).pts.Length - 1
                                                selectobject2(selIndex).pts(ptIndex).Y = selectobject2(selIndex).pts(ptIndex).Y - DesignSurface1.SelectedObject.Y + roomGraphicobject.Y + roomGraphicobject.Height - selGraphic.Height
                                            Next
                                        Else
                                            selectobject2(selIndex).Y = selectobject2(selIndex).Y - DesignSurface1.SelectedObject.Y + roomGraphicobject.Y + roomGraphicobject.Height - selGraphic.Height
                                        End If
                                    Next
                                    selZ -= DesignSurface1.SelectedObject.Y - roomGraphicobject.Y - roomGraphicobject.Height + selGraphic.Height
                                    DesignSurface1.SelectedObject.Y = roomGraphicobject.Y + roomGraphicobject.Height - selGraphic.Height
                                End If
                                ' Invalidate is only called when intersect_select reported true,
                                ' so a move that needs no clamp requests no repaint in this case.
                                DesignSurface1.Invalidate()
                            End If
                            ' A Region holds native GDI+ resources, so it is disposed whether or
                            ' not the box was clamped.
                            selRegion.Dispose()
                            ' down_x and down_z advance to the cursor, including any clamp
                            ' correction, so each mouse move applies only the travel since the
                            ' previous move.
                            down_x = selX
                            down_z = selZ
                        End If

                    ' Case 10 is the multi-selection. The members of mselectobject2 and the
                    ' bounding box SBox move together, and SBox, rather than the selected object,
                    ' is tested and clamped against the room.
                    Case 10
                        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                            mselX = (DesignSurface1.PointToClient(Control.MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                            mselZ = (DesignSurface1.PointToClient(Control.MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                            For mselIndex = 0 To mselectobject2.Count - 1
                                If mselectobject2(mselIndex).polygon Then
                                    For ptIndex = 0 To mselectobject2(mselIndex).pts.Length - 1
                                        mselectobject2(mselIndex).pts(ptIndex).X = mselectobject2(mselIndex).pts(ptIndex).X + mselX - down_x
                                        mselectobject2(mselIndex).pts(ptIndex).Y = mselectobject2(mselIndex).pts(ptIndex).Y + mselZ - down_z
                                    Next
                                Else
                                    mselectobject2(mselIndex).X = mselectobject2(mselIndex).X + mselX - down_x
                                    mselectobject2(mselIndex).Y = mselectobject2(mselIndex).Y + mselZ - down_z
                                End If
                            Next
                            ' SBox moves by the same cursor travel as the members so that it keeps
                            ' enclosing them.
                            SBox.X = SBox.X + mselX - down_x
                            SBox.Y = SBox.Y + mselZ - down_z
                            mselGraphic = DesignSurface1.SelectedObject
                            mselGraphic = SBox
                            Pat.Reset()
                            Pat.AddRectangle(New Rectangle(CInt(mselGraphic.X), CInt(mselGraphic.Y), CInt(mselGraphic.Width), CInt(mselGraphic.Height)))
                            mselRegion = New System.Drawing.Region(Pat)
                            If intersect_select(mselRegion) Then
                                ' Left-edge clamp on SBox: every member shifts by Origin_x minus
                                ' SBox.X, read before SBox.X is set to Origin_x. This makes the
                                ' members and the box land on the room edge together.
                                If mselGraphic.X < Origin_x Then
                                    For mselIndex = 0 To mselectobject2.Count - 1
                                        If mselectobject2(mselIndex).polygon Then
                                            For ptIndex = 0 To mselectobject2(mselIndex).pts.Length - 1
                                                mselectobject2(mselIndex).pts(ptIndex).X = mselectobject2(mselIndex).pts(ptIndex).X - SBox.X + Origin_x
                                            Next
                                        Else
                                            mselectobject2(mselIndex).X = mselectobject2(mselIndex).X - SBox.X + Origin_x
                                        End If
                                    Next
                                    mselX -= SBox.X - Origin_x
                                    SBox.X = Origin_x
                                    ' The selected object is kept at a fixed offset SBox_X from
                                    ' SBox. It is re-placed after every clamp so that it follows
                                    ' the box.
                                    DesignSurface1.SelectedObject.X = SBox.X + SBox_X
                                End If
                                ' The top-edge clamp on SBox mirrors the left edge on Y, with
                                ' SBox_Y keeping the selected object at its offset from the box.
                                If mselGraphic.Y < Origin_y Then
                                    For mselIndex = 0 To mselectobject2.Count - 1
                                        If mselectobject2(mselIndex).polygon Then
                                            For ptIndex = 0 To mselectobject2(mselIndex).pts.Length - 1
                                                mselectobject2(mselIndex).pts(ptIndex).Y = mselectobject2(mselIndex).pts(ptIndex).Y - SBox.Y + Origin_y
                                            Next
                                        Else
                                            mselectobject2(mselIndex).Y = mselectobject2(mselIndex).Y - SBox.Y + Origin_y
                                        End If
                                    Next
                                    mselZ -= SBox.Y - Origin_y
                                    SBox.Y = Origin_y
                                    DesignSurface1.SelectedObject.Y = SBox.Y + SBox_Y
                                End If
                                ' The right-edge clamp on SBox uses the same target as case 9: the
                                ' room's right side minus the box width.
                                If mselGraphic.X + mselGraphic.Width > roomGraphicobject.X + roomGraphicobject.Width Then
                                    For mselIndex = 0 To mselectobject2.Count - 1
                                        If mselectobject2(mselIndex).polygon Then
                                            For ptIndex = 0 To mselectobject2(mselIndex).pts.Length - 1
                                                mselectobject2(mselIndex).pts(ptIndex).X = mselectobject2(mselIndex).pts(ptIndex).X - SBox.X + roomGraphicobject.X + roomGraphicobject.Width - mselGraphic.Width
                                            Next
                                        Else
                                            mselectobject2(mselIndex).X = mselectobject2(mselIndex).X - SBox.X + roomGraphicobject.X + roomGraphicobject.Width - mselGraphic.Width
                                        End If
                                    Next
                                    mselX -= SBox.X - roomGraphicobject.X - roomGraphicobject.Width + mselGraphic.Width
                                    SBox.X = roomGraphicobject.X + roomGraphicobject.Width - mselGraphic.Width
                                    DesignSurface1.SelectedObject.X = SBox.X + SBox_X
                                End If
                                ' The bottom-edge clamp on SBox uses the box height. Each of the
                                ' four edges is tested separately, so a box past two edges is
                                ' pulled back on both axes.
                                If mselGraphic.Y + mselGraphic.Height > roomGraphicobject.Y + roomGraphicobject.Height Then
                                    For mselIndex = 0 To mselectobject2.Count - 1
                                        If mselectobject2(mselIndex).polygon Then
                                            For ptIndex = 0 To mselectobject2(mselIndex).pts.Length - 1
                                                mselectobject2(mselIndex).pts(ptIndex).Y = mselectobject2(mselIndex).pts(ptIndex).Y - SBox.Y + roomGraphicobject.Y + roomGraphicobject.Height - mselGraphic.Height
                                            Next
                                        Else
                                            mselectobject2(mselIndex).Y = mselectobject2(mselIndex).Y - SBox.Y + roomGraphicobject.Y + roomGraphicobject.Height - mselGraphic.Height
                                        End If
                                    Next
                                    mselZ -= SBox.Y - roomGraphicobject.Y - roomGraphicobject.Height + mselGraphic.Height
                                    SBox.Y = roomGraphicobject.Y + roomGraphicobject.Height - mselGraphic.Height
                                    DesignSurface1.SelectedObject.Y = SBox.Y + SBox_Y
                                End If
                                DesignSurface1.Invalidate()
                            End If
                            mselRegion.Dispose()
                            ' Same incremental-delta rule as case 9: down_x and down_z take the
                            ' clamped cursor position.
                            down_x = mselX
                            down_z = mselZ
                        End If

                    ' CRAC drag: the position is taken in room units straight from the dragged
                    ' graphic. This case uses no minimum-move threshold, unlike rack, tile, grille
                    ' and cooler.
                    Case 1
                        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                            ' Room units are the graph offset from the origin divided by
                            ' convertGraphLength. For example, an object 60 graph units right of
                            ' Origin_x at 20 graph units per room unit gives crackMoveX 3.
                            crackMoveX = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                            crackMoveZ = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
                            ' The collision region is built from the CRAC record's graphic, not
                            ' from DesignSurface1.SelectedObject, so Crac_id must name the dragged
                            ' CRAC.
                            crackMoveGraphic = crackObject(Crac_id).crackGraphicObject
                            Pat.Reset()
                            Pat.AddRectangle(New Rectangle(CInt(crackMoveGraphic.X), CInt(crackMoveGraphic.Y), CInt(crackMoveGraphic.Width), CInt(crackMoveGraphic.Height)))
                            ' intersect_new takes the moved item's id in one slot and -1 in the
                            ' others. The slots, in order, are CRAC, block, baffle, rack, tile,
                            ' cable, grille and cooler, followed by the intersect flag.
                            crackMoveRegion = New System.Drawing.Region(Pat)
                            ' When intersect_new reports true, the CRAC's overlay graphics are
                            ' removed and it is redrawn at last_x and last_y, the previous
                            ' accepted position in room units. Otherwise it is redrawn at the new
                            ' position.
                            If intersect_new(crackMoveRegion, Crac_id, -1, -1, -1, -1, -1, -1, -1, move_intersect) Then
                                ' Each overlay is deleted only if it exists. recentCrackUpdate is
                                ' expected to recreate them, so removing them first avoids drawing
                                ' duplicates on every move.
                                If Not crackObject(Crac_id).statObject Is Nothing Then DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                                If Not crackObject(Crac_id).dirObject Is Nothing Then DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                                If Not crackObject(Crac_id).recObject Is Nothing Then DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                                If Not crackObject(Crac_id).makeText Is Nothing Then DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                                crackMoveX = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                                crackMoveZ = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
                                crackMoveX = last_x
                                crackMoveZ = last_y
                                ' recentCrackUpdate receives room units here, whereas the rack,
                                ' cooler, tile, grille and cable updates receive graph
                                ' coordinates.
                                recentCrackUpdate(crackMoveX, crackMoveZ)
                            Else
                                ' The four overlay deletions run on both branches, so
                                ' recentCrackUpdate is called after the same clean-up whether or
                                ' not the move was rejected.
                                If Not crackObject(Crac_id).statObject Is Nothing Then DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                                If Not crackObject(Crac_id).dirObject Is Nothing Then DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                                If Not crackObject(Crac_id).recObject Is Nothing Then DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                                If Not crackObject(Crac_id).makeText Is Nothing Then DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                                ' With no intersection, the room-unit position read from the
                                ' dragged graphic at the start of this case is used unchanged.
                                recentCrackUpdate(crackMoveX, crackMoveZ)
                            End If
                            crackMoveRegion.Dispose()
                            ' last_x and last_y keep the accepted CRAC position in room units for
                            ' the next rollback. The block case stores its own reference point in
                            ' the same two fields.
                            last_x = crackMoveX
                            last_y = crackMoveZ
                            unitIndex = editCrackXUnit.SelectedIndex
                            ' Unit index order used by every unit combo here: 0 feet, 1 inch, 2
                            ' metre, 3 centimetre, 4 millimetre. Each factor converts feet into
                            ' that unit, so 2.5 ft shown with index 3 reads 76.2. With any other
                            ' index the text box is left unchanged.
                            Select Case unitIndex
                                Case 0
                                    editCrackXInput.Text = CStr(Math.Round(1 * crackMoveX, 3))
                                Case 1
                                    ' Index 1 gives inches, so 2.5 ft is written as 30.
                                    editCrackXInput.Text = CStr(Math.Round(12 * crackMoveX, 3))
                                Case 2
                                    ' Index 2 multiplies by 0.3048, so 10 ft is written as 3.048.
                                    editCrackXInput.Text = CStr(Math.Round(0.3048 * crackMoveX, 3))
                                Case 3
                                    editCrackXInput.Text = CStr(Math.Round(30.48 * crackMoveX, 3))
                                Case 4
                                    ' Index 4 gives millimetres, so 2.5 ft is written as 762.
                                    editCrackXInput.Text = CStr(Math.Round(304.8 * crackMoveX, 3))
                            End Select
                            ' Z is written with its own unit combo, so the X and Z boxes can show
                            ' different units.
                            unitIndex = editCrackYUnit.SelectedIndex
                            Select Case unitIndex
                                Case 0
                                    editCrackYInput.Text = CStr(Math.Round(1 * crackMoveZ, 3))
                                Case 1
                                    editCrackYInput.Text = CStr(Math.Round(12 * crackMoveZ, 3))
                                Case 2
                                    editCrackYInput.Text = CStr(Math.Round(0.3048 * crackMoveZ, 3))
                                Case 3
                                    editCrackYInput.Text = CStr(Math.Round(30.48 * crackMoveZ, 3))
                                Case 4
                                    editCrackYInput.Text = CStr(Math.Round(304.8 * crackMoveZ, 3))
                            End Select
                        End If

                    ' Rack drag: recentrackupdate receives graph coordinates, not room units.
                    Case 2
                        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                            ' Rack positions stay in graph coordinates taken straight from the
                            ' dragged graphic. They are turned into feet only for the threshold
                            ' test and the text fields.
                            rackMoveX = DesignSurface1.SelectedObject.X
                            rackMoveZ = DesignSurface1.SelectedObject.Y
                            ' The rack is only updated when it has moved more than 0.05 ft from
                            ' its stored position on either axis, after rounding to two decimals.
                            ' For example, a stored 10.00 ft with the graphic at 10.04 ft gives no
                            ' update. This keeps tiny jitter from rewriting the rack and its
                            ' fields.
                            If Math.Abs(Math.Round((rackMoveX - Origin_x) / convertGraphLength, 2) - returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit)) > 0.05 Or Math.Abs(Math.Round((rackMoveZ - Origin_y) / convertGraphLength, 2) - returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit)) > 0.05 Then
                                ' The rack is updated before the collision test. A rejected move
                                ' is therefore first applied at the new place and then applied
                                ' again at last_x1 and last_y1.
                                recentrackupdate(rackMoveX, rackMoveZ)
                                ' The test rectangle takes the rack graphic's width and height as
                                ' they are after the update, placed at the dragged position.
                                rackMoveW = rackObject(Rack_id).rackGraphicobject.Width
                                rackMoveH = rackObject(Rack_id).rackGraphicobject.Height
                                rackMoveRect = New GraphicObjects.RectangleGraphic(rackMoveX, rackMoveZ, rackMoveW, rackMoveH)
                                ' The outline colour and width only style the test rectangle. It
                                ' is used to build the region and is never added to
                                ' drawingObjects.
                                rackMoveRect.LineColor = Color.Black
                                rackMoveRect.LineWidth = line_width / 5
                                rackMoveGraphic = rackMoveRect
                                Pat.Reset()
                                Pat.AddRectangle(New Rectangle(CInt(rackMoveGraphic.X), CInt(rackMoveGraphic.Y), CInt(rackMoveGraphic.Width), CInt(rackMoveGraphic.Height)))
                                rackMoveRegion = New System.Drawing.Region(Pat)
                                ' On intersection the rack goes back to last_x1 and last_y1, the
                                ' last accepted graph position, and is redrawn there.
                                If intersect_new(rackMoveRegion, -1, -1, -1, Rack_id, -1, -1, -1, -1, move_intersect) Then
                                    ' The rollback relies on last_x1 and last_y1 having been set
                                    ' by an earlier accepted move, because several cases write the
                                    ' same two fields.
                                    rackMoveX = last_x1
                                    rackMoveZ = last_y1
                                    recentrackupdate(rackMoveX, rackMoveZ)
                                    rackMoveW = rackObject(Rack_id).rackGraphicobject.Width
                                    rackMoveH = rackObject(Rack_id).rackGraphicobject.Height
                                    rackMoveRect = New GraphicObjects.RectangleGraphic(rackMoveX, rackMoveZ, rackMoveW, rackMoveH)
                                    rackMoveRect.LineColor = Color.Black
                                    rackMoveRect.LineWidth = line_width / 5
                                End If
                                ' The region is disposed after the single test. The rollback path
                                ' builds no new region and runs no second test.
                                rackMoveRegion.Dispose()
                                ' last_x1 and last_y1 hold graph coordinates for the rack, cooler,
                                ' tile, grille and cable cases. The baffle case stores its field
                                ' text in them instead.
                                last_x1 = rackMoveX
                                last_y1 = rackMoveZ
                                ' The field is first written in feet and then converted in place.
                                ' The conversion relies on CStr and CDbl round-tripping under the
                                ' same culture. If the unit index is outside 0 to 4, the field
                                ' keeps the feet value.
                                editRackXDistInput.Text = CStr((rackMoveX - Origin_x) / convertGraphLength)
                                ' The fields are written from the final position, so after a
                                ' rollback they show the restored place rather than the rejected
                                ' one.
                                editRackZDistInput.Text = CStr((rackMoveZ - Origin_y) / convertGraphLength)
                                ' Index 0 still rewrites the text, now rounded to three places.
                                Select Case editRackXDistUnit.SelectedIndex
                                    Case 0
                                        ' Each branch parses the feet value just written and
                                        ' multiplies it. For example, 2.5 with index 1 gives 30,
                                        ' and 2.5 with index 4 gives 762.
                                        editRackXDistInput.Text = CStr(Math.Round(1 * CDbl(editRackXDistInput.Text), 3))
                                    Case 1
                                        editRackXDistInput.Text = CStr(Math.Round(12 * CDbl(editRackXDistInput.Text), 3))
                                    Case 2
                                        editRackXDistInput.Text = CStr(Math.Round(0.3048 * CDbl(editRackXDistInput.Text), 3))
                                    Case 3
                                        editRackXDistInput.Text = CStr(Math.Round(30.48 * CDbl(editRackXDistInput.Text), 3))
                                    Case 4
                                        editRackXDistInput.Text = CStr(Math.Round(304.8 * CDbl(editRackXDistInput.Text), 3))
                                End Select
                                Select Case editRackZDistUnit.SelectedIndex
                                    Case 0
                                        editRackZDistInput.Text = CStr(Math.Round(1 * CDbl(editRackZDistInput.Text), 3))
                                    Case 1
                                        editRackZDistInput.Text = CStr(Math.Round(12 * CDbl(editRackZDistInput.Text), 3))
                                    Case 2
                                        editRackZDistInput.Text = CStr(Math.Round(0.3048 * CDbl(editRackZDistInput.Text), 3))
                                    Case 3
                                        editRackZDistInput.Text = CStr(Math.Round(30.48 * CDbl(editRackZDistInput.Text), 3))
                                    Case 4
                                        editRackZDistInput.Text = CStr(Math.Round(304.8 * CDbl(editRackZDistInput.Text), 3))
                                End Select
                            End If
                        End If

                    ' Supplemental cooler drag. make selects which model record, XDV, XDO or Diff,
                    ' holds the stored start point used for the 0.05 ft threshold.
                    Case 8
                        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                            ' make picks the model record whose stored start is compared. XDV and
                            ' XDO each have their own record, and any other make falls back to the
                            ' Diff record.
                            If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                                ' The stored start is converted to feet using its own stored unit,
                                ' so the 0.05 ft threshold compares feet with feet.
                                supStartX = returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit)
                                supStartZ = returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)
                            ElseIf SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                                supStartX = returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit)
                                supStartZ = returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit)
                            Else
                                supStartX = returntofeetindex(SupCoolobject(SupCool_id).Diff.sx, SupCoolobject(SupCool_id).Diff.sxunit)
                                supStartZ = returntofeetindex(SupCoolobject(SupCool_id).Diff.sz, SupCoolobject(SupCool_id).Diff.szunit)
                            End If
                            supMoveX = DesignSurface1.SelectedObject.X
                            supMoveZ = DesignSurface1.SelectedObject.Y
                            ' Same 0.05 ft threshold as the rack, measured against the start point
                            ' of the chosen model record.
                            If Math.Abs(Math.Round((supMoveX - Origin_x) / convertGraphLength, 2) - supStartX) > 0.05 Or Math.Abs(Math.Round((supMoveZ - Origin_y) / convertGraphLength, 2) - supStartZ) > 0.05 Then
                                ' As with the rack, the cooler is updated before the collision
                                ' test, and updated again at the rollback point if that test
                                ' reports true.
                                recentsupcoolupdate(supMoveX, supMoveZ)
                                supMoveW = SupCoolobject(SupCool_id).SupCoolGraphicobject.Width
                                supMoveH = SupCoolobject(SupCool_id).SupCoolGraphicobject.Height
                                supMoveRect = New GraphicObjects.RectangleGraphic(supMoveX, supMoveZ, supMoveW, supMoveH)
                                supMoveRect.LineColor = Color.Black
                                supMoveRect.LineWidth = line_width / 5
                                supMoveGraphic = supMoveRect
                                Pat.Reset()
                                Pat.AddRectangle(New Rectangle(CInt(supMoveGraphic.X), CInt(supMoveGraphic.Y), CInt(supMoveGraphic.Width), CInt(supMoveGraphic.Height)))
                                supMoveRegion = New System.Drawing.Region(Pat)
                                ' On intersection the cooler reverts to the last accepted graph
                                ' position in last_x1 and last_y1.
                                If intersect_new(supMoveRegion, -1, -1, -1, -1, -1, -1, -1, SupCool_id, move_intersect) Then
                                    supMoveX = last_x1
                                    supMoveZ = last_y1
                                    recentsupcoolupdate(supMoveX, supMoveZ)
                                    supMoveW = SupCoolobject(SupCool_id).SupCoolGraphicobject.Width
                                    supMoveH = SupCoolobject(SupCool_id).SupCoolGraphicobject.Height
                                    supMoveRect = New GraphicObjects.RectangleGraphic(supMoveX, supMoveZ, supMoveW, supMoveH)
                                    supMoveRect.LineColor = Color.Black
                                    supMoveRect.LineWidth = line_width / 5
                                End If
                                supMoveRegion.Dispose()
                                ' The accepted graph position, whether new or restored, becomes
                                ' the rollback point for the next move.
                                last_x1 = supMoveX
                                last_y1 = supMoveZ
                                ' Which text fields receive the new start depends on the
                                ' editSupMake and editSupModel combos, not on SupCoolobject.make.
                                ' With make index 0 and a model index other than 0 or 1, no field
                                ' is written.
                                If editSupMake.SelectedIndex = 0 Then
                                    If editSupModel.SelectedIndex = 0 Then
                                        editXDVStartX.Text = CStr((supMoveX - Origin_x) / convertGraphLength)
                                        editXDVStartZ.Text = CStr((supMoveZ - Origin_y) / convertGraphLength)
                                        Select Case editXDVStartXunit.SelectedIndex
                                            Case 0
                                                editXDVStartX.Text = CStr(Math.Round(1 * CDbl(editXDVStartX.Text), 3))
                                            Case 1
                                                editXDVStartX.Text = CStr(Math.Round(12 * CDbl(editXDVStartX.Text), 3))
                                            Case 2
                                                editXDVStartX.Text = CStr(Math.Round(0.3048 * CDbl(editXDVStartX.Text), 3))
                                            Case 3
                                                editXDVStartX.Text = CStr(Math.Round(30.48 * CDbl(editXDVStartX.Text), 3))
                                            Case 4
                                                editXDVStartX.Text = CStr(Math.Round(304.8 * CDbl(editXDVStartX.Text), 3))
                                        End Select
                                        Select Case editXDVStartZunit.SelectedIndex
                                            Case 0
                                                editXDVStartZ.Text = CStr(Math.Round(1 * CDbl(editXDVStartZ.Text), 3))
                                            Case 1
                                                editXDVStartZ.Text = CStr(Math.Round(12 * CDbl(editXDVStartZ.Text), 3))
                                            Case 2
                                                editXDVStartZ.Text = CStr(Math.Round(0.3048 * CDbl(editXDVStartZ.Text), 3))
                                            Case 3
                                                editXDVStartZ.Text = CStr(Math.Round(30.48 * CDbl(editXDVStartZ.Text), 3))
                                            Case 4
                                                editXDVStartZ.Text = CStr(Math.Round(304.8 * CDbl(editXDVStartZ.Text), 3))
                                        End Select
                                    End If
                                    ' Model 1 fills the XDO fields. The two model tests are
                                    ' separate Ifs, but a combo has only one selected index, so at
                                    ' most one set of fields is written.
                                    If editSupModel.SelectedIndex = 1 Then
                                        editXDOStartX.Text = CStr((supMoveX - Origin_x) / convertGraphLength)
                                        editXDOStartZ.Text = CStr((supMoveZ - Origin_y) / convertGraphLength)
                                        Select Case editXDOStartXunit.SelectedIndex
                                            Case 0
                                                editXDOStartX.Text = CStr(Math.Round(1 * CDbl(editXDOStartX.Text), 3))
                                            Case 1
                                                editXDOStartX.Text = CStr(Math.Round(12 * CDbl(editXDOStartX.Text), 3))
                                            Case 2
                                                editXDOStartX.Text = CStr(Math.Round(0.3048 * CDbl(editXDOStartX.Text), 3))
                                            Case 3
                                                editXDOStartX.Text = CStr(Math.Round(30.48 * CDbl(editXDOStartX.Text), 3))
                                            Case 4
                                                editXDOStartX.Text = CStr(Math.Round(304.8 * CDbl(editXDOStartX.Text), 3))
                                        End Select
                                        Select Case editXDOStartZunit.SelectedIndex
                                            Case 0
                                                editXDOStartZ.Text = CStr(Math.Round(1 * CDbl(editXDOStartZ.Text), 3))
                                            Case 1
                                                editXDOStartZ.Text = CStr(Math.Round(12 * CDbl(editXDOStartZ.Text), 3))
                                            Case 2
                                                editXDOStartZ.Text = CStr(Math.Round(0.3048 * CDbl(editXDOStartZ.Text), 3))
                                            Case 3
                                                editXDOStartZ.Text = CStr(Math.Round(30.48 * CDbl(editXDOStartZ.Text), 3))
                                            Case 4
                                                editXDOStartZ.Text = CStr(Math.Round(304.8 * CDbl(editXDOStartZ.Text), 3))
                                        End Select
                                    End If
                                Else
                                    ' Any make index other than 0 writes the Diff fields, whatever
                                    ' the model combo shows.
                                    editDiffStartX.Text = CStr((supMoveX - Origin_x) / convertGraphLength)
                                    editDiffStartZ.Text = CStr((supMoveZ - Origin_y) / convertGraphLength)
                                    Select Case editDiffStartXunit.SelectedIndex
                                        Case 0
                                            editDiffStartX.Text = CStr(Math.Round(1 * CDbl(editDiffStartX.Text), 3))
                                        Case 1
                                            editDiffStartX.Text = CStr(Math.Round(12 * CDbl(editDiffStartX.Text), 3))
                                        Case 2
                                            editDiffStartX.Text = CStr(Math.Round(0.3048 * CDbl(editDiffStartX.Text), 3))
                                        Case 3
                                            editDiffStartX.Text = CStr(Math.Round(30.48 * CDbl(editDiffStartX.Text), 3))
                                        Case 4
                                            editDiffStartX.Text = CStr(Math.Round(304.8 * CDbl(editDiffStartX.Text), 3))
                                    End Select
                                    Select Case editDiffStartZunit.SelectedIndex
                                        Case 0
                                            editDiffStartZ.Text = CStr(Math.Round(1 * CDbl(editDiffStartZ.Text), 3))
                                        Case 1
                                            editDiffStartZ.Text = CStr(Math.Round(12 * CDbl(editDiffStartZ.Text), 3))
                                        Case 2
                                            editDiffStartZ.Text = CStr(Math.Round(0.3048 * CDbl(editDiffStartZ.Text), 3))
                                        Case 3
                                            editDiffStartZ.Text = CStr(Math.Round(30.48 * CDbl(editDiffStartZ.Text), 3))
                                        Case 4
                                            editDiffStartZ.Text = CStr(Math.Round(304.8 * CDbl(editDiffStartZ.Text), 3))
                                    End Select
                                End If
                            End If
                        End If

                    ' Tile drag: this follows the rack pattern, with a 0.05 ft threshold against
                    ' the stored xdist and zdist, rollback to last_x1 and last_y1, and the fields
                    ' rewritten in their units.
                    Case 3
                        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                            ' The threshold compares against the tile's stored xdist and zdist in
                            ' feet, not against last_x1. A drag must carry the tile more than 0.05
                            ' ft from its stored place before anything updates.
                            tileStartX = returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit)
                            tileStartZ = returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit)
                            tileMoveX = DesignSurface1.SelectedObject.X
                            tileMoveZ = DesignSurface1.SelectedObject.Y
                            ' The current position is rounded to two decimals before the
                            ' comparison. From a stored 4.00 ft, a graphic at 4.054 ft rounds to
                            ' 4.05 and gives no update, while 4.056 rounds to 4.06 and does.
                            If Math.Abs(Math.Round((tileMoveX - Origin_x) / convertGraphLength, 2) - tileStartX) > 0.05 Or Math.Abs(Math.Round((tileMoveZ - Origin_y) / convertGraphLength, 2) - tileStartZ) > 0.05 Then
                                ' recenttileupdate receives graph coordinates, as the rack and
                                ' cooler updates do.
                                recenttileupdate(tileMoveX, tileMoveZ)
                                tileMoveW = tileobject(Tile_id).tileGraphicobject.Width
                                tileMoveH = tileobject(Tile_id).tileGraphicobject.Height
                                tileMoveRect = New GraphicObjects.RectangleGraphic(tileMoveX, tileMoveZ, tileMoveW, tileMoveH)
                                tileMoveRect.LineColor = Color.Black
                                tileMoveRect.LineWidth = line_width / 5
                                tileMoveGraphic = tileMoveRect
                                Pat.Reset()
                                Pat.AddRectangle(New Rectangle(CInt(tileMoveGraphic.X), CInt(tileMoveGraphic.Y), CInt(tileMoveGraphic.Width), CInt(tileMoveGraphic.Height)))
                                tileMoveRegion = New System.Drawing.Region(Pat)
                                If intersect_new(tileMoveRegion, -1, -1, -1, -1, Tile_id, -1, -1, -1, move_intersect) Then
                                    tileMoveX = last_x1
                                    tileMoveZ = last_y1
                                    recenttileupdate(tileMoveX, tileMoveZ)
                                    tileMoveW = tileobject(Tile_id).tileGraphicobject.Width
                                    tileMoveH = tileobject(Tile_id).tileGraphicobject.Height
                                    tileMoveRect = New GraphicObjects.RectangleGraphic(tileMoveX, tileMoveZ, tileMoveW, tileMoveH)
                                    tileMoveRect.LineColor = Color.Black
                                    tileMoveRect.LineWidth = line_width / 5
                                End If
                                tileMoveRegion.Dispose()
                                last_x1 = tileMoveX
                                last_y1 = tileMoveZ
                                editTileXDistInput.Text = CStr((tileMoveX - Origin_x) / convertGraphLength)
                                editTileZDistInput.Text = CStr((tileMoveZ - Origin_y) / convertGraphLength)
                                Select Case editTileXDistUnit.SelectedIndex
                                    Case 0
                                        editTileXDistInput.Text = CStr(Math.Round(1 * CDbl(editTileXDistInput.Text), 3))
                                    Case 1
                                        editTileXDistInput.Text = CStr(Math.Round(12 * CDbl(editTileXDistInput.Text), 3))
                                    Case 2
                                        editTileXDistInput.Text = CStr(Math.Round(0.3048 * CDbl(editTileXDistInput.Text), 3))
                                    Case 3
                                        editTileXDistInput.Text = CStr(Math.Round(30.48 * CDbl(editTileXDistInput.Text), 3))
                                    Case 4
                                        editTileXDistInput.Text = CStr(Math.Round(304.8 * CDbl(editTileXDistInput.Text), 3))
                                End Select
                                Select Case editTileZDistUnit.SelectedIndex
                                    Case 0
                                        editTileZDistInput.Text = CStr(Math.Round(1 * CDbl(editTileZDistInput.Text), 3))
                                    Case 1
                                        editTileZDistInput.Text = CStr(Math.Round(12 * CDbl(editTileZDistInput.Text), 3))
                                    Case 2
                                        editTileZDistInput.Text = CStr(Math.Round(0.3048 * CDbl(editTileZDistInput.Text), 3))
                                    Case 3
                                        editTileZDistInput.Text = CStr(Math.Round(30.48 * CDbl(editTileZDistInput.Text), 3))
                                    Case 4
                                        editTileZDistInput.Text = CStr(Math.Round(304.8 * CDbl(editTileZDistInput.Text), 3))
                                End Select
                            End If
                        End If

                    ' Grille drag: the same threshold, rollback and field update as the tile case,
                    ' against the grille's stored xdist and zdist.
                    Case 7
                        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                            ' The grille's stored start is read from grilobject(Gril_id), so
                            ' Gril_id must name the dragged grille for the threshold and the
                            ' rollback to refer to it.
                            grilStartX = returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit)
                            grilStartZ = returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit)
                            grilMoveX = DesignSurface1.SelectedObject.X
                            grilMoveZ = DesignSurface1.SelectedObject.Y
                            If Math.Abs(Math.Round((grilMoveX - Origin_x) / convertGraphLength, 2) - grilStartX) > 0.05 Or Math.Abs(Math.Round((grilMoveZ - Origin_y) / convertGraphLength, 2) - grilStartZ) > 0.05 Then
                                recentgrilupdate(grilMoveX, grilMoveZ)
                                grilMoveW = grilobject(Gril_id).grilGraphicobject.Width
                                grilMoveH = grilobject(Gril_id).grilGraphicobject.Height
                                grilMoveRect = New GraphicObjects.RectangleGraphic(grilMoveX, grilMoveZ, grilMoveW, grilMoveH)
                                grilMoveRect.LineColor = Color.Black
                                grilMoveRect.LineWidth = line_width / 5
                                grilMoveGraphic = grilMoveRect
                                Pat.Reset()
                                Pat.AddRectangle(New Rectangle(CInt(grilMoveGraphic.X), CInt(grilMoveGraphic.Y), CInt(grilMoveGraphic.Width), CInt(grilMoveGraphic.Height)))
                                grilMoveRegion = New System.Drawing.Region(Pat)
                                If intersect_new(grilMoveRegion, -1, -1, -1, -1, -1, -1, Gril_id, -1, move_intersect) Then
                                    grilMoveX = last_x1
                                    grilMoveZ = last_y1
                                    recentgrilupdate(grilMoveX, grilMoveZ)
                                    grilMoveW = grilobject(Gril_id).grilGraphicobject.Width
                                    grilMoveH = grilobject(Gril_id).grilGraphicobject.Height
                                    grilMoveRect = New GraphicObjects.RectangleGraphic(grilMoveX, grilMoveZ, grilMoveW, grilMoveH)
                                    grilMoveRect.LineColor = Color.Black
                                    grilMoveRect.LineWidth = line_width / 5
                                End If
                                grilMoveRegion.Dispose()
                                last_x1 = grilMoveX
                                last_y1 = grilMoveZ
                                editGrilStartX.Text = CStr((grilMoveX - Origin_x) / convertGraphLength)
                                editGrilStartZ.Text = CStr((grilMoveZ - Origin_y) / convertGraphLength)
                                Select Case editGrilStartXunit.SelectedIndex
                                    Case 0
                                        editGrilStartX.Text = CStr(Math.Round(1 * CDbl(editGrilStartX.Text), 3))
                                    Case 1
                                        editGrilStartX.Text = CStr(Math.Round(12 * CDbl(editGrilStartX.Text), 3))
                                    Case 2
                                        editGrilStartX.Text = CStr(Math.Round(0.3048 * CDbl(editGrilStartX.Text), 3))
                                    Case 3
                                        editGrilStartX.Text = CStr(Math.Round(30.48 * CDbl(editGrilStartX.Text), 3))
                                    Case 4
                                        editGrilStartX.Text = CStr(Math.Round(304.8 * CDbl(editGrilStartX.Text), 3))
                                End Select
                                Select Case editGrilStartZunit.SelectedIndex
                                    Case 0
                                        editGrilStartZ.Text = CStr(Math.Round(1 * CDbl(editGrilStartZ.Text), 3))
                                    Case 1
                                        editGrilStartZ.Text = CStr(Math.Round(12 * CDbl(editGrilStartZ.Text), 3))
                                    Case 2
                                        editGrilStartZ.Text = CStr(Math.Round(0.3048 * CDbl(editGrilStartZ.Text), 3))
                                    Case 3
                                        editGrilStartZ.Text = CStr(Math.Round(30.48 * CDbl(editGrilStartZ.Text), 3))
                                    Case 4
                                        editGrilStartZ.Text = CStr(Math.Round(304.8 * CDbl(editGrilStartZ.Text), 3))
                                End Select
                            End If
                        End If

                    ' Cable drag: this updates on every move with no threshold. The collision test
                    ' passes True where the other cases pass move_intersect.
                    Case 6
                        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                            ' With no threshold, every left-button move re-runs recentCableupdate
                            ' and rewrites the fields, even when the position has not changed.
                            cableMoveX = DesignSurface1.SelectedObject.X
                            cableMoveZ = DesignSurface1.SelectedObject.Y
                            ' The cable is moved before the collision test, as in the threshold
                            ' cases, and moved again to last_x1 and last_y1 on a hit.
                            recentCableupdate(cableMoveX, cableMoveZ)
                            ' Width and height are read after the update, so the test rectangle
                            ' has the cable graphic's current size.
                            cableMoveW = cableObject(Cable_id).cablegraphicobject.Width
                            cableMoveH = cableObject(Cable_id).cablegraphicobject.Height
                            cableMoveRect = New GraphicObjects.RectangleGraphic(cableMoveX, cableMoveZ, cableMoveW, cableMoveH)
                            cableMoveRect.LineColor = Color.Black
                            cableMoveRect.LineWidth = line_width / 5
                            cableMoveGraphic = cableMoveRect
                            Pat.Reset()
                            Pat.AddRectangle(New Rectangle(CInt(cableMoveGraphic.X), CInt(cableMoveGraphic.Y), CInt(cableMoveGraphic.Width), CInt(cableMoveGraphic.Height)))
                            cableMoveRegion = New System.Drawing.Region(Pat)
                            If intersect_new(cableMoveRegion, -1, -1, -1, -1, -1, Cable_id, -1, -1, True) Then
                                cableMoveX = last_x1
                                cableMoveZ = last_y1
                                recentCableupdate(cableMoveX, cableMoveZ)
                                cableMoveW = cableObject(Cable_id).cablegraphicobject.Width
                                cableMoveH = cableObject(Cable_id).cablegraphicobject.Height
                                cableMoveRect = New GraphicObjects.RectangleGraphic(cableMoveX, cableMoveZ, cableMoveW, cableMoveH)
                                cableMoveRect.LineColor = Color.Black
                                cableMoveRect.LineWidth = line_width / 5
                            End If
                            cableMoveRegion.Dispose()
                            ' last_x1 and last_y1 are rewritten on every cable move. After a
                            ' rollback they keep the restored value.
                            last_x1 = cableMoveX
                            last_y1 = cableMoveZ
                            editCableXDist.Text = CStr((cableMoveX - Origin_x) / convertGraphLength)
                            editCableZDist.Text = CStr((cableMoveZ - Origin_y) / convertGraphLength)
                            cableUnitIndex = editCableXUnit.SelectedIndex
                            ' The cable fields are converted through returnUsingUnit with each
                            ' axis's own unit index, rather than through the factor table used
                            ' elsewhere.
                            editCableXDist.Text = CStr(returnUsingUnit(CDbl(editCableXDist.Text), editCableXUnit.SelectedIndex))
                            ' returnUsingUnit is applied to the feet text just written, so this
                            ' step depends on the same CStr and CDbl round trip as the
                            ' factor-table cases.
                            editCableZDist.Text = CStr(returnUsingUnit(CDbl(editCableZDist.Text), editCableZUnit.SelectedIndex))
                        End If

                    ' Block drag. The reference point depends on the block kind, and it is the
                    ' point passed to recentBlockupdate and kept in last_x and last_y.
                    Case 4
                        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                            ' Rectangular block: the reference is the top-left corner. The
                            ' text-box value is only a starting value, because the selection is
                            ' never Nothing inside this branch and its position replaces it.
                            If editBlockType.SelectedIndex = 0 Then
                                blockMoveX = CDbl(editblockXDistInput.Text) * convertGraphLength + Origin_x
                                blockMoveZ = CDbl(editblockZDistInput.Text) * convertGraphLength + Origin_y
                                If Not DesignSurface1.SelectedObject Is Nothing Then
                                    blockMoveX = DesignSurface1.SelectedObject.X
                                    blockMoveZ = DesignSurface1.SelectedObject.Y
                                End If
                            End If
                            ' Index 1 covers both cylinder orientations, and editVertCyl picks
                            ' which reference point is used.
                            If editBlockType.SelectedIndex = 1 Then
                                ' Vertical cylinder: the reference is the centre of the drawn
                                ' ellipse, at X + Width/2 and Y + Height/2.
                                If editVertCyl.Checked Then
                                    blockMoveX = CDbl(editBlockXcent.Text) * convertGraphLength + Origin_x
                                    blockMoveZ = CDbl(editBlockZcent.Text) * convertGraphLength + Origin_y
                                    If Not DesignSurface1.SelectedObject Is Nothing Then
                                        ' The centre adds half the size on each axis. For example,
                                        ' an ellipse at X 100 with Width 40 has its centre at X
                                        ' 120.
                                        blockMoveX = DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width / 2
                                        blockMoveZ = DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height / 2
                                    End If
                                Else
                                    ' Horizontal cylinder: plane 0 uses the horizontal middle at
                                    ' the top edge. Plane 1 uses the left edge and offsets Y by
                                    ' half the Width.
                                    If editblockplane.SelectedIndex = 0 Then
                                        If Not DesignSurface1.SelectedObject Is Nothing Then
                                            ' Plane 0 uses the horizontal middle, so X 100 with
                                            ' Width 40 gives 120, while Z stays on the top edge.
                                            blockMoveX = DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width / 2
                                            blockMoveZ = DesignSurface1.SelectedObject.Y
                                        End If
                                    End If
                                    If editblockplane.SelectedIndex = 1 Then
                                        If Not DesignSurface1.SelectedObject Is Nothing Then
                                            blockMoveX = DesignSurface1.SelectedObject.X
                                            blockMoveZ = DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Width / 2
                                        End If
                                    End If
                                End If
                            End If
                            ' Polygon block: the reference is the first point of the drawn
                            ' polygon.
                            If editBlockType.SelectedIndex = 2 Then
                                blockMoveX = CDbl(editblockstartX.Text) * convertGraphLength + Origin_x
                                blockMoveZ = CDbl(editBlockstartZ.Text) * convertGraphLength + Origin_y
                                If Not DesignSurface1.SelectedObject Is Nothing Then
                                    ' pts(0) is read directly, so the selected graphic must be a
                                    ' polygon with at least one point.
                                    blockMoveX = DesignSurface1.SelectedObject.pts(0).X
                                    blockMoveZ = DesignSurface1.SelectedObject.pts(0).Y
                                End If
                            End If
                            ' The collision region comes from the block record's graphic, while
                            ' the reference point came from the selection, so both must be the
                            ' same block.
                            blockMoveGraphic = blockObject(Block_id).blockgraphicobject
                            Pat.Reset()
                            ' The collision region follows the block's shape: a rectangle for type
                            ' 0, an ellipse for a vertical cylinder, a rectangle for a horizontal
                            ' one, and the actual points for a polygon.
                            If blockObject(Block_id).type = [CType].cub Then Pat.AddRectangle(New Rectangle(CInt(blockMoveGraphic.X), CInt(blockMoveGraphic.Y), CInt(blockMoveGraphic.Width), CInt(blockMoveGraphic.Height)))
                            ' The region's shape follows the record's stored type, not the
                            ' editBlockType combo used for the reference point. The two must agree
                            ' for the region and the reference point to describe the same shape.
                            If blockObject(Block_id).type = [CType].cyl Then
                                If blockObject(Block_id).cyl.vert Then
                                    ' A vertical cylinder is tested as the ellipse inscribed in
                                    ' its bounds, so the corners of the bounding box are left out
                                    ' of the region.
                                    Pat.AddEllipse(New Rectangle(CInt(blockMoveGraphic.X), CInt(blockMoveGraphic.Y), CInt(blockMoveGraphic.Width), CInt(blockMoveGraphic.Height)))
                                Else
                                    Pat.AddRectangle(New Rectangle(CInt(blockMoveGraphic.X), CInt(blockMoveGraphic.Y), CInt(blockMoveGraphic.Width), CInt(blockMoveGraphic.Height)))
                                End If
                            End If
                            ' For polygons the points come from the selected graphic rather than
                            ' from blockMoveGraphic.
                            If blockObject(Block_id).type = [CType].poly Then Pat.AddPolygon(DesignSurface1.SelectedObject.pts)
                            blockMoveRegion = New System.Drawing.Region(Pat)
                            ' On intersection the block goes back to last_x and last_y and is
                            ' redrawn there. None of the position text boxes are touched in this
                            ' branch.
                            If intersect_new(blockMoveRegion, -1, Block_id, -1, -1, -1, -1, -1, -1, move_intersect) Then
                                blockMoveX = DesignSurface1.SelectedObject.X
                                blockMoveZ = DesignSurface1.SelectedObject.Y
                                blockMoveX = last_x
                                blockMoveZ = last_y
                                If blockObject(Block_id).type = [CType].poly Then
                                    blockMoveX = DesignSurface1.SelectedObject.pts(0).X
                                    blockMoveZ = DesignSurface1.SelectedObject.pts(0).Y
                                    blockMoveX = last_x
                                    blockMoveZ = last_y
                                End If
                                ' For blocks, last_x and last_y hold graph-space points, while the
                                ' CRAC case stores room units in the same fields.
                                recentBlockupdate(blockMoveX, blockMoveZ)
                            Else
                                ' After an accepted move, each stored type rewrites its own
                                ' position fields and calls recentBlockupdate. The type tests are
                                ' separate Ifs, but a record has only one type, so only one branch
                                ' runs.
                                If blockObject(Block_id).type = [CType].cub Then
                                    blockMoveX = DesignSurface1.SelectedObject.X
                                    blockMoveZ = DesignSurface1.SelectedObject.Y
                                    ' The offset from the origin is scaled by the unit factor so
                                    ' that, once divided by convertGraphLength, the field reads in
                                    ' the selected unit. For example, 40 graph units past Origin_x
                                    ' at 20 per foot with index 1 gives 24 in the field.
                                    Select Case editblockXDistUnit.SelectedIndex
                                        Case 0
                                            blockMoveX = Origin_x + 1 * (blockMoveX - Origin_x)
                                        Case 1
                                            blockMoveX = Origin_x + 12 * (blockMoveX - Origin_x)
                                        Case 2
                                            blockMoveX = Origin_x + 0.3048 * (blockMoveX - Origin_x)
                                        Case 3
                                            blockMoveX = Origin_x + 30.48 * (blockMoveX - Origin_x)
                                        Case 4
                                            blockMoveX = Origin_x + 304.8 * (blockMoveX - Origin_x)
                                    End Select
                                    Select Case editblockZDistUnit.SelectedIndex
                                        Case 0
                                            blockMoveZ = Origin_y + 1 * (blockMoveZ - Origin_y)
                                        Case 1
                                            blockMoveZ = Origin_y + 12 * (blockMoveZ - Origin_y)
                                        Case 2
                                            blockMoveZ = Origin_y + 0.3048 * (blockMoveZ - Origin_y)
                                        Case 3
                                            blockMoveZ = Origin_y + 30.48 * (blockMoveZ - Origin_y)
                                        Case 4
                                            blockMoveZ = Origin_y + 304.8 * (blockMoveZ - Origin_y)
                                    End Select
                                    editblockXDistInput.Text = CStr(Math.Round((blockMoveX - Origin_x) / convertGraphLength, 3))
                                    editblockZDistInput.Text = CStr(Math.Round((blockMoveZ - Origin_y) / convertGraphLength, 3))
                                    ' recentBlockupdate receives the unit-scaled point, the same
                                    ' value the fields were derived from.
                                    recentBlockupdate(blockMoveX, blockMoveZ)
                                End If
                                If blockObject(Block_id).type = [CType].cyl Then
                                    ' cyl.vert from the record chooses the centre formula,
                                    ' independently of the editVertCyl box used for the reference
                                    ' point.
                                    If blockObject(Block_id).cyl.vert Then
                                        ' Converts the radius to feet. Index 1 is inches (1/12), 2
                                        ' is metres (3.2808 ft per m), 3 is centimetres and 4 is
                                        ' millimetres. For example, 6 inches becomes 0.5 ft.
                                        blockRadius = CDbl(editBlockRad.Text)
                                        Select Case editBlockRadUnit.SelectedIndex
                                            Case 0
                                                blockRadius = 1 * blockRadius
                                            Case 1
                                                blockRadius = 0.08333333333333333 * blockRadius
                                            Case 2
                                                blockRadius = 3.280839895013123 * blockRadius
                                            Case 3
                                                blockRadius = 0.03280839895013123 * blockRadius
                                            Case 4
                                                blockRadius = 0.0032808398950131233 * blockRadius
                                        End Select
                                        ' The centre is the ellipse's top-left corner plus one
                                        ' radius on each axis, with the radius converted to graph
                                        ' units.
                                        blockMoveX = DesignSurface1.SelectedObject.X + blockRadius * convertGraphLength
                                        blockMoveZ = DesignSurface1.SelectedObject.Y + blockRadius * convertGraphLength
                                        ' The centre is scaled with the centre unit combos, in the
                                        ' same way as the rectangle fields, before being written.
                                        Select Case editBlockXcentUnit.SelectedIndex
                                            Case 0
                                                blockMoveX = Origin_x + 1 * (blockMoveX - Origin_x)
                                            Case 1
                                                blockMoveX = Origin_x + 12 * (blockMoveX - Origin_x)
                                            Case 2
                                                blockMoveX = Origin_x + 0.3048 * (blockMoveX - Origin_x)
                                            Case 3
                                                blockMoveX = Origin_x + 30.48 * (blockMoveX - Origin_x)
                                            Case 4
                                                blockMoveX = Origin_x + 304.8 * (blockMoveX - Origin_x)
                                        End Select
                                        Select Case editBlockZcentUnit.SelectedIndex
                                            Case 0
                                                blockMoveZ = Origin_y + 1 * (blockMoveZ - Origin_y)
                                            Case 1
                                                blockMoveZ = Origin_y + 12 * (blockMoveZ - Origin_y)
                                            Case 2
                                                blockMoveZ = Origin_y + 0.3048 * (blockMoveZ - Origin_y)
                                            Case 3
                                                blockMoveZ = Origin_y + 30.48 * (blockMoveZ - Origin_y)
                                            Case 4
                                                blockMoveZ = Origin_y + 304.8 * (blockMoveZ - Origin_y)
                                        End Select
                                        editBlockXcent.Text = CStr(Math.Round((blockMoveX - Origin_x) / convertGraphLength, 3))
                                        editBlockZcent.Text = CStr(Math.Round((blockMoveZ - Origin_y) / convertGraphLength, 3))
                                        recentBlockupdate(blockMoveX, blockMoveZ)
                                    Else
                                        ' Plane 0 horizontal cylinder: the centre is offset by the
                                        ' radius along X only. Z stays at the top edge.
                                        If blockObject(Block_id).cyl.plane = PLANEd.xy Then
                                            ' The radius text is parsed with CDbl, so non-numeric
                                            ' text in the box raises an exception during the drag.
                                            cylXYRadius = CDbl(editcylxyplanerinput.Text)
                                            Select Case editcylxyplanerunit.SelectedIndex
                                                Case 0
                                                    cylXYRadius = 1 * cylXYRadius
                                                Case 1
                                                    cylXYRadius = 0.08333333333333333 * cylXYRadius
                                                Case 2
                                                    cylXYRadius = 3.280839895013123 * cylXYRadius
                                                Case 3
                                                    cylXYRadius = 0.03280839895013123 * cylXYRadius
                                                Case 4
                                                    cylXYRadius = 0.0032808398950131233 * cylXYRadius
                                            End Select
                                            ' Only X gets the radius offset. For example, 6 inches
                                            ' is 0.5 ft, which at 20 graph units per foot adds 10.
                                            blockMoveX = DesignSurface1.SelectedObject.X + cylXYRadius * convertGraphLength
                                            blockMoveZ = DesignSurface1.SelectedObject.Y
                                            Select Case editcylxyplanexunit.SelectedIndex
                                                Case 0
                                                    blockMoveX = Origin_x + 1 * (blockMoveX - Origin_x)
                                                Case 1
                                                    blockMoveX = Origin_x + 12 * (blockMoveX - Origin_x)
                                                Case 2
                                                    blockMoveX = Origin_x + 0.3048 * (blockMoveX - Origin_x)
                                                Case 3
                                                    blockMoveX = Origin_x + 30.48 * (blockMoveX - Origin_x)
                                                Case 4
                                                    blockMoveX = Origin_x + 304.8 * (blockMoveX - Origin_x)
                                            End Select
                                            Select Case editcylxyplanezunit.SelectedIndex
                                                Case 0
                                                    blockMoveZ = Origin_y + 1 * (blockMoveZ - Origin_y)
                                                Case 1
                                                    blockMoveZ = Origin_y + 12 * (blockMoveZ - Origin_y)
                                                Case 2
                                                    blockMoveZ = Origin_y + 0.3048 * (blockMoveZ - Origin_y)
                                                Case 3
                                                    blockMoveZ = Origin_y + 30.48 * (blockMoveZ - Origin_y)
                                                Case 4
                                                    blockMoveZ = Origin_y + 304.8 * (blockMoveZ - Origin_y)
                                            End Select
                                            editcylxyplanexinput.Text = CStr(Math.Round((blockMoveX - Origin_x) / convertGraphLength, 3))
                                            editcylxyplanezinput.Text = CStr(Math.Round((blockMoveZ - Origin_y) / convertGraphLength, 3))
                                            recentBlockupdate(blockMoveX, blockMoveZ)
                                        End If
                                        ' Plane 1 horizontal cylinder: the centre is offset by the
                                        ' radius along Z only.
                                        If blockObject(Block_id).cyl.plane = PLANEd.yz Then
                                            cylYZRadius = CDbl(editcylyzplanerinput.Text)
                                            Select Case editcylyzplanerunit.SelectedIndex
                                                Case 0
                                                    cylYZRadius = 1 * cylYZRadius
                                                Case 1
                                                    cylYZRadius = 0.08333333333333333 * cylYZRadius
                                                Case 2
                                                    cylYZRadius = 3.280839895013123 * cylYZRadius
                                                Case 3
                                                    cylYZRadius = 0.03280839895013123 * cylYZRadius
                                                Case 4
                                                    cylYZRadius = 0.0032808398950131233 * cylYZRadius
                                            End Select
                                            blockMoveX = DesignSurface1.SelectedObject.X
                                            ' Here the radius offset goes to Z only. For example,
                                            ' 0.5 m is about 1.64 ft, which adds about 32.8 graph
                                            ' units at 20 per foot.
                                            blockMoveZ = DesignSurface1.SelectedObject.Y + cylYZRadius * convertGraphLength
                                            Select Case editcylyzplanexunit.SelectedIndex
                                                Case 0
                                                    blockMoveX = Origin_x + 1 * (blockMoveX - Origin_x)
                                                Case 1
                                                    blockMoveX = Origin_x + 12 * (blockMoveX - Origin_x)
                                                Case 2
                                                    blockMoveX = Origin_x + 0.3048 * (blockMoveX - Origin_x)
                                                Case 3
                                                    blockMoveX = Origin_x + 30.48 * (blockMoveX - Origin_x)
                                                Case 4
                                                    blockMoveX = Origin_x + 304.8 * (blockMoveX - Origin_x)
                                            End Select
                                            Select Case editcylyzplanezunit.SelectedIndex
                                                Case 0
                                                    blockMoveZ = Origin_y + 1 * (blockMoveZ - Origin_y)
                                                Case 1
                                                    blockMoveZ = Origin_y + 12 * (blockMoveZ - Origin_y)
                                                Case 2
                                                    blockMoveZ = Origin_y + 0.3048 * (blockMoveZ - Origin_y)
                                                Case 3
                                                    blockMoveZ = Origin_y + 30.48 * (blockMoveZ - Origin_y)
                                                Case 4
                                                    blockMoveZ = Origin_y + 304.8 * (blockMoveZ - Origin_y)
                                            End Select
                                            editcylyzplanexinput.Text = CStr(Math.Round((blockMoveX - Origin_x) / convertGraphLength, 3))
                                            editcylyzplanezinput.Text = CStr(Math.Round((blockMoveZ - Origin_y) / convertGraphLength, 3))
                                            recentBlockupdate(blockMoveX, blockMoveZ)
                                        End If
                                    End If
                                End If
                                If blockObject(Block_id).type = [CType].poly Then
                                    ' poly.type 0 only rewrites the start fields, while type 1
                                    ' rewrites the stored vertices themselves.
                                    If blockObject(Block_id).poly.type = 0 Then
                                        blockMoveX = DesignSurface1.SelectedObject.pts(0).X
                                        blockMoveZ = DesignSurface1.SelectedObject.pts(0).Y
                                        Select Case editBlockSXUnit.SelectedIndex
                                            Case 0
                                                blockMoveX = Origin_x + 1 * (blockMoveX - Origin_x)
                                            Case 1
                                                blockMoveX = Origin_x + 12 * (blockMoveX - Origin_x)
                                            Case 2
                                                blockMoveX = Origin_x + 0.3048 * (blockMoveX - Origin_x)
                                            Case 3
                                                blockMoveX = Origin_x + 30.48 * (blockMoveX - Origin_x)
                                            Case 4
                                                blockMoveX = Origin_x + 304.8 * (blockMoveX - Origin_x)
                                        End Select
                                        Select Case editBlockSZUnit.SelectedIndex
                                            Case 0
                                                blockMoveZ = Origin_y + 1 * (blockMoveZ - Origin_y)
                                            Case 1
                                                blockMoveZ = Origin_y + 12 * (blockMoveZ - Origin_y)
                                            Case 2
                                                blockMoveZ = Origin_y + 0.3048 * (blockMoveZ - Origin_y)
                                            Case 3
                                                blockMoveZ = Origin_y + 30.48 * (blockMoveZ - Origin_y)
                                            Case 4
                                                blockMoveZ = Origin_y + 304.8 * (blockMoveZ - Origin_y)
                                        End Select
                                        ' The start fields read in their selected units because
                                        ' the offset was scaled before being divided by
                                        ' convertGraphLength.
                                        editblockstartX.Text = CStr(Math.Round((blockMoveX - Origin_x) / convertGraphLength, 3))
                                        editBlockstartZ.Text = CStr(Math.Round((blockMoveZ - Origin_y) / convertGraphLength, 3))
                                    End If
                                    ' Irregular polygon block: the first vertex is written as an
                                    ' absolute position, and every other vertex moves by the same
                                    ' distance. For example, suppose vertex 0 was stored at 2 ft
                                    ' and the first point now sits at 3.5 ft. The shift is then
                                    ' 1.5 ft, so vertex 0 becomes 3.5 ft and a vertex stored in
                                    ' inches gains 18.
                                    If blockObject(Block_id).poly.type = 1 Then
                                        blockMoveX = DesignSurface1.SelectedObject.pts(0).X
                                        blockMoveZ = DesignSurface1.SelectedObject.pts(0).Y
                                        ' The shift in feet must be computed before vertex 0 is
                                        ' overwritten two lines down. Computing it afterwards
                                        ' would always give zero, and the other vertices would not
                                        ' move.
                                        vertShiftX = (blockMoveX - Origin_x) / convertGraphLength - returntofeetindex(blockObject(Block_id).poly.irreg.vert(0).x, blockObject(Block_id).poly.irreg.vert(0).xunit)
                                        vertShiftZ = (blockMoveZ - Origin_y) / convertGraphLength - returntofeetindex(blockObject(Block_id).poly.irreg.vert(0).z, blockObject(Block_id).poly.irreg.vert(0).zunit)
                                        blockObject(Block_id).poly.irreg.vert(0).x = (blockMoveX - Origin_x) / convertGraphLength
                                        blockObject(Block_id).poly.irreg.vert(0).z = (blockMoveZ - Origin_y) / convertGraphLength
                                        ' Vertex 0 was just set in feet. It is converted back to
                                        ' its own stored unit so that the unit field and the value
                                        ' stay consistent.
                                        Select Case blockObject(Block_id).poly.irreg.vert(0).xunit
                                            ' Vertex 0's x is scaled from feet into its stored
                                            ' unit, so 1.5 ft with xunit 3 becomes 45.72.
                                            Case 0
                                                blockObject(Block_id).poly.irreg.vert(0).x = 1 * blockObject(Block_id).poly.irreg.vert(0).x
                                            Case 1
                                                blockObject(Block_id).poly.irreg.vert(0).x = 12 * blockObject(Block_id).poly.irreg.vert(0).x
                                            Case 2
                                                blockObject(Block_id).poly.irreg.vert(0).x = 0.3048 * blockObject(Block_id).poly.irreg.vert(0).x
                                            Case 3
                                                blockObject(Block_id).poly.irreg.vert(0).x = 30.48 * blockObject(Block_id).poly.irreg.vert(0).x
                                            Case 4
                                                blockObject(Block_id).poly.irreg.vert(0).x = 304.8 * blockObject(Block_id).poly.irreg.vert(0).x
                                        End Select
                                        ' Z is scaled the same way with its own unit. Vertex 0's y
                                        ' is not changed by the drag.
                                        Select Case blockObject(Block_id).poly.irreg.vert(0).zunit
                                            Case 0
                                                blockObject(Block_id).poly.irreg.vert(0).z = 1 * blockObject(Block_id).poly.irreg.vert(0).z
                                            Case 1
                                                blockObject(Block_id).poly.irreg.vert(0).z = 12 * blockObject(Block_id).poly.irreg.vert(0).z
                                            Case 2
                                                blockObject(Block_id).poly.irreg.vert(0).z = 0.3048 * blockObject(Block_id).poly.irreg.vert(0).z
                                            Case 3
                                                blockObject(Block_id).poly.irreg.vert(0).z = 30.48 * blockObject(Block_id).poly.irreg.vert(0).z
                                            Case 4
                                                blockObject(Block_id).poly.irreg.vert(0).z = 304.8 * blockObject(Block_id).poly.irreg.vert(0).z
                                        End Select
                                        ' Starts at 1 because vertex 0 was already placed
                                        ' absolutely. With num equal to 1 the loop body never runs
                                        ' and only vertex 0 moves.
                                        For vertIndex = 1 To blockObject(Block_id).poly.irreg.num - 1
                                            ' The shift is in feet, so it is converted into each
                                            ' vertex's own unit before being added. Vertices may
                                            ' use different units within the same polygon.
                                            Select Case blockObject(Block_id).poly.irreg.vert(vertIndex).xunit
                                                Case 0
                                                    vertOffsetX = 1 * vertShiftX
                                                Case 1
                                                    vertOffsetX = 12 * vertShiftX
                                                Case 2
                                                    vertOffsetX = 0.3048 * vertShiftX
                                                Case 3
                                                    vertOffsetX = 30.48 * vertShiftX
                                                Case 4
                                                    vertOffsetX = 304.8 * vertShiftX
                                            End Select
                                            Select Case blockObject(Block_id).poly.irreg.vert(vertIndex).zunit
                                                Case 0
                                                    vertOffsetZ = 1 * vertShiftZ
                                                Case 1
                                                    vertOffsetZ = 12 * vertShiftZ
                                                Case 2
                                                    vertOffsetZ = 0.3048 * vertShiftZ
                                                Case 3
                                                    vertOffsetZ = 30.48 * vertShiftZ
                                                Case 4
                                                    vertOffsetZ = 304.8 * vertShiftZ
                                            End Select
                                            ' Each vertex keeps its own unit. For example, a
                                            ' vertex at 1000 in millimetres with a 0.5 ft shift
                                            ' becomes 1152.4.
                                            blockObject(Block_id).poly.irreg.vert(vertIndex).x = blockObject(Block_id).poly.irreg.vert(vertIndex).x + vertOffsetX
                                            blockObject(Block_id).poly.irreg.vert(vertIndex).z = blockObject(Block_id).poly.irreg.vert(vertIndex).z + vertOffsetZ
                                        Next
                                        ' The edit boxes show whichever vertex is selected in
                                        ' irregList. With no selection there the boxes are left
                                        ' as they are.
                                        vertListIndex = irregList.SelectedIndex
                                        If vertListIndex >= 0 Then
                                            ' The unit combos are set from the stored unit codes,
                                            ' so those codes must lie within each combo's item
                                            ' range. An out-of-range SelectedIndex raises an
                                            ' exception.
                                            editBlockIrregXUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(vertListIndex).xunit
                                            ' The Y unit and value are shown, but a drag on the
                                            ' surface never shifts y. Only x and z change.
                                            editBlockIrregYUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(vertListIndex).yunit
                                            editBlockIrregZUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(vertListIndex).zunit
                                            ' Rounding to three places is for display only, and
                                            ' the stored vertices keep full precision.
                                            editBlockIrregX.Text = CStr(Math.Round(blockObject(Block_id).poly.irreg.vert(vertListIndex).x, 3))
                                            editBlockIrregY.Text = CStr(Math.Round(blockObject(Block_id).poly.irreg.vert(vertListIndex).y, 3))
                                            editBlockIrregZ.Text = CStr(Math.Round(blockObject(Block_id).poly.irreg.vert(vertListIndex).z, 3))
                                        End If
                                    End If
                                    ' Polygon blocks of either kind are redrawn from the first
                                    ' point after the fields or vertex list are updated.
                                    recentBlockupdate(blockMoveX, blockMoveZ)
                                End If
                            End If
                            blockMoveRegion.Dispose()
                            ' last_x and last_y keep this reference point so that the next
                            ' intersecting move can return to it.
                            last_x = blockMoveX
                            last_y = blockMoveZ
                        End If

                    ' Baffle drag: its start point follows the graphic, and its end point keeps
                    ' the stored length.
                    Case 5
                        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                            Dim baffleX, baffleZ As Double
                            Dim baffleRegion As System.Drawing.Region
                            Dim baffleGraphic As GraphicObjects.GraphicObject = arlBaffleObject(Baffle_id).baffleGraphicObject
                            ' Width and height are copied into locals before padding, so the
                            ' baffle graphic itself keeps its zero size.
                            Dim baffleW As Double = baffleGraphic.Width
                            Dim baffleH As Double = baffleGraphic.Height
                            ' A baffle drawn as a line can have zero width or height. Using 3
                            ' graph units keeps the collision region from being empty.
                            If baffleW = 0 Then baffleW = 3
                            If baffleH = 0 Then baffleH = 3
                            Pat.Reset()
                            ' Pat is filled here but only becomes a Region after
                            ' recentBaffleUpdate. The tested shape therefore uses the graphic's
                            ' position and size as read at this point.
                            Pat.AddRectangle(New Rectangle(CInt(baffleGraphic.X), CInt(baffleGraphic.Y), CInt(baffleW), CInt(baffleH)))
                            ' The dragged graphic is offset from the stored start by
                            ' 0.16666666666666666 room units across the baffle: on Z for plane 0
                            ' and on X otherwise. That amount is added back here.
                            If arlBaffleObject(Baffle_id).plane = 0 Then
                                baffleX = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                                ' For plane 0, a graphic 70 graph units below Origin_y at 20 per
                                ' foot gives baffleZ = 3.5 plus the added amount, about 3.667.
                                baffleZ = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength + 0.16666666666666666
                            Else
                                ' Any plane value other than 0 takes the X adjustment.
                                baffleX = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength + 0.16666666666666666
                                baffleZ = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
                            End If
                            ' The start fields hold feet until the unit conversions below rescale
                            ' them in place.
                            editbafflestartX.Text = CStr(baffleX)
                            editbafflestartZ.Text = CStr(baffleZ)
                            ' End = new start + (stored end - stored start), both in feet. For
                            ' example, with Sx 2 ft, Ex 8 ft and a new start of 5 ft, the end
                            ' becomes 11 ft.
                            editbaffleEndX.Text = CStr(baffleX + (returntofeetindex(arlBaffleObject(Baffle_id).Ex, arlBaffleObject(Baffle_id).ExUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit)))
                            editbaffleEndZ.Text = CStr(baffleZ + (returntofeetindex(arlBaffleObject(Baffle_id).Ez, arlBaffleObject(Baffle_id).EzUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit)))
                            ' Each of the four fields is rescaled from feet with its own unit
                            ' combo. For example, an end of 11 ft with index 3 is written as
                            ' 335.28.
                            Select Case editbafflestartXUnit.SelectedIndex
                                Case 0
                                    editbafflestartX.Text = CStr(Math.Round(1 * CDbl(editbafflestartX.Text), 3))
                                Case 1
                                    editbafflestartX.Text = CStr(Math.Round(12 * CDbl(editbafflestartX.Text), 3))
                                Case 2
                                    editbafflestartX.Text = CStr(Math.Round(0.3048 * CDbl(editbafflestartX.Text), 3))
                                Case 3
                                    editbafflestartX.Text = CStr(Math.Round(30.48 * CDbl(editbafflestartX.Text), 3))
                                Case 4
                                    editbafflestartX.Text = CStr(Math.Round(304.8 * CDbl(editbafflestartX.Text), 3))
                            End Select
                            Select Case editbaffleEndXUnit.SelectedIndex
                                Case 0
                                    editbaffleEndX.Text = CStr(Math.Round(1 * CDbl(editbaffleEndX.Text), 3))
                                Case 1
                                    editbaffleEndX.Text = CStr(Math.Round(12 * CDbl(editbaffleEndX.Text), 3))
                                Case 2
                                    editbaffleEndX.Text = CStr(Math.Round(0.3048 * CDbl(editbaffleEndX.Text), 3))
                                Case 3
                                    editbaffleEndX.Text = CStr(Math.Round(30.48 * CDbl(editbaffleEndX.Text), 3))
                                Case 4
                                    editbaffleEndX.Text = CStr(Math.Round(304.8 * CDbl(editbaffleEndX.Text), 3))
                            End Select
                            Select Case editbafflestartZUnit.SelectedIndex
                                Case 0
                                    editbafflestartZ.Text = CStr(Math.Round(1 * CDbl(editbafflestartZ.Text), 3))
                                Case 1
                                    editbafflestartZ.Text = CStr(Math.Round(12 * CDbl(editbafflestartZ.Text), 3))
                                Case 2
                                    editbafflestartZ.Text = CStr(Math.Round(0.3048 * CDbl(editbafflestartZ.Text), 3))
                                Case 3
                                    editbafflestartZ.Text = CStr(Math.Round(30.48 * CDbl(editbafflestartZ.Text), 3))
                                Case 4
                                    editbafflestartZ.Text = CStr(Math.Round(304.8 * CDbl(editbafflestartZ.Text), 3))
                            End Select
                            Select Case editbaffleEndZUnit.SelectedIndex
                                Case 0
                                    editbaffleEndZ.Text = CStr(Math.Round(1 * CDbl(editbaffleEndZ.Text), 3))
                                Case 1
                                    editbaffleEndZ.Text = CStr(Math.Round(12 * CDbl(editbaffleEndZ.Text), 3))
                                Case 2
                                    editbaffleEndZ.Text = CStr(Math.Round(0.3048 * CDbl(editbaffleEndZ.Text), 3))
                                Case 3
                                    editbaffleEndZ.Text = CStr(Math.Round(30.48 * CDbl(editbaffleEndZ.Text), 3))
                                Case 4
                                    editbaffleEndZ.Text = CStr(Math.Round(304.8 * CDbl(editbaffleEndZ.Text), 3))
                            End Select
                            ' The baffle is redrawn in feet before the intersection test. If that
                            ' test reports true, the previous text values and position are
                            ' restored.
                            recentBaffleUpdate(baffleX, baffleZ)
                            baffleRegion = New System.Drawing.Region(Pat)
                            If intersect_new(baffleRegion, -1, -1, Baffle_id, -1, -1, -1, -1, -1, move_intersect) Then
                                ' last_x1, last_x2, last_y1 and last_y2 hold the previous field
                                ' text in display units, not graph coordinates.
                                editbafflestartX.Text = CStr(last_x1)
                                editbaffleEndX.Text = CStr(last_x2)
                                editbafflestartZ.Text = CStr(last_y1)
                                editbaffleEndZ.Text = CStr(last_y2)
                                ' The restored position comes from last_x and last_y, fields that
                                ' the block and CRAC cases also write.
                                baffleX = last_x
                                baffleZ = last_y
                                recentBaffleUpdate(baffleX, baffleZ)
                            End If
                            baffleRegion.Dispose()
                            ' Whatever was accepted, new or restored, is stored as the rollback
                            ' point for the next move.
                            last_x1 = CDbl(editbafflestartX.Text)
                            last_x2 = CDbl(editbaffleEndX.Text)
                            last_y1 = CDbl(editbafflestartZ.Text)
                            last_y2 = CDbl(editbaffleEndZ.Text)
                        End If
                End Select
            End If
        End If

    End Sub

End Class
