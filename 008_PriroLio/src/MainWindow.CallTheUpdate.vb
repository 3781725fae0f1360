' Rebuilds the editor state for whatever shape is selected on DesignSurface1 by finding that shape
' again in the form's object arrays and calling the edit routine for its type. The temporary
' dummyblock shape is removed first. The selection is then cleared and set again by matching the
' shape's Type string and Name against the flagged entries of the matching array. For racks,
' supcool objects, tiles and grilles, a right click or a held Control key also finds which of the
' object's num equal segments is under the mouse pointer and draws a highlight over that segment.
' With Control held, the routine also moves that type's editor tab and, for most types, the
' segment selector. The steps share state through form fields: DesignSurface1's selection, the
' count/array pairs, the *_id indices, convertGraphLength and right_click.
Imports Welvoro.Comm
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports Welvoro.RSFLib
Imports Welvoro.CoolSim
Imports PriroLio.GraphicObjects
Imports Extensions

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Variable Declerations"
    ''' <summary>
    ''' When True, reselecting a RACK, supcool, TILE or GRILL also draws a highlight over the
    ''' segment under the mouse. It has no effect on the other types.
    ''' </summary>
    Dim right_click As Boolean
#End Region

#Region "Function to update the data for each object in the tree"
    ''' <summary>
    ''' Reselects the current shape through its type-specific path so that the matching edit routine
    ''' runs against a fresh selection. If nothing is selected on entry, only the two dummyblock
    ''' clean-ups run. If a shape's type is not listed, or no flagged entry has its name, the
    ''' selection is left as Nothing.
    ''' </summary>
    Public Sub callTheUpdate()

        ' Any dummyblock left from an earlier call is removed before the selection is examined.
        If Not dummyblock Is Nothing Then
            DesignSurface1.DeleteObject(dummyblock)
            dummyblock = Nothing
        End If

        ' The type and name are captured before the selection is cleared, because the later lookup
        ' needs them after SelectedObject has become Nothing.
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim obtmp As GraphicObjects.GraphicObject
            obtmp = DesignSurface1.SelectedObject
            ' refreshGraphics runs while the old selection is still set. The selection is cleared
            ' only after this call.
            refreshGraphics()
            Dim objecttype As String = obtmp.Type
            Dim objectName As String = obtmp.Name
            ' The selection is cleared so that each branch below sets it again itself. An object
            ' whose entry is not found in its array therefore ends up deselected.
            DesignSurface1.SelectedObject = Nothing
            ' The dummyblock is checked again after refreshGraphics, so no dummyblock is on the
            ' surface when a shape is reselected.
            If Not dummyblock Is Nothing Then
                DesignSurface1.DeleteObject(dummyblock)
                dummyblock = Nothing
            End If

            ' Type strings are compared exactly and with their case as written, so "supcool" is
            ' lower case while the other types are upper case.
            Select Case objecttype
                ' The room has a single graphic object and no array. The sub-object combo is
                ' filled with only the room name, and that name is selected before editroomupdate
                ' runs.
                Case "ROOM"
                    editsubobjInput.Items.Clear()
                    editsubobjInput.Items.Add(objRoom.RoomName)
                    editsubobjInput.SelectedItem = objRoom.RoomName
                    DesignSurface1.SelectedObject = roomGraphicobject
                    editroomupdate()
                Case "CRAC"
                    ' Only entries with flag = True are matched, so cleared slots are skipped even
                    ' when they still hold the name. The loop does not stop at the first match, so
                    ' if two flagged entries share a name, each one is selected and updated in
                    ' turn and the last one stays selected.
                    For i = 0 To crack_count - 1
                        If crackObject(i).flag = True Then
                            If crackObject(i).name = objectName Then
                                DesignSurface1.SelectedObject = crackObject(i).crackGraphicObject
                                editCrackUpdate()
                            End If
                        End If
                    Next
                ' Racks follow the same name lookup, then add segment picking. The rack's width or
                ' height is split into num equal cells, and the cell under the pointer is
                ' highlighted.
                Case "RACK"
                    For i = 0 To rack_count - 1
                        If rackObject(i).flag = True Then
                            If rackObject(i).name = objectName Then
                                DesignSurface1.SelectedObject = rackObject(i).rackGraphicobject
                                editrackUpdate()
                                ' With VB And, both conditions are always evaluated. The highlight
                                ' is drawn only if editrackUpdate left an object selected and
                                ' right_click is set.
                                If DesignSurface1.SelectedObject IsNot Nothing And right_click = True Then
                                    Dim points As Double
                                    Dim y1 As Double
                                    Dim area As Double
                                    Dim areax As Double
                                    ' The entry used for alignment and cell count is
                                    ' rackObject(Rack_id), not the loop entry i. rackAlign 0
                                    ' splits along X, and any other value splits along Y.
                                    If rackObject(Rack_id).rackAlign = 0 Then
                                        points = DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                        ' The pointer's screen position is converted to client
                                        ' coordinates. The scroll offset is then removed, since
                                        ' AutoScrollPosition is zero or negative, and the result
                                        ' is divided by Zoom. This gives a position in the same
                                        ' unzoomed space as SelectedObject.X.
                                        points = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                        points = points - DesignSurface1.SelectedObject.X
                                        ' The position is taken relative to the rack's left edge
                                        ' and divided by convertGraphLength, so it is in the same
                                        ' units as len below.
                                        points = points / convertGraphLength
                                        ' len is the length of one cell in these units. For
                                        ' example, with Width 200, convertGraphLength 10 and num
                                        ' 4, len is 200 / 10 / 4 = 5. A num of 0 would make len
                                        ' infinite.
                                        Dim len As Double = DesignSurface1.SelectedObject.Width / convertGraphLength / rackObject(Rack_id).num
                                        Dim val As Integer
                                        val = points / len
                                        Dim res As Double
                                        ' Mod on Doubles keeps the fractional remainder.
                                        ' Subtracting that remainder before dividing replaces the
                                        ' rounded index from the line above with a truncated one.
                                        ' Example: pointer at client X 150, AutoScrollPosition.X
                                        ' -50 and Zoom 2 give (150 + 50) / 2 = 100. With rack X at
                                        ' 40, that is 60, and 60 / 10 = 6. Then 6 Mod 5 = 1, and
                                        ' val = (6 - 1) / 5 = 1, which is the second cell.
                                        res = points Mod len
                                        val = (points - res) / len
                                        ' The cell index is turned back into graph coordinates for
                                        ' the cell's left edge. In the example, this is 40 + 1 * 5
                                        ' * 10 = 90.
                                        points = DesignSurface1.SelectedObject.X + val * len * convertGraphLength
                                        y1 = DesignSurface1.SelectedObject.Y
                                        ' Along X, the highlight keeps the rack's full height and
                                        ' is one cell wide, which is 5 * 10 = 50 in the example.
                                        ' So it covers 90 to 140.
                                        area = DesignSurface1.SelectedObject.Height
                                        areax = len * convertGraphLength
                                    Else
                                        y1 = DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                        ' This is the Y version of the same conversion. Vertical
                                        ' scroll is removed and the result is unzoomed, then taken
                                        ' relative to the rack's top edge.
                                        y1 = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                        y1 = y1 - DesignSurface1.SelectedObject.Y
                                        y1 = y1 / convertGraphLength
                                        ' Along Y, the rack's height is split into num cells.
                                        Dim len As Double = DesignSurface1.SelectedObject.Height / convertGraphLength / rackObject(Rack_id).num
                                        Dim val As Integer
                                        val = y1 / len
                                        Dim res As Double
                                        res = y1 Mod len
                                        val = (y1 - res) / len
                                        points = DesignSurface1.SelectedObject.X
                                        ' The highlight starts at the top of the chosen cell. It
                                        ' spans the rack's full width and is one cell high.
                                        y1 = DesignSurface1.SelectedObject.Y + val * len * convertGraphLength
                                        area = len * convertGraphLength
                                        areax = DesignSurface1.SelectedObject.Width
                                    End If
                                    ' drawRack receives x, y, width and height in that order, so
                                    ' areax comes before area.
                                    drawRack(points, y1, areax, area)
                                End If

                                ' ModifierKeys is read when this routine runs. The equality test
                                ' matches only when Control is held on its own; Control with Shift
                                ' or Alt held too does not match.
                                If ModifierKeys = Keys.Control Then
                                    ' The Control path runs only when the rack's inds flag is set.
                                    ' It then repeats the cell calculation above.
                                    If rackObject(Rack_id).inds = True Then
                                        Dim points As Double
                                        Dim y1 As Double
                                        Dim area As Double
                                        Dim areax As Double
                                        Dim val As Integer
                                        ' The cell is computed the same way as in the right-click
                                        ' block. Here val is declared outside the If so that it
                                        ' can also be used after the highlight is drawn.
                                        If rackObject(Rack_id).rackAlign = 0 Then
                                            points = DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                            points = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                            points = points - DesignSurface1.SelectedObject.X
                                            points = points / convertGraphLength
                                            Dim len As Double = DesignSurface1.SelectedObject.Width / convertGraphLength / rackObject(Rack_id).num
                                            val = points / len
                                            Dim res As Double
                                            res = points Mod len
                                            val = (points - res) / len
                                            points = DesignSurface1.SelectedObject.X + val * len * convertGraphLength
                                            y1 = DesignSurface1.SelectedObject.Y
                                            area = DesignSurface1.SelectedObject.Height
                                            areax = len * convertGraphLength
                                        Else
                                            y1 = DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                            y1 = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                            y1 = y1 - DesignSurface1.SelectedObject.Y
                                            y1 = y1 / convertGraphLength
                                            Dim len As Double = DesignSurface1.SelectedObject.Height / convertGraphLength / rackObject(Rack_id).num
                                            val = y1 / len
                                            Dim res As Double
                                            res = y1 Mod len
                                            val = (y1 - res) / len
                                            points = DesignSurface1.SelectedObject.X
                                            y1 = DesignSurface1.SelectedObject.Y + val * len * convertGraphLength
                                            area = len * convertGraphLength
                                            areax = DesignSurface1.SelectedObject.Width
                                        End If
                                        drawRack(points, y1, areax, area)
                                        ' The computed cell index selects the matching entry in
                                        ' the rack-number combo. A pointer outside the rack can
                                        ' give an index outside the combo's range.
                                        editRackNumber.SelectedIndex = val
                                        ' The rack editor is moved to its second tab, index 1.
                                        editRackTabControl.SelectedIndex = 1
                                    End If
                                End If
                            End If
                        End If
                    Next
                ' supcool uses SupCoolobject(SupCool_id).align and .num and follows the same cell
                ' logic as racks, drawing through drawsupcool.
                Case "supcool"
                    For i = 0 To SupCool_count - 1
                        If SupCoolobject(i).flag = True Then
                            If SupCoolobject(i).name = objectName Then
                                DesignSurface1.SelectedObject = SupCoolobject(i).SupCoolGraphicobject

                                editSupCoolUpdate()
                                ' This block is drawn only on right_click, after
                                ' editSupCoolUpdate, and only if a selection remains.
                                If DesignSurface1.SelectedObject IsNot Nothing And right_click = True Then
                                    Dim points As Double
                                    Dim y1 As Double
                                    Dim area As Double
                                    Dim areax As Double
                                    ' align 0 divides the object's width into num cells. Any other
                                    ' value divides its height.
                                    If SupCoolobject(SupCool_id).align = 0 Then
                                        points = DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                        points = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                        points = points - DesignSurface1.SelectedObject.X
                                        points = points / convertGraphLength
                                        Dim len As Double = DesignSurface1.SelectedObject.Width / convertGraphLength / SupCoolobject(SupCool_id).num
                                        Dim val As Integer
                                        val = points / len
                                        Dim res As Double
                                        res = points Mod len
                                        val = (points - res) / len
                                        points = DesignSurface1.SelectedObject.X + val * len * convertGraphLength
                                        y1 = DesignSurface1.SelectedObject.Y
                                        area = DesignSurface1.SelectedObject.Height
                                        areax = len * convertGraphLength
                                    Else
                                        y1 = DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                        y1 = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                        y1 = y1 - DesignSurface1.SelectedObject.Y
                                        y1 = y1 / convertGraphLength
                                        Dim len As Double = DesignSurface1.SelectedObject.Height / convertGraphLength / SupCoolobject(SupCool_id).num
                                        Dim val As Integer
                                        val = y1 / len
                                        Dim res As Double
                                        res = y1 Mod len
                                        val = (y1 - res) / len
                                        points = DesignSurface1.SelectedObject.X
                                        y1 = DesignSurface1.SelectedObject.Y + val * len * convertGraphLength
                                        area = len * convertGraphLength
                                        areax = DesignSurface1.SelectedObject.Width
                                    End If
                                    ' The arguments are the cell's x, y, width and height, as for
                                    ' drawRack.
                                    drawsupcool(points, y1, areax, area)
                                End If

                                ' The Control path needs the SupCool_id entry's inds flag to be
                                ' set. It computes the same cell again.
                                If ModifierKeys = Keys.Control Then
                                    If SupCoolobject(SupCool_id).inds = True Then
                                        Dim points As Double
                                        Dim y1 As Double
                                        Dim area As Double
                                        Dim areax As Double
                                        Dim val As Integer
                                        If SupCoolobject(SupCool_id).align = 0 Then
                                            points = DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X
                                            points = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                            points = points - DesignSurface1.SelectedObject.X
                                            points = points / convertGraphLength
                                            Dim len As Double = DesignSurface1.SelectedObject.Width / convertGraphLength / SupCoolobject(SupCool_id).num
                                            val = points / len
                                            Dim res As Double
                                            res = points Mod len
                                            val = (points - res) / len
                                            points = DesignSurface1.SelectedObject.X + val * len * convertGraphLength
                                            y1 = DesignSurface1.SelectedObject.Y
                                            area = DesignSurface1.SelectedObject.Height
                                            areax = len * convertGraphLength
                                        Else
                                            y1 = DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y
                                            y1 = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                            y1 = y1 - DesignSurface1.SelectedObject.Y
                                            y1 = y1 / convertGraphLength
                                            Dim len As Double = DesignSurface1.SelectedObject.Height / convertGraphLength / SupCoolobject(SupCool_id).num
                                            val = y1 / len
                                            Dim res As Double
                                            res = y1 Mod len
                                            val = (y1 - res) / len
                                            points = DesignSurface1.SelectedObject.X
                                            y1 = DesignSurface1.SelectedObject.Y + val * len * convertGraphLength
                                            area = len * convertGraphLength
                                            areax = DesignSurface1.SelectedObject.Width
                                        End If
                                        drawsupcool(points, y1, areax, area)
                                        ' The cell index is copied into editSupindNum, and the
                                        ' supcool editor is moved to tab index 1.
                                        editSupindNum.SelectedIndex = val
                                        editSupCoolTabControl.SelectedIndex = 1
                                    End If
                                End If
                            End If
                        End If
                    Next

                ' Tiles use tileobject(Tile_id) for align and num. The same cell is highlighted
                ' through drawtile.
                Case "TILE"
                    For i = 0 To tile_count - 1
                        If tileobject(i).flag = True Then
                            If tileobject(i).name = objectName Then
                                DesignSurface1.SelectedObject = tileobject(i).tileGraphicobject

                                editTileUpdate()
                                ' This is the right-click highlight for tiles, drawn after
                                ' editTileUpdate.
                                If DesignSurface1.SelectedObject IsNot Nothing And right_click = True Then
                                    Dim points As Double
                                    Dim y1 As Double
                                    Dim area As Double
                                    Dim areax As Double
                                    If tileobject(Tile_id).align = 0 Then
                                        ' The raw client position is corrected for scroll and Zoom
                                        ' in one step before the tile's X is subtracted.
                                        points = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                        points = points - DesignSurface1.SelectedObject.X
                                        points = points / convertGraphLength
                                        Dim len As Double = DesignSurface1.SelectedObject.Width / convertGraphLength / tileobject(Tile_id).num
                                        Dim val As Integer
                                        val = points / len
                                        Dim res As Double
                                        res = points Mod len
                                        val = (points - res) / len
                                        points = DesignSurface1.SelectedObject.X + val * len * convertGraphLength
                                        y1 = DesignSurface1.SelectedObject.Y
                                        area = DesignSurface1.SelectedObject.Height
                                        areax = len * convertGraphLength
                                    Else
                                        y1 = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                        y1 = y1 - DesignSurface1.SelectedObject.Y
                                        y1 = y1 / convertGraphLength
                                        Dim len As Double = DesignSurface1.SelectedObject.Height / convertGraphLength / tileobject(Tile_id).num
                                        Dim val As Integer
                                        val = y1 / len
                                        Dim res As Double
                                        res = y1 Mod len
                                        val = (y1 - res) / len
                                        points = DesignSurface1.SelectedObject.X
                                        y1 = DesignSurface1.SelectedObject.Y + val * len * convertGraphLength
                                        area = len * convertGraphLength
                                        areax = DesignSurface1.SelectedObject.Width
                                    End If
                                    ' drawtile receives the cell's x, y, width and height.
                                    drawtile(points, y1, areax, area)
                                End If

                                ' Besides Control, this also requires the current selection's Type
                                ' to still be "TILE" after editTileUpdate. Both operands of And
                                ' are evaluated.
                                If ModifierKeys = Keys.Control And DesignSurface1.SelectedObject.Type = "TILE" Then
                                    ' The Control path runs only when the Tile_id entry's inds
                                    ' flag is set.
                                    If tileobject(Tile_id).inds = True Then
                                        Dim points As Double
                                        Dim y1 As Double
                                        Dim area As Double
                                        Dim areax As Double
                                        Dim val As Integer
                                        If tileobject(Tile_id).align = 0 Then
                                            points = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                            points = points - DesignSurface1.SelectedObject.X
                                            points = points / convertGraphLength
                                            Dim len As Double = DesignSurface1.SelectedObject.Width / convertGraphLength / tileobject(Tile_id).num
                                            val = points / len
                                            Dim res As Double
                                            res = points Mod len
                                            val = (points - res) / len
                                            points = DesignSurface1.SelectedObject.X + val * len * convertGraphLength
                                            y1 = DesignSurface1.SelectedObject.Y
                                            area = DesignSurface1.SelectedObject.Height
                                            areax = len * convertGraphLength
                                        Else
                                            y1 = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                            y1 = y1 - DesignSurface1.SelectedObject.Y
                                            y1 = y1 / convertGraphLength
                                            Dim len As Double = DesignSurface1.SelectedObject.Height / convertGraphLength / tileobject(Tile_id).num
                                            val = y1 / len
                                            Dim res As Double
                                            res = y1 Mod len
                                            val = (y1 - res) / len
                                            points = DesignSurface1.SelectedObject.X
                                            y1 = DesignSurface1.SelectedObject.Y + val * len * convertGraphLength
                                            area = len * convertGraphLength
                                            areax = DesignSurface1.SelectedObject.Width
                                        End If
                                        drawtile(points, y1, areax, area)
                                        ' The tab is switched before the tile-number combo is set
                                        ' to the computed cell index.
                                        editTileTabControl.SelectedIndex = 1
                                        editTileNumber.SelectedIndex = val
                                    End If
                                End If
                            End If
                        End If
                    Next


                ' Grilles share the tile highlight routine drawtile. They use grilobject(Gril_id)
                ' for align and num.
                Case "GRILL"
                    For i = 0 To gril_count - 1
                        If grilobject(i).flag = True Then
                            If grilobject(i).name = objectName Then
                                DesignSurface1.SelectedObject = grilobject(i).grilGraphicobject

                                editGrilUpdate()
                                ' This is the right-click highlight for grilles, drawn after
                                ' editGrilUpdate.
                                If DesignSurface1.SelectedObject IsNot Nothing And right_click = True Then
                                    Dim points As Double
                                    Dim y1 As Double
                                    Dim area As Double
                                    Dim areax As Double
                                    ' align 0 splits the grille along X, otherwise along Y. As in
                                    ' the other cases, the position is adjusted for
                                    ' AutoScrollPosition and Zoom before it is compared
                                    ' with SelectedObject.X.
                                    If grilobject(Gril_id).align = 0 Then
                                        points = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                        points = points - DesignSurface1.SelectedObject.X
                                        points = points / convertGraphLength
                                        ' With align 0, the grille's width is split into num cells
                                        ' of len units. The index is found by the same
                                        ' Mod-and-subtract step as for racks.
                                        Dim len As Double = DesignSurface1.SelectedObject.Width / convertGraphLength / grilobject(Gril_id).num
                                        Dim val As Integer
                                        val = points / len
                                        Dim res As Double
                                        res = points Mod len
                                        val = (points - res) / len
                                        points = DesignSurface1.SelectedObject.X + val * len * convertGraphLength
                                        y1 = DesignSurface1.SelectedObject.Y
                                        area = DesignSurface1.SelectedObject.Height
                                        areax = len * convertGraphLength
                                    Else
                                        y1 = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                        y1 = y1 - DesignSurface1.SelectedObject.Y
                                        y1 = y1 / convertGraphLength
                                        ' With any other align value, the grille's height is split
                                        ' instead, and the highlight spans the grille's full
                                        ' width.
                                        Dim len As Double = DesignSurface1.SelectedObject.Height / convertGraphLength / grilobject(Gril_id).num
                                        Dim val As Integer
                                        val = y1 / len
                                        Dim res As Double
                                        res = y1 Mod len
                                        val = (y1 - res) / len
                                        points = DesignSurface1.SelectedObject.X
                                        y1 = DesignSurface1.SelectedObject.Y + val * len * convertGraphLength
                                        area = len * convertGraphLength
                                        areax = DesignSurface1.SelectedObject.Width
                                    End If
                                    ' Grille cells are drawn through drawtile, with the same x, y,
                                    ' width and height order.
                                    drawtile(points, y1, areax, area)
                                End If

                                ' The Control path also requires the selection's Type to still be
                                ' "GRILL".
                                If ModifierKeys = Keys.Control And DesignSurface1.SelectedObject.Type = "GRILL" Then

                                    ' The cell computed here is used only for the highlight.
                                    ' Unlike the other types, no segment combo is set.
                                    If grilobject(Gril_id).inds = True Then
                                        Dim points As Double
                                        Dim y1 As Double
                                        Dim area As Double
                                        Dim areax As Double
                                        If grilobject(Gril_id).align = 0 Then
                                            points = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom
                                            points = points - DesignSurface1.SelectedObject.X
                                            points = points / convertGraphLength
                                            Dim len As Double = DesignSurface1.SelectedObject.Width / convertGraphLength / grilobject(Gril_id).num
                                            Dim val As Integer
                                            val = points / len
                                            Dim res As Double
                                            res = points Mod len
                                            val = (points - res) / len
                                            points = DesignSurface1.SelectedObject.X + val * len * convertGraphLength
                                            y1 = DesignSurface1.SelectedObject.Y
                                            area = DesignSurface1.SelectedObject.Height
                                            areax = len * convertGraphLength
                                        Else
                                            y1 = (DesignSurface1.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom
                                            y1 = y1 - DesignSurface1.SelectedObject.Y
                                            y1 = y1 / convertGraphLength
                                            Dim len As Double = DesignSurface1.SelectedObject.Height / convertGraphLength / grilobject(Gril_id).num
                                            Dim val As Integer
                                            val = y1 / len
                                            Dim res As Double
                                            res = y1 Mod len
                                            val = (y1 - res) / len
                                            points = DesignSurface1.SelectedObject.X
                                            y1 = DesignSurface1.SelectedObject.Y + val * len * convertGraphLength
                                            area = len * convertGraphLength
                                            areax = DesignSurface1.SelectedObject.Width

                                        End If
                                        drawtile(points, y1, areax, area)
                                        ' Only the grille editor tab is switched, to index 1.
                                        editGrilTabcontrol.SelectedIndex = 1

                                    End If
                                End If
                            End If
                        End If

                    Next

                ' Cables are reselected by name with no segment picking. editcableUpdate runs once
                ' for each flagged match.
                Case "CABLE"
                    For i = 0 To cable_count - 1
                        If cableObject(i).flag = True Then
                            If cableObject(i).name = objectName Then
                                DesignSurface1.SelectedObject = cableObject(i).cablegraphicobject

                                editcableUpdate()
                            End If
                        End If
                    Next
                ' Blocks are reselected by name. A BLOCK selection is also the one case where the
                ' final clean-up below leaves dummyblock in place.
                Case "BLOCK"
                    For i = 0 To block_count - 1
                        If blockObject(i).flag = True Then
                            If blockObject(i).name = objectName Then
                                DesignSurface1.SelectedObject = blockObject(i).blockgraphicobject

                                editblockupdate()
                            End If
                        End If
                    Next
                ' Baffles are kept in the arlBaffleObject list rather than a count/array pair, so
                ' the loop is bounded by Count.
                Case "BAFFLE"
                    For i = 0 To arlBaffleObject.Count - 1
                        If arlBaffleObject.Item(i).flag Then
                            If arlBaffleObject.Item(i).name = objectName Then

                                DesignSurface1.SelectedObject = arlBaffleObject.Item(i).baffleGraphicObject

                                editBaffleupdate()
                            End If
                        End If
                    Next
                ' BGRID shapes are searched in the same arlBaffleObject list and use the same
                ' editBaffleupdate as BAFFLE.
                Case "BGRID"
                    For i = 0 To arlBaffleObject.Count - 1
                        If arlBaffleObject.Item(i).flag Then
                            If arlBaffleObject.Item(i).name = objectName Then

                                DesignSurface1.SelectedObject = arlBaffleObject.Item(i).baffleGraphicObject

                                editBaffleupdate()
                            End If
                        End If
                    Next
            End Select
        End If

        ' The final clean-up runs after the type branch has reselected a shape. If the selection
        ' ended as Nothing, it is skipped.
        If DesignSurface1.SelectedObject IsNot Nothing Then
            ' Only a BLOCK selection lets a dummyblock that exists at this point stay on the
            ' surface. For any other selected type, it is deleted and the field is reset.
            If Not DesignSurface1.SelectedObject.Type = "BLOCK" Then
                If Not dummyblock Is Nothing Then
                    DesignSurface1.DeleteObject(dummyblock)
                    dummyblock = Nothing
                End If
            End If
        End If

    End Sub
#End Region

End Class
