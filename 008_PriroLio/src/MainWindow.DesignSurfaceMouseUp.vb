Imports PriroLio.GraphicObjects
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Welvoro.CoolSim
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ends a mouse gesture on the design surface. In order, it finishes a window or rubber-band
    ''' selection, applies a drawn zoom window, moves the navigator after a pan, and otherwise snaps
    ''' the dragged item or group to the tile grid and rewrites its position fields. Most state is
    ''' form-level, so the order of the steps matters: selection cleanup runs before the type
    ''' dispatch, and the selection rectangles are re-added last.
    ''' </summary>
    Private Sub designsurface1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DesignSurface1.MouseUp
        ' Stays 0 when the selected Type matches none of the names below, which sends it to the
        ' empty ROOM case.
        Dim type As Integer
        ' Only the CRAC case uses x and y. There they end as the snapped position in base length
        ' units, which is passed to recentCrackUpdate. Every other case declares its own locals.
        Dim x, y As Double
        ' win_select is on while a window selection is drawn. On release the drawn rectangle
        ' becomes the selection and the items inside it are gathered.
        If win_select Then
            ' The window selection completes only while the drawn rectangle is still one of the
            ' surface's drawing objects. If it is not, nothing is gathered and win_select stays
            ' set for the next release.
            If DesignSurface1.drawingObjects.Contains(mselectrect) Then
                ' Selecting the rectangle sends the rest of this handler down the SELECT2 paths.
                ' Both the cleanup below and the group move pair those paths with mselectrect and
                ' mselectedobject.
                DesignSurface1.SelectedObject = mselectrect
                mv_flag = False
                ' mv_flag ends as the Boolean that addtowindowSelect returns. The Count test just
                ' below reads mselectedobject straight after this call.
                mv_flag = addtowindowSelect()
                ' win_select is cleared only when mselectrect is still on the surface; otherwise
                ' the window mode stays on for the next release.
                win_select = False
                ' findtheBBox is asked for a bounding box only when at least one item was
                ' gathered.
                If mselectedobject.Count > 0 Then
                    ' SBox is the bounding box of the gathered items. SBox_X and SBox_Y keep the
                    ' offset of the drawn rectangle from it; a rectangle at X 100 and a box at X
                    ' 130 give -30. With no items gathered, both keep their previous values.
                    SBox = findtheBBox()
                    SBox_X = mselectrect.X - SBox.X
                    SBox_Y = mselectrect.Y - SBox.Y
                End If
            End If
        Else
            ' Outside window selection, releasing on an ordinary item shows its edit panel. The
            ' window rectangle itself never opens it.
            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' Is compares references. Only this exact rectangle instance is excluded, not
                ' other objects that share its Type.
                If Not DesignSurface1.SelectedObject Is mselectrect Then
                    editPanel.Visible = True
                End If
            End If
        End If
        ' A finished rubber-band selection makes selectRect the selected object and ends
        ' mouse_select. As above, the mode ends only if the rectangle is on the surface.
        If mouse_select Then
            ' This mirrors the window check. The rubber-band rectangle must still be on the
            ' surface, otherwise mouse_select stays set and the rectangle is not selected.
            If DesignSurface1.drawingObjects.Contains(selectRect) Then
                ' Once selectRect is selected, both the SELECT cleanup below and the case 9 group
                ' move act on it.
                DesignSurface1.SelectedObject = selectRect
                mouse_select = False
            End If
        Else
            ' This branch also runs when mselectrect is the selection and mouse_select is off, so
            ' it can show the panel for the window rectangle. The SELECT and SELECT2 test right
            ' after hides it again.
            If Not DesignSurface1.SelectedObject Is Nothing Then
                If Not DesignSurface1.SelectedObject Is selectRect Then
                    editPanel.Visible = True
                End If
            End If
        End If
        ' The Type reads that follow need a selection, so they are guarded against having none.
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' Both kinds of selection rectangle hide the edit panel, even if one of the checks
            ' above has just shown it.
            If DesignSurface1.SelectedObject.Type = "SELECT" Or DesignSurface1.SelectedObject.Type = "SELECT2" Then
                editPanel.Visible = False
                If DesignSurface1.SelectedObject.Type = "SELECT" Then
                    ' An empty rubber-band selection has nothing to move, so its rectangle is
                    ' removed and the field cleared. Later Contains(selectRect) checks then fail.
                    If selectedObject.Count = 0 Then
                        ' The rectangle is removed from the surface while the field still refers
                        ' to it. Only after that is the field cleared.
                        DesignSurface1.DeleteObject(selectRect)
                        selectRect = Nothing
                    End If
                End If
                ' This is a separate If rather than an Else. The two Type strings differ, so at
                ' most one of the two cleanups runs on a release.
                If DesignSurface1.SelectedObject.Type = "SELECT2" Then
                    ' Same rule for the window selection and mselectrect.
                    If mselectedobject.Count = 0 Then
                        DesignSurface1.DeleteObject(mselectrect)
                        mselectrect = Nothing
                    End If
                End If
            End If
        End If
        ' Window zoom: the drawn zoomRect is fitted to the visible area and then scrolled to its
        ' centre. Nothing happens unless zoomRect is on the surface.
        If windowZoom = True Then
            ' Surface membership is tested before the Nothing test. The zoom is computed only when
            ' both pass.
            If DesignSurface1.drawingObjects.Contains(zoomRect) Then
                If Not zoomRect Is Nothing Then
                    ' l1 and w1 are the window's width and height in length units. x2 and y2 later
                    ' hold the left and top edges of the visible area, and x3 and y3 its right and
                    ' bottom edges.
                    Dim l1, w1, x1, y1, x2, y2 As Double
                    ' Corner and size of the drawn window in length units relative to the origin,
                    ' rounded to two decimals. Origin_x 50, convertGraphLength 10 and zoomRect.X
                    ' 120 give an x1 of 7.
                    x1 = Math.Round((zoomRect.X - Origin_x) / convertGraphLength, 2)
                    ' Math.Round with a digit count uses round-half-to-even, so a value of exactly
                    ' 7.125 is stored as 7.12, not 7.13.
                    y1 = Math.Round((zoomRect.Y - Origin_y) / convertGraphLength, 2)
                    ' The size is not offset by the origin. A zoomRect 200 drawing units wide at
                    ' convertGraphLength 10 gives an l1 of 20.
                    l1 = Math.Round((zoomRect.Width) / convertGraphLength, 2)
                    w1 = Math.Round((zoomRect.Height) / convertGraphLength, 2)
                    ' The longer side of the window is fitted: its width against base_l, otherwise
                    ' its height against base_w.
                    If l1 >= w1 Then
                        ' A square window, where l1 equals w1, takes this width branch. old_zoom
                        ' is read before the range test, so it holds the earlier zoom even when
                        ' the zoom is left unchanged.
                        old_zoom = DesignSurface1.Zoom
                        ' Zoom * base_l / width is the zoom at which the drawn window spans the
                        ' visible width. It is applied only when that value lies strictly between
                        ' 1 and 20. For example, Zoom 1, base_l 800 and width 200 give 4, which is
                        ' applied. Width 30 gives about 26.7, and the zoom stays as it is.
                        ' old_zoom is recorded in both cases, new_zoom only when the zoom changes.
                        If ((DesignSurface1.Zoom * base_l > zoomRect.Width) And (DesignSurface1.Zoom * base_l < (20 * zoomRect.Width))) Then
                            ' The ratio scales the current zoom rather than replacing it. Zoom 2,
                            ' base_l 400 and a width of 100 pass the test (800 lies between 100
                            ' and 2000) and give 2 * 4 = 8.
                            DesignSurface1.Zoom = DesignSurface1.Zoom * (base_l / zoomRect.Width)
                            new_zoom = DesignSurface1.Zoom
                        Else
                            'unchanged
                        End If
                    Else
                        old_zoom = DesignSurface1.Zoom
                        ' Same rule for the height against base_w.
                        If ((DesignSurface1.Zoom * base_w > zoomRect.Height) And (DesignSurface1.Zoom * base_w < (20 * zoomRect.Height))) Then
                            ' Zoom 1, base_w 600 and a height of 150 pass the test (600 lies
                            ' between 150 and 3000) and give a zoom of 4.
                            DesignSurface1.Zoom = DesignSurface1.Zoom * (base_w / zoomRect.Height)
                            new_zoom = DesignSurface1.Zoom
                        Else
                            'unchanged
                        End If
                    End If
                    ' The scroll is reset to the top-left first, so the AutoScrollPosition terms
                    ' below read zero and new_point comes out as an absolute scaled position.
                    DesignSurface1.AutoScrollPosition = New System.Drawing.Point(0, 0)
                    ' new_point is filled in twice: first for the uncentred corner, used to
                    ' measure the visible area, then for the centred corner, which is the one
                    ' actually scrolled to.
                    Dim new_point As New System.Drawing.Point
                    ' Scaled position of the window corner, which is the zoom times its drawing
                    ' coordinate. With Zoom 4, convertGraphLength 10, x1 7 and Origin_x 50 this is
                    ' 4 * 10 * (7 + 5) = 480. Assigning a Double to Point.X converts it to
                    ' Integer, rounding to the nearest value.
                    new_point.X = DesignSurface1.Zoom * convertGraphLength * (x1 + (Origin_x / convertGraphLength)) - DesignSurface1.AutoScrollPosition.X
                    ' This is the vertical counterpart. The AutoScrollPosition.Y term also reads
                    ' zero because of the reset just above.
                    new_point.Y = DesignSurface1.Zoom * convertGraphLength * (y1 + (Origin_y / convertGraphLength)) - DesignSurface1.AutoScrollPosition.Y
                    ' x2 and y2 map the integer scroll point back to length units. They equal x1
                    ' and y1 apart from the Integer rounding of the point, and they are the left
                    ' and top edges of what will be visible.
                    x2 = Math.Round((new_point.X / (convertGraphLength * DesignSurface1.Zoom)) - (Origin_x / convertGraphLength), 2)
                    ' With a new_point.Y of 480, Zoom 4, convertGraphLength 10 and Origin_y 50, y2
                    ' is 480 / 40 - 5 = 7.
                    y2 = Math.Round((new_point.Y / (convertGraphLength * DesignSurface1.Zoom)) - (Origin_y / convertGraphLength), 2)
                    Dim x3, y3 As Double
                    ' x3 and y3 are the right and bottom edges of the visible area: the surface
                    ' size divided by the scaled unit, plus the left or top edge. An 800-pixel
                    ' surface at Zoom 4 with convertGraphLength 10 shows 20 units, so an x2 of 7
                    ' gives an x3 of 27.
                    x3 = (Math.Round((DesignSurface1.Width) / (DesignSurface1.Zoom * convertGraphLength), 2)) + x2
                    ' The bottom edge comes from the surface height in the same way. 600 pixels at
                    ' Zoom 4 and convertGraphLength 10 show 15 units, so a y2 of 7 gives a y3 of
                    ' 22.
                    y3 = (Math.Round((DesignSurface1.Height) / (DesignSurface1.Zoom * convertGraphLength), 2)) + y2
                    ' Centres the window by splitting the spare visible length evenly on both
                    ' sides. A visible length of 20 units and a 12-unit window move x1 back by 4.
                    ' When the window is longer than the visible length the shift is negative, and
                    ' the corner moves the other way.
                    x1 = x1 - ((x3 - x2 - l1) / 2)
                    ' This is the vertical counterpart. A visible height of 15 units and an
                    ' 11-unit window move y1 back by 2.
                    y1 = y1 - ((y3 - y2 - w1) / 2)
                    ' Recomputes the scroll point from the centred corner.
                    new_point.X = DesignSurface1.Zoom * convertGraphLength * (x1 + (Origin_x / convertGraphLength)) - DesignSurface1.AutoScrollPosition.X
                    new_point.Y = DesignSurface1.Zoom * convertGraphLength * (y1 + (Origin_y / convertGraphLength)) - DesignSurface1.AutoScrollPosition.Y
                    ' base_l and base_w keep the visible extent in unscaled drawing units, roughly
                    ' the surface size divided by the zoom, for the next zoom test. For example,
                    ' 20 units at convertGraphLength 10 give 200.
                    base_l = (x3 - x2) * convertGraphLength
                    ' base_l and base_w are computed after the zoom change. The next window zoom
                    ' is therefore tested against the extent visible at the new zoom, not the old
                    ' one.
                    base_w = (y3 - y2) * convertGraphLength
                    'set the new autoscroll point for new zoom ...both scroll bars 
                    DesignSurface1.AutoScrollPosition = new_point
                    ' The navigator gets the same scroll point; when the menu item is off, the
                    ' navigator is closed instead.
                    If menuNavigatorOn.Checked Then
                        ' The navigator gets the same positive point that was just assigned to
                        ' AutoScrollPosition. Reading AutoScrollPosition back would give the
                        ' negated values instead.
                        ShowTheNavigator(new_point.X, new_point.Y)
                    Else
                        CloseTheNavigator()
                    End If
                    ' zoomRect is removed and cleared after use, so the next release does not zoom
                    ' again on the same rectangle.
                    DesignSurface1.Invalidate()
                    DesignSurface1.DeleteObject(zoomRect)
                    DesignSurface1.Invalidate()
                    ' The field is cleared only after DeleteObject, so the delete still receives
                    ' the rectangle.
                    zoomRect = Nothing
                End If
            End If
        End If
        ' Pan: only the navigator is moved here, and only above zoom 1.0.
        If pan = True Then

            ' At a zoom of 1.0 or less, a pan leaves the navigator alone.
            If DesignSurface1.Zoom > 1.0 Then
                ' diff_x and diff_y are screen-pixel differences. mouse_x and mouse_y come from
                ' MousePosition, recorded in the zoom and pan Else branch at the end of the
                ' dispatch on an earlier release.
                Dim diff_x, diff_y As Integer
                Dim new_p As New System.Drawing.Point
                ' Mouse travel in screen pixels since mouse_x and mouse_y were recorded.
                diff_x = MousePosition.X - mouse_x
                diff_y = MousePosition.Y - mouse_y
                ' AutoScrollPosition reads back negative in Windows Forms, so the stored scroll is
                ' made positive before the drag is subtracted. A scroll of 200 and a drag of 30
                ' pixels to the right give 170.
                new_p.X = Math.Abs(scr_x) - diff_x
                new_p.Y = Math.Abs(scr_y) - diff_y
                ' Unlike the zoom path, a pan does not close the navigator when the menu item is
                ' unchecked. The navigator is simply not moved.
                If menuNavigatorOn.Checked Then
                    ShowTheNavigator(new_p.X, new_p.Y)
                End If
            End If
        End If
        ' Item handling runs only outside zoom and pan modes. In those modes the final Else branch
        ' records the pan baseline instead.
        If windowZoom = False And pan = False Then
            ' Drag previews are removed and cleared on every release, so none stays on the surface
            ' after the drop.
            If Not dummytile1 Is Nothing Then
                ' Each preview is deleted only when it is set, and then cleared, so a later
                ' release does not try to remove it again.
                DesignSurface1.DeleteObject(dummytile1)
                dummytile1 = Nothing
            End If
            If Not dummytile2 Is Nothing Then
                DesignSurface1.DeleteObject(dummytile2)
                dummytile2 = Nothing
            End If
            If Not dummyrack1 Is Nothing Then
                DesignSurface1.DeleteObject(dummyrack1)
                dummyrack1 = Nothing
            End If
            If Not dummysupcool1 Is Nothing Then
                DesignSurface1.DeleteObject(dummysupcool1)
                dummysupcool1 = Nothing
            End If
            If Not dummyrack2 Is Nothing Then
                DesignSurface1.DeleteObject(dummyrack2)
                dummyrack2 = Nothing
            End If
            If Not dummyblock Is Nothing Then
                DesignSurface1.DeleteObject(dummyblock)
                dummyblock = Nothing
            End If
            ' Maps the selected item's Type string to a case number. RACKS and TILES go to the
            ' single rack and tile cases, and supcool is matched in lower case.
            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' Each test is a separate If rather than an ElseIf. Because every Type string is
                ' distinct, at most one of them assigns type.
                If DesignSurface1.SelectedObject.Type = "ROOM" Then
                    type = 0
                End If
                If DesignSurface1.SelectedObject.Type = "CRAC" Then
                    type = 1
                End If
                If DesignSurface1.SelectedObject.Type = "RACK" Or DesignSurface1.SelectedObject.Type = "RACKS" Then
                    type = 2
                End If
                If DesignSurface1.SelectedObject.Type = "TILE" Or DesignSurface1.SelectedObject.Type = "TILES" Then
                    type = 3
                End If
                If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                    type = 4
                End If
                If DesignSurface1.SelectedObject.Type = "BAFFLE" Or DesignSurface1.SelectedObject.Type = "BAFFLE" Then
                    type = 5
                End If
                If DesignSurface1.SelectedObject.Type = "CABLE" Then
                    type = 6
                End If
                If DesignSurface1.SelectedObject.Type = "GRILL" Then
                    type = 7
                End If
                ' String equality follows Option Compare. Under the default Binary setting the
                ' match is case-sensitive, so an upper-case Type would not reach case 8.
                If DesignSurface1.SelectedObject.Type = "supcool" Then
                    type = 8
                End If
                If DesignSurface1.SelectedObject.Type = "SELECT" Then
                    type = 9
                End If
                If DesignSurface1.SelectedObject.Type = "SELECT2" Then
                    type = 10
                End If
            End If
            ' Case numbers 0 to 10 follow the mapping above, and there is no Case Else.
            If Not DesignSurface1.SelectedObject Is Nothing Then
                Select Case type
                    ' A room release does no snapping here. The post-move block at the end of the
                    ' handler also skips rooms.
                    Case 0 'ROOM
                    Case 1 'CRAC
                        x = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                        y = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
                        ' Snapping starts from the stored XPos and YPos, each converted with
                        ' returntofeetindex using its own unit, not from the dropped graphic.
                        x = returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit)
                        y = returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit)
                        ' The second snapToGrid_New argument selects the grid by tile size: 1 when
                        ' TILE_SIZE is below 2, otherwise 0. The third argument is 0 for X and 1
                        ' for the second axis. Every snap in this handler follows this pattern.
                        If TILE_SIZE < 2 Then
                            x = snapToGrid_New(x, 1, 0)
                            y = snapToGrid_New(y, 1, 1)
                        Else
                            x = snapToGrid_New(x, 0, 0)
                            y = snapToGrid_New(y, 0, 1)
                        End If
                        ' XPos and YPos hold the snapped base-unit value until the text round trip
                        ' below.
                        crackObject(Crac_id).XPos = x
                        crackObject(Crac_id).YPos = y

                        ' statObject, dirObject, recObject and makeText are taken off the surface
                        ' before the fields and recentCrackUpdate are updated. Any of them that is
                        ' Nothing is skipped.
                        If Not crackObject(Crac_id).statObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                        End If
                        If Not crackObject(Crac_id).dirObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                        End If
                        If Not crackObject(Crac_id).recObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                        End If
                        If Not crackObject(Crac_id).makeText Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                        End If

                        ' The fields show the snapped position in each field's selected unit,
                        ' rounded to 4 places; 3.14159 shows as 3.1416.
                        editCrackXInput.Text = Math.Round(returnUsingUnit(crackObject(Crac_id).XPos, editCrackXUnit.SelectedIndex), 4)
                        editCrackYInput.Text = Math.Round(returnUsingUnit(crackObject(Crac_id).YPos, editCrackYUnit.SelectedIndex), 4)
                        ' XPos and YPos are read back from the text, so they end up in the field's
                        ' unit and carry the 4-place rounding. This Text-to-Double assignment is
                        ' an implicit conversion and compiles only with Option Strict Off.
                        crackObject(Crac_id).XPos = editCrackXInput.Text
                        crackObject(Crac_id).YPos = editCrackYInput.Text
                        ' recentCrackUpdate receives the snapped base-unit values, while the other
                        ' single-item cases pass drawing coordinates.
                        recentCrackUpdate(x, y)
                    ' Case 8 snaps a supcool item by the start point of the sub-record its make
                    ' selects, refreshes its editors when it moved far enough, and then handles a
                    ' right-click or Ctrl split.
                    Case 8
                        ' xmod and ymod carry a drawing position. xmodsize and ymodsize first hold
                        ' the graphic's size, and in the split code they hold the size of one
                        ' part.
                        Dim xmod, ymod, xmodsize, ymodsize As Double
                        ' The dropped graphic's drawing position is kept in new_xdvx and new_xdvz
                        ' before snapping, for the change test below.
                        xmod = DesignSurface1.SelectedObject.X
                        ymod = DesignSurface1.SelectedObject.Y
                        ' old_xdvx and old_xdvz are not assigned in this handler. The change test
                        ' below compares against whatever values they last received.
                        new_xdvx = xmod
                        new_xdvz = ymod
                        ' make selects the sub-record that holds the position: 0 uses XDV, 1 uses
                        ' XDO, and any other value uses Diff.
                        If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                            If TILE_SIZE < 2 Then
                                ' Drawing position = snapped length * convertGraphLength + origin
                                ' - sdx. A snapped 4 with convertGraphLength 10, Origin_x 50 and
                                ' sdx 5 gives 85.
                                xmod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), 1, 0) * convertGraphLength) + Origin_x - sdx
                                ymod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit), 1, 1) * convertGraphLength) + Origin_y - sdz
                            Else
                                xmod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), 0, 0) * convertGraphLength) + Origin_x - sdx
                                ymod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit), 0, 1) * convertGraphLength) + Origin_y - sdz
                            End If
                        Else
                            ' The XDO sub-record uses the same formula with its own sx, sz and
                            ' unit fields.
                            If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                                If TILE_SIZE < 2 Then
                                    xmod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), 1, 0) * convertGraphLength) + Origin_x - sdx
                                    ymod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit), 1, 1) * convertGraphLength) + Origin_y - sdz
                                Else
                                    xmod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), 0, 0) * convertGraphLength) + Origin_x - sdx
                                    ymod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit), 0, 1) * convertGraphLength) + Origin_y - sdz
                                End If
                            Else
                                ' Every make other than XDV and XDO falls to the Diff sub-record.
                                If TILE_SIZE < 2 Then
                                    xmod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sx, SupCoolobject(SupCool_id).Diff.sxunit), 1, 0) * convertGraphLength) + Origin_x - sdx
                                    ymod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sz, SupCoolobject(SupCool_id).Diff.szunit), 1, 1) * convertGraphLength) + Origin_y - sdz
                                Else
                                    xmod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sx, SupCoolobject(SupCool_id).Diff.sxunit), 0, 0) * convertGraphLength) + Origin_x - sdx
                                    ymod = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sz, SupCoolobject(SupCool_id).Diff.szunit), 0, 1) * convertGraphLength) + Origin_y - sdz
                                End If
                            End If
                        End If
                        ' recentsupcoolupdate receives drawing coordinates: snapped length times
                        ' convertGraphLength, plus the origin, less sdx or sdz.
                        recentsupcoolupdate(xmod, ymod)
                        ' The graphic's width and height are read after the update call, so they
                        ' reflect any change that call made.
                        xmodsize = SupCoolobject(SupCool_id).SupCoolGraphicobject.Width
                        ymodsize = SupCoolobject(SupCool_id).SupCoolGraphicobject.Height
                        Dim tempSupCoolRectangle As New RectangleGraphic(xmod, ymod, xmodsize, ymodsize)
                        tempSupCoolRectangle.LineColor = Color.Black
                        tempSupCoolRectangle.LineWidth = line_width / 5
                        If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                            ' Relative change test. The editors refresh only when X or Z moved by
                            ' more than 0.1 % of its previous value; a move from 500 to 500.4 is
                            ' 0.08 % and is skipped. If old_xdvx is zero the quotient is infinite
                            ' or NaN, so any move away from zero passes and no move at all never
                            ' passes.
                            If Math.Abs((new_xdvx - old_xdvx) / old_xdvx) > 0.001 Or Math.Abs((new_xdvz - old_xdvz) / old_xdvz) > 0.001 Then
                                ' make 0 refreshes through findtheObject, and make 1 through
                                ' findTheObjectForXDO. Other make values get no refresh here.
                                findtheObject()
                                editSupCoolUpdate()
                            End If
                        End If
                        If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                            ' The threshold is the same as in the XDV test, and both tests use
                            ' new_xdvx and new_xdvz taken from the dropped graphic before
                            ' snapping.
                            If Math.Abs((new_xdvx - old_xdvx) / old_xdvx) > 0.001 Or Math.Abs((new_xdvz - old_xdvz) / old_xdvz) > 0.001 Then
                                findTheObjectForXDO()
                                editSupCoolUpdate()
                            End If
                        End If
                        If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                            ' The fields show the snapped drawing position converted back to
                            ' length units, in each sub-record's own unit rather than the unit
                            ' chosen in a combo box.
                            editXDVStartX.Text = returnUsingUnit((xmod - Origin_x) / convertGraphLength, SupCoolobject(SupCool_id).XDV.sxunit)
                            editXDVStartZ.Text = returnUsingUnit((ymod - Origin_y) / convertGraphLength, SupCoolobject(SupCool_id).XDV.szunit)
                        Else
                            If (SupCoolobject(SupCool_id).make = SupCoolList.XDO) Then
                                ' The XDO fields are filled using the XDO sub-record's own units.
                                editXDOStartX.Text = returnUsingUnit((xmod - Origin_x) / convertGraphLength, SupCoolobject(SupCool_id).XDO.sxunit)
                                editXDOStartZ.Text = returnUsingUnit((ymod - Origin_y) / convertGraphLength, SupCoolobject(SupCool_id).XDO.szunit)
                            Else
                                ' The Diff fields are the fallback for every other make value.
                                editDiffStartX.Text = returnUsingUnit((xmod - Origin_x) / convertGraphLength, SupCoolobject(SupCool_id).Diff.sxunit)
                                editDiffStartZ.Text = returnUsingUnit((ymod - Origin_y) / convertGraphLength, SupCoolobject(SupCool_id).Diff.szunit)
                            End If
                        End If

                        ' Right-click split: the part under the cursor becomes the corner passed
                        ' to drawsupcool. With Align 0 the width is split into num parts; with any
                        ' other value the height is.
                        If Not DesignSurface1.SelectedObject Is Nothing And right_click = True Then
                            ' Align 0 splits along X, so only the cursor's X is read. The chosen
                            ' part keeps the object's full Y and height.
                            If SupCoolobject(SupCool_id).Align = 0 Then
                                ' Converts the screen cursor to drawing coordinates: the client
                                ' point minus the negative scroll offset, divided by the zoom.
                                ' Client X 300, scroll -200 and Zoom 2 give 250.
                                xmod = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                ' Both ends of the range are inclusive. A cursor exactly on the
                                ' right edge can give a part index equal to num, which puts the
                                ' corner on that edge, and the final inside test still accepts it.
                                If xmod >= DesignSurface1.SelectedObject.X And xmod <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width Then
                                    ' The cursor's offset from the object's left edge, first in
                                    ' drawing units and then in length units.
                                    xmod = xmod - DesignSurface1.SelectedObject.X
                                    xmod = xmod / convertGraphLength
                                    ' no ends as the zero-based index of the part under the
                                    ' cursor, and extra as the distance into that part.
                                    Dim no As Integer
                                    Dim extra As Double
                                    ' Part size in length units is the object width divided by
                                    ' num.
                                    xmodsize = (DesignSurface1.SelectedObject.Width / convertGraphLength) / SupCoolobject(SupCool_id).num
                                    ' Assigning a Double to an Integer rounds to the nearest
                                    ' value, so this first result can be one part too high. The
                                    ' next two lines replace it with the floor by taking the
                                    ' remainder off first. With 3-unit parts and the cursor at 8.9
                                    ' units, 8.9 / 3 = 2.97 would round to 3, while (8.9 - 2.9) /
                                    ' 3 gives 2.
                                    no = xmod / xmodsize
                                    extra = xmod Mod xmodsize
                                    ' Subtracting the remainder first leaves an exact multiple, so
                                    ' the Integer conversion has nothing to round up. With 3-unit
                                    ' parts, 6 / 3 gives 2.
                                    no = (xmod - extra) / xmodsize
                                    ' Corner of the part that contains the cursor. Part 2 of
                                    ' 3-unit parts at convertGraphLength 10 starts 60 drawing
                                    ' units right of the object's X. Along the other axis the part
                                    ' keeps the full extent of the object.
                                    xmod = DesignSurface1.SelectedObject.X + (no * xmodsize * convertGraphLength)
                                    ymod = DesignSurface1.SelectedObject.Y
                                    ymodsize = DesignSurface1.SelectedObject.Height
                                    ' The part width goes back to drawing units for drawsupcool.
                                    ' Three length units at convertGraphLength 10 become 30.
                                    xmodsize = xmodsize * convertGraphLength
                                End If
                            Else
                                ' Any Align other than 0 splits the height instead, using the
                                ' cursor's Y with the same scroll and zoom conversion.
                                ymod = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                ' The same inclusive range test, applied to the vertical extent.
                                If ymod >= DesignSurface1.SelectedObject.Y And ymod <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                    ymod = ymod - DesignSurface1.SelectedObject.Y
                                    ymod = ymod / convertGraphLength
                                    Dim no As Integer
                                    Dim extra As Double
                                    ymodsize = (DesignSurface1.SelectedObject.Height / convertGraphLength) / SupCoolobject(SupCool_id).num
                                    no = ymod / ymodsize
                                    extra = ymod Mod ymodsize
                                    ' This floors the part index along Y in the same way as along
                                    ' X.
                                    no = (ymod - extra) / ymodsize
                                    xmod = DesignSurface1.SelectedObject.X
                                    ' Part 1 of 2.5-unit parts at convertGraphLength 10 starts 25
                                    ' drawing units below the object's Y.
                                    ymod = DesignSurface1.SelectedObject.Y + (no * ymodsize * convertGraphLength)
                                    xmodsize = DesignSurface1.SelectedObject.Width
                                    ymodsize = ymodsize * convertGraphLength
                                End If
                            End If

                            ' drawsupcool runs only when the corner lies inside the selected
                            ' object. If the cursor was outside, xmod and ymod still hold the
                            ' snapped position from above.
                            If xmod >= DesignSurface1.SelectedObject.X And xmod <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width And ymod >= DesignSurface1.SelectedObject.Y And ymod <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                drawsupcool(xmod, ymod, xmodsize, ymodsize)
                            End If
                        End If
                        ' Ctrl split on the second tab. ModifierKeys must equal Keys.Control
                        ' exactly, so Ctrl held with Shift or Alt does not split, and inds must
                        ' also be True. Parts are picked the same way as for the right click.
                        If editSupCoolTabControl.SelectedIndex = 1 Then
                            If Control.ModifierKeys = Keys.Control Then
                                If SupCoolobject(SupCool_id).inds = True Then
                                    ' This copy of the split must stay in step with the
                                    ' right-click copy above. Both compute the part the same way
                                    ' and feed drawsupcool the same arguments.
                                    If SupCoolobject(SupCool_id).Align = 0 Then
                                        xmod = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                        If xmod >= DesignSurface1.SelectedObject.X And xmod <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width Then
                                            xmod = xmod - DesignSurface1.SelectedObject.X
                                            xmod = xmod / convertGraphLength
                                            Dim no As Integer
                                            Dim extra As Double
                                            xmodsize = (DesignSurface1.SelectedObject.Width / convertGraphLength) / SupCoolobject(SupCool_id).num
                                            no = xmod / xmodsize
                                            extra = xmod Mod xmodsize
                                            no = (xmod - extra) / xmodsize
                                            xmod = DesignSurface1.SelectedObject.X + (no * xmodsize * convertGraphLength)
                                            ymod = DesignSurface1.SelectedObject.Y
                                            ymodsize = DesignSurface1.SelectedObject.Height
                                            xmodsize = xmodsize * convertGraphLength
                                        End If
                                    Else
                                        ymod = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                        If ymod >= DesignSurface1.SelectedObject.Y And ymod <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                            ymod = ymod - DesignSurface1.SelectedObject.Y
                                            ymod = ymod / convertGraphLength
                                            Dim no As Integer
                                            Dim extra As Double
                                            ymodsize = (DesignSurface1.SelectedObject.Height / convertGraphLength) / SupCoolobject(SupCool_id).num
                                            no = ymod / ymodsize
                                            extra = ymod Mod ymodsize
                                            no = (ymod - extra) / ymodsize
                                            xmod = DesignSurface1.SelectedObject.X
                                            ymod = DesignSurface1.SelectedObject.Y + (no * ymodsize * convertGraphLength)
                                            xmodsize = DesignSurface1.SelectedObject.Width
                                            ymodsize = ymodsize * convertGraphLength
                                        End If
                                    End If

                                    If xmod >= DesignSurface1.SelectedObject.X And xmod <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width And ymod >= DesignSurface1.SelectedObject.Y And ymod <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                        drawsupcool(xmod, ymod, xmodsize, ymodsize)
                                    End If
                                End If
                            End If
                        End If
                    ' Case 2 snaps a rack from its stored xPos and zPos, records the displacement
                    ' from the old position, refreshes the position fields, and handles the
                    ' splits.
                    Case 2 'RACK
                        ' x2 and y2 are drawing coordinates: snapped length times
                        ' convertGraphLength plus the origin. This case has no sdx or sdz term.
                        Dim x2, y2 As Double
                        ' Snaps the rack origin. When flowDir is not 0, the far edge is snapped
                        ' instead and the depth taken off again: zPos plus width for rackAlign 0,
                        ' xPos plus length otherwise. If the far edge snaps to 6 and the width is
                        ' 2.5, the near edge lands at 3.5.
                        If TILE_SIZE < 2 Then
                            If rackObject(Rack_id).rackAlign = 0 Then
                                If rackObject(Rack_id).flowDir = 0 Then
                                    ' With flowDir 0, the near corner is snapped on both axes.
                                    x2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 1, 0) * convertGraphLength + Origin_x
                                    y2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 1, 1) * convertGraphLength + Origin_y
                                Else
                                    x2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 1, 0) * convertGraphLength + Origin_x
                                    ' Far-edge snap along Z. The rack's width is added before
                                    ' snapping and taken off afterwards.
                                    y2 = ((snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit) + returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit), 1, 1)) - returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)) * convertGraphLength + Origin_y
                                End If
                            Else
                                ' With rackAlign other than 0, the far-edge rule moves to the X
                                ' axis and uses the length.
                                If rackObject(Rack_id).flowDir = 0 Then
                                    x2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 1, 0) * convertGraphLength + Origin_x
                                    y2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 1, 1) * convertGraphLength + Origin_y
                                Else
                                    ' Same far-edge snap along X, using the length.
                                    x2 = ((snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit) + returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit), 1, 0)) - returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)) * convertGraphLength + Origin_x
                                    ' In this branch Z is snapped at the near edge.
                                    y2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 1, 1) * convertGraphLength + Origin_y
                                End If
                            End If
                        Else
                            ' Tile sizes of 2 or more use the same four variants with grid
                            ' selector 0.
                            If rackObject(Rack_id).rackAlign = 0 Then
                                If rackObject(Rack_id).flowDir = 0 Then
                                    x2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 0, 0) * convertGraphLength + Origin_x
                                    y2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 0, 1) * convertGraphLength + Origin_y
                                Else
                                    x2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 0, 0) * convertGraphLength + Origin_x
                                    ' Far edge along Z on the 0 grid: the width is added before
                                    ' the snap and taken off after it.
                                    y2 = ((snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit) + returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit), 0, 1)) - returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)) * convertGraphLength + Origin_y
                                End If
                            Else
                                If rackObject(Rack_id).flowDir = 0 Then
                                    x2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 0, 0) * convertGraphLength + Origin_x
                                    y2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 0, 1) * convertGraphLength + Origin_y
                                Else
                                    x2 = ((snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit) + returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit), 0, 0)) - returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)) * convertGraphLength + Origin_x
                                    y2 = snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 0, 1) * convertGraphLength + Origin_y
                                End If
                            End If
                        End If
                        'recent updates 
                        recentrackupdate(x2, y2)
                        ' new_rackx and new_rackz end up as the displacement from old_rackx and
                        ' old_rackz in drawing units; 340 now and 300 before give 40.
                        new_rackx = x2
                        new_rackz = y2
                        new_rackx = new_rackx - old_rackx
                        new_rackz = new_rackz - old_rackz

                        Dim mwidth, mlength As Double
                        ' mwidth and mlength start as the rack graphic's size. They are what
                        ' drawRack receives when no part is computed below.
                        mwidth = rackObject(Rack_id).rackGraphicobject.Width
                        ' The graphic's Height serves as the rack's length on the drawing. Both
                        ' sizes stay as they are unless a split computes a part.
                        mlength = rackObject(Rack_id).rackGraphicobject.Height
                        Dim tempRackRectangle As New RectangleGraphic(x2, y2, mwidth, mlength)
                        tempRackRectangle.LineColor = Color.Black
                        tempRackRectangle.LineWidth = line_width / 5
                        'the update code 
                        editRackXDistUnit.SelectedIndex = rackObject(Rack_id).xunit
                        ' The unit boxes are set before the values, and the stored xPos and zPos
                        ' are shown unconverted, in their own units.
                        editRackZDistUnit.SelectedIndex = rackObject(Rack_id).zunit
                        ' By this point both unit boxes have been set. Setting SelectedIndex
                        ' raises SelectedIndexChanged when the index changes, so any handler on
                        ' those boxes runs before these texts are written. xPos and zPos become
                        ' text in full precision.
                        editRackXDistInput.Text = rackObject(Rack_id).xPos
                        editRackZDistInput.Text = rackObject(Rack_id).zPos

                        ' Same right-click split as for supcool, into rackObject num parts, ending
                        ' in drawRack.
                        If Not DesignSurface1.SelectedObject Is Nothing And right_click = True Then
                            ' rackAlign 0 splits the width along X into num parts. Any other value
                            ' splits the height.
                            If rackObject(Rack_id).rackAlign = 0 Then
                                x2 = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                If x2 >= DesignSurface1.SelectedObject.X And x2 <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width Then
                                    x2 = x2 - DesignSurface1.SelectedObject.X
                                    x2 = x2 / convertGraphLength
                                    Dim no As Integer
                                    Dim extra As Double
                                    mwidth = (DesignSurface1.SelectedObject.Width / convertGraphLength) / rackObject(Rack_id).num
                                    no = x2 / mwidth
                                    extra = x2 Mod mwidth
                                    no = (x2 - extra) / mwidth
                                    ' This is the corner of the chosen part. Part 1 of 2-unit
                                    ' parts at convertGraphLength 10 lies 20 drawing units right
                                    ' of the object's X.
                                    x2 = DesignSurface1.SelectedObject.X + (no * mwidth * convertGraphLength)
                                    y2 = DesignSurface1.SelectedObject.Y
                                    mlength = DesignSurface1.SelectedObject.Height
                                    ' The part width goes back to drawing units, and the part
                                    ' keeps the object's full height.
                                    mwidth = mwidth * convertGraphLength
                                End If
                            Else
                                y2 = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                If y2 >= DesignSurface1.SelectedObject.Y And y2 <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                    y2 = y2 - DesignSurface1.SelectedObject.Y
                                    y2 = y2 / convertGraphLength
                                    Dim no As Integer
                                    Dim extra As Double
                                    mlength = (DesignSurface1.SelectedObject.Height / convertGraphLength) / rackObject(Rack_id).num
                                    no = y2 / mlength
                                    extra = y2 Mod mlength
                                    no = (y2 - extra) / mlength
                                    x2 = DesignSurface1.SelectedObject.X
                                    y2 = DesignSurface1.SelectedObject.Y + (no * mlength * convertGraphLength)
                                    mwidth = DesignSurface1.SelectedObject.Width
                                    mlength = mlength * convertGraphLength
                                End If
                            End If
                            If x2 >= DesignSurface1.SelectedObject.X And x2 <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width And y2 >= DesignSurface1.SelectedObject.Y And y2 <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                ' When the cursor was outside the object, drawRack receives the
                                ' snapped rack position and the graphic's full size, provided that
                                ' position lies inside the object.
                                drawRack(x2, y2, mwidth, mlength)
                            End If
                        End If
                        ' Same Ctrl split on the second tab, also ending in drawRack.
                        If editRackTabControl.SelectedIndex = 1 Then
                            If Control.ModifierKeys = Keys.Control Then
                                If rackObject(Rack_id).inds = True Then
                                    If rackObject(Rack_id).rackAlign = 0 Then
                                        x2 = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                        If x2 >= DesignSurface1.SelectedObject.X And x2 <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width Then
                                            x2 = x2 - DesignSurface1.SelectedObject.X
                                            x2 = x2 / convertGraphLength
                                            Dim no As Integer
                                            Dim extra As Double
                                            mwidth = (DesignSurface1.SelectedObject.Width / convertGraphLength) / rackObject(Rack_id).num
                                            no = x2 / mwidth
                                            extra = x2 Mod mwidth
                                            no = (x2 - extra) / mwidth
                                            x2 = DesignSurface1.SelectedObject.X + (no * mwidth * convertGraphLength)
                                            y2 = DesignSurface1.SelectedObject.Y
                                            mlength = DesignSurface1.SelectedObject.Height
                                            mwidth = mwidth * convertGraphLength
                                        End If
                                    Else
                                        y2 = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                        If y2 >= DesignSurface1.SelectedObject.Y And y2 <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                            y2 = y2 - DesignSurface1.SelectedObject.Y
                                            y2 = y2 / convertGraphLength
                                            Dim no As Integer
                                            Dim extra As Double
                                            mlength = (DesignSurface1.SelectedObject.Height / convertGraphLength) / rackObject(Rack_id).num
                                            no = y2 / mlength
                                            extra = y2 Mod mlength
                                            no = (y2 - extra) / mlength
                                            x2 = DesignSurface1.SelectedObject.X
                                            y2 = DesignSurface1.SelectedObject.Y + (no * mlength * convertGraphLength)
                                            mwidth = DesignSurface1.SelectedObject.Width
                                            mlength = mlength * convertGraphLength
                                        End If
                                    End If
                                    If x2 >= DesignSurface1.SelectedObject.X And x2 <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width And y2 >= DesignSurface1.SelectedObject.Y And y2 <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                        drawRack(x2, y2, mwidth, mlength)
                                    End If
                                End If
                            End If
                        End If
                    ' Case 3 snaps a tile in three steps: an optional tile-size rounding measured
                    ' from OFF_X and OFF_Z, a final snapToGrid_NewFromOffset pass, and then the
                    ' split handling.
                    Case 3 'TILE
                        Dim x2, y2, mwid, mlen As Double
                        ' Tiles start from the dropped graphic's position, not from stored
                        ' distances as the single-item CRAC, rack, grille and cable cases do.
                        x2 = DesignSurface1.SelectedObject.X
                        y2 = DesignSurface1.SelectedObject.Y
                        ' Throughout this case mwid and mlen hold positions, not sizes.
                        mwid = x2
                        mlen = y2
                        ' Position in length units, relative to the origin and sdx.
                        mwid = (mwid - Origin_x - sdx) / convertGraphLength
                        mlen = (mlen - Origin_y - sdz) / convertGraphLength
                        ' With DO_TILE_SNAP the position is rounded to the nearest TILE_SIZE
                        ' multiple measured from OFF_X and OFF_Z. The offset is taken off, the
                        ' value floored and rounded, and the offset added back at the end.
                        If DO_TILE_SNAP Then
                            mwid = mwid - (OFF_X / convertGraphLength)
                            mlen = mlen - (OFF_Z / convertGraphLength)
                            ' Flooring to a whole length unit comes before the off-grid test. 3.7
                            ' becomes 3, and -0.2 becomes -1.
                            mwid = Math.Floor(mwid)
                            mlen = Math.Floor(mlen)
                            ' Tile sizes below 2 take the unit-3 route. Sizes of 2 or more are
                            ' rounded directly in base units.
                            If TILE_SIZE < 2 Then
                                ' For a tile size below 2, TILE_SIZE itself is converted to unit 3
                                ' for the rounding and converted back afterwards. Until it is
                                ' restored, the form-level TILE_SIZE holds a unit-3 value. The
                                ' TILE_SIZE < 2 tests further down read the restored value.
                                TILE_SIZE = returnUsingUnit(TILE_SIZE, 3)
                                ' Only a position that is off the grid is rounded again. The
                                ' rounding starts from the graphic's X converted to unit 3, not
                                ' from the floored value tested here.
                                If returnUsingUnit(mwid, 3) Mod TILE_SIZE <> 0 Then
                                    mwid = returnUsingUnit((x2 - Origin_x - OFF_X) / convertGraphLength, 3)
                                    ' Rounds to the nearest multiple, with halves going up. With
                                    ' TILE_SIZE 60 in unit 3, 145 goes to 120 and 155 goes to 180.
                                    ' VB Mod keeps the sign of the dividend, so a negative
                                    ' position always moves toward zero: both -145 and -155 give
                                    ' -120.
                                    If (mwid Mod TILE_SIZE) < (TILE_SIZE / 2) Then
                                        mwid = mwid - (mwid Mod TILE_SIZE)
                                    Else
                                        ' Rounding up adds the missing part of a step. 155 Mod 60
                                        ' is 35, which is not below 30, so 155 + (60 - 35) gives
                                        ' 180.
                                        mwid = mwid + (TILE_SIZE - (mwid Mod TILE_SIZE))
                                    End If
                                    ' Back to base units after the unit-3 rounding.
                                    mwid = returntofeetindex(mwid, 3)
                                End If
                                ' The Z axis repeats the same off-grid test and rounding, measured
                                ' from OFF_Z.
                                If returnUsingUnit(mlen, 3) Mod TILE_SIZE <> 0 Then
                                    mlen = returnUsingUnit((y2 - Origin_y - OFF_Z) / convertGraphLength, 3)
                                    If (mlen Mod TILE_SIZE) < (TILE_SIZE / 2) Then
                                        mlen = mlen - (mlen Mod TILE_SIZE)
                                    Else
                                        mlen = mlen + (TILE_SIZE - (mlen Mod TILE_SIZE))
                                    End If
                                    mlen = returntofeetindex(mlen, 3)
                                End If
                                ' Restores TILE_SIZE to base units and must stay paired with the
                                ' conversion above. The round trip is floating point, so the
                                ' restored value may differ in the last digits.
                                TILE_SIZE = returntofeetindex(TILE_SIZE, 3)
                            Else
                                ' Base-unit tile sizes are rounded the same way, directly.
                                If mwid Mod TILE_SIZE <> 0 Then
                                    ' Halves round up. With TILE_SIZE 2 and a position of 5 the
                                    ' remainder is 1, which is not below 1, so 5 becomes 6. A
                                    ' position of 4.5 has a remainder of 0.5 and drops to 4.
                                    If (mwid Mod TILE_SIZE) < (TILE_SIZE / 2) Then
                                        mwid = mwid - (mwid Mod TILE_SIZE)
                                    Else
                                        mwid = mwid + (TILE_SIZE - (mwid Mod TILE_SIZE))
                                    End If
                                End If
                                If mlen Mod TILE_SIZE <> 0 Then
                                    If (mlen Mod TILE_SIZE) < (TILE_SIZE / 2) Then
                                        mlen = mlen - (mlen Mod TILE_SIZE)
                                    Else
                                        mlen = mlen + (TILE_SIZE - (mlen Mod TILE_SIZE))
                                    End If
                                End If
                            End If
                            ' The offset is added back only after rounding, so the grid is
                            ' measured from OFF_X and OFF_Z.
                            mwid = mwid + (OFF_X / convertGraphLength)
                            mlen = mlen + (OFF_Z / convertGraphLength)
                        End If
                        ' Back to drawing coordinates with sdx and sdz added back. The final
                        ' snapToGrid_NewFromOffset pass works relative to the origin only.
                        x2 = mwid * convertGraphLength + Origin_x + sdx
                        ' With mlen 4, convertGraphLength 10, Origin_y 50 and sdz 0, y2 is 90.
                        y2 = mlen * convertGraphLength + Origin_y + sdz
                        ' The final snap receives the position less the origin only, so the sdx
                        ' and sdz added just above stay inside the value that is snapped.
                        If TILE_SIZE < 2 Then
                            x2 = (snapToGrid_NewFromOffset((x2 - Origin_x) / convertGraphLength, 1, 0) * convertGraphLength) + Origin_x
                            y2 = (snapToGrid_NewFromOffset((y2 - Origin_y) / convertGraphLength, 1, 1) * convertGraphLength) + Origin_y
                        Else
                            x2 = (snapToGrid_NewFromOffset((x2 - Origin_x) / convertGraphLength, 0, 0) * convertGraphLength) + Origin_x
                            y2 = (snapToGrid_NewFromOffset((y2 - Origin_y) / convertGraphLength, 0, 1) * convertGraphLength) + Origin_y
                        End If
                        'recent updates
                        recenttileupdate(x2, y2)
                        Dim x3, y3 As Double
                        ' recenttileupdate received drawing coordinates after the final snap, with
                        ' no sdx or sdz removed. x3 and y3 first hold the graphic's size, and the
                        ' split code below reuses them for the part size.
                        x3 = tileobject(Tile_id).tileGraphicobject.Width
                        y3 = tileobject(Tile_id).tileGraphicobject.Height
                        Dim tempTileRectangle As New RectangleGraphic(x2, y2, x3, y3)
                        tempTileRectangle.LineColor = Color.Black
                        tempTileRectangle.LineWidth = line_width / 5
                        'editing the place holders
                        editTileXDistInput.Text = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editTileXDistUnit.SelectedIndex)
                        editTileZDistInput.Text = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editTileZDistUnit.SelectedIndex)
                        ' Same right-click split, into tileobject num parts, drawn with drawtile.
                        If Not DesignSurface1.SelectedObject Is Nothing And right_click = True Then
                            ' align 0 splits along X, as for the other items, and drawtile
                            ' receives the part.
                            If tileobject(Tile_id).align = 0 Then
                                x2 = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                If x2 >= DesignSurface1.SelectedObject.X And x2 <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width Then
                                    x2 = x2 - DesignSurface1.SelectedObject.X
                                    x2 = x2 / convertGraphLength
                                    Dim no As Integer
                                    Dim extra As Double
                                    x3 = (DesignSurface1.SelectedObject.Width / convertGraphLength) / tileobject(Tile_id).num
                                    no = x2 / x3
                                    extra = x2 Mod x3
                                    no = (x2 - extra) / x3
                                    x2 = DesignSurface1.SelectedObject.X + (no * x3 * convertGraphLength)
                                    y2 = DesignSurface1.SelectedObject.Y
                                    y3 = DesignSurface1.SelectedObject.Height
                                    x3 = x3 * convertGraphLength
                                End If
                            Else
                                y2 = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                If y2 >= DesignSurface1.SelectedObject.Y And y2 <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                    y2 = y2 - DesignSurface1.SelectedObject.Y
                                    y2 = y2 / convertGraphLength
                                    Dim no As Integer
                                    Dim extra As Double
                                    y3 = (DesignSurface1.SelectedObject.Height / convertGraphLength) / tileobject(Tile_id).num
                                    no = y2 / y3
                                    extra = y2 Mod y3
                                    no = (y2 - extra) / y3
                                    x2 = DesignSurface1.SelectedObject.X
                                    y2 = DesignSurface1.SelectedObject.Y + (no * y3 * convertGraphLength)
                                    x3 = DesignSurface1.SelectedObject.Width
                                    y3 = y3 * convertGraphLength
                                End If
                            End If
                            If x2 >= DesignSurface1.SelectedObject.X And x2 <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width And y2 >= DesignSurface1.SelectedObject.Y And y2 <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                ' drawtile receives the part rectangle in drawing units, or the
                                ' snapped tile position and full size when that position lies
                                ' inside the object.
                                drawtile(x2, y2, x3, y3)
                            End If
                        End If
                        ' Same Ctrl split on the second tab, also ending in drawtile.
                        If editTileTabControl.SelectedIndex = 1 Then
                            If Control.ModifierKeys = Keys.Control Then
                                If tileobject(Tile_id).inds = True Then
                                    If tileobject(Tile_id).align = 0 Then
                                        x2 = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                        If x2 >= DesignSurface1.SelectedObject.X And x2 <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width Then
                                            x2 = x2 - DesignSurface1.SelectedObject.X
                                            x2 = x2 / convertGraphLength
                                            Dim no As Integer
                                            Dim extra As Double
                                            x3 = (DesignSurface1.SelectedObject.Width / convertGraphLength) / tileobject(Tile_id).num
                                            no = x2 / x3
                                            extra = x2 Mod x3
                                            no = (x2 - extra) / x3
                                            x2 = DesignSurface1.SelectedObject.X + (no * x3 * convertGraphLength)
                                            y2 = DesignSurface1.SelectedObject.Y
                                            y3 = DesignSurface1.SelectedObject.Height
                                            x3 = x3 * convertGraphLength
                                        End If
                                    Else
                                        y2 = (Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                        If y2 >= DesignSurface1.SelectedObject.Y And y2 <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                            y2 = y2 - DesignSurface1.SelectedObject.Y
                                            y2 = y2 / convertGraphLength
                                            Dim no As Integer
                                            Dim extra As Double
                                            y3 = (DesignSurface1.SelectedObject.Height / convertGraphLength) / tileobject(Tile_id).num
                                            no = y2 / y3
                                            extra = y2 Mod y3
                                            no = (y2 - extra) / y3
                                            x2 = DesignSurface1.SelectedObject.X
                                            y2 = DesignSurface1.SelectedObject.Y + (no * y3 * convertGraphLength)
                                            x3 = DesignSurface1.SelectedObject.Width
                                            y3 = y3 * convertGraphLength
                                        End If
                                    End If
                                    If x2 >= DesignSurface1.SelectedObject.X And x2 <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width And y2 >= DesignSurface1.SelectedObject.Y And y2 <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                        drawtile(x2, y2, x3, y3)
                                    End If
                                End If
                            End If
                        End If
                    ' Case 7 places a grille at its stored xdist and zdist, snapped, and writes
                    ' the result to the start fields.
                    Case 7
                        Dim mwid, mlen, x2, x3 As Double
                        mwid = DesignSurface1.SelectedObject.X
                        mlen = DesignSurface1.SelectedObject.Y
                        x2 = mwid
                        x3 = mlen
                        x2 = (x2 - Origin_x - sdx) / convertGraphLength
                        x3 = (x3 - Origin_y - sdz) / convertGraphLength
                        mwid = (snapToGrid((mwid - Origin_x) / convertGraphLength, 0) * convertGraphLength) + Origin_x - sdx
                        mlen = (snapToGrid((mlen - Origin_y) / convertGraphLength, 2) * convertGraphLength) + Origin_y - sdz
                        If TILE_SIZE < 2 Then
                            ' The position snapped is the stored xdist and zdist, converted with
                            ' returntofeetindex. The result is a drawing coordinate less sdx and
                            ' sdz.
                            mwid = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), 1, 0) * convertGraphLength) + Origin_x - sdx
                            mlen = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit), 1, 1) * convertGraphLength) + Origin_y - sdz
                        Else
                            mwid = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), 0, 0) * convertGraphLength) + Origin_x - sdx
                            mlen = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit), 0, 1) * convertGraphLength) + Origin_y - sdz
                        End If
                        ' recentgrilupdate receives drawing coordinates with sdx and sdz already
                        ' taken off.
                        recentgrilupdate(mwid, mlen)

                        Dim wid, len As Double
                        wid = grilobject(Gril_id).grilGraphicobject.Width
                        len = grilobject(Gril_id).grilGraphicobject.Height
                        Dim tempgrilRectangle As New RectangleGraphic(mwid, mlen, wid, len)
                        tempgrilRectangle.LineColor = Color.Black
                        tempgrilRectangle.LineWidth = line_width / 5
                        'finally editing the place holders
                        editGrilStartX.Text = returnUsingUnit((mwid - Origin_x) / convertGraphLength, editGrilStartXunit.SelectedIndex)
                        ' The start fields take the drawing position less only the origin, so the
                        ' sdx shift stays in the shown value. A snapped 4 with sdx 5 and
                        ' convertGraphLength 10 shows as 3.5 before unit conversion.
                        editGrilStartZ.Text = returnUsingUnit((mlen - Origin_y) / convertGraphLength, editGrilStartZunit.SelectedIndex)


                        If Not DesignSurface1.SelectedObject Is Nothing And right_click = True Then
                            If grilobject(Gril_id).align = 0 Then
                                mwid = Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                If mwid >= DesignSurface1.SelectedObject.X And mwid <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width Then
                                    mwid = mwid - DesignSurface1.SelectedObject.X
                                    mwid = mwid / convertGraphLength
                                    Dim no As Integer
                                    Dim extra As Double
                                    wid = (DesignSurface1.SelectedObject.Width / convertGraphLength) / grilobject(Gril_id).num
                                    no = mwid / wid
                                    extra = mwid Mod wid
                                    no = (mwid - extra) / wid
                                    mwid = DesignSurface1.SelectedObject.X + (no * wid * convertGraphLength)
                                    mlen = DesignSurface1.SelectedObject.Y
                                    len = DesignSurface1.SelectedObject.Height
                                    wid = wid * convertGraphLength
                                End If
                            Else
                                mlen = Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                If mlen >= DesignSurface1.SelectedObject.Y And mlen <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                    mlen = mlen - DesignSurface1.SelectedObject.Y
                                    mlen = mlen / convertGraphLength
                                    Dim no As Integer
                                    Dim extra As Double
                                    len = (DesignSurface1.SelectedObject.Height / convertGraphLength) / grilobject(Gril_id).num
                                    no = mlen / len
                                    extra = mlen Mod len
                                    no = (mlen - extra) / len
                                    mwid = DesignSurface1.SelectedObject.X
                                    mlen = DesignSurface1.SelectedObject.Y + (no * len * convertGraphLength)
                                    wid = DesignSurface1.SelectedObject.Width
                                    len = len * convertGraphLength
                                End If
                            End If
                        End If
                        If editGrilTabcontrol.SelectedIndex = 1 Then
                            If Control.ModifierKeys = Keys.Control Then
                                If grilobject(Gril_id).inds = True Then
                                    If grilobject(Gril_id).align = 0 Then
                                        mwid = Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                        If mwid >= DesignSurface1.SelectedObject.X And mwid <= DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width Then
                                            mwid = mwid - DesignSurface1.SelectedObject.X
                                            mwid = mwid / convertGraphLength
                                            Dim no As Integer
                                            Dim extra As Double
                                            wid = (DesignSurface1.SelectedObject.Width / convertGraphLength) / grilobject(Gril_id).num
                                            no = mwid / wid
                                            extra = mwid Mod wid
                                            no = (mwid - extra) / wid
                                            mwid = DesignSurface1.SelectedObject.X + (no * wid * convertGraphLength)
                                            mlen = DesignSurface1.SelectedObject.Y
                                            len = DesignSurface1.SelectedObject.Height
                                            wid = wid * convertGraphLength
                                        End If
                                    Else
                                        mlen = Me.DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                        If mlen >= DesignSurface1.SelectedObject.Y And mlen <= DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height Then
                                            mlen = mlen - DesignSurface1.SelectedObject.Y
                                            mlen = mlen / convertGraphLength
                                            Dim no As Integer
                                            Dim extra As Double
                                            len = (DesignSurface1.SelectedObject.Height / convertGraphLength) / grilobject(Gril_id).num
                                            no = mlen / len
                                            extra = mlen Mod len
                                            no = (mlen - extra) / len
                                            mwid = DesignSurface1.SelectedObject.X
                                            mlen = DesignSurface1.SelectedObject.Y + (no * len * convertGraphLength)
                                            wid = DesignSurface1.SelectedObject.Width
                                            len = len * convertGraphLength
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' Case 6 places a cable at its stored x and z, snapped, and shows the result
                    ' in the cable fields.
                    Case 6
                        Dim mwid, mlen As Double
                        mwid = DesignSurface1.SelectedObject.X
                        mlen = DesignSurface1.SelectedObject.Y
                        mwid = (snapToGrid((mwid - Origin_x) / convertGraphLength, 0) * convertGraphLength) + Origin_x - sdx
                        mlen = (snapToGrid((mlen - Origin_y) / convertGraphLength, 2) * convertGraphLength) + Origin_y - sdz
                        If TILE_SIZE < 2 Then
                            ' Same as for grilles, from the cable's stored x and z.
                            mwid = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), 1, 0) * convertGraphLength) + Origin_x - sdx
                            mlen = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit), 1, 1) * convertGraphLength) + Origin_y - sdz
                        Else
                            mwid = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), 0, 0) * convertGraphLength) + Origin_x - sdx
                            mlen = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit), 0, 1) * convertGraphLength) + Origin_y - sdz
                        End If
                        ' recentCableupdate receives drawing coordinates less sdx and sdz.
                        recentCableupdate(mwid, mlen)
                        Dim wid, len As Double
                        wid = cableObject(Cable_id).cablegraphicobject.Width
                        len = cableObject(Cable_id).cablegraphicobject.Height
                        Dim tempcableRectangle As New RectangleGraphic(mwid, mlen, wid, len)
                        tempcableRectangle.LineColor = Color.Black
                        tempcableRectangle.LineWidth = line_width / 5
                        'finally editing the place holders
                        editCableXDist.Text = returnUsingUnit((mwid - Origin_x) / convertGraphLength, editCableXUnit.SelectedIndex)
                        ' As with grilles, the shown values include the sdx and sdz shift.
                        editCableZDist.Text = returnUsingUnit((mlen - Origin_y) / convertGraphLength, editCableZUnit.SelectedIndex)


                    ' Case 4 snaps a block by a reference point that depends on its shape,
                    ' re-expresses it in the relevant field unit, and then calls recentBlockupdate
                    ' followed by editblockupdate.
                    Case 4
                        ' editBlockType selects the shape: 0 is a cuboid using cub.Xdist and
                        ' cub.Zdist, 1 a cylinder, and 2 a polygon.
                        If editBlockType.SelectedIndex = 0 Then
                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                Dim mwid, mlen As Double
                                mwid = (snapToGrid((DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength, 0) * convertGraphLength) + Origin_x - sdx
                                mlen = (snapToGrid((DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength, 2) * convertGraphLength) + Origin_y - sdz
                                If TILE_SIZE < 2 Then
                                    ' Cuboids snap their stored cub.Xdist and cub.Zdist, each
                                    ' converted from its own unit, not the dropped graphic's
                                    ' position.
                                    mwid = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), 1, 0) * convertGraphLength) + Origin_x - sdx
                                    mlen = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit), 1, 1) * convertGraphLength) + Origin_y - sdz
                                Else
                                    mwid = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), 0, 0) * convertGraphLength) + Origin_x - sdx
                                    mlen = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit), 0, 1) * convertGraphLength) + Origin_y - sdz

                                End If
                                'now convert back usning the unit 
                                mwid = returnUsingUnit((mwid - Origin_x) / convertGraphLength, editblockXDistUnit.SelectedIndex) * convertGraphLength + Origin_x
                                mlen = returnUsingUnit((mlen - Origin_y) / convertGraphLength, editblockZDistUnit.SelectedIndex) * convertGraphLength + Origin_y
                                ' recentBlockupdate receives the snapped position re-expressed in
                                ' the selected field unit, then scaled by convertGraphLength and
                                ' offset by the origin. It is not a plain drawing coordinate. If
                                ' returnUsingUnit turns 3 into 0.9, the X passed is 0.9 *
                                ' convertGraphLength + Origin_x.
                                recentBlockupdate(mwid, mlen)
                                ' editblockupdate always runs after recentBlockupdate; every block
                                ' branch keeps this order.
                                editblockupdate()
                            End If
                        End If
                        If editBlockType.SelectedIndex = 1 Then
                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                ' Cylinders snap a reference point. A vertical cylinder uses its
                                ' centre. Otherwise plane 0 uses the centre in X and the top edge
                                ' in Z, and the other plane uses the left edge in X and the centre
                                ' in Z.
                                If editVertCyl.Checked = True Then
                                    Dim mwid, mlen As Double
                                    If TILE_SIZE < 2 Then
                                        ' The centre is X plus half the width. A graphic 40 units
                                        ' wide at X 100 has its centre at 120.
                                        mwid = snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 1, 0) * convertGraphLength + Origin_x - sdx
                                        mlen = snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 1, 1) * convertGraphLength + Origin_y - sdz
                                    Else
                                        mwid = snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 0, 0) * convertGraphLength + Origin_x - sdx
                                        mlen = snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 0, 1) * convertGraphLength + Origin_y - sdz
                                    End If
                                    ' Converted to the centre-unit fields, in the same way as
                                    ' cuboids.
                                    mwid = returnUsingUnit((mwid - Origin_x) / convertGraphLength, editBlockXcentUnit.SelectedIndex) * convertGraphLength + Origin_x
                                    mlen = returnUsingUnit((mlen - Origin_y) / convertGraphLength, editBlockZcentUnit.SelectedIndex) * convertGraphLength + Origin_y
                                    recentBlockupdate(mwid, mlen)
                                    editblockupdate()
                                Else
                                    ' editblockplane 0 uses the horizontal centre and the top
                                    ' edge.
                                    If editblockplane.SelectedIndex = 0 Then
                                        Dim mwid, mlen As Double
                                        If TILE_SIZE < 2 Then
                                            mwid = snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 1, 0) * convertGraphLength + Origin_x - sdx
                                            ' Along Z this branch uses the top edge, not the
                                            ' centre.
                                            mlen = snapToGrid_New((DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength, 1, 1) * convertGraphLength + Origin_y - sdz
                                        Else
                                            mwid = snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 0, 0) * convertGraphLength + Origin_x - sdx
                                            mlen = snapToGrid_New((DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength, 0, 1) * convertGraphLength + Origin_y - sdz
                                        End If
                                        mwid = returnUsingUnit((mwid - Origin_x) / convertGraphLength, editcylxyplanexunit.SelectedIndex) * convertGraphLength + Origin_x
                                        mlen = returnUsingUnit((mlen - Origin_y) / convertGraphLength, editcylxyplanezunit.SelectedIndex) * convertGraphLength + Origin_y
                                        recentBlockupdate(mwid, mlen)
                                        editblockupdate()

                                    Else
                                        Dim mwid, mlen As Double
                                        If TILE_SIZE < 2 Then
                                            ' Any other plane uses the left edge along X and the
                                            ' vertical centre along Z.
                                            mwid = snapToGrid_New((DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength, 1, 0) * convertGraphLength + Origin_x - sdx
                                            mlen = snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 1, 1) * convertGraphLength + Origin_y - sdz
                                        Else
                                            mwid = snapToGrid_New((DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength, 0, 0) * convertGraphLength + Origin_x - sdx
                                            mlen = snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 0, 1) * convertGraphLength + Origin_y - sdz
                                        End If
                                        mwid = returnUsingUnit((mwid - Origin_x) / convertGraphLength, editcylyzplanexunit.SelectedIndex) * convertGraphLength + Origin_x
                                        mlen = returnUsingUnit((mlen - Origin_y) / convertGraphLength, editcylyzplanezunit.SelectedIndex) * convertGraphLength + Origin_y
                                        recentBlockupdate(mwid, mlen)
                                        editblockupdate()
                                    End If
                                End If
                            End If
                        End If
                        If editBlockType.SelectedIndex = 2 Then
                            ' Polygons snap their first point, pts(0).
                            If blockObject(Block_id).poly.type = 0 Then
                                Dim x1, y1 As Double
                                x1 = editblockstartX.Text * convertGraphLength + Origin_x
                                y1 = editBlockstartZ.Text * convertGraphLength + Origin_y
                                If Not DesignSurface1.SelectedObject Is Nothing Then
                                    'editing the place holders
                                    x1 = DesignSurface1.SelectedObject.pts(0).X
                                    ' pts(0) is read through late binding on SelectedObject, so
                                    ' the selected graphic must expose a pts array with at least
                                    ' one point.
                                    y1 = DesignSurface1.SelectedObject.pts(0).Y
                                    If TILE_SIZE < 2 Then
                                        ' sdx and sdz are taken off after the snap, as in the
                                        ' cuboid case.
                                        x1 = snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x) / convertGraphLength, 1, 0) * convertGraphLength + Origin_x - sdx
                                        y1 = snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y) / convertGraphLength, 1, 1) * convertGraphLength + Origin_y - sdz
                                    Else
                                        x1 = snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x) / convertGraphLength, 0, 0) * convertGraphLength + Origin_x - sdx
                                        y1 = snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y) / convertGraphLength, 0, 1) * convertGraphLength + Origin_y - sdz

                                    End If
                                    ' The start fields' units are applied in the same way as for
                                    ' the other block shapes.
                                    x1 = returnUsingUnit((x1 - Origin_x) / convertGraphLength, editBlockSXUnit.SelectedIndex) * convertGraphLength + Origin_x
                                    y1 = returnUsingUnit((y1 - Origin_y) / convertGraphLength, editBlockSZUnit.SelectedIndex) * convertGraphLength + Origin_y
                                    recentBlockupdate(x1, y1)
                                    editblockupdate()

                                End If

                            End If
                            ' poly.type 1 is handled here. A type that is neither 0 nor 1 gets no
                            ' snapping in this case.
                            If blockObject(Block_id).poly.type = 1 Then
                                If Not DesignSurface1.SelectedObject Is Nothing Then
                                    Dim x1, y1 As Double
                                    x1 = DesignSurface1.SelectedObject.pts(0).X
                                    y1 = DesignSurface1.SelectedObject.pts(0).Y
                                    If TILE_SIZE < 2 Then
                                        ' Irregular polygons take sdx and sdz off before snapping
                                        ' rather than after.
                                        x1 = snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x - sdx) / convertGraphLength, 1, 0) * convertGraphLength + Origin_x
                                        y1 = snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y - sdz) / convertGraphLength, 1, 1) * convertGraphLength + Origin_y
                                    Else
                                        x1 = snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x - sdx) / convertGraphLength, 0, 0) * convertGraphLength + Origin_x
                                        y1 = snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y - sdz) / convertGraphLength, 0, 1) * convertGraphLength + Origin_y

                                    End If
                                    x1 = returnUsingUnit((x1 - Origin_x) / convertGraphLength, editBlockIrregXUnit.SelectedIndex) * convertGraphLength + Origin_x
                                    y1 = returnUsingUnit((y1 - Origin_y) / convertGraphLength, editBlockIrregZUnit.SelectedIndex) * convertGraphLength + Origin_y
                                    ' Only irregular polygons run SnaptheBlock, and it runs before
                                    ' recentBlockupdate.
                                    SnaptheBlock()
                                    recentBlockupdate(x1, y1)
                                    editblockupdate()
                                End If
                            End If
                        End If
                    ' Case 5 snaps a baffle's stored start, shifts its end by the same amount,
                    ' rewrites the four fields in their own units, and then snaps the baffle.
                    Case 5 'baffle
                        Dim mwid, mlen As Double
                        Dim h2, w2 As Double
                        Dim baffleGraphic As GraphicObject
                        ' Pat is rebuilt as the baffle's rectangle.
                        baffleGraphic = arlBaffleObject(Baffle_id).baffleGraphicObject
                        ' h2 takes the graphic's Width and w2 its Height. They are used only for
                        ' the rectangle added to Pat.
                        h2 = baffleGraphic.Width
                        w2 = baffleGraphic.Height
                        ' A zero width or height is widened to 3 so the rectangle added to Pat
                        ' keeps an area.
                        If h2 = 0.0 Then
                            h2 = 3
                        End If
                        If w2 = 0.0 Then
                            w2 = 3
                        End If
                        Pat.Reset()
                        ' New Rectangle takes Integers, so the position and size are rounded to
                        ' whole drawing units here.
                        Pat.AddRectangle(New Rectangle(baffleGraphic.X, baffleGraphic.Y, h2, w2))
                        mwid = ((arlBaffleObject(Baffle_id).baffleGraphicObject.X - Origin_x) / convertGraphLength)
                        mlen = ((arlBaffleObject(Baffle_id).baffleGraphicObject.Y - Origin_y) / convertGraphLength)

                        mwid = snapToGrid(mwid, 0) - (sdx / convertGraphLength)
                        mlen = snapToGrid(mlen, 2) - (sdz / convertGraphLength)
                        If TILE_SIZE < 2 Then
                            ' Baffles snap in length units: the stored start Sx and Sz, converted
                            ' with returntofeetindex, less sdx and sdz expressed in length units.
                            mwid = snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit) - (sdx / convertGraphLength), 1, 0)
                            mlen = snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit) - (sdz / convertGraphLength), 1, 1)
                        Else
                            mwid = snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit) - (sdx / convertGraphLength), 0, 0)
                            mlen = snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit) - (sdz / convertGraphLength), 0, 1)
                        End If

                        ' The start fields get the snapped start, and the end fields the start
                        ' plus the stored extent, so the baffle keeps its length. Sx 2, Ex 6 and a
                        ' snapped start of 2.5 give an end of 6.5, rounded to 4 places.
                        editbafflestartX.Text = mwid
                        editbafflestartZ.Text = mlen
                        editbaffleEndX.Text = Math.Round(mwid + (returntofeetindex(arlBaffleObject(Baffle_id).Ex, arlBaffleObject(Baffle_id).ExUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit)), 4)
                        editbaffleEndZ.Text = Math.Round(mlen + (returntofeetindex(arlBaffleObject(Baffle_id).Ez, arlBaffleObject(Baffle_id).EzUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit)), 4)

                        Dim tempunit As Integer
                        tempunit = editbafflestartXUnit.SelectedIndex
                        ' The four fields are then converted in place into their own units. They
                        ' must hold base-unit values before this step, and each value round-trips
                        ' through Double.
                        editbafflestartX.Text = returnUsingUnit(editbafflestartX.Text, editbafflestartXUnit.SelectedIndex)
                        editbaffleEndX.Text = returnUsingUnit(editbaffleEndX.Text, editbaffleEndXUnit.SelectedIndex)
                        editbafflestartZ.Text = returnUsingUnit(editbafflestartZ.Text, editbafflestartZUnit.SelectedIndex)
                        editbaffleEndZ.Text = returnUsingUnit(editbaffleEndZ.Text, editbaffleEndZUnit.SelectedIndex)
                        'Added to snap the baffle to the tile at mouseup
                        snapTheBaffle()
                        'recent updates
                        recentBaffleUpdate(mwid, mlen)
                        ' editBaffleupdate runs after snapTheBaffle and recentBaffleUpdate.
                        ' recentBaffleUpdate received mwid and mlen in base length units, not
                        ' drawing coordinates.
                        editBaffleupdate()
                    ' Case 9 moves every member of the rubber-band selection by one snapped
                    ' displacement, then refreshes the outline copies and places selectRect.
                    Case 9 'SELECT rack
                        Dim x2, y2 As Double
                        ' Displacement of the rubber-band rectangle since init_x and init_z, in
                        ' drawing units.
                        x2 = DesignSurface1.SelectedObject.X - init_x
                        y2 = DesignSurface1.SelectedObject.Y - init_z
                        Dim temp_init_x, temp_init_z As Double
                        ' The old anchor is kept so the rectangle can be placed at the old anchor
                        ' plus the snapped displacement at the end.
                        temp_init_x = init_x
                        temp_init_z = init_z
                        Dim sxmov, symov As Double
                        If TILE_SIZE < 2 Then
                            ' sxmov and symov are the snapped group displacement in length units,
                            ' less sdx and sdz, and every member moves by them. A 37-unit drag at
                            ' convertGraphLength 10 is 3.7 units before snapping.
                            sxmov = snapToGrid_New(x2 / convertGraphLength, 1, 0) - (sdx / convertGraphLength)
                            symov = snapToGrid_New(y2 / convertGraphLength, 1, 1) - (sdz / convertGraphLength)
                        Else
                            sxmov = snapToGrid_New(x2 / convertGraphLength, 0, 0) - (sdx / convertGraphLength)
                            symov = snapToGrid_New(y2 / convertGraphLength, 0, 1) - (sdz / convertGraphLength)
                        End If

                        ' The anchor moves to the dropped rectangle, so the next drag is measured
                        ' from here.
                        init_x = DesignSurface1.SelectedObject.X
                        init_z = DesignSurface1.SelectedObject.Y
                        Dim i, j As Integer
                        ' The outline copies in selectobject3 are removed before the members move
                        ' and are added back with the new positions afterwards.
                        For i = 0 To selectobject3.Count - 1
                            DesignSurface1.DeleteObject(selectobject3.Item(i))
                            Me.DesignSurface1.Invalidate()
                        Next
                        ' Each member is looked up among the flagged objects of its kind by name.
                        ' The match becomes SelectedObject, its edit update runs, and its id is
                        ' set. If no flagged object matches, the id keeps its earlier value, and
                        ' that earlier object is the one moved.
                        For j = 0 To selectedObject.Count - 1
                            ' Members whose Type has no Case here, such as ROOM, RACKS or TILES,
                            ' are left where they are.
                            Select Case selectedObject(j).Type
                                Case "CRAC"
                                    Dim i1 As Integer
                                    ' Only the first crack_count entries are searched, and only
                                    ' flagged ones. Exit For stops at the first name match.
                                    For i1 = 0 To crack_count - 1
                                        If crackObject(i1).flag = True Then
                                            If selectedObject(j).Name = crackObject(i1).name Then
                                                ' Selecting the matched graphic makes
                                                ' editCrackUpdate work on this member.
                                                ' SelectedObject keeps changing as the loop goes on.
                                                Me.DesignSurface1.SelectedObject = crackObject(i1).crackGraphicObject
                                                editCrackUpdate()
                                                Crac_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' Stored position plus the group displacement, snapped again,
                                    ' less sdx and sdz.
                                    x2 = returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit)
                                    y2 = returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit)
                                    ' The displacement is added before the second snap. A stored X
                                    ' of 3.7 units and a move of 4 give 7.7 before snapping.
                                    x2 = x2 + sxmov
                                    y2 = y2 + symov
                                    If TILE_SIZE < 2 Then
                                        x2 = snapToGrid_New(x2, 1, 0) - (sdx / convertGraphLength)
                                        y2 = snapToGrid_New(y2, 1, 1) - (sdz / convertGraphLength)
                                    Else
                                        x2 = snapToGrid_New(x2, 0, 0) - (sdx / convertGraphLength)
                                        y2 = snapToGrid_New(y2, 0, 1) - (sdz / convertGraphLength)
                                    End If
                                    ' XPos and YPos briefly hold base units here, before the
                                    ' conversion into the field units below.
                                    crackObject(Crac_id).XPos = x2
                                    crackObject(Crac_id).YPos = y2
                                    If Not crackObject(Crac_id).statObject Is Nothing Then
                                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                                    End If
                                    If Not crackObject(Crac_id).dirObject Is Nothing Then
                                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                                    End If
                                    If Not crackObject(Crac_id).recObject Is Nothing Then
                                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                                    End If
                                    If Not crackObject(Crac_id).makeText Is Nothing Then
                                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                                    End If
                                    ' XPos and YPos are converted into the field units and shown.
                                    ' recentCrackUpdate receives the base-unit x2 and y2.
                                    crackObject(Crac_id).XPos = returnUsingUnit(crackObject(Crac_id).XPos, editCrackXUnit.SelectedIndex)
                                    editCrackXInput.Text = crackObject(Crac_id).XPos
                                    crackObject(Crac_id).YPos = returnUsingUnit(crackObject(Crac_id).YPos, editCrackYUnit.SelectedIndex)
                                    editCrackYInput.Text = crackObject(Crac_id).YPos
                                    recentCrackUpdate(x2, y2)

                                Case "RACK"
                                    Dim i1 As Integer
                                    For i1 = 0 To rack_count - 1
                                        If rackObject(i1).flag = True Then
                                            ' The member's Name is matched against the rack's name
                                            ' field, not its graphic's Name.
                                            If selectedObject(j).Name = rackObject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = rackObject(i1).rackGraphicobject
                                                editrackUpdate()
                                                Rack_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    ' Other kinds use the snapped stored position plus the
                                    ' displacement, then convert to drawing coordinates less sdx
                                    ' and sdz.
                                    If TILE_SIZE < 2 Then
                                        ' Group moves snap each rack's stored near corner. The
                                        ' flowDir far-edge rule of case 2 is not used here.
                                        x2 = (snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                        y2 = (snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                    Else
                                        x2 = (snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                        y2 = (snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 0, 1) + symov) * convertGraphLength + Origin_y - sdz
                                    End If
                                    'recent updates 
                                    recentrackupdate(x2, y2)
                                    ' recentrackupdate received drawing coordinates less sdx and
                                    ' sdz. The fields show that position less only the origin, in
                                    ' the combo box's unit.
                                    editRackXDistInput.Text = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editRackXDistUnit.SelectedIndex)
                                    editRackZDistInput.Text = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editRackZDistUnit.SelectedIndex)

                                ' Tiles in a group start from their stored xdist and zdist.
                                Case "TILE"
                                    Dim i1 As Integer

                                    For i1 = 0 To tile_count - 1
                                        If tileobject(i1).flag = True Then
                                            If selectedObject(j).Name = tileobject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = tileobject(i1).tileGraphicobject
                                                editTileUpdate()
                                                Tile_id = i1
                                                Exit For
                                            End If
                                        End If

                                    Next
                                    ' Group tiles are not put through the DO_TILE_SNAP rounding or
                                    ' the final snapToGrid_NewFromOffset pass of case 3.
                                    If TILE_SIZE < 2 Then
                                        x2 = (snapToGrid_New(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit), 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                        y2 = (snapToGrid_New(returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit), 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                    Else
                                        x2 = (snapToGrid_New(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit), 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                        y2 = (snapToGrid_New(returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit), 0, 1) + symov) * convertGraphLength + Origin_y - sdz
                                    End If
                                    ' recenttileupdate receives the drawing position less sdx and
                                    ' sdz.
                                    recenttileupdate(x2, y2)
                                    editTileXDistInput.Text = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editTileXDistUnit.SelectedIndex)
                                    editTileZDistInput.Text = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editTileZDistUnit.SelectedIndex)

                                ' Supcool members use their make's sub-record as in case 8, but
                                ' with no change test and no split.
                                Case "supcool"
                                    Dim i1 As Integer

                                    For i1 = 0 To SupCool_count - 1
                                        If SupCoolobject(i1).flag = True Then
                                            If selectedObject(j).Name = SupCoolobject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = SupCoolobject(i1).SupCoolGraphicobject
                                                editSupCoolUpdate()
                                                SupCool_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' Every make other than XDV and XDO uses the Diff sub-record,
                                    ' as in case 8.
                                    If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                                        If TILE_SIZE < 2 Then
                                            x2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                            y2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit), 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                        Else
                                            x2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                            y2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit), 0, 1) + symov) * convertGraphLength + Origin_y - sdz
                                        End If
                                    Else
                                        If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                                            If TILE_SIZE < 2 Then
                                                x2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                y2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit), 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                            Else
                                                x2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                y2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit), 0, 1) + symov) * convertGraphLength + Origin_y - sdz
                                            End If
                                        Else
                                            If TILE_SIZE < 2 Then
                                                x2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sx, SupCoolobject(SupCool_id).Diff.sxunit), 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                y2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sz, SupCoolobject(SupCool_id).Diff.szunit), 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                            Else
                                                x2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sx, SupCoolobject(SupCool_id).Diff.sxunit), 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx

                                                y2 = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sz, SupCoolobject(SupCool_id).Diff.szunit), 0, 1) + symov) * convertGraphLength + Origin_y - sdz
                                            End If
                                        End If
                                    End If
                                    ' recentsupcoolupdate receives drawing coordinates less sdx
                                    ' and sdz.
                                    recentsupcoolupdate(x2, y2)
                                    Dim h2, w2 As Double
                                    h2 = SupCoolobject(SupCool_id).SupCoolGraphicobject.Width
                                    w2 = SupCoolobject(SupCool_id).SupCoolGraphicobject.Height

                                    Dim tempSupCoolRectangle As New RectangleGraphic(x2, y2, h2, w2)
                                    tempSupCoolRectangle.LineColor = Color.Black
                                    tempSupCoolRectangle.LineWidth = line_width / 5
                                    ' As in case 8, the fields use the sub-record's units rather
                                    ' than a combo box.
                                    If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                                        editXDVStartX.Text = returnUsingUnit((x2 - Origin_x) / convertGraphLength, SupCoolobject(SupCool_id).XDV.sxunit)
                                        editXDVStartZ.Text = returnUsingUnit((y2 - Origin_y) / convertGraphLength, SupCoolobject(SupCool_id).XDV.szunit)
                                    Else
                                        If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                                            editXDOStartX.Text = returnUsingUnit((x2 - Origin_x) / convertGraphLength, SupCoolobject(SupCool_id).XDO.sxunit)
                                            editXDOStartZ.Text = returnUsingUnit((y2 - Origin_y) / convertGraphLength, SupCoolobject(SupCool_id).XDO.szunit)
                                        Else
                                            editDiffStartX.Text = returnUsingUnit((x2 - Origin_x) / convertGraphLength, SupCoolobject(SupCool_id).Diff.sxunit)
                                            editDiffStartZ.Text = returnUsingUnit((y2 - Origin_y) / convertGraphLength, SupCoolobject(SupCool_id).Diff.szunit)
                                        End If
                                    End If

                                ' Grilles follow the rack pattern with xdist and zdist.
                                Case "GRILL"
                                    Dim i1 As Integer
                                    For i1 = 0 To gril_count - 1
                                        If grilobject(i1).flag = True Then
                                            If selectedObject(j).Name = grilobject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = grilobject(i1).grilGraphicobject
                                                editGrilUpdate()
                                                Gril_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    If TILE_SIZE < 2 Then
                                        x2 = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                        y2 = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit), 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                    Else
                                        x2 = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                        y2 = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit), 0, 1) + symov) * convertGraphLength + Origin_y - sdz

                                    End If
                                    recentgrilupdate(x2, y2)

                                    Dim h2, w2 As Double
                                    h2 = grilobject(Gril_id).grilGraphicobject.Width
                                    w2 = grilobject(Gril_id).grilGraphicobject.Height

                                    Dim tempgrilRectangle As New RectangleGraphic(x2, y2, h2, w2)
                                    tempgrilRectangle.LineColor = Color.Black
                                    tempgrilRectangle.LineWidth = line_width / 5
                                    editGrilStartX.Text = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editGrilStartXunit.SelectedIndex)
                                    editGrilStartZ.Text = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editGrilStartZunit.SelectedIndex)


                                ' Cables follow the same pattern with x and z.
                                Case "CABLE"
                                    Dim i1 As Integer

                                    For i1 = 0 To cable_count - 1
                                        If cableObject(i1).flag = True Then
                                            If selectedObject(j).Name = cableObject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = cableObject(i1).cablegraphicobject
                                                editcableUpdate()
                                                Cable_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next


                                    If TILE_SIZE < 2 Then
                                        x2 = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                        y2 = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit), 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                    Else
                                        x2 = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                        y2 = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit), 0, 1) + symov) * convertGraphLength + Origin_y - sdz

                                    End If
                                    recentCableupdate(x2, y2)

                                    Dim h2, w2 As Double
                                    h2 = cableObject(Cable_id).cablegraphicobject.Width
                                    w2 = cableObject(Cable_id).cablegraphicobject.Height

                                    Dim tempcableRectangle As New RectangleGraphic(x2, y2, h2, w2)
                                    tempcableRectangle.LineColor = Color.Black
                                    tempcableRectangle.LineWidth = line_width / 5
                                    editCableXDist.Text = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editCableXUnit.SelectedIndex)
                                    editCableZDist.Text = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editCableZUnit.SelectedIndex)

                                ' Baffles are searched up to arlBaffleObject.Count. The member's
                                ' bafflerecObject becomes the selection for editBaffleupdate.
                                Case "BAFFLE"
                                    Dim j1 As Integer
                                    For j1 = 0 To arlBaffleObject.Count - 1
                                        If arlBaffleObject(j1).flag Then
                                            If selectedObject(j).Name = arlBaffleObject(j1).name Then
                                                Me.DesignSurface1.SelectedObject = arlBaffleObject(j1).bafflerecObject
                                                editBaffleupdate()
                                                Baffle_id = j1
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    If TILE_SIZE < 2 Then
                                        ' Baffles stay in length units here, with sdx already
                                        ' taken off inside the snap.
                                        x2 = (snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit) - (sdx / convertGraphLength), 1, 0) + sxmov)
                                        y2 = (snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit) - (sdz / convertGraphLength), 1, 1) + symov)
                                    Else
                                        x2 = (snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit) - (sdx / convertGraphLength), 0, 0) + sxmov)
                                        y2 = (snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit) - (sdz / convertGraphLength), 0, 1) + symov)
                                    End If
                                    ' The start fields first receive base-unit values. The
                                    ' conversion below turns them into each field's unit.
                                    editbafflestartX.Text = x2
                                    editbafflestartZ.Text = y2
                                    ' End = start plus the stored extent, rounded to 4 places,
                                    ' then converted into the field units.
                                    editbaffleEndX.Text = Math.Round(x2 + (returntofeetindex(arlBaffleObject(Baffle_id).Ex, arlBaffleObject(Baffle_id).ExUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit)), 4)
                                    editbaffleEndZ.Text = Math.Round(y2 + (returntofeetindex(arlBaffleObject(Baffle_id).Ez, arlBaffleObject(Baffle_id).EzUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit)), 4)
                                    editbafflestartX.Text = returnUsingUnit(editbafflestartX.Text, editbafflestartXUnit.SelectedIndex)
                                    editbaffleEndX.Text = returnUsingUnit(editbaffleEndX.Text, editbaffleEndXUnit.SelectedIndex)
                                    editbafflestartZ.Text = returnUsingUnit(editbafflestartZ.Text, editbafflestartZUnit.SelectedIndex)
                                    editbaffleEndZ.Text = returnUsingUnit(editbaffleEndZ.Text, editbaffleEndZUnit.SelectedIndex)
                                    'Added to snap the baffle to the tile at mouseup
                                    snapTheBaffle()
                                    'recent updates
                                    recentBaffleUpdate(x2, y2)
                                    ' editBaffleupdate runs last, after snapTheBaffle and after
                                    ' recentBaffleUpdate has received the start in length units.
                                    editBaffleupdate()

                                ' Blocks branch on editBlockType and the cylinder options as in
                                ' case 4, adding sxmov and symov after each snap.
                                Case "BLOCK"
                                    Dim i1 As Integer
                                    For i1 = 0 To block_count - 1
                                        If blockObject(i1).flag = True Then
                                            If selectedObject(j).Name = blockObject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = blockObject(i1).blockgraphicobject
                                                editblockupdate()
                                                Block_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    ' Block members use the current editBlockType and cylinder
                                    ' options, read after this member's editblockupdate has run.
                                    If editBlockType.SelectedIndex = 0 Then
                                        If Not DesignSurface1.SelectedObject Is Nothing Then
                                            If TILE_SIZE < 2 Then
                                                ' Cuboid members add sxmov to the snapped stored
                                                ' cub.Xdist before converting to drawing
                                                ' coordinates.
                                                x2 = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                y2 = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit), 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                            Else
                                                x2 = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                y2 = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit), 0, 1) + symov) * convertGraphLength + Origin_y - sdz

                                            End If
                                            'now convert back usning the unit 
                                            x2 = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editblockXDistUnit.SelectedIndex) * convertGraphLength + Origin_x
                                            y2 = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editblockZDistUnit.SelectedIndex) * convertGraphLength + Origin_y

                                            recentBlockupdate(x2, y2)
                                            editblockupdate()
                                        End If
                                    End If
                                    If editBlockType.SelectedIndex = 1 Then
                                        If Not DesignSurface1.SelectedObject Is Nothing Then
                                            If editVertCyl.Checked = True Then
                                                If TILE_SIZE < 2 Then
                                                    ' The centre is read from SelectedObject. That is
                                                    ' the member's graphic only if the name search above
                                                    ' found a match.
                                                    x2 = (snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                    y2 = (snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                                Else
                                                    x2 = (snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                    y2 = (snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 0, 1) + symov) * convertGraphLength + Origin_y - sdz
                                                End If
                                                x2 = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editBlockXcentUnit.SelectedIndex) * convertGraphLength + Origin_x
                                                y2 = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editBlockZcentUnit.SelectedIndex) * convertGraphLength + Origin_y
                                                recentBlockupdate(x2, y2)
                                                editblockupdate()
                                            Else
                                                If editblockplane.SelectedIndex = 0 Then
                                                    If TILE_SIZE < 2 Then
                                                        x2 = (snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                        y2 = (snapToGrid_New((DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength, 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                                    Else
                                                        x2 = (snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                        y2 = (snapToGrid_New((DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength, 0, 1) + symov) * convertGraphLength + Origin_y - sdz
                                                    End If
                                                    x2 = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editcylxyplanexunit.SelectedIndex) * convertGraphLength + Origin_x
                                                    y2 = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editcylxyplanezunit.SelectedIndex) * convertGraphLength + Origin_y
                                                    recentBlockupdate(x2, y2)
                                                    editblockupdate()

                                                Else
                                                    If TILE_SIZE < 2 Then
                                                        x2 = (snapToGrid_New((DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength, 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                        y2 = (snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                                    Else
                                                        x2 = (snapToGrid_New((DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength, 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                        y2 = (snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 0, 1) + symov) * convertGraphLength + Origin_y - sdz
                                                    End If
                                                    x2 = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editcylyzplanexunit.SelectedIndex) * convertGraphLength + Origin_x
                                                    y2 = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editcylyzplanezunit.SelectedIndex) * convertGraphLength + Origin_y
                                                    recentBlockupdate(x2, y2)
                                                    editblockupdate()
                                                End If
                                            End If

                                        End If

                                    End If
                                    If editBlockType.SelectedIndex = 2 Then
                                        If blockObject(Block_id).poly.type = 0 Then
                                            x2 = editblockstartX.Text * convertGraphLength + Origin_x
                                            y2 = editBlockstartZ.Text * convertGraphLength + Origin_y
                                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                                If TILE_SIZE < 2 Then
                                                    ' Regular polygons snap pts(0) and then add the
                                                    ' displacement.
                                                    x2 = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x) / convertGraphLength, 1, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                    y2 = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y) / convertGraphLength, 1, 1) + symov) * convertGraphLength + Origin_y - sdz
                                                Else
                                                    x2 = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x) / convertGraphLength, 0, 0) + sxmov) * convertGraphLength + Origin_x - sdx
                                                    y2 = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y) / convertGraphLength, 0, 1) + symov) * convertGraphLength + Origin_y - sdz
                                                End If
                                                x2 = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editBlockSXUnit.SelectedIndex) * convertGraphLength + Origin_x
                                                y2 = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editBlockSZUnit.SelectedIndex) * convertGraphLength + Origin_y
                                                recentBlockupdate(x2, y2)
                                                editblockupdate()

                                            End If
                                        End If
                                        If blockObject(Block_id).poly.type = 1 Then
                                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                                If TILE_SIZE < 2 Then
                                                    ' Irregular polygons take sdx and sdz off before the
                                                    ' snap, as in case 4.
                                                    x2 = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x - sdx) / convertGraphLength, 1, 0) + sxmov) * convertGraphLength + Origin_x
                                                    y2 = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y - sdz) / convertGraphLength, 1, 1) + symov) * convertGraphLength + Origin_y
                                                Else
                                                    x2 = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x - sdx) / convertGraphLength, 0, 0) + sxmov) * convertGraphLength + Origin_x
                                                    y2 = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y - sdz) / convertGraphLength, 0, 1) + symov) * convertGraphLength + Origin_y
                                                End If
                                                x2 = returnUsingUnit((x2 - Origin_x) / convertGraphLength, editBlockIrregXUnit.SelectedIndex) * convertGraphLength + Origin_x
                                                y2 = returnUsingUnit((y2 - Origin_y) / convertGraphLength, editBlockIrregZUnit.SelectedIndex) * convertGraphLength + Origin_y
                                                Dim k As Integer
                                                ' Each irregular vertex moves by the group
                                                ' displacement converted to that vertex's own unit,
                                                ' so vertices stored in different units shift by the
                                                ' same length.
                                                For k = 0 To (blockObject(Block_id).poly.irreg.vert.Length - 1)
                                                    blockObject(Block_id).poly.irreg.vert(k).x = blockObject(Block_id).poly.irreg.vert(k).x + returnUsingUnit(sxmov, blockObject(Block_id).poly.irreg.vert(k).xunit)
                                                    blockObject(Block_id).poly.irreg.vert(k).z = blockObject(Block_id).poly.irreg.vert(k).z + returnUsingUnit(symov, blockObject(Block_id).poly.irreg.vert(k).zunit)
                                                Next
                                                recentBlockupdate(x2, y2)
                                                editblockupdate()

                                            End If
                                        End If
                                    End If
                                    ' Any block drag preview is removed for each block member.
                                    If Not dummyblock Is Nothing Then
                                        DesignSurface1.DeleteObject(dummyblock)
                                        dummyblock = Nothing
                                    End If
                            End Select
                        Next
                        ' SelectedObject goes back to the rubber-band rectangle after the loop has
                        ' selected each member in turn.
                        DesignSurface1.SelectedObject = selectRect
                        Dim k1 As Integer
                        'removes the existing selection 
                        For k1 = 0 To selectobject2.Count - 1
                            ' The old outlines in selectobject2 are removed and not added back;
                            ' only selectobject3 returns to the surface below.
                            DesignSurface1.DeleteObject(selectobject2.Item(k1))
                            Me.DesignSurface1.Invalidate()
                        Next
                        'adds the new one
                        For k1 = 0 To selectobject2.Count - 1
                            ' selectobject2, selectobject3 and selectedObject are all indexed with
                            ' the same k1. They must therefore be parallel lists holding the same
                            ' items in the same order; if selectobject3 or selectedObject is
                            ' shorter, the index lookup fails.
                            If selectobject2.Item(k1).Type = "CRAC" Then
                                Dim jmod As Integer
                                For jmod = 0 To crack_count - 1
                                    If crackObject(jmod).flag = True Then
                                        ' The CRAC's graphic Name is compared with the copy's
                                        ' Name, and the first flagged match wins.
                                        If crackObject(jmod).crackGraphicObject.Name = selectobject2.Item(k1).Name Then
                                            ' All three lists receive the moved graphic's
                                            ' position, so the outlines follow the new layout.
                                            selectobject2.Item(k1).X = crackObject(jmod).crackGraphicObject.X
                                            selectobject2.Item(k1).Y = crackObject(jmod).crackGraphicObject.Y

                                            selectobject3.Item(k1).X = crackObject(jmod).crackGraphicObject.X
                                            selectobject3.Item(k1).Y = crackObject(jmod).crackGraphicObject.Y

                                            selectedObject.Item(k1).X = crackObject(jmod).crackGraphicObject.X
                                            selectedObject.Item(k1).Y = crackObject(jmod).crackGraphicObject.Y

                                            Exit For
                                        End If
                                    End If

                                Next
                            End If
                            ' Racks, tiles, cables, grilles and supcool items repeat the same
                            ' copy, each from its own graphic.
                            If selectobject2.Item(k1).Type = "RACK" Then
                                Dim jmod As Integer
                                For jmod = 0 To rack_count - 1
                                    If rackObject(jmod).flag = True Then
                                        If rackObject(jmod).rackGraphicobject.Name = selectobject2.Item(k1).Name Then
                                            selectobject2.Item(k1).X = rackObject(jmod).rackGraphicobject.X
                                            selectobject2.Item(k1).Y = rackObject(jmod).rackGraphicobject.Y

                                            selectobject3.Item(k1).X = rackObject(jmod).rackGraphicobject.X
                                            selectobject3.Item(k1).Y = rackObject(jmod).rackGraphicobject.Y

                                            selectedObject.Item(k1).X = rackObject(jmod).rackGraphicobject.X
                                            selectedObject.Item(k1).Y = rackObject(jmod).rackGraphicobject.Y
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If selectobject2.Item(k1).Type = "TILE" Then
                                Dim jmod As Integer
                                For jmod = 0 To tile_count - 1
                                    If tileobject(jmod).flag = True Then
                                        If tileobject(jmod).tileGraphicobject.Name = selectobject2.Item(k1).Name Then
                                            selectobject2.Item(k1).X = tileobject(jmod).tileGraphicobject.X
                                            selectobject2.Item(k1).Y = tileobject(jmod).tileGraphicobject.Y

                                            selectobject3.Item(k1).X = tileobject(jmod).tileGraphicobject.X
                                            selectobject3.Item(k1).Y = tileobject(jmod).tileGraphicobject.Y

                                            selectedObject.Item(k1).X = tileobject(jmod).tileGraphicobject.X
                                            selectedObject.Item(k1).Y = tileobject(jmod).tileGraphicobject.Y
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If selectobject2.Item(k1).Type = "CABLE" Then
                                Dim jmod As Integer
                                For jmod = 0 To cable_count - 1
                                    If cableObject(jmod).flag = True Then
                                        If cableObject(jmod).cablegraphicobject.Name = selectobject2.Item(k1).Name Then
                                            selectobject2.Item(k1).X = cableObject(jmod).cablegraphicobject.X
                                            selectobject2.Item(k1).Y = cableObject(jmod).cablegraphicobject.Y

                                            selectobject3.Item(k1).X = cableObject(jmod).cablegraphicobject.X
                                            selectobject3.Item(k1).Y = cableObject(jmod).cablegraphicobject.Y

                                            selectedObject.Item(k1).X = cableObject(jmod).cablegraphicobject.X
                                            selectedObject.Item(k1).Y = cableObject(jmod).cablegraphicobject.Y
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If selectobject2.Item(k1).Type = "GRILL" Then
                                Dim jmod As Integer
                                For jmod = 0 To gril_count - 1
                                    If grilobject(jmod).flag = True Then
                                        If grilobject(jmod).grilGraphicobject.Name = selectobject2.Item(k1).Name Then
                                            selectobject2.Item(k1).X = grilobject(jmod).grilGraphicobject.X
                                            selectobject2.Item(k1).Y = grilobject(jmod).grilGraphicobject.Y

                                            selectobject3.Item(k1).X = grilobject(jmod).grilGraphicobject.X
                                            selectobject3.Item(k1).Y = grilobject(jmod).grilGraphicobject.Y

                                            selectedObject.Item(k1).X = grilobject(jmod).grilGraphicobject.X
                                            selectedObject.Item(k1).Y = grilobject(jmod).grilGraphicobject.Y
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If selectobject2.Item(k1).Type = "supcool" Then
                                Dim jmod As Integer
                                For jmod = 0 To SupCool_count - 1
                                    If SupCoolobject(jmod).flag = True Then
                                        If SupCoolobject(jmod).SupCoolGraphicobject.Name = selectobject2.Item(k1).Name Then
                                            selectobject2.Item(k1).X = SupCoolobject(jmod).SupCoolGraphicobject.X
                                            selectobject2.Item(k1).Y = SupCoolobject(jmod).SupCoolGraphicobject.Y

                                            selectobject3.Item(k1).X = SupCoolobject(jmod).SupCoolGraphicobject.X
                                            selectobject3.Item(k1).Y = SupCoolobject(jmod).SupCoolGraphicobject.Y

                                            selectedObject.Item(k1).X = SupCoolobject(jmod).SupCoolGraphicobject.X
                                            selectedObject.Item(k1).Y = SupCoolobject(jmod).SupCoolGraphicobject.Y
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If selectobject2.Item(k1).Type = "BAFFLE" Then
                                Dim jmod As Integer
                                For jmod = 0 To arlBaffleObject.Count - 1
                                    ' DirectCast to Object switches to late binding, so flag and
                                    ' bafflerecObject are resolved at run time on each entry.
                                    If DirectCast(arlBaffleObject(jmod), Object).flag Then
                                        If DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.Name = selectobject2.Item(k1).Name Then
                                            selectobject2.Item(k1).X = DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.X
                                            selectobject2.Item(k1).Y = DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.Y

                                            selectobject3.Item(k1).X = DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.X
                                            selectobject3.Item(k1).Y = DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.Y

                                            selectedObject.Item(k1).X = DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.X
                                            selectedObject.Item(k1).Y = DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.Y
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If selectobject2.Item(k1).Type = "BLOCK" Then
                                Dim jmod As Integer
                                For jmod = 0 To block_count - 1
                                    If blockObject(jmod).flag = True Then
                                        If blockObject(jmod).blockgraphicobject.Name = selectobject2.Item(k1).Name Then
                                            ' Rectangular blocks copy X and Y. Polygons copy every
                                            ' point, so the copies must have at least as many
                                            ' points as the block.
                                            If blockObject(jmod).blockgraphicobject.polygon = False Then
                                                selectobject2.Item(k1).X = blockObject(jmod).blockgraphicobject.X
                                                selectobject2.Item(k1).Y = blockObject(jmod).blockgraphicobject.Y

                                                selectobject3.Item(k1).X = blockObject(jmod).blockgraphicobject.X
                                                selectobject3.Item(k1).Y = blockObject(jmod).blockgraphicobject.Y

                                                selectedObject.Item(k1).X = blockObject(jmod).blockgraphicobject.X
                                                selectedObject.Item(k1).Y = blockObject(jmod).blockgraphicobject.Y
                                                Exit For
                                            Else
                                                Dim in1 As Integer
                                                For in1 = 0 To blockObject(jmod).blockgraphicobject.pts.Length - 1
                                                    selectobject2.Item(k1).pts(in1).X = blockObject(jmod).blockgraphicobject.pts(in1).X
                                                    selectobject2.Item(k1).pts(in1).Y = blockObject(jmod).blockgraphicobject.pts(in1).Y
                                                    selectobject3.Item(k1).pts(in1).X = blockObject(jmod).blockgraphicobject.pts(in1).X
                                                    selectobject3.Item(k1).pts(in1).Y = blockObject(jmod).blockgraphicobject.pts(in1).Y
                                                    selectedObject.Item(k1).pts(in1).X = blockObject(jmod).blockgraphicobject.pts(in1).X
                                                    selectedObject.Item(k1).pts(in1).Y = blockObject(jmod).blockgraphicobject.pts(in1).Y
                                                Next
                                                Exit For
                                            End If
                                        End If
                                    End If

                                Next
                            End If
                        Next
                        ' Only the updated outline copies are put back on the surface.
                        For k1 = 0 To selectobject3.Count - 1
                            ' The copies are added at the end of drawingObjects, after the items
                            ' that were moved.
                            DesignSurface1.drawingObjects.Add(selectobject3.Item(k1))
                        Next
                        Me.DesignSurface1.Invalidate()
                        ' The rectangle is placed at its old anchor plus the snapped displacement,
                        ' not where it was dropped. With anchor 100, a 3.7-unit drag snapping to
                        ' 4, sdx 0 and convertGraphLength 10, it lands at 140.
                        selectRect.X = temp_init_x + (sxmov * convertGraphLength)
                        selectRect.Y = temp_init_z + (symov * convertGraphLength)
                        Me.DesignSurface1.Invalidate()
                    ' Case 10 moves every member of the window selection by a displacement taken
                    ' from the window rectangle, then refreshes the mselect outline lists.
                    Case 10 'Select2 code here 
                        Dim mvmx, mvmy As Double
                        ' Displacement of the window rectangle, in length units, as the snapped
                        ' current position minus the snapped start position. Both axes use the X
                        ' snap mode.
                        mvmx = snapToGrid(DesignSurface1.SelectedObject.X / convertGraphLength, 0) - snapToGrid(init_x / convertGraphLength, 0)
                        ' With init_z 100, a dropped Y of 137 and convertGraphLength 10, mvmy is
                        ' snapToGrid(13.7, 0) minus snapToGrid(10, 0).
                        mvmy = snapToGrid(DesignSurface1.SelectedObject.Y / convertGraphLength, 0) - snapToGrid(init_z / convertGraphLength, 0)
                        Dim x2, y2 As Double
                        If TILE_SIZE < 2 Then
                            x2 = snapToGrid_New(mvmx / convertGraphLength, 1, 0)
                            y2 = snapToGrid_New(mvmy / convertGraphLength, 1, 1)
                        Else
                            x2 = snapToGrid_New(mvmx / convertGraphLength, 0, 0)
                            y2 = snapToGrid_New(mvmy / convertGraphLength, 0, 1)

                        End If
                        ' The offset applied to every member is mvmx and mvmy.
                        x2 = mvmx
                        y2 = mvmy

                        ' The anchor moves to the dropped rectangle for the next drag.
                        init_x = DesignSurface1.SelectedObject.X
                        init_z = DesignSurface1.SelectedObject.Y
                        Dim i2, j2 As Integer
                        ' The outline copies in mselectobject3 are removed here and added back
                        ' after the members move.
                        For i2 = 0 To mselectobject3.Count - 1
                            DesignSurface1.DeleteObject(mselectobject3.Item(i2))
                            Me.DesignSurface1.Invalidate()
                        Next
                        ' Members come from mselectedobject and are matched by name as in the
                        ' rubber-band case, with the same rule for the id when nothing matches.
                        For j2 = 0 To mselectedobject.Count - 1
                            Select Case mselectedobject(j2).Type
                                Case "CRAC"
                                    Dim i1 As Integer
                                    For i1 = 0 To crack_count - 1
                                        If crackObject(i1).flag = True Then
                                            If mselectedobject(j2).Name = crackObject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = crackObject(i1).crackGraphicObject
                                                editCrackUpdate()
                                                Crac_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' mvmx and mvmy are reused to hold each member's position once
                                    ' the displacement has been copied to x2 and y2.
                                    mvmx = returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit)
                                    mvmy = returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit)

                                    ' The displacement is added before the member is snapped
                                    ' again.
                                    mvmx = mvmx + x2
                                    mvmy = mvmy + y2
                                    If TILE_SIZE < 2 Then
                                        mvmx = snapToGrid_New(mvmx, 1, 0) - (sdx / convertGraphLength)
                                        mvmy = snapToGrid_New(mvmy, 1, 1) - (sdz / convertGraphLength)
                                    Else
                                        mvmx = snapToGrid_New(mvmx, 0, 0) - (sdx / convertGraphLength)
                                        mvmy = snapToGrid_New(mvmy, 0, 1) - (sdz / convertGraphLength)
                                    End If
                                    ' XPos and YPos hold base units until the conversion into the
                                    ' field units below.
                                    crackObject(Crac_id).XPos = mvmx
                                    crackObject(Crac_id).YPos = mvmy
                                    If Not crackObject(Crac_id).statObject Is Nothing Then
                                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                                    End If
                                    If Not crackObject(Crac_id).dirObject Is Nothing Then
                                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                                    End If
                                    If Not crackObject(Crac_id).recObject Is Nothing Then
                                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                                    End If
                                    If Not crackObject(Crac_id).makeText Is Nothing Then
                                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                                    End If
                                    ' The conversion writes XPos in the field unit without the
                                    ' 4-place rounding that case 1 applies.
                                    crackObject(Crac_id).XPos = returnUsingUnit(crackObject(Crac_id).XPos, editCrackXUnit.SelectedIndex)
                                    editCrackXInput.Text = crackObject(Crac_id).XPos
                                    crackObject(Crac_id).YPos = returnUsingUnit(crackObject(Crac_id).YPos, editCrackYUnit.SelectedIndex)
                                    editCrackYInput.Text = crackObject(Crac_id).YPos
                                    ' As in case 9, recentCrackUpdate receives base-unit values.
                                    recentCrackUpdate(mvmx, mvmy)
                                Case "RACK"
                                    Dim i1 As Integer
                                    For i1 = 0 To rack_count - 1
                                        If rackObject(i1).flag = True Then
                                            If mselectedobject(j2).Name = rackObject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = rackObject(i1).rackGraphicobject
                                                editrackUpdate()
                                                Rack_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' Racks add x2 to their snapped stored corner and convert to
                                    ' drawing coordinates less sdx and sdz.
                                    If TILE_SIZE < 2 Then
                                        mvmx = (snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                        mvmy = (snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                    Else
                                        mvmx = (snapToGrid_New(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                        mvmy = (snapToGrid_New(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                    End If

                                    'recent updates 
                                    recentrackupdate(mvmx, mvmy)
                                    editRackXDistInput.Text = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, editRackXDistUnit.SelectedIndex)
                                    editRackZDistInput.Text = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, editRackZDistUnit.SelectedIndex)
                                Case "TILE"
                                    Dim i1 As Integer
                                    For i1 = 0 To tile_count - 1
                                        If tileobject(i1).flag = True Then
                                            If mselectedobject(j2).Name = tileobject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = tileobject(i1).tileGraphicobject
                                                editTileUpdate()
                                                Tile_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' Tiles follow the same pattern, using their stored xdist and
                                    ' zdist.
                                    If TILE_SIZE < 2 Then
                                        mvmx = (snapToGrid_New(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit), 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                        mvmy = (snapToGrid_New(returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit), 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                    Else
                                        mvmx = (snapToGrid_New(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit), 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                        mvmy = (snapToGrid_New(returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit), 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                    End If
                                    recenttileupdate(mvmx, mvmy)
                                    editTileXDistInput.Text = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, editTileXDistUnit.SelectedIndex)
                                    editTileZDistInput.Text = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, editTileZDistUnit.SelectedIndex)
                                Case "supcool"
                                    Dim i1 As Integer
                                    For i1 = 0 To SupCool_count - 1
                                        If SupCoolobject(i1).flag = True Then
                                            If mselectedobject(j2).Name = SupCoolobject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = SupCoolobject(i1).SupCoolGraphicobject
                                                editSupCoolUpdate()
                                                SupCool_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' Supcool members use their make's sub-record, with Diff for
                                    ' any make other than XDV and XDO.
                                    If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                                        If TILE_SIZE < 2 Then
                                            mvmx = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                            mvmy = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit), 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                        Else
                                            mvmx = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                            mvmy = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit), 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                        End If
                                    Else
                                        If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                                            If TILE_SIZE < 2 Then
                                                mvmx = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                mvmy = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit), 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                            Else
                                                mvmx = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                mvmy = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit), 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                            End If
                                        Else
                                            If TILE_SIZE < 2 Then
                                                mvmx = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sx, SupCoolobject(SupCool_id).Diff.sxunit), 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                mvmy = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sz, SupCoolobject(SupCool_id).Diff.szunit), 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                            Else
                                                mvmx = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sx, SupCoolobject(SupCool_id).Diff.sxunit), 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                mvmy = (snapToGrid_New(returntofeetindex(SupCoolobject(SupCool_id).Diff.sz, SupCoolobject(SupCool_id).Diff.szunit), 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                            End If
                                        End If
                                    End If
                                    ' recentsupcoolupdate receives drawing coordinates less sdx
                                    ' and sdz.
                                    recentsupcoolupdate(mvmx, mvmy)
                                    Dim h2, w2 As Double
                                    h2 = SupCoolobject(SupCool_id).SupCoolGraphicobject.Width
                                    w2 = SupCoolobject(SupCool_id).SupCoolGraphicobject.Height
                                    Dim tempSupCoolRectangle As New RectangleGraphic(mvmx, mvmy, h2, w2)
                                    tempSupCoolRectangle.LineColor = Color.Black
                                    tempSupCoolRectangle.LineWidth = line_width / 5
                                    'editing the place holders
                                    If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                                        editXDVStartX.Text = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, SupCoolobject(SupCool_id).XDV.sxunit)
                                        editXDVStartZ.Text = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, SupCoolobject(SupCool_id).XDV.szunit)
                                    Else
                                        If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                                            editXDOStartX.Text = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, SupCoolobject(SupCool_id).XDO.sxunit)
                                            editXDOStartZ.Text = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, SupCoolobject(SupCool_id).XDO.szunit)
                                        Else
                                            editDiffStartX.Text = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, SupCoolobject(SupCool_id).Diff.sxunit)
                                            editDiffStartZ.Text = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, SupCoolobject(SupCool_id).Diff.szunit)
                                        End If
                                    End If
                                Case "GRILL"
                                    Dim i1 As Integer
                                    For i1 = 0 To gril_count - 1
                                        If grilobject(i1).flag = True Then
                                            If mselectedobject(j2).Name = grilobject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = grilobject(i1).grilGraphicobject
                                                editGrilUpdate()
                                                Gril_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    If TILE_SIZE < 2 Then
                                        mvmx = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                        mvmy = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit), 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                    Else
                                        mvmx = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                        mvmy = (snapToGrid_New(returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit), 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                    End If
                                    recentgrilupdate(mvmx, mvmy)
                                    Dim h2, w2 As Double
                                    h2 = grilobject(Gril_id).grilGraphicobject.Width
                                    w2 = grilobject(Gril_id).grilGraphicobject.Height
                                    Dim tempgrilRectangle As New RectangleGraphic(mvmx, mvmy, h2, w2)
                                    tempgrilRectangle.LineColor = Color.Black
                                    tempgrilRectangle.LineWidth = line_width / 5
                                    'finally editing the place holders
                                    editGrilStartX.Text = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, editGrilStartXunit.SelectedIndex)
                                    editGrilStartZ.Text = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, editGrilStartZunit.SelectedIndex)

                                Case "CABLE"
                                    Dim i1 As Integer
                                    For i1 = 0 To cable_count - 1
                                        If cableObject(i1).flag = True Then
                                            If mselectedobject(j2).Name = cableObject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = cableObject(i1).cablegraphicobject
                                                editcableUpdate()
                                                Cable_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    If TILE_SIZE < 2 Then
                                        mvmx = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                        mvmy = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit), 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                    Else
                                        mvmx = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                        mvmy = (snapToGrid_New(returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit), 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                    End If
                                    recentCableupdate(mvmx, mvmy)
                                    Dim h2, w2 As Double
                                    h2 = cableObject(Cable_id).cablegraphicobject.Width
                                    w2 = cableObject(Cable_id).cablegraphicobject.Height
                                    Dim tempcableRectangle As New RectangleGraphic(mvmx, mvmy, h2, w2)
                                    tempcableRectangle.LineColor = Color.Black
                                    tempcableRectangle.LineWidth = line_width / 5
                                    'finally editing the place holders
                                    editCableXDist.Text = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, editCableXUnit.SelectedIndex)
                                    editCableZDist.Text = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, editCableZUnit.SelectedIndex)

                                ' Baffle starts stay in length units with sdx inside the snap, and
                                ' x2 is added afterwards.
                                Case "BAFFLE"
                                    Dim j1 As Integer
                                    For j1 = 0 To arlBaffleObject.Count - 1
                                        If arlBaffleObject(j1).flag Then
                                            If mselectedobject(j2).Name = arlBaffleObject(j1).name Then
                                                Me.DesignSurface1.SelectedObject = arlBaffleObject(j1).bafflerecObject
                                                editBaffleupdate()
                                                Baffle_id = j1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    If TILE_SIZE < 2 Then
                                        mvmx = snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit) - (sdx / convertGraphLength), 1, 0) + x2
                                        mvmy = snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit) - (sdz / convertGraphLength), 1, 1) + y2
                                    Else
                                        mvmx = snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit) - (sdx / convertGraphLength), 0, 0) + x2
                                        mvmy = snapToGrid_New(returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit) - (sdz / convertGraphLength), 0, 1) + y2
                                    End If
                                    editbafflestartX.Text = mvmx
                                    editbafflestartZ.Text = mvmy
                                    ' Baffle ends are rounded to 2 places here, against 4 in the
                                    ' other baffle branches.
                                    editbaffleEndX.Text = Math.Round(mvmx + (returntofeetindex(arlBaffleObject(Baffle_id).Ex, arlBaffleObject(Baffle_id).ExUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit)), 2)
                                    editbaffleEndZ.Text = Math.Round(mvmy + (returntofeetindex(arlBaffleObject(Baffle_id).Ez, arlBaffleObject(Baffle_id).EzUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit)), 2)
                                    editbafflestartX.Text = returnUsingUnit(editbafflestartX.Text, editbafflestartXUnit.SelectedIndex)
                                    editbaffleEndX.Text = returnUsingUnit(editbaffleEndX.Text, editbaffleEndXUnit.SelectedIndex)
                                    editbafflestartZ.Text = returnUsingUnit(editbafflestartZ.Text, editbafflestartZUnit.SelectedIndex)
                                    editbaffleEndZ.Text = returnUsingUnit(editbaffleEndZ.Text, editbaffleEndZUnit.SelectedIndex)
                                    'Added to snap the baffle to the tile at mouseup
                                    snapTheBaffle()
                                    'recent updates
                                    recentBaffleUpdate(mvmx, mvmy)

                                    ' The order matches the other baffle paths: snapTheBaffle,
                                    ' then recentBaffleUpdate, then editBaffleupdate.
                                    editBaffleupdate()
                                ' Blocks follow case 9's block branch, adding x2 and y2 as the
                                ' displacement.
                                Case "BLOCK"
                                    Dim i1 As Integer
                                    For i1 = 0 To block_count - 1
                                        If blockObject(i1).flag = True Then
                                            If mselectedobject(j2).Name = blockObject(i1).name Then
                                                Me.DesignSurface1.SelectedObject = blockObject(i1).blockgraphicobject
                                                editblockupdate()
                                                Block_id = i1
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    If editBlockType.SelectedIndex = 0 Then
                                        If Not DesignSurface1.SelectedObject Is Nothing Then
                                            If TILE_SIZE < 2 Then
                                                mvmx = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                mvmy = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit), 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                            Else
                                                mvmx = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                mvmy = (snapToGrid_New(returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit), 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                            End If
                                            mvmx = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, editblockXDistUnit.SelectedIndex) * convertGraphLength + Origin_x
                                            mvmy = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, editblockZDistUnit.SelectedIndex) * convertGraphLength + Origin_y
                                            recentBlockupdate(mvmx, mvmy)
                                            editblockupdate()
                                        End If
                                    End If
                                    If editBlockType.SelectedIndex = 1 Then
                                        If Not DesignSurface1.SelectedObject Is Nothing Then
                                            If editVertCyl.Checked = True Then
                                                If TILE_SIZE < 2 Then
                                                    mvmx = (snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                    mvmy = (snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                                Else
                                                    mvmx = (snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                    mvmy = (snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                                End If
                                                mvmx = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, editBlockXcentUnit.SelectedIndex) * convertGraphLength + Origin_x
                                                mvmy = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, editBlockZcentUnit.SelectedIndex) * convertGraphLength + Origin_y
                                                recentBlockupdate(mvmx, mvmy)
                                                editblockupdate()
                                            Else
                                                If editblockplane.SelectedIndex = 0 Then
                                                    If TILE_SIZE < 2 Then
                                                        mvmx = (snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                        mvmy = (snapToGrid_New((DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength, 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                                    Else
                                                        mvmx = (snapToGrid_New((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2) - Origin_x) / convertGraphLength, 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                        mvmy = (snapToGrid_New((DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength, 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                                    End If
                                                    mvmx = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, editcylxyplanexunit.SelectedIndex) * convertGraphLength + Origin_x
                                                    mvmy = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, editcylxyplanezunit.SelectedIndex) * convertGraphLength + Origin_y
                                                    recentBlockupdate(mvmx, mvmy)
                                                    editblockupdate()

                                                Else
                                                    If TILE_SIZE < 2 Then
                                                        mvmx = (snapToGrid_New((DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength, 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                        mvmy = (snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                                    Else
                                                        mvmx = (snapToGrid_New((DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength, 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                        mvmy = (snapToGrid_New((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2) - Origin_y) / convertGraphLength, 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                                    End If
                                                    mvmx = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, editcylyzplanexunit.SelectedIndex) * convertGraphLength + Origin_x
                                                    mvmy = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, editcylyzplanezunit.SelectedIndex) * convertGraphLength + Origin_y
                                                    recentBlockupdate(mvmx, mvmy)
                                                    editblockupdate()
                                                End If
                                            End If
                                        End If
                                    End If
                                    If editBlockType.SelectedIndex = 2 Then
                                        If blockObject(Block_id).poly.type = 0 Then
                                            mvmx = editblockstartX.Text * convertGraphLength + Origin_x
                                            mvmy = editBlockstartZ.Text * convertGraphLength + Origin_y
                                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                                If TILE_SIZE < 2 Then
                                                    mvmx = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x) / convertGraphLength, 1, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                    mvmy = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y) / convertGraphLength, 1, 1) + y2) * convertGraphLength + Origin_y - sdz
                                                Else
                                                    mvmx = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x) / convertGraphLength, 0, 0) + x2) * convertGraphLength + Origin_x - sdx
                                                    mvmy = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y) / convertGraphLength, 0, 1) + y2) * convertGraphLength + Origin_y - sdz
                                                End If
                                                mvmx = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, editBlockSXUnit.SelectedIndex) * convertGraphLength + Origin_x
                                                mvmy = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, editBlockSZUnit.SelectedIndex) * convertGraphLength + Origin_y
                                                recentBlockupdate(mvmx, mvmy)
                                                editblockupdate()

                                            End If
                                        End If
                                        If blockObject(Block_id).poly.type = 1 Then
                                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                                If TILE_SIZE < 2 Then
                                                    mvmx = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x - sdx) / convertGraphLength, 1, 0) + x2) * convertGraphLength + Origin_x
                                                    mvmy = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y - sdz) / convertGraphLength, 1, 1) + y2) * convertGraphLength + Origin_y
                                                Else
                                                    mvmx = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).X - Origin_x - sdx) / convertGraphLength, 0, 0) + x2) * convertGraphLength + Origin_x
                                                    mvmy = (snapToGrid_New((DesignSurface1.SelectedObject.pts(0).Y - Origin_y - sdz) / convertGraphLength, 0, 1) + y2) * convertGraphLength + Origin_y
                                                End If
                                                mvmx = returnUsingUnit((mvmx - Origin_x) / convertGraphLength, editBlockIrregXUnit.SelectedIndex) * convertGraphLength + Origin_x
                                                mvmy = returnUsingUnit((mvmy - Origin_y) / convertGraphLength, editBlockIrregZUnit.SelectedIndex) * convertGraphLength + Origin_y
                                                Dim k As Integer
                                                ' Each vertex gets the same per-vertex unit
                                                ' conversion as in case 9, here with x2 and y2.
                                                For k = 0 To (blockObject(Block_id).poly.irreg.vert.Length - 1)
                                                    blockObject(Block_id).poly.irreg.vert(k).x = blockObject(Block_id).poly.irreg.vert(k).x + returnUsingUnit(x2, blockObject(Block_id).poly.irreg.vert(k).xunit)
                                                    blockObject(Block_id).poly.irreg.vert(k).z = blockObject(Block_id).poly.irreg.vert(k).z + returnUsingUnit(y2, blockObject(Block_id).poly.irreg.vert(k).zunit)

                                                Next
                                                recentBlockupdate(mvmx, mvmy)
                                                editblockupdate()
                                            End If
                                        End If
                                    End If
                                    If Not dummyblock Is Nothing Then
                                        DesignSurface1.DeleteObject(dummyblock)
                                        dummyblock = Nothing
                                    End If
                            End Select
                        Next
                        ' The window rectangle becomes the selection again. Below, only
                        ' mselectobject2 and mselectobject3 get the new positions; mselectedobject
                        ' is left as it is.
                        DesignSurface1.SelectedObject = mselectrect
                        Dim k1 As Integer
                        'removes the existing selection 
                        For k1 = 0 To mselectobject2.Count - 1
                            ' The old mselectobject2 outlines are removed and not added back.
                            DesignSurface1.DeleteObject(mselectobject2.Item(k1))
                            Me.DesignSurface1.Invalidate()
                        Next
                        'adds the new one
                        For k1 = 0 To mselectobject2.Count - 1
                            ' mselectobject2 and mselectobject3 are indexed together, so they must
                            ' hold the same items in the same order.
                            If mselectobject2.Item(k1).Type = "CRAC" Then
                                Dim jmod As Integer
                                For jmod = 0 To crack_count - 1
                                    If crackObject(jmod).flag = True Then
                                        ' The position is copied into mselectobject2 and
                                        ' mselectobject3 only.
                                        If crackObject(jmod).crackGraphicObject.Name = mselectobject2.Item(k1).Name Then
                                            mselectobject2.Item(k1).X = crackObject(jmod).crackGraphicObject.X
                                            mselectobject2.Item(k1).Y = crackObject(jmod).crackGraphicObject.Y
                                            mselectobject3.Item(k1).X = crackObject(jmod).crackGraphicObject.X
                                            mselectobject3.Item(k1).Y = crackObject(jmod).crackGraphicObject.Y
                                            Exit For
                                        End If
                                    End If

                                Next
                            End If
                            If mselectobject2.Item(k1).Type = "RACK" Then
                                Dim jmod As Integer
                                For jmod = 0 To rack_count - 1
                                    If rackObject(jmod).flag = True Then
                                        If rackObject(jmod).rackGraphicobject.Name = mselectobject2.Item(k1).Name Then
                                            mselectobject2.Item(k1).X = rackObject(jmod).rackGraphicobject.X
                                            mselectobject2.Item(k1).Y = rackObject(jmod).rackGraphicobject.Y
                                            mselectobject3.Item(k1).X = rackObject(jmod).rackGraphicobject.X
                                            mselectobject3.Item(k1).Y = rackObject(jmod).rackGraphicobject.Y
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If mselectobject2.Item(k1).Type = "TILE" Then
                                Dim jmod As Integer
                                For jmod = 0 To tile_count - 1
                                    If tileobject(jmod).flag = True Then
                                        If tileobject(jmod).tileGraphicobject.Name = mselectobject2.Item(k1).Name Then
                                            mselectobject2.Item(k1).X = tileobject(jmod).tileGraphicobject.X
                                            mselectobject2.Item(k1).Y = tileobject(jmod).tileGraphicobject.Y
                                            mselectobject3.Item(k1).X = tileobject(jmod).tileGraphicobject.X
                                            mselectobject3.Item(k1).Y = tileobject(jmod).tileGraphicobject.Y
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If mselectobject2.Item(k1).Type = "CABLE" Then
                                Dim jmod As Integer
                                For jmod = 0 To cable_count - 1
                                    If cableObject(jmod).flag = True Then
                                        If cableObject(jmod).cablegraphicobject.Name = mselectobject2.Item(k1).Name Then
                                            mselectobject2.Item(k1).X = cableObject(jmod).cablegraphicobject.X
                                            mselectobject2.Item(k1).Y = cableObject(jmod).cablegraphicobject.Y
                                            mselectobject3.Item(k1).X = cableObject(jmod).cablegraphicobject.X
                                            mselectobject3.Item(k1).Y = cableObject(jmod).cablegraphicobject.Y
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If mselectobject2.Item(k1).Type = "GRILL" Then
                                Dim jmod As Integer
                                For jmod = 0 To gril_count - 1
                                    If grilobject(jmod).flag = True Then
                                        If grilobject(jmod).grilGraphicobject.Name = mselectobject2.Item(k1).Name Then
                                            mselectobject2.Item(k1).X = grilobject(jmod).grilGraphicobject.X
                                            mselectobject2.Item(k1).Y = grilobject(jmod).grilGraphicobject.Y
                                            mselectobject3.Item(k1).X = grilobject(jmod).grilGraphicobject.X
                                            mselectobject3.Item(k1).Y = grilobject(jmod).grilGraphicobject.Y
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If mselectobject2.Item(k1).Type = "supcool" Then
                                Dim jmod As Integer
                                For jmod = 0 To SupCool_count - 1
                                    If SupCoolobject(jmod).flag = True Then
                                        If SupCoolobject(jmod).SupCoolGraphicobject.Name = mselectobject2.Item(k1).Name Then
                                            mselectobject2.Item(k1).X = SupCoolobject(jmod).SupCoolGraphicobject.X
                                            mselectobject2.Item(k1).Y = SupCoolobject(jmod).SupCoolGraphicobject.Y
                                            mselectobject3.Item(k1).X = SupCoolobject(jmod).SupCoolGraphicobject.X
                                            mselectobject3.Item(k1).Y = SupCoolobject(jmod).SupCoolGraphicobject.Y

                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If mselectobject2.Item(k1).Type = "BAFFLE" Then
                                Dim jmod As Integer
                                For jmod = 0 To arlBaffleObject.Count - 1
                                    If DirectCast(arlBaffleObject(jmod), Object).flag Then
                                        If DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.Name = mselectobject2.Item(k1).Name Then
                                            mselectobject2.Item(k1).X = DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.X
                                            mselectobject2.Item(k1).Y = DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.Y
                                            mselectobject3.Item(k1).X = DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.X
                                            mselectobject3.Item(k1).Y = DirectCast(arlBaffleObject(jmod), Object).bafflerecObject.Y


                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If mselectobject2.Item(k1).Type = "BLOCK" Then
                                Dim jmod As Integer
                                For jmod = 0 To block_count - 1
                                    If blockObject(jmod).flag = True Then
                                        If blockObject(jmod).blockgraphicobject.Name = mselectobject2.Item(k1).Name Then
                                            ' Non-polygon blocks copy X and Y. Polygon blocks copy
                                            ' every point, so each copy needs at least as many
                                            ' points as the block.
                                            If blockObject(jmod).blockgraphicobject.polygon = False Then
                                                mselectobject2.Item(k1).X = blockObject(jmod).blockgraphicobject.X
                                                mselectobject2.Item(k1).Y = blockObject(jmod).blockgraphicobject.Y
                                                mselectobject3.Item(k1).X = blockObject(jmod).blockgraphicobject.X
                                                mselectobject3.Item(k1).Y = blockObject(jmod).blockgraphicobject.Y

                                                Exit For
                                            Else
                                                Dim in1 As Integer
                                                For in1 = 0 To blockObject(jmod).blockgraphicobject.pts.Length - 1
                                                    mselectobject2.Item(k1).pts(in1).X = blockObject(jmod).blockgraphicobject.pts(in1).X
                                                    mselectobject2.Item(k1).pts(in1).Y = blockObject(jmod).blockgraphicobject.pts(in1).Y
                                                    mselectobject3.Item(k1).pts(in1).X = blockObject(jmod).blockgraphicobject.pts(in1).X
                                                    mselectobject3.Item(k1).pts(in1).Y = blockObject(jmod).blockgraphicobject.pts(in1).Y

                                                Next
                                                Exit For
                                            End If

                                        End If
                                    End If
                                Next
                            End If
                        Next
                        ' Only the updated outline copies are put back on the surface.
                        For k1 = 0 To mselectobject3.Count - 1
                            ' The copies are appended after the moved items in drawingObjects.
                            DesignSurface1.drawingObjects.Add(mselectobject3.Item(k1))
                        Next
                        Me.DesignSurface1.Invalidate()

                End Select
            End If
        Else
            ' In zoom or pan mode, the current scroll and mouse position become the baseline for
            ' the next pan calculation.
            scr_x = DesignSurface1.AutoScrollPosition.X
            ' scr_x and scr_y keep the raw negative reading. The pan step takes their absolute
            ' value.
            scr_y = DesignSurface1.AutoScrollPosition.Y
            ' MousePosition gives the cursor in screen coordinates, which matches the screen-pixel
            ' difference in the pan step.
            mouse_x = MousePosition.X
            mouse_y = MousePosition.Y
        End If
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' Post-move work for a single ordinary item; selection rectangles skip it.
            If DesignSurface1.SelectedObject.Type <> "SELECT2" And DesignSurface1.SelectedObject.Type <> "SELECT" Then

                ' Rooms skip callTheUpdate, placeInRoom and the right_click reset.
                If DesignSurface1.SelectedObject.Type <> "ROOM" Then
                    ' callTheUpdate runs only when both X and Y differ from last_obj by 0.001 or
                    ' more, so a move along one axis alone skips it. The sub-object input is
                    ' hidden for the duration of the call.
                    If Not (Math.Abs(last_obj.X - DesignSurface1.SelectedObject.X) < 0.001) And Not (Math.Abs(last_obj.Y - DesignSurface1.SelectedObject.Y) < 0.001) Then
                        editsubobjInput.Visible = False
                        callTheUpdate()
                        editsubobjInput.Visible = True
                    End If
                    ' placeInRoom runs on every release of a non-room item. right_click is cleared
                    ' so a split happens once per right click.
                    placeInRoom()
                    ' right_click is cleared only for non-room items, after the split code earlier
                    ' in this handler has read it.
                    right_click = False
                End If

                ' A block release removes any remaining dummyblock preview. The earlier cleanup
                ' ran only outside zoom and pan modes.
                If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                    If Not dummyblock Is Nothing Then
                        DesignSurface1.DeleteObject(dummyblock)
                        dummyblock = Nothing
                    End If
                End If
                ' last_obj keeps a reference to this item for the next comparison.
                last_obj = DesignSurface1.SelectedObject
            End If
        End If
        ' Each selection rectangle is deleted and added again so it comes after the outline copies
        ' added above in drawingObjects.
        If DesignSurface1.drawingObjects.Contains(mselectrect) Then
            DesignSurface1.DeleteObject(mselectrect)
            DesignSurface1.drawingObjects.Add(mselectrect)
            Me.DesignSurface1.Invalidate()
        End If
        ' The rubber-band rectangle is handled the same way, so when both rectangles are present
        ' it ends up after the window rectangle.
        If DesignSurface1.drawingObjects.Contains(selectRect) Then
            DesignSurface1.DeleteObject(selectRect)
            DesignSurface1.drawingObjects.Add(selectRect)
            Me.DesignSurface1.Invalidate()
        End If
    End Sub


End Class
