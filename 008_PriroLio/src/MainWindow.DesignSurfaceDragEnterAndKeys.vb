' Handles drag-enter, hover and key input on the design surface of the main window. DragEnter
' accepts a drop as a copy when the data holds one of the model types and the view is not panning.
' KeyDown has two jobs. Plain A draws a dark-red "SELECT" rectangle around everything in
' selectedObject. Delete removes the selected item, or every member of a "SELECT" or "SELECT2"
' group, through the matching delete routine. Deletion first finds each item's record by name,
' loads its editor and stores its index. It may ask to save the model under a new name, then runs
' Save As after the deletion.
Imports com.welvoro.bnb.rsf
Imports Welvoro.Comm.gui
Imports Welvoro.Comm.Graphics
Imports com.welvoro.util.jBind
Imports PriroLio.GraphicObjects
Imports System.ComponentModel
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters
Imports System.Drawing.Drawing2D
Imports Welvoro.Comm.gui.generic
Imports Welvoro.CoolSim
Imports System.Net.Mail


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Members of the current "SELECT" group: the A key frames them, and Delete on that frame
    ''' removes each one.
    ''' </summary>
    Dim selectedObject As GraphicObjectCollection
    ''' <summary>
    ''' The rectangle drawn around selectedObject, with Type "SELECT". A new one replaces any
    ''' earlier one on the surface.
    ''' </summary>
    Dim selectRect As GraphicObject
    Dim SelectCopy As GraphicObject
    ''' <summary>
    ''' The top-left corner of the last bounding box built by the A key. Both values are taken from
    ''' the sorted minimum arrays.
    ''' </summary>
    Dim init_x As Double
    Dim init_z As Double


