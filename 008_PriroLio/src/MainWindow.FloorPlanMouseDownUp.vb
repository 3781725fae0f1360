' Handles mouse presses and releases on the floor-plan design surface. On press it removes
' leftover highlight overlays, clears the selection for left or middle clicks, records the surface
' point under the cursor in zoom_on_x/zoom_on_z and replaces the tooltip. In pan or window-zoom
' mode, a right click works out which kind of object is selected and finds it by name in that
' kind's array, storing its index in a shared id field. It then shows that object's tooltip, and
' for racks, tiles and supcool units it also draws a highlight over the clicked segment. On
' release in window-zoom mode it turns the dragged zoomRect into a new zoom factor and a centred
' scroll position, and it stores base_l/base_w for the next window zoom.
Option Strict Off
Option Explicit On

Imports Welvoro.RSFLib
Imports Welvoro.CoolSim
Imports PriroLio.GraphicObjects
Imports System.Drawing.Printing


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Menu item whose Checked state decides, after each window zoom, whether the navigator is
    ''' shown at the new scroll position or closed.
    ''' </summary>
    Friend WithEvents menuNavigatorOn As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Visible width and height of the surface, in unzoomed surface units, measured at the end of
    ''' the last window zoom. MouseUp uses them as the numerator of the next zoom ratio, and its
    ''' range check only passes once they are positive.
    ''' </summary>
    Dim base_l, base_w As Double
    ''' <summary>
    ''' Zoom factor before and after the last window zoom. Both are written only in MouseUp, and
    ''' new_zoom is written only when the zoom actually changes.
    ''' </summary>
    Dim old_zoom, new_zoom As Object

    ''' <summary>
    ''' Runs on every press over the surface. A right click in pan or window-zoom mode shows
    ''' information on the selected object, and a press in pan mode records the anchor for dragging.
    ''' </summary>
    Private Sub DesignSurface2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DesignSurface2.MouseDown
        Dim i As Integer

        ' Removes highlight overlays left by an earlier right click, so at most one rack/tile or
        ' supcool highlight is on screen before any new one is drawn below.
        If (dummyrack1 IsNot Nothing) Then
            DesignSurface2.DeleteObject(dummyrack1)
            dummyrack1 = Nothing
        End If

        If (dummysupcool1 IsNot Nothing) Then
            DesignSurface2.DeleteObject(dummysupcool1)
            dummysupcool1 = Nothing
        End If

        ' Control.MouseButtons reads the buttons held right now rather than e.Button. Left and
        ' middle presses drop the selection, while a right press keeps it so the branch below can
        ' read it.
        If ((Control.MouseButtons = System.Windows.Forms.MouseButtons.Middle) Or (Control.MouseButtons = System.Windows.Forms.MouseButtons.Left)) Then

            DesignSurface2.SelectedObject = Nothing

        End If

        ' Converts the cursor to unzoomed surface coordinates. AutoScrollPosition is negative when
        ' scrolled, so it is subtracted before dividing by Zoom. For example, client X 300, scroll
        ' X -200 and Zoom 2 give (300 + 200) / 2 = 250.
        zoom_on_x = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface2.AutoScrollPosition.X) / (DesignSurface2.Zoom)
        zoom_on_z = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface2.AutoScrollPosition.Y) / (DesignSurface2.Zoom)
        tsk.Dispose()               'Disposed any ongoing tooltips
        tsk.InitialDelay() = 0      'Stops the Initial delay
        tsk.AutoPopDelay = 10      'Makes the ToolTip disappear within 0.01 second
        ' A fresh ToolTip is assigned, so the show routines below work on an instance that has not
        ' been disposed.
        tsk = New System.Windows.Forms.ToolTip()
        Dim cases As Integer
        Dim object_cases As String

        ' Object information appears only in pan or window-zoom mode, and only for the right
        ' button.
        If pan Or windowZoom Then
            If Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Then


                If (DesignSurface2.SelectedObject IsNot Nothing) Then

                    ' Maps the Type string to a branch number. Plural and singular forms share a
                    ' branch. The comparison is case-sensitive, so "supcool" must be lowercase. An
                    ' unmatched type leaves cases at 0, the ROOM branch, which does nothing.
                    object_cases = DesignSurface2.SelectedObject.Type

                    Select Case object_cases

                        Case "ROOM"
                            cases = 0
                        Case "CRAC"
                            cases = 1
                        Case "RACK"
                            cases = 2
                        Case "RACKS"
                            cases = 2
                        Case "TILE"
                            cases = 3
                        Case "TILES"
                            cases = 3
                        Case "BLOCK"
                            cases = 4
                        Case "BAFFLE"
                            cases = 5
                        Case "CABLE"
                            cases = 6
                        Case "GRILL"
                            cases = 7
                        Case "supcool"
                            cases = 8
                        Case "DUCT"
                            cases = 9
                    End Select

                    Select Case cases

                        ' Ducts are not searched here; the selected name is passed on and the
                        ' tooltip routine resolves it.
                        Case 9
                            Dim selectducts As String = DesignSurface2.SelectedObject.Name
                            showToolTipForDuct(selectducts)


                        Case 0

                        Case 1 'For Crac
                            If Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Then

                                ' Linear search by name sets the shared Crac_id for the tooltip
                                ' routine. If no name matches, neither Crac_id nor the tooltip is
                                ' touched.
                                For i = 0 To crack_count - 1
                                    If (crackObject(i).name = DesignSurface2.SelectedObject.Name) Then
                                        Crac_id = i
                                        showToolTipForCrac(1)
                                        Exit For
                                    End If
                                Next
                            End If

                        Case 7 'for gril
                            If Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Then

                                For i = 0 To gril_count - 1
                                    If (grilobject(i).name = DesignSurface2.SelectedObject.Name) Then
                                        Gril_id = i
                                        showToolTipForgril(1)
                                        Exit For
                                    End If
                                Next
                            End If

                        Case 8 'For SupCool
                            If Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Then
                                Dim X, Y, dy, dx As Double
                                Dim number As Integer
                                ' If no name matches, SupCool_id keeps its previous value, and
                                ' everything below then reads the unit at that stale index.
                                For i = 0 To SupCool_count - 1
                                    If (SupCoolobject(i).name = DesignSurface2.SelectedObject.Name) Then
                                        SupCool_id = i
                                        Exit For
                                    End If
                                Next

                                ' When xdv_plot is off, an XDV unit is split into num equal
                                ' segments, and only the segment under the cursor is highlighted.
                                ' Exit Sub then returns at once, which also skips hiding editPanel
                                ' and storing the pan anchor at the end.
                                If Not xdv_plot Then
                                    If (DesignSurface2.SelectedObject IsNot Nothing) Then
                                        If (SupCoolobject(SupCool_id).make = SupCoolList.XDV) Then
                                            Dim flg As Boolean = True
                                            ' align 0 means the segments run along X; any other
                                            ' value splits the unit along Y.
                                            If (SupCoolobject(SupCool_id).align = 0) Then
                                                X = DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                                X = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface2.AutoScrollPosition.X) / (DesignSurface2.Zoom)
                                                ' The cursor is made relative to the object's left
                                                ' edge and converted to model units. dx becomes the
                                                ' width of one segment in model units.
                                                X -= DesignSurface2.SelectedObject.X
                                                X = (X / convertGraphLength)
                                                dx = ((DesignSurface2.SelectedObject.Width / convertGraphLength) / SupCoolobject(SupCool_id).num)
                                                number = X / dx
                                                Dim remainder As Double = X Mod (dx)
                                                ' X Mod dx takes the sign of X, so subtracting the
                                                ' remainder truncates toward zero and gives the
                                                ' segment index. For example, width 600 with
                                                ' convertGraphLength 100 and num 3 gives dx = 2. A
                                                ' click 450 units in gives X = 4.5, remainder 0.5
                                                ' and number 2, so the highlight starts at object X
                                                ' + 400 and is 200 wide.
                                                number = (X - remainder) / (dx)
                                                X = (DesignSurface2.SelectedObject.X + number * dx * convertGraphLength)
                                                Y = DesignSurface2.SelectedObject.Y
                                                dy = DesignSurface2.SelectedObject.Height
                                                dx *= convertGraphLength
                                            Else
                                                Y = DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                                Y = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface2.AutoScrollPosition.Y) / (DesignSurface2.Zoom)
                                                Y -= DesignSurface2.SelectedObject.Y
                                                Y = (Y / convertGraphLength)
                                                dy = ((DesignSurface2.SelectedObject.Height / convertGraphLength) / SupCoolobject(SupCool_id).num)
                                                number = Y / dy
                                                Dim remainder As Double = Y Mod (dy)
                                                number = (Y - remainder) / (dy)
                                                X = DesignSurface2.SelectedObject.X
                                                Y = (DesignSurface2.SelectedObject.Y + number * dy * convertGraphLength)
                                                dx = DesignSurface2.SelectedObject.Width
                                                dy *= convertGraphLength
                                            End If
                                            ' The tooltip receives the zero-based segment index,
                                            ' and the highlight rectangle is drawn in surface
                                            ' units.
                                            showToolTipForsupcool(number, 1)
                                            drawsupcool(X, Y, dx, dy, 1)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                                ' XDO units get the same per-segment treatment when xdo_plot is
                                ' off, and also return early.
                                If Not xdo_plot Then
                                    If (DesignSurface2.SelectedObject IsNot Nothing) Then
                                        If (SupCoolobject(SupCool_id).make = SupCoolList.XDO) Then
                                            Dim flg As Boolean = True
                                            If (SupCoolobject(SupCool_id).align = 0) Then
                                                X = DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                                X = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface2.AutoScrollPosition.X) / (DesignSurface2.Zoom)
                                                X -= DesignSurface2.SelectedObject.X
                                                X = (X / convertGraphLength)
                                                dx = ((DesignSurface2.SelectedObject.Width / convertGraphLength) / SupCoolobject(SupCool_id).num)
                                                number = X / dx
                                                Dim remainder As Double = X Mod (dx)
                                                number = (X - remainder) / (dx)
                                                X = (DesignSurface2.SelectedObject.X + number * dx * convertGraphLength)
                                                Y = DesignSurface2.SelectedObject.Y
                                                dy = DesignSurface2.SelectedObject.Height
                                                dx *= convertGraphLength
                                            Else
                                                Y = DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                                Y = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface2.AutoScrollPosition.Y) / (DesignSurface2.Zoom)
                                                Y -= DesignSurface2.SelectedObject.Y
                                                Y = (Y / convertGraphLength)
                                                dy = ((DesignSurface2.SelectedObject.Height / convertGraphLength) / SupCoolobject(SupCool_id).num)
                                                number = Y / dy
                                                Dim remainder As Double = Y Mod (dy)
                                                number = (Y - remainder) / (dy)
                                                X = DesignSurface2.SelectedObject.X
                                                Y = (DesignSurface2.SelectedObject.Y + number * dy * convertGraphLength)
                                                dx = DesignSurface2.SelectedObject.Width
                                                dy *= convertGraphLength
                                            End If
                                            showToolTipForsupcool(number, 1)
                                            drawsupcool(X, Y, dx, dy, 1)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                                ' Fallback for other makes, or when segment plotting is on: the
                                ' whole unit is one segment. dx is the full width, so a click
                                ' inside the object gives number 0 and the highlight covers the
                                ' entire object. The offset here is taken from
                                ' SupCoolGraphicobject rather than from the selected object.
                                If (SupCoolobject(SupCool_id).align = 0) Then
                                    X = DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                    X = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface2.AutoScrollPosition.X) / (DesignSurface2.Zoom)
                                    X -= SupCoolobject(SupCool_id).SupCoolGraphicobject.X
                                    X = (X / convertGraphLength)
                                    dx = (DesignSurface2.SelectedObject.Width / convertGraphLength)
                                    number = X / dx
                                    ' Same truncation as above. For example, offset 3.2 with dx 5
                                    ' gives remainder 3.2 and number 0.
                                    Dim remainder As Double = X Mod (dx)
                                    number = (X - remainder) / (dx)
                                    X = (DesignSurface2.SelectedObject.X)
                                    Y = DesignSurface2.SelectedObject.Y
                                    dy = DesignSurface2.SelectedObject.Height
                                    dx *= convertGraphLength
                                Else
                                    Y = DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                    Y = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface2.AutoScrollPosition.Y) / (DesignSurface2.Zoom)
                                    Y -= SupCoolobject(SupCool_id).SupCoolGraphicobject.Y
                                    Y = (Y / convertGraphLength)
                                    dy = (DesignSurface2.SelectedObject.Height / convertGraphLength)
                                    number = Y / dy
                                    Dim remainder As Double = Y Mod (dy)
                                    number = (Y - remainder) / (dy)
                                    X = DesignSurface2.SelectedObject.X
                                    Y = DesignSurface2.SelectedObject.Y
                                    dx = DesignSurface2.SelectedObject.Width
                                    dy *= convertGraphLength

                                End If
                                showToolTipForsupcool(number, 1)
                                drawsupcool(X, Y, dx, dy, 1)

                                ' The selection is dropped once the highlight is drawn, so the
                                ' next click starts clean.
                                DesignSurface2.SelectedObject = Nothing
                            End If

                        ' Racks are handled like the supcool fallback. dx and dy are the whole
                        ' object, so the highlight always covers the full rack, and number is 0
                        ' for clicks inside it.
                        Case 2
                            If Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Then
                                Dim X, Y, dy, dx As Double
                                Dim number As Integer
                                For i = 0 To rack_count - 1
                                    If (rackObject(i).name = DesignSurface2.SelectedObject.Name) Then
                                        Rack_id = i
                                        Exit For
                                    End If
                                Next

                                ' rackAlign 0 measures the click along X from the rack graphic's
                                ' left edge; any other value measures along Y.
                                If rackObject(Rack_id).rackAlign = 0 Then

                                    X = DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                    X = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface2.AutoScrollPosition.X) / (DesignSurface2.Zoom)
                                    X -= rackObject(Rack_id).rackGraphicobject.X
                                    X = (X / convertGraphLength)
                                    dx = (DesignSurface2.SelectedObject.Width / convertGraphLength)
                                    number = X / dx
                                    Dim remainder As Double = X Mod (dx)
                                    number = (X - remainder) / (dx)
                                    X = (DesignSurface2.SelectedObject.X)
                                    Y = DesignSurface2.SelectedObject.Y
                                    dy = DesignSurface2.SelectedObject.Height
                                    dx *= convertGraphLength
                                Else
                                    Y = DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                    Y = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface2.AutoScrollPosition.Y) / (DesignSurface2.Zoom)
                                    Y -= rackObject(Rack_id).rackGraphicobject.Y
                                    Y = (Y / convertGraphLength)
                                    dy = (DesignSurface2.SelectedObject.Height / convertGraphLength)
                                    number = Y / dy
                                    Dim remainder As Double = Y Mod (dy)
                                    number = (Y - remainder) / (dy)
                                    X = DesignSurface2.SelectedObject.X
                                    Y = DesignSurface2.SelectedObject.Y
                                    dx = DesignSurface2.SelectedObject.Width
                                    dy *= convertGraphLength
                                End If
                                showToolTipForRack(number, 1)

                                drawRack(X, Y, dx, dy, 1)
                                DesignSurface2.SelectedObject = Nothing
                            End If

                        ' Tiles split into num segments like XDV/XDO units and compute the clicked
                        ' segment the same way. The highlight is drawn with drawRack.
                        Case 3 'For TILE update for the array of tiles
                            If Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Then
                                Dim X, Y, dy, dx As Double
                                Dim number As Integer
                                For i = 0 To tile_count - 1
                                    If (tileobject(i).name = DesignSurface2.SelectedObject.Name) Then
                                        Tile_id = i
                                        Exit For
                                    End If
                                Next

                                If tileobject(Tile_id).align = 0 Then
                                    X = DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                    X = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface2.AutoScrollPosition.X) / (DesignSurface2.Zoom)
                                    X -= DesignSurface2.SelectedObject.X
                                    X = (X / convertGraphLength)
                                    dx = ((DesignSurface2.SelectedObject.Width / convertGraphLength) / tileobject(Tile_id).num)
                                    number = X / dx
                                    Dim remainder As Double = X Mod (dx)
                                    number = (X - remainder) / (dx)
                                    X = (DesignSurface2.SelectedObject.X + number * dx * convertGraphLength)
                                    Y = DesignSurface2.SelectedObject.Y
                                    dy = DesignSurface2.SelectedObject.Height
                                    dx *= convertGraphLength
                                Else
                                    Y = DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                    Y = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface2.AutoScrollPosition.Y) / (DesignSurface2.Zoom)
                                    Y -= DesignSurface2.SelectedObject.Y
                                    Y = (Y / convertGraphLength)
                                    ' Vertical tile rows: dy is one segment's height in model
                                    ' units. For example, height 800, convertGraphLength 100 and
                                    ' num 4 give dy 2, and a click 500 units down gives number 2
                                    ' and a highlight at Y + 400.
                                    dy = ((DesignSurface2.SelectedObject.Height / convertGraphLength) / tileobject(Tile_id).num)
                                    number = Y / dy
                                    Dim remainder As Double = Y Mod (dy)
                                    number = (Y - remainder) / (dy)
                                    X = DesignSurface2.SelectedObject.X
                                    Y = (DesignSurface2.SelectedObject.Y + number * dy * convertGraphLength)
                                    dx = DesignSurface2.SelectedObject.Width
                                    dy *= convertGraphLength
                                End If
                                showToolTipForTileOnLayout(number, 1)
                                drawRack(X, Y, dx, dy, 1)
                                DesignSurface2.SelectedObject = Nothing
                            End If

                        ' Blocks, baffles and cables only show a tooltip after the same name
                        ' search; no highlight is drawn.
                        Case 4 'For block
                            If Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Then

                                For i = 0 To block_count - 1
                                    If (blockObject(i).name = DesignSurface2.SelectedObject.Name) Then
                                        Block_id = i
                                        showToolTipForBlock(1)
                                        Exit For
                                    End If
                                Next
                            End If

                        Case 5 'For baffle
                            If Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Then

                                ' Baffles live in a list, so its Count bounds the search instead
                                ' of a separate counter.
                                For i = 0 To arlBaffleObject.Count - 1
                                    If (arlBaffleObject(i).name = DesignSurface2.SelectedObject.Name) Then
                                        Baffle_id = i
                                        showToolTipForBaffle(1)
                                        Exit For
                                    End If
                                Next
                            End If
                        Case 6 'For Cable
                            If Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Then

                                For i = 0 To cable_count - 1
                                    If (cableObject(i).name = DesignSurface2.SelectedObject.Name) Then
                                        Cable_id = i
                                        showToolTipForCable(1)
                                        Exit For
                                    End If
                                Next
                            End If

                    End Select
                End If
                ' editPanel is hidden on every right click in these modes, even when nothing is
                ' selected.
                editPanel.Visible = False

            End If
        End If

        ' Stores the scroll and screen-mouse positions as the drag anchor. Later pan movement
        ' compares against these.
        If (pan) Then
            scr_x1 = DesignSurface2.AutoScrollPosition.X
            scr_y1 = DesignSurface2.AutoScrollPosition.Y
            mouse_x1 = MousePosition.X
            mouse_y1 = MousePosition.Y
        End If

    End Sub

    ''' <summary>
    ''' Runs on release. It resets the pan anchor and, in window-zoom mode, applies the rectangle
    ''' drawn by the user.
    ''' </summary>
    Private Sub DesignSurface2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DesignSurface2.MouseUp
        Dim tmppnt As System.Drawing.Point

        ' Re-anchors at the release point, so a later drag starts from where the surface now sits.
        If (pan) Then
            scr_x1 = DesignSurface2.AutoScrollPosition.X
            scr_y1 = DesignSurface2.AutoScrollPosition.Y
            mouse_x1 = Control.MousePosition.X
            mouse_y1 = Control.MousePosition.Y
        End If

        If (windowZoom) Then
            ' Only a zoomRect still registered on the surface is applied; it is removed at the
            ' end, so each rectangle is used once.
            If DesignSurface2.drawingObjects.Contains(zoomRect) Then

                If (zoomRect IsNot Nothing) Then

                    Dim zoom_x As Double
                    Dim zoom_y As Double
                    Dim zoom_w As Double
                    Dim zoom_h As Double

                    ' Rectangle origin and size in model units relative to Origin_x/Origin_y,
                    ' rounded to two decimals.
                    zoom_x = Math.Round(((zoomRect.X - Origin_x) / convertGraphLength), 2)
                    zoom_y = Math.Round(((zoomRect.Y - Origin_y) / convertGraphLength), 2)
                    zoom_w = Math.Round((zoomRect.Width / convertGraphLength), 2)
                    zoom_h = Math.Round((zoomRect.Height / convertGraphLength), 2)

                    ' The zoom is fitted to the rectangle's larger model dimension. The ratio
                    ' visible extent / rectangle extent scales the current zoom. It is applied
                    ' only when Zoom times that extent lies strictly between 1 and 20 times the
                    ' rectangle's size. For example, Zoom 1, base_l 800 and width 200 pass (800
                    ' lies between 200 and 4000), so Zoom becomes 4. A width of 30 fails (800 is
                    ' not below 600), and the zoom stays unchanged.
                    If (zoom_w >= zoom_h) Then
                        old_zoom = DesignSurface2.Zoom
                        If ((DesignSurface2.Zoom * base_l > zoomRect.Width And DesignSurface2.Zoom * base_l < 20 * zoomRect.Width)) Then
                            DesignSurface2.Zoom *= (base_l / zoomRect.Width)
                            new_zoom = DesignSurface2.Zoom
                        Else
                        End If
                    Else
                        old_zoom = DesignSurface2.Zoom
                        If ((DesignSurface2.Zoom * base_w > zoomRect.Height) And (DesignSurface2.Zoom * base_w < 20 * zoomRect.Height)) Then
                            DesignSurface2.Zoom *= (base_w / zoomRect.Height)
                            new_zoom = DesignSurface2.Zoom
                        Else
                        End If
                    End If


                    ' Scrolling is reset first, so AutoScrollPosition reads (0, 0) in the next
                    ' lines. tmppnt is then the rectangle's pixel offset at the new zoom: Zoom *
                    ' convertGraphLength * (zoom_x + Origin_x / convertGraphLength), which equals
                    ' Zoom * zoomRect.X.
                    DesignSurface2.AutoScrollPosition = New System.Drawing.Point(0, 0)

                    tmppnt = New System.Drawing.Point
                    tmppnt.X = DesignSurface2.Zoom * convertGraphLength * (zoom_x + Origin_x / convertGraphLength) - DesignSurface2.AutoScrollPosition.X
                    tmppnt.Y = DesignSurface2.Zoom * convertGraphLength * (zoom_y + Origin_y / convertGraphLength) - DesignSurface2.AutoScrollPosition.Y

                    Dim x As Double
                    Dim y As Double
                    Dim w As Double
                    Dim h As Double

                    ' Converts that pixel offset back to model units. w and h become the far edges
                    ' of the view, since the surface's pixel size divided by Zoom *
                    ' convertGraphLength is the visible extent.
                    x = Math.Round((tmppnt.X / (convertGraphLength * DesignSurface2.Zoom) - Origin_x / convertGraphLength), 2)
                    y = Math.Round((tmppnt.Y / (convertGraphLength * DesignSurface2.Zoom) - Origin_y / convertGraphLength), 2)
                    w = Math.Round((DesignSurface2.Width / (DesignSurface2.Zoom * convertGraphLength)), 2) + x
                    h = Math.Round((DesignSurface2.Height / (DesignSurface2.Zoom * convertGraphLength)), 2) + y

                    ' Shifts the origin back by half the spare room, so the rectangle sits centred
                    ' in the view. For example, a visible width of 10 and a rectangle width of 4
                    ' move zoom_x left by 3.
                    zoom_x -= (w - x - zoom_w) / 2
                    zoom_y -= (h - y - zoom_h) / 2

                    ' Recomputes the pixel offset from the centred model origin. Scroll is still
                    ' (0, 0), so the subtraction adds nothing.
                    tmppnt.X = DesignSurface2.Zoom * convertGraphLength * (zoom_x + Origin_x / convertGraphLength) - DesignSurface2.AutoScrollPosition.X
                    tmppnt.Y = DesignSurface2.Zoom * convertGraphLength * (zoom_y + Origin_y / convertGraphLength) - DesignSurface2.AutoScrollPosition.Y

                    ' The visible extent in unzoomed surface units becomes the base for the next
                    ' window zoom's ratio and range check.
                    base_l = (w - x) * convertGraphLength
                    base_w = (h - y) * convertGraphLength

                    ' WinForms takes a positive offset here even though AutoScrollPosition reads
                    ' back negative afterwards.
                    DesignSurface2.AutoScrollPosition = tmppnt
                    If Me.menuNavigatorOn.Checked Then
                        ShowTheNavigator(tmppnt.X, tmppnt.Y)
                    Else
                        CloseTheNavigator()
                    End If
                    DesignSurface2.Invalidate()

                    ' The rectangle is removed and zoomRect is cleared, so the Contains check
                    ' above fails until a new rectangle is drawn.
                    DesignSurface2.DeleteObject(zoomRect)
                    DesignSurface2.Invalidate()
                    zoomRect = Nothing

                End If
            End If
        End If
    End Sub

End Class
