Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports Welvoro.CoolSim
Imports PriroLio.GraphicObjects
Imports System.Drawing.Drawing2D
Imports System.Math

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mouse-down on the floor plan. In pan or window-zoom mode it only clears the selection and
    ''' records the scroll and screen mouse positions (the Else near the end). Otherwise it runs
    ''' these steps in order: shift-toggle into the shift selection; removal of whichever selection
    ''' the press does not belong to; shift-toggle inside the box selection; removal of leftover
    ''' markers; then a dispatch on the pressed item's Type that shows one edit tab and records
    ''' start positions. The shift selection is selectedObject with its frame selectRect (Type
    ''' SELECT). The box selection is mselectedobject with its frame mselectrect (Type SELECT2). A
    ''' press that belongs to one selection empties the other. An exception ends the handler where
    ''' it is thrown; the Catch discards it, and any state already changed stays changed.
    ''' </summary>
    Private Sub designsurface1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DesignSurface1.MouseDown
Try
        ' sr is the loop index shared by the shift-selection loops, and each For sets it afresh,
        ' so no value carries from one loop into the next.
        Dim sr As Integer = 0
        ' set_on has no initializer, so Visual Basic starts it at 0. Only the shift toggle (0 or
        ' -1) and the Type mapping before the Select Case write it, and the Select Case reads
        ' whichever of them ran last.
        Dim set_on As Integer
        ' stype is assigned only when something is still selected at the dispatch. When it stays
        ' Nothing, set_on is 0 or -1, so at most Case 0 runs. Visual Basic compares Nothing as an
        ' empty string, so the ROOM test there is False and its Else hides the panel.
        Dim stype As String
        ' newobj1 holds the entry found by each of the three Name and Type searches in the removal
        ' path. A search overwrites it only when it finds a match, so a search with no match
        ' leaves the value from the search before.
        Dim newobj1 As GraphicObject

        ' Pan start: the anchor is the screen position from Control.MousePosition, not the client
        ' point in e. The button is read from the live Control.MouseButtons state rather than from
        ' e.Button.
        If windowZoom = False Then
            If pan = True Then
                ' MouseButtons must equal Left exactly, so a press with another button also held
                ' sets no pan anchor.
                If MouseButtons = Windows.Forms.MouseButtons.Left Then
                    ' old_panx and old_panz are raw screen pixels. No scroll offset or Zoom is
                    ' applied to them, unlike the drawing coordinates computed below.
                    old_panx = MousePosition.X
                    old_panz = MousePosition.Y
                End If
            End If
        End If
        ' Any selection other than newCopy drops oldCopy, so oldCopy survives only a press that
        ' keeps newCopy selected.
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' Is compares references, so only the very object held in newCopy keeps oldCopy;
            ' another object with the same Name does not. A press that selects nothing skips both
            ' tests and leaves oldCopy as it was.
            If Not DesignSurface1.SelectedObject Is newCopy Then
                oldCopy = Nothing
            End If
        End If

        tsk.Dispose()
        ' The InitialDelay and AutoPopDelay of tsk are set again on every press, before any of the
        ' showToolTipFor calls in the dispatch can run.
        tsk.InitialDelay = 0
        tsk.AutoPopDelay = 10000

        ' Client pixel to drawing coordinates. AutoScrollPosition is negative once the surface is
        ' scrolled, so subtracting it adds the scroll offset, and dividing by Zoom undoes the
        ' scale. Example: client X 300, AutoScrollPosition.X -200 and Zoom 2 give (300 + 200) / 2
        ' = 250. The same formula is used throughout this handler.
        group_on_x = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
        group_on_z = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom

        ' zoom_on_x and zoom_on_z get the same point as group_on_x and group_on_z; the hit tests
        ' below read the zoom_on pair.
        zoom_on_x = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
        zoom_on_z = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
        If pan = False And windowZoom = False Then
            ' Shift alone: ModifierKeys must equal Keys.Shift exactly, so Shift held with Ctrl or
            ' Alt does not take this path. A shift press on no object goes on as a plain press, and
            ' one on the box frame (SELECT2) is handled by the shift branch further down instead.
            If System.Windows.Forms.Control.ModifierKeys = Windows.Forms.Keys.Shift Then
                ' AndAlso stops before Type is read when nothing was hit, so a shift press on
                ' empty floor does not reach the Type test.
                If DesignSurface1.SelectedObject IsNot Nothing AndAlso Not DesignSurface1.SelectedObject.Type = "SELECT2" Then
                    ' The box selection is torn down here only when it holds items. An empty
                    ' mselectedobject leaves its frame and overlay lists alone at this point.
                    If mselectedobject.Count > 0 Then

                        ' Starting or extending a shift selection discards the box selection: its
                        ' frame, the item list and both overlay lists. The overlays are deleted
                        ' from the surface before the lists are cleared.
                        If Not (mselectrect Is Nothing) Then
                            ' The teardown runs only while the box frame is still on the surface.
                            ' If mselectrect is set but no longer drawn, the lists are kept at
                            ' this step.
                            If DesignSurface1.drawingObjects.Contains(mselectrect) Then
                                DesignSurface1.DeleteObject(mselectrect)
                                mselectrect = Nothing
                                mselectedobject.Clear()
                                ' In this teardown every overlay goes to DeleteObject with no
                                ' Contains check, unlike the cleanup blocks further down.
                                For sr = 0 To mselectobject2.Count - 1
                                    DesignSurface1.DeleteObject(CType(mselectobject2(sr), PriroLio.GraphicObjects.GraphicObject))
                                Next sr
                                mselectobject2.Clear()
                                For sr = 0 To mselectobject3.Count - 1
                                    DesignSurface1.DeleteObject(CType(mselectobject3(sr), PriroLio.GraphicObjects.GraphicObject))
                                Next
                                mselectobject3.Clear()
                            End If
                        End If
                    End If
                    ' This reference test only decides whether to look further. Whether the item
                    ' goes in or out is then decided by Type and Name.
                    If Not selectedObject.Contains(DesignSurface1.SelectedObject) Then
                        ' set_on is reset to 0 so that the Type and Name scan below can mark a
                        ' match with -1.
                        set_on = 0
                        Dim mouseon As PointF = New PointF((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom, (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                        ' The point from the constructor is replaced by the zoom_on pair taken at
                        ' the start of the handler. This hit test and the one in the box-frame
                        ' branch therefore use the same point, even if the live mouse position has
                        ' moved since.
                        mouseon.X = zoom_on_x
                        mouseon.Y = zoom_on_z
                        Dim newpointf As GraphicObject
                        ' drawingObjects is walked from the end, so among overlapping hits the
                        ' object added last wins. Grid layers and the SELECT frame are skipped so
                        ' they never hide an item. When nothing qualifies, the loop still ends
                        ' with newpointf set to the object at index 0, and that object is then
                        ' taken as the pressed one.
                        For sr = DesignSurface1.drawingObjects.Count - 1 To 0 Step -1
                            newpointf = DesignSurface1.drawingObjects(sr)
                            ' And does not short-circuit, so HitTest also runs on grid layers and
                            ' on the SELECT frame; for those Types only its result is disregarded.
                            If newpointf.HitTest(mouseon) = True And Not newpointf.Type = "GRID" And Not newpointf.Type = "BGRID" And Not newpointf.Type = "SELECT" Then
                                Exit For
                            End If
                        Next sr
                        ' The surface's own pick is replaced by this search's result, so a press
                        ' on the SELECT frame or on a grid resolves to the item beneath it.
                        DesignSurface1.SelectedObject = newpointf
                        ' An item counts as already selected when an entry has the same Type and
                        ' Name; set_on = -1 marks that case. set_on is reused further down as the
                        ' Type code for the edit-panel dispatch.
                        For sr = 0 To selectedObject.Count - 1
                            If selectedObject(sr).Type = DesignSurface1.SelectedObject.Type Then
                                If selectedObject(sr).Name = DesignSurface1.SelectedObject.Name Then
                                    set_on = -1
                                End If
                            End If
                        Next
                        If set_on = 0 Then
                            ' The room is never added to the shift selection.
                            If Not DesignSurface1.SelectedObject.Type = "ROOM" Then
                                addToTheSelectCollection(DesignSurface1.SelectedObject)
                            End If
                        Else
                            ' Removal: the item and its two overlays (selectobject2 outline,
                            ' selectobject3 fill) are found by Type and Name and removed. When
                            ' several entries match, the last one found is used. Overlays are
                            ' deleted from the surface only if they are still present there.
                            If selectedObject.Count > 0 Then
                                For sr = 0 To selectedObject.Count - 1
                                    If selectedObject(sr).Name = newpointf.Name And selectedObject(sr).Type = newpointf.Type Then
                                        newobj1 = selectedObject(sr)
                                    End If
                                Next
                                ' Remove takes the entry found by Name and Type, not newpointf
                                ' itself. An entry that is another object with the same Name and
                                ' Type is therefore still removed.
                                selectedObject.Remove(newobj1)

                                For sr = 0 To selectobject2.Count - 1
                                    If selectobject2(sr).Name = newpointf.Name And selectobject2(sr).Type = newpointf.Type Then
                                        newobj1 = selectobject2(sr)
                                    End If
                                Next
                                ' The Contains test means DeleteObject is called only for an
                                ' overlay that is still on the surface.
                                If DesignSurface1.drawingObjects.Contains(newobj1) Then
                                    DesignSurface1.DeleteObject(newobj1)
                                End If

                                ' The outline overlay leaves selectobject2 even when it was no
                                ' longer on the surface.
                                selectobject2.Remove(newobj1)

                                For sr = 0 To selectobject3.Count - 1
                                    If selectobject3(sr).Name = newpointf.Name And selectobject3(sr).Type = newpointf.Type Then
                                        newobj1 = selectobject3(sr)
                                    End If
                                Next
                                If DesignSurface1.drawingObjects.Contains(newobj1) Then
                                    DesignSurface1.DeleteObject(newobj1)
                                End If
                                selectobject3.Remove(newobj1)

                                ' One repaint covers the removal of the item and of both of its
                                ' overlays.
                                DesignSurface1.Invalidate()
                            End If
                        End If
                        ' The surface selection is cleared, so every later block that needs
                        ' SelectedObject skips. set_on is now 0 or -1. A value of 0 falls into
                        ' Case 0 below, which then only hides the edit panel.
                        DesignSurface1.SelectedObject = Nothing
                        ' Hiding the edit panel here means a shift toggle never leaves one item's
                        ' edit tab showing.
                        editPanel.Visible = False
                        ' The SELECT frame is rebuilt around all shift-selected items. Each item
                        ' contributes its edges to lefts, tops, rights and bottoms. When
                        ' nothing is left selected, no new frame is made here.
                        If selectedObject.Count > 0 Then
                            ' The four arrays have one slot per selected item, filled in the order
                            ' of selectedObject. They are sorted independently afterwards, so once
                            ' sorted, a slot no longer belongs to a single item.
                            Dim lefts(selectedObject.Count - 1) As Double
                            Dim tops(selectedObject.Count - 1) As Double
                            Dim rights(selectedObject.Count - 1) As Double
                            Dim bottoms(selectedObject.Count - 1) As Double
                            Dim sreg As New Region
                            For sr = 0 To selectedObject.Count - 1
                                ' Polygon items are bounded by the smallest and largest of their
                                ' vertex coordinates. The sorts run on copies, so pts keeps its
                                ' order.
                                If selectedObject(sr).polygon = True Then
                                    Dim pl_obj As GraphicObject = selectedObject(sr)
                                    Dim po() As PointF = pl_obj.pts
                                    ' A polygon with no points gives empty copies, so the read at
                                    ' index 0 below throws. The Catch then ends the handler, and
                                    ' the toggle already made stays in place.
                                    Dim xj(po.Length - 1) As Double
                                    Dim xj1(po.Length - 1) As Double
                                    Dim j As Integer
                                    For j = 0 To po.Length - 1
                                        xj(j) = po(j).X
                                        xj1(j) = po(j).Y
                                    Next
                                    Array.Sort(xj)
                                    Array.Sort(xj1)
                                    ' Example: vertices (5, 2), (1, 8) and (3, 0) sort to X {1, 3,
                                    ' 5} and Y {0, 2, 8}, so the item spans left 1, top 0, right 5
                                    ' and bottom 8.
                                    lefts(sr) = xj(0)
                                    tops(sr) = xj1(0)
                                    rights(sr) = xj(xj.Length - 1)
                                    bottoms(sr) = xj1(xj1.Length - 1)
                                Else
                                    ' A line item with zero width or height would give a flat
                                    ' frame, so that side is widened to a quarter of
                                    ' convertGraphLength. With convertGraphLength 40, a vertical
                                    ' line gets a frame 10 drawing units wide.
                                    If selectedObject(sr).line = True Then
                                        lefts(sr) = selectedObject(sr).X
                                        tops(sr) = selectedObject(sr).Y
                                        ' Only an exact zero is widened; a line with a small
                                        ' nonzero width or height keeps it.
                                        If selectedObject(sr).Width = 0 Then
                                            rights(sr) = selectedObject(sr).X + 0.25 * convertGraphLength
                                        Else
                                            rights(sr) = selectedObject(sr).X + selectedObject(sr).Width
                                        End If
                                        If selectedObject(sr).Height = 0 Then
                                            bottoms(sr) = selectedObject(sr).Y + 0.25 * convertGraphLength
                                        Else
                                            bottoms(sr) = selectedObject(sr).Y + selectedObject(sr).Height
                                        End If
                                    Else
                                        ' Any other item contributes its stored X, Y, Width and
                                        ' Height as they are.
                                        lefts(sr) = selectedObject(sr).X
                                        tops(sr) = selectedObject(sr).Y
                                        rights(sr) = selectedObject(sr).X + selectedObject(sr).Width
                                        bottoms(sr) = selectedObject(sr).Y + selectedObject(sr).Height
                                    End If
                                End If
                            Next
                            ' Each array is sorted on its own, and the right and bottom arrays are
                            ' then reversed. Index 0 then holds the smallest left and top and the
                            ' largest right and bottom. Example: items at (0, 0, 10, 5) and (20,
                            ' 3, 4, 4) give lefts {0, 20}, tops {0, 3}, rights {24, 10} and bottoms {7, 5}, so
                            ' the frame is (0, 0, 24, 7).
                            Array.Sort(lefts)
                            Array.Sort(tops)
                            Array.Sort(rights)
                            Array.Sort(bottoms)
                            Array.Reverse(rights)
                            Array.Reverse(bottoms)
                            ' init_x and init_z keep the frame's top-left corner as built here;
                            ' Case 9 sets them again when the frame itself is pressed.
                            init_x = lefts(0)
                            init_z = tops(0)
                            ' The arguments are the top-left corner followed by the width and
                            ' height, each taken from index 0 of the sorted arrays.
                            Dim newselectRect As New RectangleGraphic(lefts(0), tops(0), rights(0) - lefts(0), bottoms(0) - tops(0))
                            newselectRect.LineColor = Color.DarkRed
                            newselectRect.Rotation = 360
                            ' The border width is divided by Zoom, so in drawing units it shrinks
                            ' as the zoom grows: line_width 4 at Zoom 2 gives 2. The overlays
                            ' built for a box selection use line_width / 5 at any zoom instead.
                            newselectRect.LineWidth = line_width / DesignSurface1.Zoom

                            Dim newRect1 As GraphicObject
                            ' newRect1 refers to the same frame object as newselectRect; the rest
                            ' of this block works through newRect1.
                            newRect1 = newselectRect

                            ' Type SELECT is what identifies this frame. The hit test above skips
                            ' it, the cleanup blocks below find and delete it by this Type, and
                            ' the dispatch maps it to Case 9.
                            newRect1.Type = "SELECT"
                            ' Only one SELECT frame is kept: the previous one is deleted before
                            ' the new one is stored and added.
                            If (DesignSurface1.drawingObjects.Contains(selectRect)) Then
                                DesignSurface1.DeleteObject(selectRect)
                                DesignSurface1.Invalidate()
                            End If
                            ' From here on, selectRect refers to the new frame and no longer to
                            ' the one just deleted.
                            selectRect = newRect1
                            DesignSurface1.drawingObjects.Add(newRect1)
                            DesignSurface1.Invalidate()
                            ' mouse_select is only ever set here, never cleared; a frame with zero
                            ' width or height leaves it as it was.
                            If selectRect.Width > 0 And selectRect.Height > 0 Then
                                mouse_select = True
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' A press on anything but a frame ends the selection of the other kind. A press not on the
        ' SELECT2 frame drops the box selection, and a press not on the SELECT frame drops the
        ' shift selection, so a press on an ordinary item drops both.
        If windowZoom = False Then
            If pan = False Then
                ' A press that leaves nothing selected, including the shift toggle above, which
                ' clears the surface selection, skips all three cleanups below, so both selections
                ' survive it.
                If Not DesignSurface1.SelectedObject Is Nothing Then

                    If Not DesignSurface1.SelectedObject.Type = "SELECT2" Then
                        ' Only the first SELECT2 object found is deleted. Exit For right after
                        ' DeleteObject also keeps the loop from indexing past the end of the
                        ' shortened list.
                        For i = 0 To DesignSurface1.drawingObjects.Count - 1
                            Dim temp As GraphicObject = DesignSurface1.drawingObjects(i)
                            If temp.Type = "SELECT2" Then
                                DesignSurface1.DeleteObject(temp)
                                Exit For
                            End If
                        Next
                        ' Overlays are deleted from the surface before their lists are cleared;
                        ' once a list is cleared, nothing else tracks them.
                        mselectedobject.Clear()
                        ' Each overlay is deleted only if it is still on the surface, and the
                        ' surface is repainted after each deletion.
                        For i = 0 To mselectobject2.Count - 1
                            If DesignSurface1.drawingObjects.Contains(mselectobject2(i)) Then
                                DesignSurface1.DeleteObject(mselectobject2(i))
                                DesignSurface1.Invalidate()
                            End If
                        Next i
                        mselectobject2.Clear()
                        For i = 0 To mselectobject3.Count - 1
                            If DesignSurface1.drawingObjects.Contains(mselectobject3(i)) Then
                                DesignSurface1.DeleteObject(mselectobject3(i))
                                DesignSurface1.Invalidate()
                            End If
                        Next i
                        mselectobject3.Clear()
                    End If

                    ' This mirrors the SELECT2 block above for the shift selection: first the
                    ' first SELECT object on the surface, then selectedObject with its outline and
                    ' fill lists.
                    If Not DesignSurface1.SelectedObject.Type = "SELECT" Then
                        For i = 0 To DesignSurface1.drawingObjects.Count - 1
                            Dim temp As GraphicObject = DesignSurface1.drawingObjects(i)

                            If temp.Type = "SELECT" Then
                                DesignSurface1.DeleteObject(temp)
                                Exit For
                            End If
                        Next
                        selectedObject.Clear()
                        For i = 0 To selectobject2.Count - 1
                            If DesignSurface1.drawingObjects.Contains(selectobject2(i)) Then
                                DesignSurface1.DeleteObject(selectobject2(i))
                                DesignSurface1.Invalidate()
                            End If
                        Next i
                        selectobject2.Clear()
                        For i = 0 To selectobject3.Count - 1
                            If DesignSurface1.drawingObjects.Contains(selectobject3(i)) Then
                                DesignSurface1.DeleteObject(selectobject3(i))
                                DesignSurface1.Invalidate()
                            End If
                        Next i
                        selectobject3.Clear()
                    End If

                    ' Pressing the room floor empties both selections and deletes both frames and
                    ' all overlays. group_on_x and group_on_z are taken again at this press point.
                    If DesignSurface1.SelectedObject.Type = "ROOM" Then
                        For i = 0 To DesignSurface1.drawingObjects.Count - 1
                            Dim temp As GraphicObject = DesignSurface1.drawingObjects(i)

                            If temp.Type = "SELECT2" Then
                                DesignSurface1.DeleteObject(temp)
                                Exit For
                            End If
                        Next
                        For i = 0 To DesignSurface1.drawingObjects.Count - 1
                            Dim temp As GraphicObject = DesignSurface1.drawingObjects(i)
                            If temp.Type = "SELECT" Then
                                DesignSurface1.DeleteObject(temp)
                                Exit For
                            End If
                        Next
                        mselectedobject.Clear()
                        For i = 0 To mselectobject2.Count - 1
                            If DesignSurface1.drawingObjects.Contains(mselectobject2(i)) Then
                                DesignSurface1.DeleteObject(mselectobject2(i))
                                DesignSurface1.Invalidate()
                            End If
                        Next i
                        mselectobject2.Clear()
                        For i = 0 To mselectobject3.Count - 1
                            If DesignSurface1.drawingObjects.Contains(mselectobject3(i)) Then
                                DesignSurface1.DeleteObject(mselectobject3(i))
                                DesignSurface1.Invalidate()
                            End If
                        Next i
                        mselectobject3.Clear()
                        group_on_x = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                        group_on_z = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                        selectedObject.Clear()
                        For i = 0 To selectobject2.Count - 1
                            If DesignSurface1.drawingObjects.Contains(selectobject2(i)) Then
                                DesignSurface1.DeleteObject(selectobject2(i))
                                DesignSurface1.Invalidate()
                            End If
                        Next i
                        selectobject2.Clear()
                        For i = 0 To selectobject3.Count - 1
                            If DesignSurface1.drawingObjects.Contains(selectobject3(i)) Then
                                DesignSurface1.DeleteObject(selectobject3(i))
                                DesignSurface1.Invalidate()
                            End If
                        Next i
                        selectobject3.Clear()

                    End If
                End If
            End If
        End If

        ' The frames are also dropped through their own fields, and the fields are set to Nothing,
        ' so neither field still refers to a frame that has left the surface.
        If windowZoom = False Then
            If pan = False Then
                If Not DesignSurface1.SelectedObject Is Nothing Then

                    If Not DesignSurface1.SelectedObject.Type = "SELECT2" Then
                        If Not mselectrect Is Nothing Then
                            DesignSurface1.DeleteObject(mselectrect)
                            mselectrect = Nothing
                        End If
                    End If

                    If Not DesignSurface1.SelectedObject.Type = "SELECT" Then
                        If Not selectRect Is Nothing Then
                            DesignSurface1.DeleteObject(selectRect)
                            selectRect = Nothing
                        End If
                    End If

                    ' A shift press on the box frame toggles the item beneath it in or out of the
                    ' box selection. This hit test skips SELECT2 rather than SELECT, so the frame
                    ' itself is passed over and the item under it is found.
                    If System.Windows.Forms.Control.ModifierKeys = Windows.Forms.Keys.Shift Then
                        If DesignSurface1.SelectedObject.Type = "SELECT2" Then

                            Dim objec As GraphicObject
                            Dim newpointf As GraphicObject
                            ' With an empty box selection there is nothing to toggle. The search
                            ' is skipped, and the test after this block clears the surface
                            ' selection.
                            If mselectedobject.Count > 0 Then
                                Dim mouseon As PointF = New PointF((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom, (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                                mouseon.X = zoom_on_x
                                mouseon.Y = zoom_on_z

                                For sr = DesignSurface1.drawingObjects.Count - 1 To 0 Step -1
                                    newpointf = DesignSurface1.drawingObjects(sr)
                                    ' The SELECT frame needs no skip here. The press is on
                                    ' SELECT2, so the blocks above have already deleted the SELECT
                                    ' frame and set selectRect to Nothing.
                                    If newpointf.HitTest(mouseon) = True And Not newpointf.Type = "GRID" And Not newpointf.Type = "BGRID" And Not newpointf.Type = "SELECT2" Then
                                        Exit For
                                    End If
                                Next sr

                                ' Toggle: a Type and Name match removes the item together with its
                                ' outline and fill overlays. With no match, the pass at the last
                                ' index adds the item, and addNewtoWindowselect adds its overlays.
                                ' Exit For right after each Remove keeps the loops from reading
                                ' the shortened lists.
                                For sr = 0 To mselectedobject.Count - 1
                                    objec = mselectedobject(sr)
                                    If newpointf.Name = objec.Name And newpointf.Type = objec.Type Then
                                        ' Remove takes the selection entry itself. The overlay
                                        ' loops below then reuse objec for the overlay they find.
                                        mselectedobject.Remove(objec)
                                        For j = 0 To mselectobject2.Count - 1
                                            objec = mselectobject2(j)
                                            If newpointf.Name = objec.Name And newpointf.Type = objec.Type Then
                                                ' The overlay leaves its list before it is deleted
                                                ' from the surface. From here, objec refers to the
                                                ' overlay and no longer to the selection entry.
                                                mselectobject2.Remove(objec)
                                                If DesignSurface1.drawingObjects.Contains(objec) Then
                                                    DesignSurface1.DeleteObject(objec)
                                                End If
                                                Exit For
                                            End If
                                        Next
                                        For j = 0 To mselectobject3.Count - 1
                                            objec = mselectobject3(j)
                                            If newpointf.Name = objec.Name And newpointf.Type = objec.Type Then
                                                mselectobject3.Remove(objec)
                                                If DesignSurface1.drawingObjects.Contains(objec) Then
                                                    DesignSurface1.DeleteObject(objec)
                                                End If
                                                Exit For
                                            End If
                                        Next
                                        Exit For
                                    Else
                                        If sr = mselectedobject.Count - 1 Then
                                            ' The loop's upper bound was fixed when the loop
                                            ' started, so the item added here does not add another
                                            ' pass.
                                            mselectedobject.Add(newpointf)
                                            addNewtoWindowselect(newpointf)
                                        End If
                                    End If
                                Next sr
                                DesignSurface1.Invalidate()
                                ' When the last item is toggled out, the box frame goes too and
                                ' nothing stays selected.
                                If mselectedobject.Count = 0 Then
                                    DesignSurface1.SelectedObject = Nothing
                                    If (DesignSurface1.drawingObjects.Contains(mselectrect)) Then
                                        DesignSurface1.DeleteObject(mselectrect)
                                        mselectrect = Nothing

                                        DesignSurface1.Invalidate()
                                    End If
                                End If
                            End If
                            ' With an empty box selection, a shift press on the frame leaves
                            ' nothing selected, so the dispatch opens no edit tab.
                            If mselectedobject.Count = 0 Then
                                DesignSurface1.SelectedObject = Nothing
                            End If
                        End If
                    End If
                End If


            End If
        End If

        ' Markers left by an earlier press, such as the vertex circle in dummyblock and the other
        ' dummy fields, are removed before the dispatch may draw new ones.
        If windowZoom = False And pan = False Then
                ' Each marker is deleted and its field set to Nothing, so a later press does not
                ' try to delete the same marker again.
                If Not dummyblock Is Nothing Then
                    DesignSurface1.DeleteObject(dummyblock)
                    dummyblock = Nothing
                End If
                If Not dummytile1 Is Nothing Then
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

                If Not dummyrack2 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack2)
                    dummyrack2 = Nothing
                End If

                If Not dummysupcool1 Is Nothing Then
                    DesignSurface1.DeleteObject(dummysupcool1)
                    dummysupcool1 = Nothing
                End If

                If Not DesignSurface1.SelectedObject Is Nothing Then
                    ' Type is mapped to a dispatch code. A Type not listed here, or no selection
                    ' at all, leaves set_on at its earlier value: 0 by default, or the value left
                    ' by the shift toggle. Case 0 then only hides the edit panel, because its ROOM
                    ' test fails.
                    stype = DesignSurface1.SelectedObject.Type
                    ' Ducts are not selectable here. The selection is cleared and the handler
                    ' returns before any edit tab opens and before the final bookkeeping runs.
                    If stype = "DUCT" Then
                        DesignSurface1.SelectedObject = Nothing
                        Exit Sub
                    End If
                    ' The mapping is an ElseIf chain on exact strings. RACK and RACKS share code
                    ' 2, and TILE and TILES share code 3; the matching case tests both spellings
                    ' again.
                    If stype = "ROOM" Then
                        set_on = 0
                    ElseIf stype = "CRAC" Then
                        set_on = 1
                    ElseIf stype = "RACK" Or stype = "RACKS" Then
                        set_on = 2
                    ElseIf stype = "TILE" Or stype = "TILES" Then
                        set_on = 3
                    ElseIf stype = "BLOCK" Then
                        set_on = 4
                    ElseIf stype = "BAFFLE" Or stype = "BAFFLE" Then
                        set_on = 5
                    ElseIf stype = "CABLE" Then
                        set_on = 6
                    ElseIf stype = "GRILL" Then
                        set_on = 7
                    ElseIf stype = "supcool" Then
                        set_on = 8
                    ElseIf stype = "SELECT" Then
                        set_on = 9
                    ElseIf stype = "SELECT2" Then
                        set_on = 10
                    ElseIf stype = "DUCT" Then
                        set_on = 11
                    End If
                End If
                Select Case set_on
                    ' Each case shows exactly one of the nine tab controls and hides the other
                    ' eight, so a new object type needs a visibility line in every case. The room
                    ' tab opens on its second page (index 1).
                    Case 0 'Selected object is Room
                        ' The ROOM test repeats the dispatch condition because set_on can be 0
                        ' without a room being pressed. In that case only the panel is hidden.
                        If Not DesignSurface1.SelectedObject Is Nothing And stype = "ROOM" Then
                            editPanel.Visible = True
                            editRoomTabControl.BringToFront()
                            editRoomTabControl.Visible = True
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editGrilTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            ' The room tab's page is chosen before editroomupdate runs.
                            editRoomTabControl.SelectedIndex = 1
                            editobjTypeInput.SelectedItem = "ROOM"
                            editroomupdate()
                        Else
                            editPanel.Visible = False
                        End If
                    Case 1 ' selectedobject is Crack
                        If Not DesignSurface1.SelectedObject Is Nothing And stype = "CRAC" Then
                            editPanel.Visible = True
                            editCrackTabControl.BringToFront()
                            editRoomTabControl.Visible = False
                            editCrackTabControl.Visible = True
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editGrilTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            editobjTypeInput.SelectedItem = "CRAC"
                            ' editCrackUpdate fills the panel before the crackObject entry is read
                            ' below.
                            editCrackUpdate()
                            ' This handler reads Crac_id but never assigns it; it must already
                            ' index the pressed unit in crackObject.
                            Dim crac1 As GraphicObject = crackObject(Crac_id).crackGraphicObject
                            ' For a unit without a duct, the start position is kept twice: last_x
                            ' and last_y in model units from the origin, and org_crack_x and
                            ' org_crack_y as raw drawing coordinates. Example: X 440, Origin_x 40
                            ' and convertGraphLength 20 give last_x = (440 - 40) / 20 = 20.
                            If crackObject(Crac_id).Ductflag = 0 Then
                                Dim x0 As Double = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                                Dim z0 As Double = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
                                last_x = x0
                                last_y = z0
                                org_crack_x = DesignSurface1.SelectedObject.X
                                org_crack_y = DesignSurface1.SelectedObject.Y

                                ' SaveTheScratch runs only for a unit without a duct, and only
                                ' after its start position is stored.
                                SaveTheScratch()
                                ' Like every tooltip check here, this reads the live button state,
                                ' so the tooltip appears only while the right button is down at
                                ' the moment of the press.
                                If MouseButtons = Windows.Forms.MouseButtons.Right Then
                                    If Not DesignSurface1.SelectedObject Is Nothing Then
                                        Call showToolTipForCrac()
                                    End If
                                End If
                                ' Inside this branch Ductflag is 0, so EnableCracGeoForDuct is the
                                ' call that runs.
                                If crackObject(Crac_id).Ductflag = 1 Then
                                    DesableCracGeoForDuct()
                                Else
                                    EnableCracGeoForDuct()
                                End If
                            Else
                                ' For a ducted unit only the geometry inputs are switched, and the
                                ' surface selection is then cleared. The final bookkeeping
                                ' therefore records nothing for the unit, and last_obj keeps its
                                ' earlier value.
                                If crackObject(Crac_id).Ductflag = 1 Then
                                    DesableCracGeoForDuct()
                                Else
                                    EnableCracGeoForDuct()
                                End If
                                DesignSurface1.SelectedObject = Nothing
                            End If
                        Else
                            editPanel.Visible = False
                        End If

                    Case 8 ' select object is SupCool
                        If Not DesignSurface1.SelectedObject Is Nothing And stype = "supcool" Then
                            ' In this case SaveTheScratch runs before the panel is shown and
                            ' before editSupCoolUpdate fills it.
                            SaveTheScratch()
                            Dim sindex As Integer = editSupCoolTabControl.SelectedIndex
                            editPanel.Visible = True
                            ' The label chosen here is display text; it differs from the Type
                            ' string supcool.
                            editobjTypeInput.SelectedItem = "Supplemental Cooling"
                            editSupCoolTabControl.BringToFront()
                            editRoomTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editGrilTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = True
                            editSupCoolUpdate()

                            ' From here on, SelectedObject is the graphic stored in
                            ' SupCoolobject(SupCool_id). SupCool_id must already index the pressed
                            ' item, as this handler never assigns it.
                            DesignSurface1.SelectedObject = SupCoolobject(SupCool_id).SupCoolGraphicobject
                            Dim xdvx As Double
                            Dim xdvz As Double

                            ' xdvx and xdvz are read from the stored graphic, after SelectedObject
                            ' has been replaced by it.
                            xdvx = DesignSurface1.SelectedObject.X
                            xdvz = DesignSurface1.SelectedObject.Y
                            ' old_xdvx and old_xdvz, like last_x1 and last_y1 below, keep the
                            ' start position in raw drawing coordinates.
                            old_xdvx = xdvx
                            old_xdvz = xdvz

                            Dim wdh, hgh As Double
                            Dim num As Integer

                            wdh = SupCoolobject(SupCool_id).SupCoolGraphicobject.Width
                            hgh = SupCoolobject(SupCool_id).SupCoolGraphicobject.Height
                            num = SupCoolobject(SupCool_id).num
                            Dim newRect As New RectangleGraphic(xdvx, xdvz, wdh, hgh)

                            newRect.LineWidth = line_width / 5
                            newRect.LineColor = Color.Black

                            last_x1 = DesignSurface1.SelectedObject.X
                            last_y1 = DesignSurface1.SelectedObject.Y
                            Dim insd As Boolean
                            insd = editSupinds.Checked
                        Else
                            editPanel.Visible = False
                        End If
                        ' A right press marks the single unit under the cursor within the row of
                        ' num units and shows its tooltip. align 0 lays the units out along X; any
                        ' other value lays them out along Y.
                        If MouseButtons = Windows.Forms.MouseButtons.Right Then
                            ' right_click is set True here and is never reset in this handler.
                            right_click = True
                            Dim x0 As Double
                            Dim z0 As Double
                            Dim wdh0 As Double
                            Dim hgh0 As Double
                            Dim sindex As Integer
                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                If SupCoolobject(SupCool_id).align = 0 Then
                                    x0 = DesignSurface1.PointToClient(MousePosition).X

                                    ' x0 becomes the press distance from the item's left edge in
                                    ' model units, and wdh0 the width of one unit in model units.
                                    x0 = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                    x0 = x0 - DesignSurface1.SelectedObject.X
                                    x0 = x0 / convertGraphLength
                                    wdh0 = DesignSurface1.SelectedObject.Width / convertGraphLength / SupCoolobject(SupCool_id).num
                                    sindex = CType(x0 / wdh0, Integer)
                                    Dim remx0 As Double = x0 Mod wdh0
                                    ' CType to Integer rounds to the nearest whole number, so the
                                    ' floor is taken by removing the Mod remainder first. Rounding
                                    ' the exact multiple that is left also absorbs floating error,
                                    ' so 0.9999999 still gives 1. Example: an item 120 drawing
                                    ' units wide, convertGraphLength 20 and num 4 give wdh0 = 6 /
                                    ' 4 = 1.5. A press 50 drawing units from the left edge gives
                                    ' x0 = 2.5, 2.5 Mod 1.5 = 1, and sindex = (2.5 - 1) / 1.5 = 1,
                                    ' the second unit counted from zero. A press exactly on the
                                    ' right edge gives sindex = num.
                                    sindex = CType((x0 - remx0) / wdh0, Integer)
                                    ' The unit is converted back to drawing units for the marker.
                                    ' In the example above, the left edge is X + 1 * 1.5 * 20 = X
                                    ' + 30 and the width is 30, with the full height of the item.
                                    x0 = DesignSurface1.SelectedObject.X + sindex * wdh0 * convertGraphLength
                                    z0 = DesignSurface1.SelectedObject.Y
                                    hgh0 = DesignSurface1.SelectedObject.Height
                                    wdh0 = wdh0 * convertGraphLength
                                Else
                                    z0 = DesignSurface1.PointToClient(MousePosition).Y
                                    z0 = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                    z0 = z0 - DesignSurface1.SelectedObject.Y
                                    z0 = z0 / convertGraphLength

                                    hgh0 = DesignSurface1.SelectedObject.Height / convertGraphLength / SupCoolobject(SupCool_id).num
                                    sindex = CType(z0 / hgh0, Integer)

                                    Dim remz0 As Double = z0 Mod hgh0
                                    ' This is the same floor as in the X case, taken along Y:
                                    ' sindex counts units from the top edge, and the marker spans
                                    ' the full width.
                                    sindex = CType((z0 - remz0) / hgh0, Integer)
                                    x0 = DesignSurface1.SelectedObject.X
                                    z0 = DesignSurface1.SelectedObject.Y + sindex * hgh0 * convertGraphLength
                                    wdh0 = DesignSurface1.SelectedObject.Width
                                    hgh0 = hgh0 * convertGraphLength
                                End If
                                ' sindex is zero-based.
                                showToolTipForsupcool(sindex)
                                drawsupcool(x0, z0, wdh0, hgh0)
                            End If
                        End If

                        ' Ctrl alone (exact match) with per-unit editing on (inds) picks the unit
                        ' under the cursor for the unit editor. The same index as in the
                        ' right-press case selects the entry in editSupindNum, and the tab moves
                        ' to its second page. sindex must be within the items of editSupindNum;
                        ' otherwise the assignment throws and the Catch ends the handler.
                        If System.Windows.Forms.Control.ModifierKeys = Windows.Forms.Keys.Control Then
                            If SupCoolobject(SupCool_id).inds = True Then
                                Dim x0 As Double
                                Dim z0 As Double
                                Dim wdh0 As Double
                                Dim hgh0 As Double
                                Dim sindex As Integer
                                ' The unit index is worked out exactly as in the right-press block
                                ' above.
                                If SupCoolobject(SupCool_id).align = 0 Then
                                    x0 = DesignSurface1.PointToClient(MousePosition).X
                                    x0 = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                    x0 = x0 - DesignSurface1.SelectedObject.X
                                    x0 = x0 / convertGraphLength
                                    wdh0 = DesignSurface1.SelectedObject.Width / convertGraphLength / SupCoolobject(SupCool_id).num
                                    sindex = CType(x0 / wdh0, Integer)
                                    Dim remx0 As Double = x0 Mod wdh0
                                    sindex = CType((x0 - remx0) / wdh0, Integer)
                                    x0 = DesignSurface1.SelectedObject.X + sindex * wdh0 * convertGraphLength
                                    z0 = DesignSurface1.SelectedObject.Y
                                    hgh0 = DesignSurface1.SelectedObject.Height
                                    wdh0 = wdh0 * convertGraphLength
                                Else
                                    z0 = DesignSurface1.PointToClient(MousePosition).Y
                                    z0 = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                    z0 = z0 - DesignSurface1.SelectedObject.Y
                                    z0 = z0 / convertGraphLength

                                    hgh0 = DesignSurface1.SelectedObject.Height / convertGraphLength / SupCoolobject(SupCool_id).num
                                    sindex = CType(z0 / hgh0, Integer)

                                    Dim remz0 As Double = z0 Mod hgh0
                                    sindex = CType((z0 - remz0) / hgh0, Integer)
                                    x0 = DesignSurface1.SelectedObject.X
                                    z0 = DesignSurface1.SelectedObject.Y + sindex * hgh0 * convertGraphLength
                                    wdh0 = DesignSurface1.SelectedObject.Width
                                    hgh0 = hgh0 * convertGraphLength
                                End If
                                drawsupcool(x0, z0, wdh0, hgh0)
                                editSupindNum.SelectedIndex = sindex
                                ' The tab moves to its second page only after the unit has been
                                ' chosen in editSupindNum.
                                editSupCoolTabControl.SelectedIndex = 1
                            End If
                        End If
                    Case 11 ' selected object is Duct

                    Case 2 'row of rack

                        If Not DesignSurface1.SelectedObject Is Nothing And (stype = "RACK" Or stype = "RACKS") Then
                            Dim index As Integer
                            index = editRackTabControl.SelectedIndex
                            editPanel.Visible = True
                            editobjTypeInput.SelectedItem = "ROW OF RACK"
                            editRackTabControl.BringToFront()
                            editRoomTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = True
                            editTileTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editGrilTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            ' SaveTheScratch runs after the rack tab is made visible and before
                            ' editrackUpdate fills it.
                            SaveTheScratch()
                            editrackUpdate()
                            ' SelectedObject becomes the stored row graphic of
                            ' rackObject(Rack_id). Rack_id is not assigned in this handler.
                            DesignSurface1.SelectedObject = rackObject(Rack_id).rackGraphicobject

                            Dim xdvx As Double
                            Dim xdvz As Double

                            xdvx = DesignSurface1.SelectedObject.X
                            xdvz = DesignSurface1.SelectedObject.Y
                            ' old_rackx and old_rackz keep the row's start position in raw drawing
                            ' coordinates.
                            old_rackx = xdvx
                            old_rackz = xdvz


                            Dim wdh, hgh As Double
                            Dim num As Integer

                            wdh = rackObject(Rack_id).rackGraphicobject.Width
                            hgh = rackObject(Rack_id).rackGraphicobject.Height
                            num = rackObject(Rack_id).num
                            Dim newRect As New RectangleGraphic(xdvx, xdvz, wdh, hgh)

                            newRect.LineWidth = line_width / 5
                            newRect.LineColor = Color.Black

                            last_x1 = DesignSurface1.SelectedObject.X
                            last_y1 = DesignSurface1.SelectedObject.Y
                            Dim insd As Boolean
                            insd = editindividualRack.Checked
                        Else
                            editPanel.Visible = False
                        End If
                        ' RackBuilderFlag 0 unlocks the row's type, height, count and alignment
                        ' inputs; any other value locks them and ticks chkRackBuilder. This runs
                        ' after editrackUpdate, so these Enabled states are the ones left on the
                        ' panel.
                        If rackObject(Rack_id).RackBuilderFlag = 0 Then
                            chkRackBuilder.Checked = False
                            editRacktype.Enabled = True
                            GroupBox11.Enabled = True
                            cableUnderRack.Enabled = True
                            GroupBox31.Enabled = True
                            editRackHgh.Enabled = True
                            editracknum.Enabled = True
                            editRackAlign.Enabled = True
                        Else
                            chkRackBuilder.Checked = True
                            editRacktype.Enabled = False
                            GroupBox11.Enabled = False
                            cableUnderRack.Enabled = False
                            GroupBox31.Enabled = False
                            editRackHgh.Enabled = False
                            editracknum.Enabled = False
                            editRackAlign.Enabled = False
                        End If
                        ' The row unit marker uses the same floor computation as for supplemental
                        ' coolers, with rackAlign and the row's num. Example: num 5 on a row 200
                        ' drawing units wide with convertGraphLength 20 gives units of 2 model
                        ' units. A press 130 drawing units in is 6.5, 6.5 Mod 2 = 0.5, and sindex
                        ' = 3, so the marker starts at X + 120 and is 40 wide.
                        If MouseButtons = Windows.Forms.MouseButtons.Right Then
                            right_click = True
                            Dim x0 As Double
                            Dim z0 As Double
                            Dim wdh0 As Double
                            Dim hgh0 As Double
                            Dim sindex As Integer
                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                ' For rows, rackAlign chooses the counting direction: 0 counts
                                ' along X from the left edge, and any other value counts along Y
                                ' from the top edge.
                                If rackObject(Rack_id).rackAlign = 0 Then
                                    x0 = DesignSurface1.PointToClient(MousePosition).X
                                    x0 = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                    x0 = x0 - DesignSurface1.SelectedObject.X
                                    x0 = x0 / convertGraphLength
                                    wdh0 = DesignSurface1.SelectedObject.Width / convertGraphLength / rackObject(Rack_id).num
                                    sindex = CType(x0 / wdh0, Integer)
                                    Dim remx0 As Double = x0 Mod wdh0
                                    sindex = CType((x0 - remx0) / wdh0, Integer)
                                    x0 = DesignSurface1.SelectedObject.X + sindex * wdh0 * convertGraphLength
                                    z0 = DesignSurface1.SelectedObject.Y
                                    hgh0 = DesignSurface1.SelectedObject.Height
                                    wdh0 = wdh0 * convertGraphLength
                                Else
                                    z0 = DesignSurface1.PointToClient(MousePosition).Y
                                    z0 = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                    z0 = z0 - DesignSurface1.SelectedObject.Y
                                    z0 = z0 / convertGraphLength

                                    hgh0 = DesignSurface1.SelectedObject.Height / convertGraphLength / rackObject(Rack_id).num
                                    sindex = CType(z0 / hgh0, Integer)

                                    Dim remz0 As Double = z0 Mod hgh0
                                    sindex = CType((z0 - remz0) / hgh0, Integer)
                                    x0 = DesignSurface1.SelectedObject.X
                                    z0 = DesignSurface1.SelectedObject.Y + sindex * hgh0 * convertGraphLength
                                    wdh0 = DesignSurface1.SelectedObject.Width
                                    hgh0 = hgh0 * convertGraphLength
                                End If
                                ' sindex is zero-based, counted from the row's left or top edge.
                                showToolTipForRack(sindex)
                                drawRack(x0, z0, wdh0, hgh0)
                            End If
                        End If

                        ' A Ctrl press with per-rack editing on selects that rack in
                        ' editRackNumber and moves the rack tab to its second page. The index must
                        ' be within the items of editRackNumber.
                        If System.Windows.Forms.Control.ModifierKeys = Windows.Forms.Keys.Control Then
                            If rackObject(Rack_id).inds = True Then
                                Dim x0 As Double
                                Dim z0 As Double
                                Dim wdh0 As Double
                                Dim hgh0 As Double
                                Dim sindex As Integer
                                If rackObject(Rack_id).rackAlign = 0 Then
                                    x0 = DesignSurface1.PointToClient(MousePosition).X
                                    x0 = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                    x0 = x0 - DesignSurface1.SelectedObject.X
                                    x0 = x0 / convertGraphLength
                                    wdh0 = DesignSurface1.SelectedObject.Width / convertGraphLength / rackObject(Rack_id).num
                                    sindex = CType(x0 / wdh0, Integer)
                                    Dim remx0 As Double = x0 Mod wdh0
                                    sindex = CType((x0 - remx0) / wdh0, Integer)
                                    x0 = DesignSurface1.SelectedObject.X + sindex * wdh0 * convertGraphLength
                                    z0 = DesignSurface1.SelectedObject.Y
                                    hgh0 = DesignSurface1.SelectedObject.Height
                                    wdh0 = wdh0 * convertGraphLength
                                Else
                                    z0 = DesignSurface1.PointToClient(MousePosition).Y
                                    z0 = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                    z0 = z0 - DesignSurface1.SelectedObject.Y
                                    z0 = z0 / convertGraphLength

                                    hgh0 = DesignSurface1.SelectedObject.Height / convertGraphLength / rackObject(Rack_id).num
                                    sindex = CType(z0 / hgh0, Integer)

                                    Dim remz0 As Double = z0 Mod hgh0
                                    sindex = CType((z0 - remz0) / hgh0, Integer)
                                    x0 = DesignSurface1.SelectedObject.X
                                    z0 = DesignSurface1.SelectedObject.Y + sindex * hgh0 * convertGraphLength
                                    wdh0 = DesignSurface1.SelectedObject.Width
                                    hgh0 = hgh0 * convertGraphLength
                                End If
                                drawRack(x0, z0, wdh0, hgh0)
                                ' editRackNumber is set before the tab moves to its second page;
                                ' the tile case below does these two steps in the opposite order.
                                editRackNumber.SelectedIndex = sindex
                                editRackTabControl.SelectedIndex = 1
                            End If
                        End If

                    Case 3 '  selected object is Tile

                        If Not DesignSurface1.SelectedObject Is Nothing And (stype = "TILE" Or stype = "TILES") Then
                            Dim index As Integer
                            index = editTileTabControl.SelectedIndex
                            ' Unlike the rack case, SaveTheScratch runs here before the panel is
                            ' shown.
                            SaveTheScratch()
                            editPanel.Visible = True
                            editobjTypeInput.SelectedItem = "VENT TILES"
                            editTileTabControl.BringToFront()
                            editRoomTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = True
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editGrilTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            editTileUpdate()
                            ' SelectedObject becomes the stored graphic of tileobject(Tile_id).
                            ' Tile_id is not assigned in this handler.
                            DesignSurface1.SelectedObject = tileobject(Tile_id).tileGraphicobject

                            Dim xdvx, xdvz As Double

                            xdvx = DesignSurface1.SelectedObject.X
                            xdvz = DesignSurface1.SelectedObject.Y

                            Dim wdh, hgh As Double

                            wdh = tileobject(Tile_id).tileGraphicobject.Width
                            hgh = tileobject(Tile_id).tileGraphicobject.Height

                            Dim newRect As New RectangleGraphic(xdvx, xdvz, wdh, hgh)

                            newRect.LineWidth = line_width / 5
                            newRect.LineColor = Color.Black

                            ' last_x1 and last_y1 keep the tile group's start position in raw
                            ' drawing coordinates.
                            last_x1 = DesignSurface1.SelectedObject.X
                            last_y1 = DesignSurface1.SelectedObject.Y
                            Dim insd As Boolean
                            insd = editindividualtile.Checked
                        Else
                            editPanel.Visible = False
                        End If
                        ' A right press on a tile group marks one tile, counted along X for align
                        ' 0 and along Y otherwise.
                        If MouseButtons = Windows.Forms.MouseButtons.Right Then
                            right_click = True
                            Dim x0 As Double
                            Dim z0 As Double
                            Dim wdh0 As Double
                            Dim hgh0 As Double
                            Dim sindex As Integer
                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                If tileobject(Tile_id).align = 0 Then
                                    x0 = DesignSurface1.PointToClient(MousePosition).X
                                    x0 = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                    x0 = x0 - DesignSurface1.SelectedObject.X
                                    x0 = x0 / convertGraphLength
                                    wdh0 = DesignSurface1.SelectedObject.Width / convertGraphLength / tileobject(Tile_id).num
                                    sindex = CType(x0 / wdh0, Integer)
                                    Dim remx0 As Double = x0 Mod wdh0
                                    sindex = CType((x0 - remx0) / wdh0, Integer)
                                    x0 = DesignSurface1.SelectedObject.X + sindex * wdh0 * convertGraphLength
                                    z0 = DesignSurface1.SelectedObject.Y
                                    hgh0 = DesignSurface1.SelectedObject.Height
                                    wdh0 = wdh0 * convertGraphLength
                                Else
                                    z0 = DesignSurface1.PointToClient(MousePosition).Y
                                    z0 = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                    z0 = z0 - DesignSurface1.SelectedObject.Y
                                    z0 = z0 / convertGraphLength

                                    hgh0 = DesignSurface1.SelectedObject.Height / convertGraphLength / tileobject(Tile_id).num
                                    sindex = CType(z0 / hgh0, Integer)

                                    Dim remz0 As Double = z0 Mod hgh0
                                    sindex = CType((z0 - remz0) / hgh0, Integer)
                                    x0 = DesignSurface1.SelectedObject.X
                                    z0 = DesignSurface1.SelectedObject.Y + sindex * hgh0 * convertGraphLength
                                    wdh0 = DesignSurface1.SelectedObject.Width
                                    hgh0 = hgh0 * convertGraphLength
                                End If
                                ' The tile index passed to showToolTipForTile is zero-based.
                                showToolTipForTile(sindex)
                                drawtile(x0, z0, wdh0, hgh0)
                            End If
                        End If
                        ' Ctrl must be the only modifier held, as in the rack and cooler cases.
                        If System.Windows.Forms.Control.ModifierKeys = Windows.Forms.Keys.Control Then
                            ' Per-tile selection by Ctrl press applies only to Type TILE; an item
                            ' of Type TILES skips it.
                            If DesignSurface1.SelectedObject.Type = "TILE" Then
                                If tileobject(Tile_id).inds = True Then
                                    Dim x0 As Double
                                    Dim z0 As Double
                                    Dim wdh0 As Double
                                    Dim hgh0 As Double
                                    Dim sindex As Integer
                                    If tileobject(Tile_id).align = 0 Then
                                        x0 = DesignSurface1.PointToClient(MousePosition).X
                                        x0 = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                        x0 = x0 - DesignSurface1.SelectedObject.X
                                        x0 = x0 / convertGraphLength
                                        wdh0 = DesignSurface1.SelectedObject.Width / convertGraphLength / tileobject(Tile_id).num
                                        sindex = CType(x0 / wdh0, Integer)
                                        Dim remx0 As Double = x0 Mod wdh0
                                        sindex = CType((x0 - remx0) / wdh0, Integer)
                                        x0 = DesignSurface1.SelectedObject.X + sindex * wdh0 * convertGraphLength
                                        z0 = DesignSurface1.SelectedObject.Y
                                        hgh0 = DesignSurface1.SelectedObject.Height
                                        wdh0 = wdh0 * convertGraphLength
                                    Else
                                        z0 = DesignSurface1.PointToClient(MousePosition).Y
                                        z0 = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                        z0 = z0 - DesignSurface1.SelectedObject.Y
                                        z0 = z0 / convertGraphLength

                                        hgh0 = DesignSurface1.SelectedObject.Height / convertGraphLength / tileobject(Tile_id).num
                                        sindex = CType(z0 / hgh0, Integer)

                                        Dim remz0 As Double = z0 Mod hgh0
                                        sindex = CType((z0 - remz0) / hgh0, Integer)
                                        x0 = DesignSurface1.SelectedObject.X
                                        z0 = DesignSurface1.SelectedObject.Y + sindex * hgh0 * convertGraphLength
                                        wdh0 = DesignSurface1.SelectedObject.Width
                                        hgh0 = hgh0 * convertGraphLength
                                    End If
                                    drawtile(x0, z0, wdh0, hgh0)
                                    ' The tab moves to its second page before editTileNumber is
                                    ' set. If sindex is outside the items of editTileNumber, the
                                    ' assignment throws and the Catch ends the handler with the
                                    ' tab already switched.
                                    editTileTabControl.SelectedIndex = 1
                                    editTileNumber.SelectedIndex = sindex
                                End If
                            End If
                        End If
                    Case 4 'selectedobject is Block
                        If Not DesignSurface1.SelectedObject Is Nothing And stype = "BLOCK" Then
                            SaveTheScratch()
                            editPanel.Visible = True
                            editobjTypeInput.SelectedItem = "BLOCK"
                            editblockTabControl.BringToFront()
                            editRoomTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editblockTabControl.Visible = True
                            editbaffleTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editGrilTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            Dim x0, z0 As Double

                            x0 = DesignSurface1.SelectedObject.X / convertGraphLength
                            z0 = DesignSurface1.SelectedObject.Y / convertGraphLength
                            ' Here last_x and last_y hold raw drawing coordinates, unlike Case 1,
                            ' where they are model units from the origin. A polygon block uses its
                            ' first vertex instead of X and Y.
                            last_x = DesignSurface1.SelectedObject.X
                            last_y = DesignSurface1.SelectedObject.Y
                            ' This test reads the graphic's own polygon flag, not the block's type
                            ' in blockObject.
                            If DesignSurface1.SelectedObject.polygon = True Then
                                x0 = DesignSurface1.SelectedObject.pts(0).X / convertGraphLength
                                z0 = DesignSurface1.SelectedObject.pts(0).Y / convertGraphLength
                                last_x = DesignSurface1.SelectedObject.pts(0).X
                                last_y = DesignSurface1.SelectedObject.pts(0).Y
                            End If
                            ' editblockupdate runs after last_x and last_y are first set; the
                            ' cylinder branch below may still replace them.
                            editblockupdate()
                            If MouseButtons = Windows.Forms.MouseButtons.Right Then

                                If Not DesignSurface1.SelectedObject Is Nothing Then
                                    Call showToolTipForBlock()

                                End If
                            End If
                            ' Block type 1 uses its cyl settings. A vertical cylinder uses the
                            ' centre of its bounds. A horizontal one uses a point chosen by
                            ' cyl.plane: plane 0 is offset along X by half the Height, and other
                            ' planes are offset along Y by half the Width.
                            If blockObject(Block_id).type = [CType].cyl Then
                                ' Example: a block at X 100, Y 50 with Width 40 and Height 20
                                ' gives (120, 60) when vertical, (110, 50) on plane xy and (100,
                                ' 70) on any other plane.
                                If blockObject(Block_id).cyl.vert = True Then
                                    last_x = DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width / 2
                                    last_y = DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height / 2
                                Else
                                    If blockObject(Block_id).cyl.plane = PLANEd.xy Then
                                        last_x = DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Height / 2
                                        last_y = DesignSurface1.SelectedObject.Y
                                    Else
                                        last_x = DesignSurface1.SelectedObject.X
                                        last_y = DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Width / 2
                                    End If
                                End If
                            End If

                            ' Block type 2 with poly.type 1 marks the vertex chosen in irregList
                            ' with a circle. irregList.SelectedIndex must be a valid index into
                            ' pts; otherwise the read throws and the Catch ends the handler.
                            If blockObject(Block_id).type = [CType].poly Then
                                If blockObject(Block_id).poly.type = 1 Then
                                    If Not (dummyblock Is Nothing) Then
                                        DesignSurface1.DeleteObject(dummyblock)
                                        dummyblock = Nothing
                                    End If
                                    ' The result of drawCircle is kept in dummyblock, so the
                                    ' marker cleanup on the next press deletes it.
                                    dummyblock = drawCircle(DesignSurface1.SelectedObject.pts(irregList.SelectedIndex).X, DesignSurface1.SelectedObject.pts(irregList.SelectedIndex).Y)
                                    DesignSurface1.drawingObjects.Add(dummyblock)
                                    DesignSurface1.Invalidate()
                                End If
                            End If
                        End If
                    Case 5 '  selectedobject is Baffle
                        If Not DesignSurface1.SelectedObject Is Nothing And (stype = "BAFFLE" Or stype = "BAFFLE") Then
                            editPanel.Visible = True
                            ' SaveTheScratch runs after the panel is shown and before the baffle
                            ' tab is brought forward.
                            SaveTheScratch()
                            editbaffleTabControl.BringToFront()
                            editobjTypeInput.SelectedItem = "BAFFLE"
                            editRoomTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = True
                            editCableTabcontrol.Visible = False
                            editGrilTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            editBaffleupdate()
                            ' org_baffle_x and org_baffle_y end up holding the position of the
                            ' stored graphic arlBaffleObject(Baffle_id), which the second pair of
                            ' assignments sets.
                            org_baffle_x = DesignSurface1.SelectedObject.X
                            org_baffle_y = DesignSurface1.SelectedObject.Y
                            org_baffle_x = arlBaffleObject.Item(Baffle_id).baffleGraphicObject.X
                            org_baffle_y = arlBaffleObject.Item(Baffle_id).baffleGraphicObject.Y
                            ' The four end values are read from the text boxes after
                            ' editBaffleupdate has run, so they match what the panel shows.
                            last_x1 = editbafflestartX.Text
                            last_x2 = editbaffleEndX.Text
                            last_y1 = editbafflestartZ.Text
                            last_y2 = editbaffleEndZ.Text
                            If MouseButtons = Windows.Forms.MouseButtons.Right Then
                                If Not DesignSurface1.SelectedObject Is Nothing Then
                                    Call showToolTipForBaffle()

                                End If
                            End If
                        End If
                    Case 6 ' selectedobject is CableCutout
                        If Not DesignSurface1.SelectedObject Is Nothing And stype = "CABLE" Then
                            editPanel.Visible = True
                            editCableTabcontrol.BringToFront()
                            SaveTheScratch()
                            editobjTypeInput.SelectedItem = "CABLE CUTOUT"
                            editRoomTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editCableTabcontrol.Visible = True
                            editGrilTabcontrol.Visible = False
                            editSupCoolTabControl.Visible = False
                            ' editcableUpdate fills the cutout tab before the start position is
                            ' recorded.
                            editcableUpdate()

                            ' last_x1 and last_y1 keep the cutout's start position in raw drawing
                            ' coordinates.
                            last_x1 = DesignSurface1.SelectedObject.X
                            last_y1 = DesignSurface1.SelectedObject.Y
                            If MouseButtons = Windows.Forms.MouseButtons.Right Then
                                If Not DesignSurface1.SelectedObject Is Nothing Then
                                    Call showToolTipForCable()

                                End If
                            End If
                        End If
                    Case 9 ' selectedobject is selectRect
                        ' Case 9: the SELECT frame is pressed, so a drag of the whole shift
                        ' selection starts. down_x and down_z keep the press point in drawing
                        ' coordinates, and init_x and init_z keep the frame corner. SaveTheScratch
                        ' runs here even before the type test.
                        SaveTheScratch()
                        If Not DesignSurface1.SelectedObject Is Nothing And stype = "SELECT" Then
                            ' down_x and down_z use the live mouse position with the same formula
                            ' as zoom_on_x and zoom_on_z.
                            down_x = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                            down_z = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                            ' last_x1 and last_y1 keep the pressed frame's corner as it was at the
                            ' press.
                            last_x1 = DesignSurface1.SelectedObject.X
                            last_y1 = DesignSurface1.SelectedObject.Y
                            editPanel.Visible = False
                            ' init_x and init_z are read through the selectRect field, which holds
                            ' the frame built by the shift path.
                            init_x = selectRect.X
                            init_z = selectRect.Y
                            ' Overlays are taken off the surface, moved onto the current position
                            ' of their item, and added again. Add appends, so afterwards they are
                            ' the last entries of drawingObjects, which the reverse hit search at
                            ' the top checks first.
                            If selectedObject.Count > 0 Then
                                ' xs walks selectobject2 and then selectobject3 on its own. Each
                                ' overlay is deleted only if it is still on the surface.
                                For xs = 0 To selectobject2.Count - 1
                                    If DesignSurface1.drawingObjects.Contains(selectobject2(xs)) Then
                                        DesignSurface1.DeleteObject(selectobject2(xs))
                                        DesignSurface1.Invalidate()
                                    End If
                                Next

                                For xs = 0 To selectobject3.Count - 1
                                    If DesignSurface1.drawingObjects.Contains(selectobject3(xs)) Then
                                        DesignSurface1.DeleteObject(selectobject3(xs))
                                        DesignSurface1.Invalidate()
                                    End If
                                Next
                                ' selectobject2 and selectobject3 are parallel lists: index xs in
                                ' both belongs to the same item, which is why one match updates
                                ' both. Items are found by Name among those whose flag is True.
                                ' Only the exact Types listed below are moved; an overlay with any
                                ' other Type is re-added where it was.
                                For xs = 0 To selectobject2.Count - 1
                                    ' The Type tests are separate If blocks, not an ElseIf chain,
                                    ' but an overlay has a single Type, so at most one of them
                                    ' matches.
                                    If selectobject2(xs).Type = "CRAC" Then
                                        For j = 0 To crack_count - 1

                                            If crackObject(j).flag = True Then
                                                ' The first flagged unit with the same Name supplies
                                                ' the position, and Exit For stops the search there.
                                                If crackObject(j).crackGraphicObject.Name = selectobject2(xs).Name Then
                                                    selectobject2(xs).X = crackObject(j).crackGraphicObject.X
                                                    selectobject2(xs).Y = crackObject(j).crackGraphicObject.Y
                                                    selectobject3(xs).X = crackObject(j).crackGraphicObject.X
                                                    selectobject3(xs).Y = crackObject(j).crackGraphicObject.Y
                                                    Exit For
                                                End If
                                            End If
                                        Next j
                                    End If
                                    If selectobject2(xs).Type = "RACK" Then

                                        For j = 0 To rack_count - 1

                                            If rackObject(j).flag = True Then
                                                If rackObject(j).rackGraphicobject.Name = selectobject2(xs).Name Then
                                                    selectobject2(xs).X = rackObject(j).rackGraphicobject.X
                                                    selectobject2(xs).Y = rackObject(j).rackGraphicobject.Y
                                                    selectobject3(xs).X = rackObject(j).rackGraphicobject.X
                                                    selectobject3(xs).Y = rackObject(j).rackGraphicobject.Y
                                                    Exit For
                                                End If
                                            End If
                                        Next j
                                    End If

                                    If selectobject2(xs).Type = "TILE" Then
                                        For j = 0 To tile_count - 1

                                            If tileobject(j).flag = True Then

                                                If tileobject(j).tileGraphicobject.Name = selectobject2(xs).Name Then
                                                    selectobject2(xs).X = tileobject(j).tileGraphicobject.X
                                                    selectobject2(xs).Y = tileobject(j).tileGraphicobject.Y
                                                    selectobject3(xs).X = tileobject(j).tileGraphicobject.X
                                                    selectobject3(xs).Y = tileobject(j).tileGraphicobject.Y
                                                    Exit For
                                                End If
                                            End If
                                        Next j
                                    End If
                                    If selectobject2(xs).Type = "CABLE" Then
                                        For j = 0 To cable_count - 1
                                            If cableObject(j).flag = True Then
                                                If cableObject(j).cablegraphicobject.Name = selectobject2(xs).Name Then
                                                    selectobject2(xs).X = cableObject(j).cablegraphicobject.X
                                                    selectobject2(xs).Y = cableObject(j).cablegraphicobject.Y
                                                    selectobject3(xs).X = cableObject(j).cablegraphicobject.X
                                                    selectobject3(xs).Y = cableObject(j).cablegraphicobject.Y
                                                    Exit For
                                                End If

                                            End If
                                        Next j
                                    End If
                                    If selectobject2(xs).Type = "GRILL" Then
                                        For j = 0 To gril_count - 1
                                            If grilobject(j).flag = True Then
                                                If grilobject(j).grilGraphicobject.Name = selectobject2(xs).Name Then
                                                    selectobject2(xs).X = grilobject(j).grilGraphicobject.X
                                                    selectobject2(xs).Y = grilobject(j).grilGraphicobject.Y
                                                    selectobject3(xs).X = grilobject(j).grilGraphicobject.X
                                                    selectobject3(xs).Y = grilobject(j).grilGraphicobject.Y
                                                    Exit For
                                                End If

                                            End If
                                        Next j
                                    End If
                                    If selectobject2(xs).Type = "supcool" Then
                                        For j = 0 To SupCool_count - 1
                                            If SupCoolobject(j).flag = True Then
                                                If SupCoolobject(j).SupCoolGraphicobject.Name = selectobject2(xs).Name Then
                                                    selectobject2(xs).X = SupCoolobject(j).SupCoolGraphicobject.X
                                                    selectobject2(xs).Y = SupCoolobject(j).SupCoolGraphicobject.Y
                                                    selectobject3(xs).X = SupCoolobject(j).SupCoolGraphicobject.X
                                                    selectobject3(xs).Y = SupCoolobject(j).SupCoolGraphicobject.Y
                                                    Exit For
                                                End If

                                            End If
                                        Next j
                                    End If
                                    If selectobject2(xs).Type = "BAFFLE" Then
                                        ' Baffles are bounded by arlBaffleObject.Count instead of
                                        ' a separate count field.
                                        For j = 0 To arlBaffleObject.Count - 1
                                            If arlBaffleObject.Item(j).flag Then
                                                If arlBaffleObject.Item(j).baffleGraphicObject.Name = selectobject2(xs).Name Then
                                                    selectobject2(xs).X = arlBaffleObject.Item(j).baffleGraphicObject.X
                                                    selectobject2(xs).Y = arlBaffleObject.Item(j).baffleGraphicObject.Y
                                                    selectobject3(xs).X = arlBaffleObject.Item(j).baffleGraphicObject.X
                                                    selectobject3(xs).Y = arlBaffleObject.Item(j).baffleGraphicObject.Y
                                                    Exit For
                                                End If
                                            End If
                                        Next j
                                    End If
                                    If selectobject2(xs).Type = "BLOCK" Then
                                        For j = 0 To block_count - 1
                                            If blockObject(j).flag = True Then
                                                If blockObject(j).blockgraphicobject.Name = selectobject2(xs).Name Then
                                                    ' A non-polygon block moves its overlays by X and Y
                                                    ' only. A polygon has its overlay points rewritten
                                                    ' instead, and the overlays' X and Y are left as
                                                    ' they were.
                                                    If blockObject(j).blockgraphicobject.polygon = False Then
                                                        selectobject2(xs).X = blockObject(j).blockgraphicobject.X
                                                        selectobject2(xs).Y = blockObject(j).blockgraphicobject.Y
                                                        selectobject3(xs).X = blockObject(j).blockgraphicobject.X
                                                        selectobject3(xs).Y = blockObject(j).blockgraphicobject.Y
                                                    Else
                                                        ' Polygon overlays are moved vertex by vertex; each
                                                        ' overlay must have at least as many points as the
                                                        ' block's pts.
                                                        For i = 0 To blockObject(j).blockgraphicobject.pts.Length - 1
                                                            selectobject2(xs).pts(i).X = blockObject(j).blockgraphicobject.pts(i).X
                                                            selectobject2(xs).pts(i).Y = blockObject(j).blockgraphicobject.pts(i).Y
                                                            selectobject3(xs).pts(i).X = blockObject(j).blockgraphicobject.pts(i).X
                                                            selectobject3(xs).pts(i).Y = blockObject(j).blockgraphicobject.pts(i).Y
                                                        Next
                                                    End If
                                                    Exit For
                                                End If
                                            End If
                                        Next j
                                    End If
                                    ' Each outline goes back onto the surface right after its
                                    ' sync, including an outline for which no item matched.
                                    DesignSurface1.drawingObjects.Add(selectobject2(xs))
                                Next xs
                                ' Fills are appended only after every outline. In drawingObjects
                                ' all outlines therefore come before all fills, and the reverse
                                ' hit search at the top reaches the fills first.
                                For xs = 0 To selectobject3.Count - 1
                                    DesignSurface1.drawingObjects.Add(selectobject3(xs))
                                Next xs
                                DesignSurface1.Invalidate()
                            End If
                        End If
                    Case 10
                        ' As in Case 9, SaveTheScratch runs before the Type guard.
                        SaveTheScratch()
                        ' Case 10: the box frame is pressed. With an empty box selection, the
                        ' selection is built from every item inside the frame. Otherwise the
                        ' existing selection is about to be dragged, and its overlays are resynced
                        ' as in Case 9.
                        If Not DesignSurface1.SelectedObject Is Nothing And stype = "SELECT2" Then


                            ' fg is the loop index for every pass in Case 10; each For overwrites
                            ' the starting 0.
                            Dim fg As Integer = 0
                            ' down_x and down_z hold the press point in drawing coordinates for
                            ' the drag that follows.
                            down_x = (DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                            down_z = (DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                            If mselectedobject.Count = 0 Then

                                ' Leftover overlays from an earlier box selection are removed
                                ' before the new set is built.
                                mselectedobject.Clear()
                                For fg = 0 To mselectobject2.Count - 1
                                    DesignSurface1.DeleteObject(mselectobject2(fg))
                                    DesignSurface1.Invalidate()
                                Next
                                mselectobject2.Clear()
                                For fg = 0 To mselectobject3.Count - 1
                                    DesignSurface1.DeleteObject(mselectobject3(fg))
                                    DesignSurface1.Invalidate()
                                Next
                                mselectobject3.Clear()
                                ' last_x1 and last_y1 keep the corner of the SELECT2 frame, which
                                ' is the surface selection here.
                                last_x1 = DesignSurface1.SelectedObject.X
                                last_y1 = DesignSurface1.SelectedObject.Y
                                ' The edit panel stays hidden while a box selection is being
                                ' built.
                                editPanel.Visible = False

                                ' regg and gpath are reused for every item. Region.Intersect
                                ' changes regg in place, so before each item gpath is reset to the
                                ' frame and regg is rebuilt from it. Without that, each test would
                                ' start from the previous item's intersection.
                                Dim regg As New Region
                                Dim gpath As GraphicsPath = New GraphicsPath
                                ' r is the box frame in drawing coordinates, and init_x and init_z
                                ' keep its corner as the drag start.
                                Dim r As New RectangleF(mselectrect.X, mselectrect.Y, mselectrect.Width, mselectrect.Height)
                                init_x = mselectrect.X
                                init_z = mselectrect.Y
                                ' d1 is used only to measure regions with GetBounds and IsEmpty;
                                ' nothing is drawn with it.
                                Dim d1 As Graphics = DesignSurface1.CreateGraphics
                                ' crack_count bounds the units tested, and units whose flag is
                                ' False are skipped.
                                For fg = 0 To crack_count - 1
                                    If crackObject(fg).flag = True Then
                                        ' Units with a duct (Ductflag not 0) are never taken into
                                        ' a box selection.
                                        If crackObject(fg).Ductflag = 0 Then
                                            gpath.Reset()
                                            gpath.AddRectangle(r)
                                            regg = New Region(gpath)
                                            ' regg2 is built fresh for each item from that item's
                                            ' own path, gpath2.
                                            Dim regg2 As New Region
                                            Dim gpath2 As GraphicsPath = New GraphicsPath
                                            ' r2 is the unit's own rectangle in drawing
                                            ' coordinates; it is used for the path, for the
                                            ' equality test and for the overlays.
                                            Dim r2 As New RectangleF(crackObject(fg).crackGraphicObject.X, crackObject(fg).crackGraphicObject.Y, crackObject(fg).crackGraphicObject.Width, crackObject(fg).crackGraphicObject.Height)
                                            gpath2.Reset()
                                            gpath2.AddRectangle(r2)
                                            regg2 = New Region(gpath2)
                                            ' Containment test: the frame is intersected with the
                                            ' item, and the bounds of the result are compared with
                                            ' the item's own rectangle. They are equal only when
                                            ' the item lies wholly inside the frame. Example:
                                            ' frame (0, 0, 100, 100) and item (10, 10, 20, 20)
                                            ' intersect in (10, 10, 20, 20), so the item is taken;
                                            ' item (90, 10, 20, 20) intersects in (90, 10, 10,
                                            ' 20), so it is not. RectangleF.Equals compares all
                                            ' four values exactly.
                                            regg.Intersect(regg2)
                                            Dim Rgb As RectangleF = New RectangleF()
                                            Rgb = regg.GetBounds(d1)
                                            ' A region with no overlap is rejected first, before
                                            ' its bounds are compared.
                                            If regg.IsEmpty(d1) = False Then
                                                If r2.Equals(Rgb) = True Then
                                                    ' Each item taken gets two overlays carrying its
                                                    ' Name and Type: an outline in mselectobject2 and a
                                                    ' half-transparent fill in mselectobject3. They are
                                                    ' added in pairs, so the same index in both lists
                                                    ' refers to the same item. The resync in the Else
                                                    ' branch below relies on that pairing.
                                                    mselectedobject.Add(crackObject(fg).crackGraphicObject)
                                                    ' newRect is the outline and newRect1 the fill, and
                                                    ' both start from the item's rectangle.
                                                    Dim newRect As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                    Dim newRect1 As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                    newRect.LineColor = Color.Black
                                                    newRect.LineWidth = line_width / 5
                                                    newRect.Rotation = 360
                                                    newRect.LineWidth = line_width / 5
                                                    ' newRect1's LineColor is set twice and ends as
                                                    ' Black. Its fill has alpha 128, red from
                                                    ' LightSeaGreen, and green and blue from LightGray.
                                                    newRect1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                                    newRect1.Fill = True
                                                    newRect1.LineWidth = line_width / 5
                                                    newRect1.LineColor = Color.Black
                                                    newRect1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                                    newRect.Name = crackObject(fg).crackGraphicObject.Name
                                                    newRect.Type = crackObject(fg).crackGraphicObject.Type
                                                    newRect1.Name = crackObject(fg).crackGraphicObject.Name
                                                    newRect1.Type = crackObject(fg).crackGraphicObject.Type
                                                    mselectobject2.Add(newRect)
                                                    mselectobject3.Add(newRect1)
                                                    newRect.endY = -1000
                                                    newRect1.endY = -500
                                                    DesignSurface1.drawingObjects.Add(newRect)
                                                    DesignSurface1.drawingObjects.Add(newRect1)

                                                End If
                                            End If
                                        End If
                                    End If
                                Next fg
                                ' Each item type gets its own Graphics: the previous one is
                                ' disposed and a new one created before the next pass.
                                d1.Dispose()
                                d1 = DesignSurface1.CreateGraphics
                                ' Rows of racks are tested with the same containment rule as the
                                ' units, but with no Ductflag filter.
                                For fg = 0 To rack_count - 1
                                    If rackObject(fg).flag = True Then
                                        gpath.Reset()
                                        gpath.AddRectangle(r)
                                        regg = New Region(gpath)
                                        Dim regg2 As New Region
                                        Dim gpath2 As GraphicsPath = New GraphicsPath
                                        Dim r2 As New RectangleF(rackObject(fg).rackGraphicobject.X, rackObject(fg).rackGraphicobject.Y, rackObject(fg).rackGraphicobject.Width, rackObject(fg).rackGraphicobject.Height)
                                        gpath2.Reset()
                                        gpath2.AddRectangle(r2)
                                        regg2 = New Region(gpath2)
                                        regg.Intersect(regg2)
                                        Dim Rgb As RectangleF = New RectangleF()
                                        Rgb = regg.GetBounds(d1)
                                        If regg.IsEmpty(d1) = False Then
                                            If r2.Equals(Rgb) = True Then
                                                mselectedobject.Add(rackObject(fg).rackGraphicobject)
                                                Dim newRect As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                Dim newRect1 As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                newRect.LineColor = Color.Black
                                                newRect.LineWidth = line_width / 5
                                                newRect.Rotation = 360
                                                newRect.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                                newRect1.Fill = True
                                                newRect1.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.Black
                                                newRect1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                                newRect.Name = rackObject(fg).rackGraphicobject.Name
                                                newRect.Type = rackObject(fg).rackGraphicobject.Type
                                                newRect1.Name = rackObject(fg).rackGraphicobject.Name
                                                newRect1.Type = rackObject(fg).rackGraphicobject.Type
                                                mselectobject2.Add(newRect)
                                                mselectobject3.Add(newRect1)
                                                newRect.endY = -1000
                                                newRect1.endY = -500
                                                DesignSurface1.drawingObjects.Add(newRect)
                                                DesignSurface1.drawingObjects.Add(newRect1)

                                            End If
                                        End If
                                    End If
                                Next fg
                                d1.Dispose()
                                d1 = DesignSurface1.CreateGraphics
                                ' Tiles use the same containment test, on the rectangle of
                                ' tileGraphicobject.
                                For fg = 0 To tile_count - 1
                                    If tileobject(fg).flag = True Then
                                        gpath.Reset()
                                        gpath.AddRectangle(r)
                                        regg = New Region(gpath)
                                        Dim regg2 As New Region
                                        Dim gpath2 As GraphicsPath = New GraphicsPath
                                        Dim r2 As New RectangleF(tileobject(fg).tileGraphicobject.X, tileobject(fg).tileGraphicobject.Y, tileobject(fg).tileGraphicobject.Width, tileobject(fg).tileGraphicobject.Height)
                                        gpath2.Reset()
                                        gpath2.AddRectangle(r2)
                                        regg2 = New Region(gpath2)
                                        regg.Intersect(regg2)
                                        Dim Rgb As RectangleF = New RectangleF()
                                        Rgb = regg.GetBounds(d1)
                                        If regg.IsEmpty(d1) = False Then
                                            If r2.Equals(Rgb) = True Then
                                                mselectedobject.Add(tileobject(fg).tileGraphicobject)
                                                Dim newRect As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                Dim newRect1 As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                newRect.LineColor = Color.Black
                                                newRect.Rotation = 360
                                                newRect.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                                newRect1.Fill = True
                                                newRect1.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.Black
                                                newRect1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                                newRect.Name = tileobject(fg).tileGraphicobject.Name
                                                newRect.Type = tileobject(fg).tileGraphicobject.Type
                                                newRect1.Name = tileobject(fg).tileGraphicobject.Name
                                                newRect1.Type = tileobject(fg).tileGraphicobject.Type
                                                newRect.endY = -1000
                                                newRect1.endY = -500
                                                mselectobject2.Add(newRect)
                                                mselectobject3.Add(newRect1)
                                                DesignSurface1.drawingObjects.Add(newRect)
                                                DesignSurface1.drawingObjects.Add(newRect1)

                                            End If
                                        End If
                                    End If
                                Next fg
                                d1.Dispose()
                                d1 = DesignSurface1.CreateGraphics
                                ' Grills use the same containment test, on the rectangle of
                                ' grilGraphicobject.
                                For fg = 0 To gril_count - 1
                                    If grilobject(fg).flag = True Then
                                        gpath.Reset()
                                        gpath.AddRectangle(r)
                                        regg = New Region(gpath)
                                        Dim regg2 As New Region
                                        Dim gpath2 As GraphicsPath = New GraphicsPath
                                        Dim r2 As New RectangleF(grilobject(fg).grilGraphicobject.X, grilobject(fg).grilGraphicobject.Y, grilobject(fg).grilGraphicobject.Width, grilobject(fg).grilGraphicobject.Height)
                                        gpath2.Reset()
                                        gpath2.AddRectangle(r2)
                                        regg2 = New Region(gpath2)
                                        regg.Intersect(regg2)
                                        Dim Rgb As RectangleF = New RectangleF()
                                        Rgb = regg.GetBounds(d1)
                                        If regg.IsEmpty(d1) = False Then
                                            If r2.Equals(Rgb) = True Then
                                                mselectedobject.Add(grilobject(fg).grilGraphicobject)
                                                Dim newRect As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                Dim newRect1 As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                newRect.LineColor = Color.Black
                                                newRect.Rotation = 360
                                                newRect.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                                newRect1.Fill = True
                                                newRect1.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.Black
                                                newRect1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                                newRect.Name = grilobject(fg).grilGraphicobject.Name
                                                newRect.Type = grilobject(fg).grilGraphicobject.Type
                                                newRect1.Name = grilobject(fg).grilGraphicobject.Name
                                                newRect1.Type = grilobject(fg).grilGraphicobject.Type

                                                newRect.endY = -1000
                                                newRect1.endY = -500
                                                mselectobject2.Add(newRect)
                                                mselectobject3.Add(newRect1)
                                                DesignSurface1.drawingObjects.Add(newRect)
                                                DesignSurface1.drawingObjects.Add(newRect1)

                                            End If
                                        End If
                                    End If
                                Next fg
                                d1.Dispose()
                                d1 = DesignSurface1.CreateGraphics
                                ' Cable cutouts use the same containment test, on the rectangle of
                                ' cablegraphicobject.
                                For fg = 0 To cable_count - 1
                                    If cableObject(fg).flag = True Then
                                        gpath.Reset()
                                        gpath.AddRectangle(r)
                                        regg = New Region(gpath)
                                        Dim regg2 As New Region
                                        Dim gpath2 As GraphicsPath = New GraphicsPath
                                        Dim r2 As New RectangleF(cableObject(fg).cablegraphicobject.X, cableObject(fg).cablegraphicobject.Y, cableObject(fg).cablegraphicobject.Width, cableObject(fg).cablegraphicobject.Height)
                                        gpath2.Reset()
                                        gpath2.AddRectangle(r2)
                                        regg2 = New Region(gpath2)
                                        regg.Intersect(regg2)
                                        Dim Rgb As RectangleF = New RectangleF()
                                        Rgb = regg.GetBounds(d1)
                                        If regg.IsEmpty(d1) = False Then
                                            If r2.Equals(Rgb) = True Then
                                                mselectedobject.Add(cableObject(fg).cablegraphicobject)
                                                Dim newRect As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                Dim newRect1 As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                newRect.LineColor = Color.Black
                                                newRect.Rotation = 360
                                                newRect.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                                newRect1.Fill = True
                                                newRect1.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.Black
                                                newRect1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                                newRect.Name = cableObject(fg).cablegraphicobject.Name
                                                newRect.Type = cableObject(fg).cablegraphicobject.Type
                                                newRect1.Name = cableObject(fg).cablegraphicobject.Name
                                                newRect1.Type = cableObject(fg).cablegraphicobject.Type
                                                newRect.endY = -1000
                                                newRect1.endY = -500
                                                mselectobject2.Add(newRect)
                                                mselectobject3.Add(newRect1)
                                                DesignSurface1.drawingObjects.Add(newRect)
                                                DesignSurface1.drawingObjects.Add(newRect1)

                                            End If
                                        End If
                                    End If
                                Next fg
                                d1.Dispose()
                                d1 = DesignSurface1.CreateGraphics
                                ' Supplemental coolers use the same containment test, on the
                                ' rectangle of SupCoolGraphicobject.
                                For fg = 0 To SupCool_count - 1
                                    If SupCoolobject(fg).flag = True Then
                                        gpath.Reset()
                                        gpath.AddRectangle(r)
                                        regg = New Region(gpath)
                                        Dim regg2 As New Region
                                        Dim gpath2 As GraphicsPath = New GraphicsPath
                                        Dim r2 As New RectangleF(SupCoolobject(fg).SupCoolGraphicobject.X, SupCoolobject(fg).SupCoolGraphicobject.Y, SupCoolobject(fg).SupCoolGraphicobject.Width, SupCoolobject(fg).SupCoolGraphicobject.Height)
                                        gpath2.Reset()
                                        gpath2.AddRectangle(r2)
                                        regg2 = New Region(gpath2)
                                        regg.Intersect(regg2)
                                        Dim Rgb As RectangleF = New RectangleF()
                                        Rgb = regg.GetBounds(d1)
                                        If regg.IsEmpty(d1) = False Then
                                            If r2.Equals(Rgb) = True Then
                                                mselectedobject.Add(SupCoolobject(fg).SupCoolGraphicobject)
                                                Dim newRect As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                Dim newRect1 As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                newRect.LineColor = Color.Black
                                                newRect.Rotation = 360
                                                newRect.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                                newRect1.Fill = True
                                                newRect1.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.Black
                                                newRect1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                                newRect.endY = -1000
                                                newRect1.endY = -500
                                                newRect.Name = SupCoolobject(fg).SupCoolGraphicobject.Name
                                                newRect.Type = SupCoolobject(fg).SupCoolGraphicobject.Type
                                                newRect1.Name = SupCoolobject(fg).SupCoolGraphicobject.Name
                                                newRect1.Type = SupCoolobject(fg).SupCoolGraphicobject.Type

                                                mselectobject2.Add(newRect)
                                                mselectobject3.Add(newRect1)
                                                DesignSurface1.drawingObjects.Add(newRect)
                                                DesignSurface1.drawingObjects.Add(newRect1)

                                            End If
                                        End If
                                    End If
                                Next fg
                                d1.Dispose()
                                d1 = DesignSurface1.CreateGraphics
                                For fg = 0 To arlBaffleObject.Count - 1
                                    If arlBaffleObject.Item(fg).flag Then
                                        gpath.Reset()
                                        gpath.AddRectangle(r)
                                        regg = New Region(gpath)
                                        Dim regg2 As New Region
                                        Dim gpath2 As GraphicsPath = New GraphicsPath
                                        Dim r2 As New RectangleF(arlBaffleObject.Item(fg).bafflerecObject.X, arlBaffleObject.Item(fg).bafflerecObject.Y, arlBaffleObject.Item(fg).bafflerecObject.Width, arlBaffleObject.Item(fg).bafflerecObject.Height)
                                        gpath2.Reset()
                                        gpath2.AddRectangle(r2)
                                        regg2 = New Region(gpath2)
                                        regg.Intersect(regg2)
                                        ' Baffles are taken on any overlap with the frame, not
                                        ' only when wholly inside. Both the test and the overlay
                                        ' geometry use bafflerecObject, while the overlay takes
                                        ' its Name and Type from baffleGraphicObject.
                                        If regg.IsEmpty(d1) = False Then
                                            mselectedobject.Add(arlBaffleObject.Item(fg).baffleGraphicObject)
                                            Dim newRect As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                            Dim newRect1 As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                            newRect.LineColor = Color.Black
                                            newRect.Rotation = 360
                                            newRect.LineWidth = line_width / 5
                                            newRect1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                            newRect1.Fill = True
                                            newRect1.LineWidth = line_width / 5
                                            newRect1.LineColor = Color.Black
                                            newRect1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                            newRect.Name = arlBaffleObject.Item(fg).baffleGraphicObject.Name
                                            newRect.Type = arlBaffleObject.Item(fg).baffleGraphicObject.Type
                                            newRect1.Name = arlBaffleObject.Item(fg).baffleGraphicObject.Name
                                            newRect1.Type = arlBaffleObject.Item(fg).baffleGraphicObject.Type
                                            newRect.endY = -1000
                                            newRect1.endY = -500
                                            mselectobject2.Add(newRect)
                                            mselectobject3.Add(newRect1)
                                            DesignSurface1.drawingObjects.Add(newRect)
                                            DesignSurface1.drawingObjects.Add(newRect1)

                                        End If
                                    End If
                                Next fg

                                d1.Dispose()
                                d1 = DesignSurface1.CreateGraphics
                                ' block_count bounds the blocks tested, and blocks whose flag is
                                ' False are skipped.
                                For fg = 0 To block_count - 1

                                    If blockObject(fg).flag = True Then
                                        gpath.Reset()
                                        gpath.AddRectangle(r)
                                        regg = New Region(gpath)
                                        Dim regg2 As New Region
                                        Dim gpath2 As GraphicsPath = New GraphicsPath
                                        ' Blocks are also taken on any overlap. Types other than 2
                                        ' are tested by their bounding rectangle; type 2 is tested
                                        ' by its polygon.
                                        If blockObject(fg).type <> [CType].poly Then
                                            Dim r2 As New RectangleF(blockObject(fg).blockgraphicobject.X, blockObject(fg).blockgraphicobject.Y, blockObject(fg).blockgraphicobject.Width, blockObject(fg).blockgraphicobject.Height)
                                            gpath2.Reset()
                                            gpath2.AddRectangle(r2)
                                        Else
                                            Dim r2 As PointF() = blockObject(fg).blockgraphicobject.pts
                                            gpath2.Reset()
                                            ' A polygon block is tested by the region of its
                                            ' vertex outline. A frame that reaches the polygon's
                                            ' bounding box without touching the shape itself does
                                            ' not take it.
                                            gpath2.AddPolygon(r2)

                                        End If

                                        regg2 = New Region(gpath2)
                                        regg.Intersect(regg2)
                                        ' Example: with the frame at (0, 0, 100, 100), a cube
                                        ' block at (90, 10, 20, 20) is taken, while a rack at the
                                        ' same place is not, because a rack must lie wholly
                                        ' inside.
                                        If regg.IsEmpty(d1) = False Then
                                            ' The block enters mselectedobject before its overlays
                                            ' are built. Each shape branch below adds exactly one
                                            ' outline and one fill.
                                            mselectedobject.Add(blockObject(fg).blockgraphicobject)
                                            ' The overlay shape follows the block: type 0 gets a
                                            ' rectangle, type 1 an ellipse when the cylinder is
                                            ' vertical and a rectangle otherwise, and type 2 a
                                            ' polygon.
                                            If blockObject(fg).type = [CType].cub Then
                                                Dim r2 As New RectangleF(blockObject(fg).blockgraphicobject.X, blockObject(fg).blockgraphicobject.Y, blockObject(fg).blockgraphicobject.Width, blockObject(fg).blockgraphicobject.Height)
                                                Dim newRect As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                Dim newRect1 As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                newRect.LineColor = Color.Black
                                                newRect.Rotation = 360
                                                newRect.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                                newRect1.Fill = True
                                                newRect1.LineWidth = line_width / 5
                                                newRect1.LineColor = Color.Black
                                                newRect1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                                newRect.Name = blockObject(fg).blockgraphicobject.Name
                                                newRect.Type = blockObject(fg).blockgraphicobject.Type
                                                newRect1.Name = blockObject(fg).blockgraphicobject.Name
                                                newRect1.Type = blockObject(fg).blockgraphicobject.Type
                                                newRect.endY = -1000
                                                newRect1.endY = -500
                                                mselectobject2.Add(newRect)
                                                mselectobject3.Add(newRect1)
                                                DesignSurface1.drawingObjects.Add(newRect)
                                                DesignSurface1.drawingObjects.Add(newRect1)

                                            End If
                                            If blockObject(fg).type = [CType].cyl Then
                                                If blockObject(fg).cyl.vert = True Then
                                                    Dim r2 As New RectangleF(blockObject(fg).blockgraphicobject.X, blockObject(fg).blockgraphicobject.Y, blockObject(fg).blockgraphicobject.Width, blockObject(fg).blockgraphicobject.Height)
                                                    ' A vertical cylinder gets EllipseGraphic overlays
                                                    ' over the same bounding rectangle.
                                                    Dim newRect As New EllipseGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                    Dim newRect1 As New EllipseGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                    newRect.LineColor = Color.Black
                                                    newRect.Rotation = 360
                                                    newRect.LineWidth = line_width / 5
                                                    newRect1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                                    newRect1.Fill = True
                                                    newRect1.LineWidth = line_width / 5
                                                    newRect1.LineColor = Color.Black
                                                    newRect1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                                    newRect.Name = blockObject(fg).blockgraphicobject.Name
                                                    newRect.Type = blockObject(fg).blockgraphicobject.Type
                                                    newRect1.Name = blockObject(fg).blockgraphicobject.Name
                                                    newRect1.Type = blockObject(fg).blockgraphicobject.Type
                                                    newRect.endY = -1000
                                                    newRect1.endY = -500
                                                    mselectobject2.Add(newRect)
                                                    mselectobject3.Add(newRect1)
                                                    DesignSurface1.drawingObjects.Add(newRect)
                                                    DesignSurface1.drawingObjects.Add(newRect1)

                                                Else
                                                    ' A horizontal cylinder gets rectangle overlays over
                                                    ' its bounding rectangle, as a cube does.
                                                    Dim r2 As New RectangleF(blockObject(fg).blockgraphicobject.X, blockObject(fg).blockgraphicobject.Y, blockObject(fg).blockgraphicobject.Width, blockObject(fg).blockgraphicobject.Height)
                                                    Dim newRect As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                    Dim newRect1 As New RectangleGraphic(r2.X, r2.Y, r2.Width, r2.Height)
                                                    newRect.LineColor = Color.Black
                                                    newRect.Rotation = 360
                                                    newRect.LineWidth = line_width / 5
                                                    newRect1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                                    newRect1.Fill = True
                                                    newRect1.LineWidth = line_width / 5
                                                    newRect1.LineColor = Color.Black
                                                    newRect1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                                    newRect.Name = blockObject(fg).blockgraphicobject.Name
                                                    newRect.Type = blockObject(fg).blockgraphicobject.Type
                                                    newRect1.Name = blockObject(fg).blockgraphicobject.Name
                                                    newRect1.Type = blockObject(fg).blockgraphicobject.Type
                                                    newRect.endY = -1000
                                                    newRect1.endY = -500
                                                    mselectobject2.Add(newRect)
                                                    mselectobject3.Add(newRect1)
                                                    DesignSurface1.drawingObjects.Add(newRect)
                                                    DesignSurface1.drawingObjects.Add(newRect1)

                                                End If
                                            End If
                                            If blockObject(fg).type = [CType].poly Then
                                                ' The vertices are copied into two new arrays, so
                                                ' neither overlay shares the block's pts array or
                                                ' each other's.
                                                Dim myPoints(blockObject(fg).blockgraphicobject.pts.Length - 1) As PointF
                                                Dim myPoints1(blockObject(fg).blockgraphicobject.pts.Length - 1) As PointF
                                                For ft = 0 To myPoints.Length - 1
                                                    myPoints(ft).X = (blockObject(fg).blockgraphicobject.pts(ft).X)
                                                    myPoints(ft).Y = (blockObject(fg).blockgraphicobject.pts(ft).Y)
                                                    myPoints1(ft).X = (blockObject(fg).blockgraphicobject.pts(ft).X)
                                                    myPoints1(ft).Y = (blockObject(fg).blockgraphicobject.pts(ft).Y)
                                                Next
                                                ' The polygon overlays start with a black pen and
                                                ' are then given the same colours and widths as the
                                                ' rectangle overlays.
                                                Dim newPoly As New PolygonGraphic(Pens.Black, myPoints)
                                                Dim newPoly1 As New PolygonGraphic(Pens.Black, myPoints1)
                                                newPoly.LineColor = Color.Black
                                                newPoly.Rotation = 360
                                                newPoly.LineWidth = line_width / 5
                                                newPoly1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                                newPoly1.Fill = True
                                                newPoly1.LineWidth = line_width / 5
                                                newPoly1.LineColor = Color.Black
                                                newPoly1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                                ' In this branch the overlays enter the lists before
                                                ' their Name and Type are set, unlike in the
                                                ' rectangle branches.
                                                mselectobject2.Add(newPoly)
                                                mselectobject3.Add(newPoly1)
                                                newPoly.Name = blockObject(fg).blockgraphicobject.Name
                                                newPoly.Type = blockObject(fg).blockgraphicobject.Type
                                                newPoly1.Name = blockObject(fg).blockgraphicobject.Name
                                                newPoly1.Type = blockObject(fg).blockgraphicobject.Type
                                                newPoly.endY = -1000
                                                newPoly1.endY = -500
                                                DesignSurface1.drawingObjects.Add(newPoly)
                                                DesignSurface1.drawingObjects.Add(newPoly1)

                                            End If

                                        End If
                                    End If
                                Next fg
                                ' The Graphics from the final pass is disposed once the block pass
                                ' ends.
                                d1.Dispose()
                            Else
                                ' A box selection already exists: its overlays come off the
                                ' surface, are moved to their items' current positions and are
                                ' appended again, as in Case 9.
                                For fg = 0 To mselectobject2.Count - 1
                                    If DesignSurface1.drawingObjects.Contains(mselectobject2(fg)) Then
                                        DesignSurface1.DeleteObject(mselectobject2(fg))
                                        DesignSurface1.Invalidate()
                                    End If
                                Next
                                For fg = 0 To mselectobject3.Count - 1
                                    If DesignSurface1.drawingObjects.Contains(mselectobject3(fg)) Then
                                        DesignSurface1.DeleteObject(mselectobject3(fg))
                                        DesignSurface1.Invalidate()
                                    End If
                                Next
                                ' fg indexes mselectobject2 and mselectobject3 together, relying
                                ' on the pairing made when the selection was built.
                                For fg = 0 To mselectobject2.Count - 1
                                    If mselectobject2(fg).Type = "CRAC" Then
                                        For j = 0 To crack_count - 1

                                            If crackObject(j).flag = True Then
                                                ' Only units without a duct are matched, the same
                                                ' rule that was used when the box selection was
                                                ' built.
                                                If crackObject(j).Ductflag = 0 Then
                                                    ' The first flagged unit without a duct whose Name
                                                    ' matches supplies the position.
                                                    If crackObject(j).crackGraphicObject.Name = mselectobject2(fg).Name Then
                                                        mselectobject2(fg).X = crackObject(j).crackGraphicObject.X
                                                        mselectobject2(fg).Y = crackObject(j).crackGraphicObject.Y
                                                        mselectobject3(fg).X = crackObject(j).crackGraphicObject.X
                                                        mselectobject3(fg).Y = crackObject(j).crackGraphicObject.Y
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        Next j
                                    End If
                                    If mselectobject2(fg).Type = "RACK" Then

                                        For j = 0 To rack_count - 1

                                            If rackObject(j).flag = True Then
                                                If rackObject(j).rackGraphicobject.Name = mselectobject2(fg).Name Then
                                                    mselectobject2(fg).X = rackObject(j).rackGraphicobject.X
                                                    mselectobject2(fg).Y = rackObject(j).rackGraphicobject.Y
                                                    mselectobject3(fg).X = rackObject(j).rackGraphicobject.X
                                                    mselectobject3(fg).Y = rackObject(j).rackGraphicobject.Y
                                                    Exit For
                                                End If
                                            End If
                                        Next j
                                    End If

                                    If mselectobject2(fg).Type = "TILE" Then
                                        For j = 0 To tile_count - 1

                                            If tileobject(j).flag = True Then


                                                If tileobject(j).tileGraphicobject.Name = mselectobject2(fg).Name Then
                                                    mselectobject2(fg).X = tileobject(j).tileGraphicobject.X
                                                    mselectobject2(fg).Y = tileobject(j).tileGraphicobject.Y
                                                    mselectobject3(fg).X = tileobject(j).tileGraphicobject.X
                                                    mselectobject3(fg).Y = tileobject(j).tileGraphicobject.Y
                                                    Exit For
                                                End If

                                            End If
                                        Next j
                                    End If
                                    If mselectobject2(fg).Type = "CABLE" Then
                                        For j = 0 To cable_count - 1
                                            If cableObject(j).flag = True Then

                                                If cableObject(j).cablegraphicobject.Name = mselectobject2(fg).Name Then
                                                    mselectobject2(fg).X = cableObject(j).cablegraphicobject.X
                                                    mselectobject2(fg).Y = cableObject(j).cablegraphicobject.Y
                                                    mselectobject3(fg).X = cableObject(j).cablegraphicobject.X
                                                    mselectobject3(fg).Y = cableObject(j).cablegraphicobject.Y
                                                    Exit For
                                                End If

                                            End If
                                        Next j
                                    End If
                                    If mselectobject2(fg).Type = "GRILL" Then
                                        For j = 0 To gril_count - 1
                                            If grilobject(j).flag = True Then


                                                If grilobject(j).grilGraphicobject.Name = mselectobject2(fg).Name Then
                                                    mselectobject2(fg).X = grilobject(j).grilGraphicobject.X
                                                    mselectobject2(fg).Y = grilobject(j).grilGraphicobject.Y
                                                    mselectobject3(fg).X = grilobject(j).grilGraphicobject.X
                                                    mselectobject3(fg).Y = grilobject(j).grilGraphicobject.Y
                                                    Exit For
                                                End If

                                            End If
                                        Next j
                                    End If
                                    If mselectobject2(fg).Type = "supcool" Then
                                        For j = 0 To SupCool_count - 1
                                            If SupCoolobject(j).flag = True Then

                                                If SupCoolobject(j).SupCoolGraphicobject.Name = mselectobject2(fg).Name Then
                                                    mselectobject2(fg).X = SupCoolobject(j).SupCoolGraphicobject.X
                                                    mselectobject2(fg).Y = SupCoolobject(j).SupCoolGraphicobject.Y
                                                    mselectobject3(fg).X = SupCoolobject(j).SupCoolGraphicobject.X
                                                    mselectobject3(fg).Y = SupCoolobject(j).SupCoolGraphicobject.Y
                                                    Exit For
                                                End If

                                            End If
                                        Next j
                                    End If
                                    If mselectobject2(fg).Type = "BAFFLE" Then
                                        For j = 0 To arlBaffleObject.Count - 1
                                            If arlBaffleObject.Item(j).flag Then


                                                If arlBaffleObject.Item(j).baffleGraphicObject.Name = mselectobject2(fg).Name Then
                                                    mselectobject2(fg).X = arlBaffleObject.Item(j).baffleGraphicObject.X
                                                    mselectobject2(fg).Y = arlBaffleObject.Item(j).baffleGraphicObject.Y
                                                    mselectobject3(fg).X = arlBaffleObject.Item(j).baffleGraphicObject.X
                                                    mselectobject3(fg).Y = arlBaffleObject.Item(j).baffleGraphicObject.Y
                                                    Exit For
                                                End If

                                            End If
                                        Next j
                                    End If
                                    ' A polygon block has its overlay points rewritten one by one,
                                    ' and any other block moves its overlays by X and Y.
                                    If mselectobject2(fg).Type = "BLOCK" Then
                                        For j = 0 To block_count - 1
                                            If blockObject(j).flag = True Then

                                                If blockObject(j).blockgraphicobject.Name = mselectobject2(fg).Name Then
                                                    If blockObject(j).blockgraphicobject.polygon = False Then
                                                        mselectobject2(fg).X = blockObject(j).blockgraphicobject.X
                                                        mselectobject2(fg).Y = blockObject(j).blockgraphicobject.Y
                                                        mselectobject3(fg).X = blockObject(j).blockgraphicobject.X
                                                        mselectobject3(fg).Y = blockObject(j).blockgraphicobject.Y
                                                    Else
                                                        For i = 0 To blockObject(j).blockgraphicobject.pts.Length - 1
                                                            mselectobject2(fg).pts(i).X = blockObject(j).blockgraphicobject.pts(i).X
                                                            mselectobject2(fg).pts(i).Y = blockObject(j).blockgraphicobject.pts(i).Y
                                                            mselectobject3(fg).pts(i).X = blockObject(j).blockgraphicobject.pts(i).X
                                                            mselectobject3(fg).pts(i).Y = blockObject(j).blockgraphicobject.pts(i).Y
                                                        Next
                                                    End If
                                                    Exit For
                                                End If

                                            End If
                                        Next j
                                    End If
                                    ' Each outline is appended right after its sync.
                                    DesignSurface1.drawingObjects.Add(mselectobject2(fg))
                                Next fg
                                ' Fills are appended after all outlines, which gives the same
                                ' order as in Case 9.
                                For fg = 0 To mselectobject3.Count - 1
                                    DesignSurface1.drawingObjects.Add(mselectobject3(fg))
                                Next fg
                                DesignSurface1.Invalidate()
                            End If
                        End If
                    Case 7 ' selectedobject is grill
                        If Not DesignSurface1.SelectedObject Is Nothing And stype = "GRILL" Then
                            editPanel.Visible = True
                            editGrilTabcontrol.BringToFront()
                            ' SaveTheScratch runs after the grill tab is brought forward and
                            ' before the tab visibilities are set.
                            SaveTheScratch()
                            editobjTypeInput.SelectedItem = "GRILL"
                            editRoomTabControl.Visible = False
                            editCrackTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editGrilTabcontrol.Visible = True
                            editSupCoolTabControl.Visible = False
                            editGrilUpdate()

                            ' Grills follow the cable-cutout pattern: one tab, start position in
                            ' raw drawing coordinates, and a tooltip on a right press.
                            last_x1 = DesignSurface1.SelectedObject.X
                            last_y1 = DesignSurface1.SelectedObject.Y
                            If MouseButtons = Windows.Forms.MouseButtons.Right Then
                                If Not DesignSurface1.SelectedObject Is Nothing Then
                                    Call showToolTipForgril()
                                End If
                            End If
                        End If
                End Select

        Else
                ' Pan or window zoom: nothing is selected. The scroll position (negative once
                ' scrolled) and the screen mouse position are recorded as the starting point.
                DesignSurface1.SelectedObject = Nothing
                ' The edit panel is hidden for the whole pan or zoom gesture.
                editPanel.Visible = False
                scr_x = DesignSurface1.AutoScrollPosition.X
                scr_y = DesignSurface1.AutoScrollPosition.Y
                ' mouse_x and mouse_y are screen pixels from Control.MousePosition, like the pan
                ' anchor at the top.
                mouse_x = MousePosition.X
                mouse_y = MousePosition.Y

        End If
        ' Final bookkeeping for whatever is still selected. In Cases 2, 3 and 8 this is the stored
        ' graphic that the case put in place of the hit object. last_obj is kept for any item
        ' except the room.
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If Not DesignSurface1.SelectedObject.Type = "ROOM" Then
                ' last_obj refers to the selected object itself.
                last_obj = DesignSurface1.SelectedObject
            End If
            ' This fix-up applies only when the blockObject(Block_id) entry is a polygon and
            ' irregularPoly is checked on the panel.
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                If blockObject(Block_id).type = [CType].poly Then
                    If irregularPoly.Checked = True Then
                        ' An irregular polygon block whose graphic is still at (0, 0) is placed at
                        ' the origin (Origin_x, Origin_y).
                        If DesignSurface1.SelectedObject.X = 0 And DesignSurface1.SelectedObject.Y = 0 Then
                            DesignSurface1.SelectedObject.X = Origin_x
                            DesignSurface1.SelectedObject.Y = Origin_y
                        End If
                    End If
                End If
            End If
            ' old_cX and old_cZ give the start position in model units from the origin, as in Case
            ' 1. Example: X 240, Origin_x 40 and convertGraphLength 20 give 10.
            old_cX = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
            old_cZ = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
        End If
Catch ex As Exception

End Try
    End Sub

End Class