#End Region
    ''' <summary>
    ''' The m-prefixed collections and rectangle serve the "SELECT2" group the same way the
    ''' unprefixed ones serve "SELECT". The c-prefixed collections are cleared whenever either group
    ''' is deleted.
    ''' </summary>
    Dim mselectedobject As GraphicObjectCollection, mselectrect As GraphicObject, mselectobject2, mselectobject3, cselectedobject, cselectobject2, cselectobject3 As GraphicObjectCollection
    Dim selectobject2, selectobject3 As GraphicObjectCollection
    Dim line_width As Double
    Dim dis_mode1 As Integer
    Dim dis_mode2 As Integer
    ''' <summary>
    ''' While True, the drag-enter, hover and Delete handling all do nothing. The A key still works.
    ''' </summary>
    Dim pan As Boolean

    Dim fname As String

    ''' <summary>
    ''' Each count bounds the lookup loop over its matching record array during group deletion.
    ''' Baffles use arlBaffleObject.Count instead.
    ''' </summary>
    Dim crack_count As Integer
    Dim rack_count As Integer
    Dim tile_count As Integer
    Dim gril_count As Integer
    Dim block_count As Integer
    Dim cable_count As Integer
    Dim SupCool_count As Integer

    ''' <summary>
    ''' A placeholder graphic. Both the cancel path and the delete path remove it from the surface
    ''' and set it to Nothing.
    ''' </summary>
    Dim dummyblock As GraphicObject
    ''' <summary>
    ''' Becomes the surface selection when the user cancels the save-as prompt, so the room editor
    ''' is shown again.
    ''' </summary>
    Public roomGraphicobject As GraphicObject
    ''' <summary>
    ''' Each *_id is set to the array index of the record just found by name, right before its
    ''' delete routine is called.
    ''' </summary>
    Dim Crac_id As Integer
    Dim Block_id As Integer
    Dim Baffle_id As Integer
    Dim Tile_id As Integer
    Dim Cable_id As Integer
    Dim Gril_id As Integer


    ''' <summary>
    ''' Scale factor used to give zero-width or zero-height line objects a visible extent in the
    ''' A-key bounding box.
    ''' </summary>
    Dim convertGraphLength As Double
    ''' <summary>
    ''' Baffle records, indexed like the arrays. Their flag is read through CBool, and records whose
    ''' flag is False are skipped.
    ''' </summary>
    Dim arlBaffleObject As Collections.ArrayList

    ''' <summary>
    ''' Record arrays searched by name when a group is deleted. Only entries whose flag is True can
    ''' match.
    ''' </summary>
    Private blockObject() As block

    Public crackObject() As crack
    Private tileobject() As Tile

    Private cableObject() As Cable
    Private grilobject() As Gril

    ''' <summary>
    ''' Label whose text alignment the hover handler resets to top-left.
    ''' </summary>
    Friend WithEvents showtext As System.Windows.Forms.Label
    Friend WithEvents editRackTabControl As System.Windows.Forms.TabControl

#Region "Drop"

    ''' <summary>
    ''' accepts dragged data contents on the designer main window
    ''' </summary>

    Private Sub designsurface1_dragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DesignSurface1.DragEnter
        ' While panning, no drop is accepted. Otherwise the effect becomes Copy as soon as any one
        ' of the checks below matches. When none match, e.Effect is left as it was.
        If pan = False Then

            If e.Data.GetDataPresent(GetType(RoomVO)) Then
                e.Effect = DragDropEffects.Copy
            End If
            If e.Data.GetDataPresent(GetType(crack)) Then
                e.Effect = DragDropEffects.Copy
            End If
            If e.Data.GetDataPresent(GetType(Cable)) Then
                e.Effect = DragDropEffects.Copy
            End If
            If e.Data.GetDataPresent(GetType(block)) Then
                e.Effect = DragDropEffects.Copy
            End If

            If e.Data.GetDataPresent(GetType(BaffleVO)) Then
                e.Effect = DragDropEffects.Copy
            End If
            If e.Data.GetDataPresent(GetType(Rack)) Then
                e.Effect = DragDropEffects.Copy
            End If
            If e.Data.GetDataPresent(GetType(Tile)) Then
                e.Effect = DragDropEffects.Copy
            End If
            If e.Data.GetDataPresent(GetType(Gril)) Then
                e.Effect = DragDropEffects.Copy
            End If
            If e.Data.GetDataPresent(GetType(SupCool)) Then
                e.Effect = DragDropEffects.Copy
            End If
        End If
    End Sub


    ''' <summary>
    ''' aligns the hover text of the design surface
    ''' </summary>

    Private Sub designsurface1_mousehover(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesignSurface1.MouseHover
        ' The alignment is reset on each hover only while not panning.
        If pan = False Then
            showtext.TextAlign = ContentAlignment.TopLeft
        End If
    End Sub

    ''' <summary>
    ''' keydown
    ''' </summary>

    Private Sub designsurface1_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DesignSurface1.KeyDown

        ' Stays -1 unless the user answers OK to the save-as prompt. In that case it becomes 0,
        ' and Save As runs after the deletion.
        Dim selected As Integer

        ' KeyData carries the modifier keys too, so only a bare A matches; Ctrl+A or Shift+A does
        ' not. This branch runs whether or not pan is set.
        If e.KeyData = Keys.A Then
            Dim SelectFlag1 As Boolean = True
            ' With an empty group nothing is drawn, and any old selectRect is left as it is.
            If selectedObject.Count > 0 Then
                ' One slot per member for each bound. The arrays are Integer, so the Double
                ' coordinates stored below are rounded.
                Dim xmax(selectedObject.Count - 1), xmin(selectedObject.Count - 1), zmax(selectedObject.Count - 1), zmin(selectedObject.Count - 1) As Integer

                Dim regionn As New Region
                For j As Integer = 0 To selectedObject.Count - 1
                    ' For a polygon, copies of its point coordinates are sorted. The first element
                    ' then gives the minimum and the last gives the maximum. Example: X values
                    ' 7.6, 2.2 and 5 become 8, 2 and 5, which sort to 2, 5, 8, giving xmin 2 and
                    ' xmax 8.
                    If selectedObject.Item(j).polygon = True Then
                        Dim graphic As GraphicObject = selectedObject.Item(j)
                        Dim points() As PointF = graphic.pts
                        Dim ptsx(points.Length - 1) As Integer
                        Dim ptsy(points.Length - 1) As Integer
                        For p As Integer = 0 To points.Length - 1
                            ptsx(p) = CInt(points(p).X)
                            ptsy(p) = CInt(points(p).Y)
                        Next
                        Array.Sort(ptsx)
                        Array.Sort(ptsy)
                        xmin(j) = ptsx(0)
                        zmin(j) = ptsy(0)
                        xmax(j) = ptsx(ptsx.Length - 1)
                        zmax(j) = ptsy(ptsy.Length - 1)
                    ElseIf (selectedObject.Item(j).line = True) Then
                        xmin(j) = selectedObject.Item(j).X
                        zmin(j) = selectedObject.Item(j).Y

                        ' A line with zero width or height still gets an extent of a quarter of
                        ' convertGraphLength. Example: with convertGraphLength 40, a vertical line
                        ' at X=10 spans X 10 to 20.
                        If (selectedObject.Item(j).Width = 0) Then
                            xmax(j) = selectedObject.Item(j).X + 0.25 * convertGraphLength
                        Else
                            xmax(j) = selectedObject.Item(j).X + selectedObject.Item(j).Width
                        End If

                        If (selectedObject.Item(j).Height = 0) Then
                            zmax(j) = selectedObject.Item(j).Y + 0.25 * convertGraphLength
                        Else
                            zmax(j) = selectedObject.Item(j).Y + selectedObject.Item(j).Height
                        End If


                    Else
                        ' Other shapes use their X, Y, Width and Height box directly.
                        xmin(j) = selectedObject.Item(j).X
                        zmin(j) = selectedObject.Item(j).Y
                        xmax(j) = selectedObject.Item(j).X + selectedObject.Item(j).Width
                        zmax(j) = selectedObject.Item(j).Y + selectedObject.Item(j).Height
                    End If

                Next

                ' Each array is sorted on its own. After sorting, xmin(0) and zmin(0) are the
                ' overall minimums. Sorting and then reversing xmax and zmax puts the overall
                ' maximums at index 0.
                Array.Sort(xmin)
                Array.Sort(zmin)
                Array.Sort(xmax)
                Array.Sort(zmax)
                Array.Reverse(xmax)
                Array.Reverse(zmax)
                ' Example: box A at (10,20) sized 30x40 and box B at (5,50) sized 10x10 give xmin
                ' 5, zmin 20, xmax 40 and zmax 60. The union rectangle is therefore (5,20) sized
                ' 35x40.
                init_x = xmin(0)
                init_z = zmin(0)
                ' The previous frame is removed before the new one is added, so only one "SELECT"
                ' rectangle stays in drawingObjects.
                If Not (selectRect Is Nothing) AndAlso Me.DesignSurface1.drawingObjects.Contains(selectRect) Then
                    Me.DesignSurface1.DeleteObject(selectRect)
                End If
                selectRect = New RectangleGraphic(xmin(0), zmin(0), xmax(0) - xmin(0), zmax(0) - zmin(0))
                CType(selectRect, ShapeGraphic).LineColor = Color.DarkRed

                selectRect.Rotation = 360%
                ' The frame is drawn at a fifth of the current line width. Example: a line_width
                ' of 5 gives 1.
                CType(selectRect, ShapeGraphic).LineWidth = line_width / 5
                With Me.selectRect
                    ' The "SELECT" type is what the Delete branch checks to treat this frame as
                    ' the whole group (case 9).
                    .Type = "SELECT"
                End With

                Me.DesignSurface1.drawingObjects.Add(selectRect)
                ' Invalidate forces a repaint so the new frame appears at once.
                Me.DesignSurface1.Invalidate()
            End If
        End If

        Dim i As Integer

        ' Delete acts only when not panning and when the surface has a selected object.
        If pan = False Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                If e.KeyData = Keys.Delete Then

                    ' SaveTheScratch runs before any removal, grid removal included, and before
                    ' the save-as prompt.
                    SaveTheScratch()

                    Dim tempGraphicObject As GraphicObject
                    ' The selection is kept here and restored after the prompt block, so the type
                    ' tests below work on the object the user pressed Delete on.
                    tempGraphicObject = DesignSurface1.SelectedObject
                    selected = -1

                    ' Grid objects are removed at once, ahead of the prompt, and nothing further
                    ' runs for them.
                    If DesignSurface1.SelectedObject.Type = "GRID" Or DesignSurface1.SelectedObject.Type = "BGRID" Then
                        DesignSurface1.DeleteObject(DesignSurface1.SelectedObject)
                        Exit Sub
                    End If

                    If Not (DesignSurface1.SelectedObject Is Nothing) Then
                        ' The prompt appears only when ModeModule.dis_mode1 is 0 and dis_mode2 is
                        ' not 0. In every other state, deletion goes ahead without asking.
                        If ModeModule.dis_mode1 = 0 Then
                            If ModeModule.dis_mode2 <> 0 Then
                                Dim messagebox3 As Integer
                                messagebox3 = MsgBox("The model will be modified, do you want to save it as a new model?", MsgBoxStyle.OkCancel, "CoolSim")
                                ' OK only marks selected as 0. The deletion still goes ahead, and
                                ' the Save As step runs afterwards.
                                If messagebox3 = MsgBoxResult.Ok Then
                                    selected = 0
                                Else
                                    ' Cancel aborts the deletion. The room is reselected with only
                                    ' its edit tab showing and refreshed, dis_mode2 becomes 1, and
                                    ' the placeholder block is removed before leaving.
                                    DesignSurface1.SelectedObject = roomGraphicobject
                                    editCrackTabControl.Visible = False
                                    editblockTabControl.Visible = False
                                    editbaffleTabControl.Visible = False
                                    editTileTabControl.Visible = False
                                    editRackTabControl.Visible = False
                                    editCableTabcontrol.Visible = False
                                    editRoomTabControl.Visible = True
                                    editroomupdate()
                                    ModeModule.dis_mode2 = 1
                                    If Not (dummyblock Is Nothing) Then
                                        DesignSurface1.DeleteObject(dummyblock)
                                        dummyblock = Nothing
                                    End If
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If


                    DesignSurface1.SelectedObject = tempGraphicObject


                    Dim selected1 As Integer

                    ' The placeholder block is removed before any deletion runs.
                    If Not (dummyblock Is Nothing) Then
                        DesignSurface1.DeleteObject(dummyblock)
                        dummyblock = Nothing
                    End If


                    ' Each type string maps to a code for the Select Case below. "RACK"/"RACKS"
                    ' and "TILE"/"TILES" share a code, and "supcool" is matched in lower case as
                    ' written. If no test matches, selected1 keeps its default of 0.
                    If DesignSurface1.SelectedObject.Type = "CRAC" Then
                        selected1 = 1
                    End If
                    If DesignSurface1.SelectedObject.Type = "RACK" Or DesignSurface1.SelectedObject.Type = "RACKS" Then
                        selected1 = 2
                    End If
                    If DesignSurface1.SelectedObject.Type = "TILE" Or DesignSurface1.SelectedObject.Type = "TILES" Then
                        selected1 = 3
                    End If
                    If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                        selected1 = 4
                    End If
                    If DesignSurface1.SelectedObject.Type = "BAFFLE" Then
                        selected1 = 5
                    End If
                    If DesignSurface1.SelectedObject.Type = "CABLE" Then
                        selected1 = 6
                    End If
                    If DesignSurface1.SelectedObject.Type = "GRILL" Then
                        selected1 = 7
                    End If
                    If DesignSurface1.SelectedObject.Type = "supcool" Then
                        selected1 = 8
                    End If


                    ' "SELECT" is the A-key or group frame, and "SELECT2" is the m-prefixed group
                    ' frame. Either one deletes its whole group rather than a single item.
                    If DesignSurface1.SelectedObject.Type = "SELECT" Then
                        selected1 = 9
                    End If

                    If DesignSurface1.SelectedObject.Type = "SELECT2" Then
                        selected1 = 10
                    End If

                    Select Case selected1
                        ' Code 0 is reached by every type not listed above, the room included. It
                        ' only shows the message and removes nothing.
                        Case 0
                            MsgBox(" Deletion of Room is not allowed", MsgBoxStyle.Information)
                        Case 1
                            ' The single-item delete routines act on the current SelectedObject,
                            ' which at this point is the object the user pressed Delete on.
                            deletetheCRAC()
                        Case 2
                            deletetheRack()
                        Case 8
                            deletetheSupcool()
                        Case 3
                            deletetheTile()
                        Case 6
                            deletethecable()
                        Case 7
                            deletetheGril()
                        Case 4
                            deletetheBlock()
                        Case 5
                            deletetheBaffle()

                        Case 9

                            ' The selection is cleared first. Then, for each group member, the
                            ' delete routine for its type is called after the member's own graphic
                            ' is made current.
                            DesignSurface1.SelectedObject = Nothing

                            For i = 0 To selectedObject.Count - 1
                                Select Case selectedObject(i).Type
                                    Case "CRAC"

                                        ' The member's record is found by name among the live
                                        ' (flag True) entries. Its graphic becomes SelectedObject,
                                        ' the edit...Update call loads its editor, and Crac_id
                                        ' records its index. deletetheCRAC then acts on that
                                        ' state.
                                        For j As Integer = 0 To crack_count - 1
                                            If crackObject(j).flag Then
                                                If selectedObject(i).Name = crackObject(j).name Then
                                                    DesignSurface1.SelectedObject = crackObject(j).crackGraphicObject
                                                    editCrackUpdate()
                                                    Crac_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheCRAC()

                                    ' Same lookup-then-delete sequence as for CRAC, using the rack
                                    ' records and Rack_id.
                                    Case "RACK"

                                        For j As Integer = 0 To rack_count - 1
                                            If rackObject(j).flag Then
                                                If selectedObject(i).Name = rackObject(j).name Then
                                                    DesignSurface1.SelectedObject = rackObject(j).rackGraphicobject
                                                    editrackUpdate()
                                                    Rack_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheRack()

                                    ' Same sequence over the tile records, setting Tile_id.
                                    Case "TILE"

                                        For j As Integer = 0 To tile_count - 1
                                            If tileobject(j).flag Then
                                                If selectedObject(i).Name = tileobject(j).name Then
                                                    DesignSurface1.SelectedObject = tileobject(j).tileGraphicobject
                                                    editTileUpdate()
                                                    Tile_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheTile()
                                    ' Same sequence over SupCoolobject, bounded by SupCool_count
                                    ' and setting SupCool_id.
                                    Case "supcool"
                                        For j As Integer = 0 To SupCool_count - 1
                                            If SupCoolobject(j).flag = True Then
                                                If selectedObject(i).Name = SupCoolobject(j).name Then
                                                    DesignSurface1.SelectedObject = SupCoolobject(j).SupCoolGraphicobject
                                                    editSupCoolUpdate()
                                                    SupCool_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheSupcool()

                                    ' Same sequence over the grill records, setting Gril_id.
                                    Case "GRILL"

                                        For j As Integer = 0 To gril_count - 1
                                            If grilobject(j).flag Then
                                                If selectedObject(i).Name = grilobject(j).name Then
                                                    DesignSurface1.SelectedObject = grilobject(j).grilGraphicobject
                                                    editGrilUpdate()
                                                    Gril_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheGril()

                                    ' Same sequence over the cable records, setting Cable_id.
                                    Case "CABLE"

                                        For j As Integer = 0 To cable_count - 1
                                            If cableObject(j).flag Then
                                                If selectedObject(i).Name = cableObject(j).name Then
                                                    DesignSurface1.SelectedObject = cableObject(j).cablegraphicobject
                                                    editcableUpdate()
                                                    Cable_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletethecable()

                                    ' Same sequence, but the loop runs over arlBaffleObject.Count
                                    ' and its flag is converted with CBool.
                                    Case "BAFFLE"

                                        For j As Integer = 0 To arlBaffleObject.Count - 1
                                            If CBool(arlBaffleObject(j).flag) Then
                                                If selectedObject(i).Name = arlBaffleObject(j).name Then
                                                    DesignSurface1.SelectedObject = arlBaffleObject(j).baffleGraphicObject
                                                    editBaffleupdate()
                                                    Baffle_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next

                                        deletetheBaffle()

                                    ' Same sequence over the block records, setting Block_id.
                                    Case "BLOCK"

                                        For j As Integer = 0 To block_count - 1
                                            If blockObject(j).flag Then
                                                If selectedObject(i).Name = blockObject(j).name Then
                                                    DesignSurface1.SelectedObject = blockObject(j).blockgraphicobject
                                                    editblockupdate()
                                                    Block_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheBlock()
                                End Select


                            Next

                            ' After all members are deleted, the group is emptied and its frame is
                            ' removed from the surface and released.
                            selectedObject.Clear()
                            Me.DesignSurface1.DeleteObject(selectRect)
                            Me.selectRect = Nothing

                            ' Graphics held in selectobject2 and selectobject3 are taken off the
                            ' surface only if they are still in drawingObjects. The collections
                            ' are then cleared.
                            For i = 0 To selectobject2.Count - 1
                                If Me.DesignSurface1.drawingObjects.Contains(selectobject2.Item(i)) Then
                                    Me.DesignSurface1.DeleteObject(selectobject2.Item(i))
                                    Me.DesignSurface1.Invalidate()
                                End If
                            Next
                            selectobject2.Clear()

                            For i = 0 To selectobject3.Count - 1
                                If Me.DesignSurface1.drawingObjects.Contains(selectobject3.Item(i)) Then
                                    Me.DesignSurface1.DeleteObject(selectobject3.Item(i))
                                    Me.DesignSurface1.Invalidate()
                                End If
                            Next
                            selectobject3.Clear()



                            ' The c-prefixed collections and SelectCopy are emptied as well, so
                            ' none of them still refer to graphics deleted above.
                            cselectedobject.Clear()
                            cselectobject2.Clear()
                            cselectobject3.Clear()
                            SelectCopy = Nothing

                        Case 10

                            ' Mirror of case 9 for the "SELECT2" group. It walks mselectedobject,
                            ' deletes each member through the same name lookup, and then clears
                            ' mselectedobject, mselectrect, mselectobject2 and mselectobject3.
                            DesignSurface1.SelectedObject = Nothing

                            For i = 0 To mselectedobject.Count - 1
                                Select Case mselectedobject(i).Type
                                    Case "CRAC"

                                        ' Finds the member's CRAC record by name among the live
                                        ' entries, makes it current and loads its editor, sets
                                        ' Crac_id, then deletes it.
                                        For j As Integer = 0 To crack_count - 1
                                            If crackObject(j).flag Then
                                                If mselectedobject(i).Name = crackObject(j).name Then
                                                    DesignSurface1.SelectedObject = crackObject(j).crackGraphicObject
                                                    editCrackUpdate()
                                                    Crac_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheCRAC()

                                    ' Rack lookup and deletion, setting Rack_id.
                                    Case "RACK"

                                        For j As Integer = 0 To rack_count - 1
                                            If rackObject(j).flag Then
                                                If mselectedobject(i).Name = rackObject(j).name Then
                                                    DesignSurface1.SelectedObject = rackObject(j).rackGraphicobject
                                                    editrackUpdate()
                                                    Rack_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheRack()

                                    ' Tile lookup and deletion, setting Tile_id.
                                    Case "TILE"

                                        For j As Integer = 0 To tile_count - 1
                                            If tileobject(j).flag Then
                                                If mselectedobject(i).Name = tileobject(j).name Then
                                                    DesignSurface1.SelectedObject = tileobject(j).tileGraphicobject
                                                    editTileUpdate()
                                                    Tile_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheTile()
                                    ' SupCool lookup and deletion, setting SupCool_id.
                                    Case "supcool"
                                        For j As Integer = 0 To SupCool_count - 1
                                            If SupCoolobject(j).flag = True Then
                                                If mselectedobject(i).Name = SupCoolobject(j).name Then
                                                    DesignSurface1.SelectedObject = SupCoolobject(j).SupCoolGraphicobject
                                                    editSupCoolUpdate()
                                                    SupCool_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheSupcool()
                                    ' Grill lookup and deletion, setting Gril_id.
                                    Case "GRILL"

                                        For j As Integer = 0 To gril_count - 1
                                            If grilobject(j).flag Then
                                                If mselectedobject(i).Name = grilobject(j).name Then
                                                    DesignSurface1.SelectedObject = grilobject(j).grilGraphicobject
                                                    editGrilUpdate()
                                                    Gril_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheGril()

                                    ' Cable lookup and deletion, setting Cable_id.
                                    Case "CABLE"

                                        For j As Integer = 0 To cable_count - 1
                                            If cableObject(j).flag Then
                                                If mselectedobject(i).Name = cableObject(j).name Then
                                                    DesignSurface1.SelectedObject = cableObject(j).cablegraphicobject
                                                    editcableUpdate()
                                                    Cable_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletethecable()

                                    ' Baffle lookup over arlBaffleObject and deletion, setting
                                    ' Baffle_id.
                                    Case "BAFFLE"

                                        For j As Integer = 0 To arlBaffleObject.Count - 1
                                            If CBool(arlBaffleObject(j).flag) Then
                                                If mselectedobject(i).Name = arlBaffleObject(j).name Then
                                                    DesignSurface1.SelectedObject = arlBaffleObject(j).baffleGraphicObject
                                                    editBaffleupdate()
                                                    Baffle_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheBaffle()

                                    ' Block lookup and deletion, setting Block_id.
                                    Case "BLOCK"

                                        For j As Integer = 0 To block_count - 1
                                            If blockObject(j).flag Then
                                                If mselectedobject(i).Name = blockObject(j).name Then
                                                    DesignSurface1.SelectedObject = blockObject(j).blockgraphicobject
                                                    editblockupdate()
                                                    Block_id = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        deletetheBlock()
                                End Select


                            Next

                            ' Removes the "SELECT2" frame and clears its group once all members
                            ' are gone.
                            mselectedobject.Clear()
                            Me.DesignSurface1.DeleteObject(mselectrect)
                            Me.mselectrect = Nothing

                            ' Graphics in the m-prefixed side collections are removed only if they
                            ' are still on the surface, then each collection is cleared.
                            For i = 0 To mselectobject2.Count - 1
                                If Me.DesignSurface1.drawingObjects.Contains(mselectobject2.Item(i)) Then
                                    Me.DesignSurface1.DeleteObject(mselectobject2.Item(i))
                                    Me.DesignSurface1.Invalidate()
                                End If
                            Next
                            mselectobject2.Clear()

                            For i = 0 To mselectobject3.Count - 1
                                If Me.DesignSurface1.drawingObjects.Contains(mselectobject3.Item(i)) Then
                                    Me.DesignSurface1.DeleteObject(mselectobject3.Item(i))
                                    Me.DesignSurface1.Invalidate()
                                End If
                            Next
                            mselectobject3.Clear()



                            ' The copy collections and SelectCopy are cleared here too, as at the
                            ' end of case 9.
                            cselectedobject.Clear()
                            cselectobject2.Clear()
                            cselectobject3.Clear()
                            SelectCopy = Nothing
                    End Select

                    ' Runs only after an OK on the prompt. The modes are set to 2 and 1, the sim
                    ' name and location are blanked, and Save As is invoked.
                    If selected = 0 Then
                        ModeModule.dis_mode2 = 2
                        ModeModule.dis_mode1 = 1
                        Dim fn As String = fname
                        DesignSurface1.SelectedObject = Nothing
                        SimUserModule.SimName = ""
                        SimUserModule.SimLoc = ""
                        saveAsMenu_Click(sender, e)
                        Dim fnn As String = fname
                        ' fname is compared before and after Save As. If the name changed, both
                        ' modes return to 0. If it stayed the same, the modes remain 2 and 1.
                        If fn <> fnn Then
                            ModeModule.dis_mode2 = 0
                            ModeModule.dis_mode1 = 0
                            SimUserModule.SimName = ""
                            SimUserModule.SimLoc = ""
                        End If

                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Class
