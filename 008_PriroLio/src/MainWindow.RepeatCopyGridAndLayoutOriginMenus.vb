' Event handlers on the main form for repeating the last copy, toggling column and row label
' objects, window zoom, jumping to a grid column and row, choosing the room's grid layout from
' menus, and exporting the model through airpakMod_Click. The repeat-copy handler keeps oldCopy,
' newCopy and the oldcopy_x/oldcopy_z pair between clicks, so each click measures its offset from
' the object copied on the previous click. plot_mode decides whether DesignSurface1 with the
' unsuffixed label lists is used, or DesignSurface2 with the lists ending in 1. The five layout
' handlers each force the room object to be selected and set gridLayout.SelectedIndex. The checked
' menu items MenuItem27 to MenuItem31 delegate to those handlers and keep a single check mark
' among themselves.
Imports PriroLio.GraphicObjects
Imports PriroLio.GraphicObjects.GraphicObject
Imports System.Windows.Forms
Imports System.IO
Imports System.Collections
Imports System.Object
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Color
Imports System.Drawing.BufferedGraphics
Imports System.Drawing.BufferedGraphicsContext
Imports System.String
Imports System.Convert
Imports System.Windows.Forms.CheckedListBox
Imports System.Windows.Forms.CheckedListBox.CheckedItemCollection
Imports Microsoft.Win32


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True only while expApk_Click runs its export calls; it is set before the first
    ''' airpakMod_Click and cleared after the last.
    ''' </summary>
    Private view_mode As Boolean

    ''' <summary>
    ''' Position of the selection rectangle before the previous SELECT or SELECT2 repeat; NewD_Click
    ''' measures the next offset for those types from here instead of from oldCopy.
    ''' </summary>
    Private oldcopy_x As Double
    Private oldcopy_z As Double

    ''' <summary>
    ''' Used as the column and row counts when gotoColRow_Click fills its lists: N_c column letters
    ''' and N_R row numbers.
    ''' </summary>
    Private N_c As Integer
    Private N_R As Integer
    ''' <summary>
    ''' Flags recording the last show/hide choice; showRow is also cleared by the column hide
    ''' handler and set by the column show handler in plan mode.
    ''' </summary>
    Private showcolumn As Boolean
    Private showRow As Boolean
    ''' <summary>
    ''' Row and column label objects for DesignSurface1; the lists ending in 1 hold the ones for
    ''' DesignSurface2, used when plot_mode is True.
    ''' </summary>
    Private arlColObject As ArrayList
    Private arlRowObject As ArrayList
    Private arlColObject1 As ArrayList
    Private arlRowObject1 As ArrayList
    ''' <summary>
    ''' Number of entries the show/hide loops read from each list. The loops use these counts and
    ''' not the lists' Count, so each count must not exceed its list's size or ArrayList.Item
    ''' throws.
    ''' </summary>
    Private rowObjectCount As Integer, colObjectCount As Integer
    Private rowObjectCount1 As Integer, colObjectCount1 As Integer

    ''' <summary>
    ''' Repeats the last copy: the offset between the selected object and the previously copied one
    ''' becomes the displacement for copying the selection again, so clicking after copying A to B
    ''' creates C at the same step from B.
    ''' </summary>
    Private Sub NewD_Click(sender As Object, e As System.EventArgs) Handles NewD.Click
        Dim cdx As Double
        Dim cdz As Double

        ' With nothing selected there is nothing to copy, and the intersect flags are left
        ' untouched on this exit.
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub


        ' The three intersect flags are saved and cleared so the copy routines run with them off,
        ' then restored at the end; the restore runs only if the copy returns normally.
        Dim create_intersect_status As Boolean
        Dim copy_intersect_status As Boolean
        Dim move_intersect_status As Boolean
        create_intersect_status = create_intersect
        copy_intersect_status = copy_intersect
        move_intersect_status = move_intersect

        create_intersect = False
        copy_intersect = False
        move_intersect = False

        SaveTheScratch()


        newCopy = DesignSurface1.SelectedObject

        ' On the first repeat (oldCopy still Nothing) a fixed offset of 0.5 in both directions is
        ' used.
        If oldCopy Is Nothing Then
            cdx = 0.5
            cdz = 0.5

        Else

            ' The reference point is X/Y for plain objects and the first vertex pts(0) for
            ' polygons; the four cases cover every combination of the two flags. In each, the raw
            ' difference is divided by convertGraphLength, snapped, reduced by sdx or sdz in the
            ' same units, and rounded to two decimals. E.g. X values 350 and 200 with
            ' convertGraphLength 100 give a raw 1.5 before snapping.
            If newCopy.polygon = False And oldCopy.polygon = False Then
                cdx = (newCopy.X - oldCopy.X) / convertGraphLength
                cdx = snapToGrid(cdx, 0)
                cdx = cdx - sdx / convertGraphLength
                cdx = Round(cdx, 2)
                cdz = (newCopy.Y - oldCopy.Y) / convertGraphLength
                cdz = snapToGrid(cdz, 2)
                cdz = cdz - sdz / convertGraphLength
                cdz = Round(cdz, 2)
            End If
            If newCopy.polygon = False And oldCopy.polygon = True Then
                cdx = (newCopy.X - oldCopy.pts(0).X) / convertGraphLength
                cdx = snapToGrid(cdx, 0)
                cdx = cdx - sdx / convertGraphLength
                cdx = Round(cdx, 2)
                cdz = (newCopy.Y - oldCopy.pts(0).Y) / convertGraphLength
                cdz = snapToGrid(cdz, 2)
                cdz = cdz - sdz / convertGraphLength
                cdz = Round(cdz, 2)
            End If
            If newCopy.polygon = True And oldCopy.polygon = False Then
                cdx = (newCopy.pts(0).X - oldCopy.X) / convertGraphLength
                cdx = snapToGrid(cdx, 0)
                cdx = cdx - sdx / convertGraphLength
                cdx = Round(cdx, 2)
                cdz = (newCopy.pts(0).Y - oldCopy.Y) / convertGraphLength
                cdz = snapToGrid(cdz, 2)
                cdz = cdz - sdz / convertGraphLength
                cdz = Round(cdz, 2)
            End If
            If newCopy.polygon = True And oldCopy.polygon = True Then
                cdx = (newCopy.pts(0).X - oldCopy.pts(0).X) / convertGraphLength
                cdx = snapToGrid(cdx, 0)
                cdx = cdx - sdx / convertGraphLength
                cdx = Round(cdx, 2)
                cdz = (newCopy.pts(0).Y - oldCopy.pts(0).Y) / convertGraphLength
                cdz = snapToGrid(cdz, 2)
                cdz = cdz - sdz / convertGraphLength
                cdz = Round(cdz, 2)
            End If
            ' SELECT and SELECT2 are tested after the polygon cases and overwrite their result,
            ' measuring from oldcopy_x/oldcopy_z rather than from oldCopy.
            If DesignSurface1.SelectedObject.Type = "SELECT2" Then
                cdx = (newCopy.X - oldcopy_x) / convertGraphLength
                cdx = snapToGrid(cdx, 0)
                cdx = cdx - sdx / convertGraphLength
                cdx = Round(cdx, 2)
                cdz = (newCopy.Y - oldcopy_z) / convertGraphLength
                cdz = snapToGrid(cdz, 2)
                cdz = cdz - sdz / convertGraphLength
                cdz = Round(cdz, 2)
            End If
            If DesignSurface1.SelectedObject.Type = "SELECT" Then
                cdx = (newCopy.X - oldcopy_x) / convertGraphLength
                cdx = snapToGrid(cdx, 0)
                cdx = cdx - sdx / convertGraphLength
                cdx = Round(cdx, 2)
                cdz = (newCopy.Y - oldcopy_z) / convertGraphLength
                cdz = snapToGrid(cdz, 2)
                cdz = cdz - sdz / convertGraphLength
                cdz = Round(cdz, 2)
            End If

        End If


        ' Each object type goes to its own copy routine with the offset. Afterwards oldCopy
        ' becomes the object just copied from, which is what the next click measures against, and
        ' newCopy is re-read from the selection.
        If Not newCopy Is Nothing Then

            ' Type strings are matched exactly. An unlisted type falls to Case Else, so nothing is
            ' copied and oldCopy stays as it was.
            Select Case newCopy.Type

                Case "CRAC"
                    copyTheCRAC(newCopy, cdx, cdz, 1)
                    oldCopy = newCopy
                    newCopy = DesignSurface1.SelectedObject
                Case "RACK"
                    copyTheRack(newCopy, cdx, cdz, 1)
                    oldCopy = newCopy
                    newCopy = DesignSurface1.SelectedObject
                Case "TILE"
                    copyTheTile(newCopy, cdx, cdz, 1)
                    oldCopy = newCopy
                    newCopy = DesignSurface1.SelectedObject
                Case "supcool"
                    copytheSupCool(newCopy, cdx, cdz, 0, 1)
                    oldCopy = newCopy
                    newCopy = DesignSurface1.SelectedObject
                Case "GRILL"
                    copyTheGrill(newCopy, cdx, cdz, 1)
                    oldCopy = newCopy
                    newCopy = DesignSurface1.SelectedObject
                Case "CABLE"
                    copyTheCable(newCopy, cdx, cdz, 1)
                    oldCopy = newCopy
                    newCopy = DesignSurface1.SelectedObject
                Case "BAFFLE"
                    copyTheBaffle(newCopy, cdx, cdz, 0, 1)
                    oldCopy = newCopy
                    newCopy = DesignSurface1.SelectedObject
                Case "BLOCK"
                    copyTheBlock(newCopy, cdx, cdz, 0, 1)
                    oldCopy = newCopy
                    newCopy = DesignSurface1.SelectedObject
                Case "SELECT2"
                    ' This position is captured before copyTheSelectWithOutlines runs; the next SELECT2
                    ' repeat uses it as its reference in place of oldCopy.
                    oldcopy_x = newCopy.X
                    oldcopy_z = newCopy.Y
                    copyTheSelectWithOutlines(newCopy, cdx, cdz)
                    oldCopy = newCopy
                    newCopy = DesignSurface1.SelectedObject
                    ' When SelectCopy holds a SELECT2, cselectrect and the c lists are made to
                    ' mirror the current m lists after the copy. The lists are cleared first so
                    ' they end with exactly the same items in the same order. Both branches do
                    ' this whether or not the surface still has a selection.
                    If Not SelectCopy Is Nothing Then
                        If (SelectCopy.Type = "SELECT2") Then
                            Dim i1 As Integer
                            If Not DesignSurface1.SelectedObject Is Nothing Then

                                cselectrect = mselectrect
                                cselectobject2.Clear()
                                cselectobject3.Clear()
                                cselectedobject.Clear()
                                For i1 = 0 To mselectedobject.Count - 1
                                    cselectedobject.Add(mselectedobject.Item(i1))
                                Next

                                For i1 = 0 To mselectobject2.Count - 1
                                    cselectobject2.Add(mselectobject2.Item(i1))
                                Next

                                For i1 = 0 To mselectobject3.Count - 1
                                    cselectobject3.Add(mselectobject3.Item(i1))
                                Next
                            Else

                                cselectrect = mselectrect
                                cselectobject2.Clear()
                                cselectobject3.Clear()
                                cselectedobject.Clear()
                                For i1 = 0 To mselectedobject.Count - 1
                                    cselectedobject.Add(mselectedobject.Item(i1))
                                Next

                                For i1 = 0 To mselectobject2.Count - 1
                                    cselectobject2.Add(mselectobject2.Item(i1))
                                Next

                                For i1 = 0 To mselectobject3.Count - 1
                                    cselectobject3.Add(mselectobject3.Item(i1))
                                Next
                            End If
                        End If
                    End If
                    ' An empty selection removes the rectangle and clears mselectrect. Otherwise
                    ' the rectangle is removed and re-added, so it sits at the end of
                    ' drawingObjects, and is selected again.
                    If mselectedobject.Count = 0 Then
                        DesignSurface1.DeleteObject(mselectrect)
                        mselectrect = Nothing
                    Else
                        DesignSurface1.DeleteObject(mselectrect)
                        DesignSurface1.drawingObjects.Add(mselectrect)
                        DesignSurface1.SelectedObject = mselectrect
                    End If

                ' Same flow as SELECT2, using selectRect and the
                ' selectedObject/selectobject2/selectobject3 lists. Here the rectangle is also
                ' moved to the end of drawingObjects and selected right after the copy, before
                ' SelectCopy is checked.
                Case "SELECT"

                    oldcopy_x = newCopy.X
                    oldcopy_z = newCopy.Y
                    copyTheSelect(newCopy, cdx, cdz)
                    oldCopy = newCopy
                    newCopy = DesignSurface1.SelectedObject
                    DesignSurface1.DeleteObject(selectRect)
                    DesignSurface1.drawingObjects.Add(selectRect)
                    DesignSurface1.SelectedObject = selectRect

                    If Not SelectCopy Is Nothing Then
                        If (SelectCopy.Type = "SELECT") Then
                            Dim i As Integer
                            If Not DesignSurface1.SelectedObject Is Nothing Then

                                cselectrect = selectRect
                                cselectobject2.Clear()
                                cselectobject3.Clear()
                                cselectedobject.Clear()
                                For i = 0 To selectedObject.Count - 1
                                    cselectedobject.Add(selectedObject.Item(i))
                                Next

                                For i = 0 To selectobject2.Count - 1
                                    cselectobject2.Add(selectobject2.Item(i))
                                Next

                                For i = 0 To selectobject3.Count - 1
                                    cselectobject3.Add(selectobject3.Item(i))
                                Next
                            Else

                                cselectrect = selectRect
                                cselectobject2.Clear()
                                cselectobject3.Clear()
                                cselectedobject.Clear()
                                For i = 0 To selectedObject.Count - 1
                                    cselectedobject.Add(selectedObject.Item(i))
                                Next

                                For i = 0 To selectobject2.Count - 1
                                    cselectobject2.Add(selectobject2.Item(i))
                                Next

                                For i = 0 To selectobject3.Count - 1
                                    cselectobject3.Add(selectobject3.Item(i))
                                Next
                            End If
                        End If
                    End If

                    ' If the copy left selectedObject empty, the rectangle is dropped and
                    ' selectRect is set to Nothing.
                    If selectedObject.Count = 0 Then
                        DesignSurface1.DeleteObject(selectRect)
                        selectRect = Nothing
                    Else
                        DesignSurface1.DeleteObject(selectRect)
                        DesignSurface1.drawingObjects.Add(selectRect)
                        DesignSurface1.SelectedObject = selectRect
                    End If

                Case Else
            End Select


        End If


        create_intersect = create_intersect_status
        copy_intersect = copy_intersect_status
        move_intersect = move_intersect_status


    End Sub

    ''' <summary>
    ''' Shows column and row labels. In plan mode both arlRowObject and arlColObject go onto
    ''' DesignSurface1 and showRow is set as well. In plot mode the lists ending in 1 go onto
    ''' DesignSurface2 and showRow is left as it is.
    ''' </summary>
    Private Sub showColumn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showColumn1.Click
        Dim colObject As GraphicObjects.GraphicObject
        Dim rowObject As GraphicObjects.GraphicObject
        Dim colObject1 As GraphicObjects.GraphicObject
        Dim rowObject1 As GraphicObjects.GraphicObject

        Dim j As Integer
        If (plot_mode = False) Then
            showColumn1.Checked = True

            hideColumn1.Checked = False
            showcolumn = True

            ' Nothing entries are skipped. No Contains check is made, so each click appends the
            ' objects to drawingObjects again.
            For j = 0 To rowObjectCount - 1
                rowObject = arlRowObject.Item(j)
                If rowObject Is Nothing = False Then
                    DesignSurface1.drawingObjects.Add(rowObject)
                End If
            Next
            showRow = True
            For j = 0 To colObjectCount - 1
                colObject = arlColObject.Item(j)
                If colObject Is Nothing = False Then
                    DesignSurface1.drawingObjects.Add(colObject)
                End If
            Next
            DesignSurface1.Invalidate()
        Else

            showColumn1.Checked = True
            hideColumn1.Checked = False
            showcolumn = True

            For j = 0 To rowObjectCount1 - 1
                rowObject1 = arlRowObject1.Item(j)
                If rowObject1 Is Nothing = False Then
                    DesignSurface2.drawingObjects.Add(rowObject1)
                End If
            Next


            For j = 0 To colObjectCount1 - 1
                colObject1 = arlColObject1.Item(j)
                If colObject1 Is Nothing = False Then
                    DesignSurface2.drawingObjects.Add(colObject1)
                End If
            Next
            DesignSurface2.Invalidate()

        End If
    End Sub

    ''' <summary>
    ''' Removes what showColumn1_Click adds, taking both the row and column label lists off the
    ''' active surface and clearing showcolumn and showRow. Each object is deleted only if
    ''' drawingObjects contains it, so hiding twice, or hiding before showing, removes nothing more.
    ''' No Invalidate call is made here, unlike the show handlers.
    ''' </summary>
    Private Sub hideColumn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hideColumn1.Click
        Dim colObject As GraphicObjects.GraphicObject
        Dim rowObject As GraphicObjects.GraphicObject
        Dim colObject1 As GraphicObjects.GraphicObject
        Dim rowObject1 As GraphicObjects.GraphicObject


        Dim j As Integer
        If (plot_mode = False) Then
            hideColumn1.Checked = True
            showColumn1.Checked = False
            showcolumn = False

            For j = 0 To rowObjectCount - 1
                rowObject = arlRowObject.Item(j)
                If DesignSurface1.drawingObjects.Contains(rowObject) = True Then
                    DesignSurface1.DeleteObject(rowObject)
                End If
            Next
            showRow = False
            For j = 0 To colObjectCount - 1
                colObject = arlColObject.Item(j)
                If DesignSurface1.drawingObjects.Contains(colObject) = True Then
                    DesignSurface1.DeleteObject(colObject)
                End If
            Next
        Else
            hideColumn1.Checked = True
            showColumn1.Checked = False
            showcolumn = False

            For j = 0 To rowObjectCount1 - 1
                rowObject1 = arlRowObject1.Item(j)
                If DesignSurface2.drawingObjects.Contains(rowObject1) = True Then
                    DesignSurface2.DeleteObject(rowObject1)
                End If
            Next
            showRow = False
            For j = 0 To colObjectCount1 - 1
                colObject1 = arlColObject1.Item(j)
                If DesignSurface2.drawingObjects.Contains(colObject1) = True Then
                    DesignSurface2.DeleteObject(colObject1)
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Adds only the arlColObject entries (arlColObject1 in plot mode), the same list that
    ''' showColumn1_Click adds second; the row lists are not touched.
    ''' </summary>
    Private Sub showRow1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showRow1.Click

        Dim colObject As GraphicObjects.GraphicObject
        Dim colObject1 As GraphicObjects.GraphicObject
        Dim j As Integer
        If (plot_mode = False) Then
            showRow1.Checked = True
            hideRow1.Checked = False
            showRow = True
            For j = 0 To colObjectCount - 1
                colObject = arlColObject.Item(j)
                If colObject Is Nothing = False Then
                    DesignSurface1.drawingObjects.Add(colObject)
                End If
            Next
            DesignSurface1.Invalidate()
        Else
            showRow1.Checked = True
            hideRow1.Checked = False
            showRow = True

            For j = 0 To colObjectCount1 - 1
                colObject1 = arlColObject1.Item(j)
                If colObject1 Is Nothing = False Then
                    DesignSurface2.drawingObjects.Add(colObject1)
                End If
            Next
            DesignSurface2.Invalidate()

        End If
    End Sub

    ''' <summary>
    ''' Counterpart of showRow1_Click: deletes the arlColObject (or arlColObject1) entries found on
    ''' the active surface and clears showRow, leaving the row lists in place.
    ''' </summary>
    Private Sub hideRow1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hideRow1.Click
        Dim colObject As GraphicObjects.GraphicObject
        Dim colObject1 As GraphicObjects.GraphicObject
        Dim j As Integer
        If (plot_mode = False) Then
            hideRow1.Checked = True
            showRow1.Checked = False
            showRow = False
            For j = 0 To colObjectCount - 1
                colObject = arlColObject.Item(j)
                If DesignSurface1.drawingObjects.Contains(colObject) = True Then
                    DesignSurface1.DeleteObject(colObject)
                End If
            Next
        Else
            hideRow1.Checked = True
            showRow1.Checked = False
            showRow = False

            For j = 0 To colObjectCount1 - 1
                colObject1 = arlColObject1.Item(j)
                If DesignSurface2.drawingObjects.Contains(colObject1) = True Then
                    DesignSurface2.DeleteObject(colObject1)
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Arms window zoom on the active surface. windowZoom is set and pan is cleared, so the two
    ''' modes are not both on; the cursor changes to PanSE as a cue.
    ''' </summary>
    Private Sub widnowZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles widnowZoom.Click

        windowZoom = True
        pan = False

        If plot_mode = False Then
            DesignSurface1.Cursor = Cursors.PanSE
        Else
            DesignSurface2.Cursor = Cursors.PanSE
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a column letter and row number and moves the view there. Columns are
    ''' labelled by findtheAlphabet for indices 0 to N_c - 1 and rows by 1 to N_R, so both
    ''' selections are used as zero-based indices: choosing row 5 gives rowN 4.
    ''' </summary>
    Private Sub gotoColRow_Click(sender As Object, e As System.EventArgs) Handles gotoColRow.Click


        Dim f3 As New GoToColRowForm
        Dim i As Integer
        Dim value As String
        Dim colLoc As Double
        Dim rowLoc As Double

        f3.colNum.Items.Clear()
        f3.rowNum.Items.Clear()

        For i = 0 To N_c - 1

            value = findtheAlphabet(i)
            f3.colNum.Items.Add(value)
        Next

        For i = 1 To N_R

            value = CStr(i)
            f3.rowNum.Items.Add(value)
        Next
        ' Setting SelectedIndex to 0 on an empty list throws ArgumentOutOfRangeException, so N_c
        ' and N_R must both be at least 1 before this dialog opens.
        f3.colNum.SelectedIndex = 0
        f3.rowNum.SelectedIndex = 0

        ' Cancel leaves colN and rowN unchanged and returns without moving the view.
        If f3.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            colN = f3.colNum.SelectedIndex
            rowN = f3.rowNum.SelectedIndex
        Else
            Exit Sub

        End If
        ' findtheXLoc and findtheZLoc turn the indices into X and Z positions. gotoTheRowCol gets
        ' the extra argument 1 only in plot mode.
        colLoc = findtheXLoc(colN)
        rowLoc = findtheZLoc(rowN)


        If plot_mode = False Then
            Call gotoTheRowCol(colLoc, rowLoc)
        Else
            Call gotoTheRowCol(colLoc, rowLoc, 1)
        End If


    End Sub

    ''' <summary>
    ''' Second menu entry that opens the same go-to dialog.
    ''' </summary>
    Private Sub MenuItem17_Click(sender As Object, e As System.EventArgs) Handles MenuItem17.Click
        gotoColRow_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Runs whenever the layout index changes, whether by the user or by the menu handlers below.
    ''' With no selection the room object is selected first. The room is updated only when the
    ''' selection is ROOM and objRoom.RoomLayout differs from the new index, with roomUpdate called
    ''' before editroomupdate.
    ''' </summary>
    Private Sub gridLayout_SelectedIndexChanged_1(sender As Object, e As System.EventArgs) Handles gridLayout.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then DesignSurface1.SelectedObject = roomGraphicobject
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then
                If Not objRoom.RoomLayout = gridLayout.SelectedIndex Then
                    roomUpdate()
                    editroomupdate()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets layout index 0. Any non-room selection is replaced by roomGraphicobject, so the change
    ''' applies to the room whatever was selected; the Nothing check covers roomGraphicobject itself
    ''' being Nothing.
    ''' </summary>
    Private Sub MenuItem19_Click(sender As Object, e As System.EventArgs) Handles MenuItem19.Click
        If DesignSurface1.SelectedObject Is Nothing Then
            DesignSurface1.SelectedObject = roomGraphicobject
        Else
            If DesignSurface1.SelectedObject.Type <> "ROOM" Then
                DesignSurface1.SelectedObject = roomGraphicobject
            End If

        End If
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then
                ' Assigning SelectedIndex raises gridLayout_SelectedIndexChanged_1 when the index
                ' actually changes, and that handler makes the same comparison first. This check
                ' then calls the updates only if RoomLayout still differs afterwards.
                gridLayout.SelectedIndex = 0
                If Not objRoom.RoomLayout = gridLayout.SelectedIndex Then
                    roomUpdate()
                    editroomupdate()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as MenuItem19_Click, with layout index 1.
    ''' </summary>
    Private Sub MenuItem20_Click(sender As Object, e As System.EventArgs) Handles MenuItem20.Click
        If DesignSurface1.SelectedObject Is Nothing Then
            DesignSurface1.SelectedObject = roomGraphicobject
        Else
            If DesignSurface1.SelectedObject.Type <> "ROOM" Then
                DesignSurface1.SelectedObject = roomGraphicobject
            End If

        End If
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then
                gridLayout.SelectedIndex = 1
                If Not objRoom.RoomLayout = gridLayout.SelectedIndex Then
                    roomUpdate()
                    editroomupdate()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as MenuItem19_Click, with layout index 2.
    ''' </summary>
    Private Sub MenuItem21_Click(sender As Object, e As System.EventArgs) Handles MenuItem21.Click
        If DesignSurface1.SelectedObject Is Nothing Then
            DesignSurface1.SelectedObject = roomGraphicobject
        Else
            If DesignSurface1.SelectedObject.Type <> "ROOM" Then
                DesignSurface1.SelectedObject = roomGraphicobject
            End If

        End If
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then
                gridLayout.SelectedIndex = 2
                If Not objRoom.RoomLayout = gridLayout.SelectedIndex Then
                    roomUpdate()
                    editroomupdate()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as MenuItem19_Click, with layout index 3.
    ''' </summary>
    Private Sub MenuItem22_Click(sender As Object, e As System.EventArgs) Handles MenuItem22.Click
        If DesignSurface1.SelectedObject Is Nothing Then
            DesignSurface1.SelectedObject = roomGraphicobject
        Else
            If DesignSurface1.SelectedObject.Type <> "ROOM" Then
                DesignSurface1.SelectedObject = roomGraphicobject
            End If

        End If
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then
                gridLayout.SelectedIndex = 3
                If Not objRoom.RoomLayout = gridLayout.SelectedIndex Then
                    roomUpdate()
                    editroomupdate()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as MenuItem19_Click, with layout index 4.
    ''' </summary>
    Private Sub MenuItem23_Click(sender As Object, e As System.EventArgs) Handles MenuItem23.Click
        If DesignSurface1.SelectedObject Is Nothing Then
            DesignSurface1.SelectedObject = roomGraphicobject
        Else
            If DesignSurface1.SelectedObject.Type <> "ROOM" Then
                DesignSurface1.SelectedObject = roomGraphicobject
            End If

        End If
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then
                gridLayout.SelectedIndex = 4
                If Not objRoom.RoomLayout = gridLayout.SelectedIndex Then
                    roomUpdate()
                    editroomupdate()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checked layout menu: each of MenuItem27 to MenuItem31 runs one index handler, then checks
    ''' itself and unchecks the other four. The mapping is 27 to index 0, 28 to 3, 29 to 4, 30 to 2
    ''' and 31 to 1. The check marks are set even when the index handler skipped the room update.
    ''' </summary>
    Private Sub MenuItem27_Click(sender As Object, e As System.EventArgs) Handles MenuItem27.Click

        MenuItem19_Click(sender, e)
        MenuItem27.Checked = True

        MenuItem28.Checked = False
        MenuItem29.Checked = False
        MenuItem30.Checked = False
        MenuItem31.Checked = False


    End Sub

    Private Sub MenuItem28_Click(sender As Object, e As System.EventArgs) Handles MenuItem28.Click
        MenuItem22_Click(sender, e)

        MenuItem27.Checked = False
        MenuItem28.Checked = True
        MenuItem29.Checked = False
        MenuItem30.Checked = False
        MenuItem31.Checked = False

    End Sub

    Private Sub MenuItem29_Click(sender As Object, e As System.EventArgs) Handles MenuItem29.Click
        MenuItem23_Click(sender, e)


        MenuItem27.Checked = False
        MenuItem28.Checked = False
        MenuItem29.Checked = True
        MenuItem30.Checked = False
        MenuItem31.Checked = False

    End Sub

    Private Sub MenuItem30_Click(sender As Object, e As System.EventArgs) Handles MenuItem30.Click
        MenuItem21_Click(sender, e)

        MenuItem27.Checked = False
        MenuItem28.Checked = False
        MenuItem29.Checked = False
        MenuItem30.Checked = True
        MenuItem31.Checked = False

    End Sub

    Private Sub MenuItem31_Click(sender As Object, e As System.EventArgs) Handles MenuItem31.Click
        MenuItem20_Click(sender, e)


        MenuItem27.Checked = False
        MenuItem28.Checked = False
        MenuItem29.Checked = False
        MenuItem30.Checked = False
        MenuItem31.Checked = True

    End Sub
    ''' <summary>
    ''' Exports the model through airpakMod_Click into a folder the user picks, running Save As
    ''' first if the model has no file name yet.
    ''' </summary>
    Private Sub expApk_Click(sender As Object, e As EventArgs) Handles expApk.Click

        Dim newDir As String
        Dim i As Integer
        Dim tempPSC As Integer

        ' If Save As is cancelled, fname stays empty and the whole export is skipped.
        If fname = "" Then
            Call saveAsMenu_Click(sender, e)
        End If
        If fname <> "" Then

            ' Reset clears the dialog's earlier settings before the default name is set.
            SaveFileDialog1.Reset()
            SaveFileDialog1.FileName = "Model"
            If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                ' The dialog returns a full path, so the directory is everything before the last
                ' backslash. E.g. choosing "D:\sims\Model" gives newDir "D:\sims" and airPakName
                ' "D:\sims\"; the full file name is kept only in f3name.
                ' Mono's dialog separates the folders with "/"; MONO_IOMAP reads the backslashes.
                Dim chosen As String = SaveFileDialog1.FileName.Replace("/", "\")
                newDir = chosen.Substring(0, chosen.LastIndexOf("\"))

                ' CreateDirectory does nothing if the folder already exists. The Substring above
                ' relies on the path holding at least one backslash; without one, LastIndexOf
                ' returns -1 and Substring throws.
                IO.Directory.CreateDirectory(newDir)
                f3name = chosen 'only use for app into airpak menu
                airPakName = newDir & "\"
                view_mode = True
                ' With ParaSimFlag = 1 and ArrAllParaSim not Nothing, one export runs per entry
                ' with ParaSimCount 1 to Count, then one more with 0. E.g. three entries give
                ' counts 1, 2, 3 and 0, and the export below adds another run with 0.
                If (ParaSimFlag = 1) Then
                    If ArrAllParaSim Is Nothing = False Then
                        For i = 0 To ArrAllParaSim.Count() - 1
                            ParaSimCount = i + 1
                            Call airpakMod_Click(sender, e)
                        Next
                        ParaSimCount = 0
                        Call airpakMod_Click(sender, e)
                    End If
                End If
                ' The final export runs with ParaSimCount 0, and the earlier value is restored
                ' afterwards. tempPSC is read after the parameter loop, so after a parameter run
                ' it restores 0.
                tempPSC = ParaSimCount
                ParaSimCount = 0
                Call airpakMod_Click(sender, e)
                ParaSimCount = tempPSC

                ' view_mode is cleared and the success message shown only if every export call
                ' returns normally.
                view_mode = False
                MsgBox("Export to AirPak is successful.", MsgBoxStyle.Information, "CoolSim")
            Else
            End If

        End If

    End Sub
End Class
