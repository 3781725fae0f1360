' Pastes the object remembered in SelectCopy at the mouse position on the main form's design
' surface. The mouse point is turned into drawing coordinates and then into a snapped offset from
' the copy origin held in copy_x/copy_z. Single objects are found by name among the flagged
' entries of their per-type array and passed to the matching copyThe… routine, which ends the
' handler. Rectangle selections are rebuilt from the stored c-prefixed collections, copied, and
' the stored collections are replaced with the result. For those selections, and when no single
' object matched, copy_x/copy_z are then reset from whatever object is selected afterwards.
Imports System.Math
Imports Welvoro.CoolSim
Imports System.Resources
Imports PriroLio.UI
Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Drawing-unit offsets that are divided by convertGraphLength and subtracted from the paste
    ''' displacement. They only affect the px/py computed before the type switch, which the SELECT
    ''' and SELECT2 branches use; the single-object branches compute px/py again without them.
    ''' </summary>
    Dim sdx As Double, sdz As Double

    ''' <summary>
    ''' Does nothing unless the surface has a selected object and SelectCopy holds something to
    ''' paste. The empty If branches are the early-out for either missing value.
    ''' </summary>
    Private Sub PasteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteMenu.Click
        If DesignSurface1.SelectedObject Is Nothing Then
        Else
            If SelectCopy Is Nothing Then
            Else
                ' Runs once for each paste that passes both checks, before any coordinates are
                ' read or objects changed. It also runs when the later name lookup matches
                ' nothing.
                Call SaveTheScratch()
                ' A polygon's copy origin is its first vertex, and any other object's origin is
                ' its X/Y. CInt rounds to the nearest integer with ties to even, and it throws
                ' OverflowException for values outside the Integer range.
                If SelectCopy.polygon = True Then
                    copy_x = CInt(SelectCopy.pts(0).X)
                    copy_z = CInt(SelectCopy.pts(0).Y)
                Else
                    copy_x = CInt(SelectCopy.X)
                    copy_z = CInt(SelectCopy.Y)
                End If
                Dim old_x, old_z, new_x, new_z As Integer, px, py As Double
                ' Converts the mouse point to unzoomed drawing coordinates. AutoScrollPosition is
                ' negative when the surface is scrolled, so subtracting it adds the scroll offset
                ' back. For example, client X 250 with AutoScrollPosition.X -100 and Zoom 2 gives
                ' (250 + 100) / 2 = 175.
                old_x = CInt((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                old_z = CInt((DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                ' The offset from the copy origin is divided by convertGraphLength and snapped,
                ' then sdx/convertGraphLength is subtracted and the result rounded to two
                ' decimals. Math.Round uses ties-to-even here. The x axis passes 0 to snapToGrid
                ' and the y axis passes 2, the same pairing every branch below uses.
                px = System.Math.Round(snapToGrid((old_x - copy_x) / convertGraphLength, 0) - sdx / convertGraphLength, 2)
                py = System.Math.Round(snapToGrid((old_z - copy_z) / convertGraphLength, 2) - sdz / convertGraphLength, 2)


                ' Type strings are compared exactly under the default Option Compare Binary, so
                ' "supcool" must be stored in lower case. A type not listed here skips straight to
                ' the origin reset after End Select.
                Select Case SelectCopy.Type
                    Case "CRAC"
                        Dim i As Integer
                        ' Only entries whose flag is True are considered, and the first name match
                        ' wins. SelectCopy is re-pointed to that entry's graphic object, which
                        ' also becomes the surface selection, so the copy routine receives the
                        ' array's own object. If no flagged name matches, the loop ends and
                        ' control falls through to the final origin reset with the selection
                        ' unchanged.
                        For i = 0 To crack_count - 1
                            If crackObject(i).flag = True Then
                                If SelectCopy.Name = crackObject(i).name Then
                                    SelectCopy = crackObject(i).crackGraphicObject
                                    DesignSurface1.SelectedObject = SelectCopy
                                    ' The origin is taken from X/Y here even for polygons, unlike
                                    ' the first-vertex rule used before the switch.
                                    copy_x = CInt(SelectCopy.X)
                                    copy_z = CInt(SelectCopy.Y)
                                    ' The mouse is read again and px/py are recomputed from the
                                    ' new origin, without the sdx/sdz adjustment or two-decimal
                                    ' rounding. The values from before the switch are discarded.
                                    new_x = CInt((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                                    new_z = CInt((DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                                    px = snapToGrid((new_x - copy_x) / convertGraphLength, 0)
                                    py = snapToGrid((new_z - copy_z) / convertGraphLength, 2)

                                    Call copyTheCRAC(SelectCopy, px, py, 1)

                                    ' Leaving here skips the final origin reset, so copy_x/copy_z
                                    ' keep the origin of the object that was copied.
                                    Exit Sub
                                End If
                            End If
                        Next
                    Case "RACK"
                        Dim i As Integer
                        ' Same flagged name lookup as the CRAC branch, run over the rack array and
                        ' ending in copyTheRack.
                        For i = 0 To rack_count - 1
                            If rackObject(i).flag = True Then
                                If SelectCopy.Name = rackObject(i).name Then
                                    SelectCopy = rackObject(i).rackGraphicobject
                                    DesignSurface1.SelectedObject = SelectCopy
                                    copy_x = CInt(SelectCopy.X)
                                    copy_z = CInt(SelectCopy.Y)
                                    new_x = CInt((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                                    new_z = CInt((DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                                    px = snapToGrid((new_x - copy_x) / convertGraphLength, 0)
                                    py = snapToGrid((new_z - copy_z) / convertGraphLength, 2)

                                    Call copyTheRack(SelectCopy, px, py, 1)

                                    Exit Sub
                                End If
                            End If
                        Next
                    Case "TILE"
                        Dim i As Integer
                        ' Same lookup over the tile array, ending in copyTheTile.
                        For i = 0 To tile_count - 1
                            If tileobject(i).flag = True Then
                                If SelectCopy.Name = tileobject(i).name Then
                                    SelectCopy = tileobject(i).tileGraphicobject
                                    DesignSurface1.SelectedObject = SelectCopy
                                    copy_x = CInt(SelectCopy.X)
                                    copy_z = CInt(SelectCopy.Y)
                                    new_x = CInt((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                                    new_z = CInt((DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                                    px = snapToGrid((new_x - copy_x) / convertGraphLength, 0)
                                    py = snapToGrid((new_z - copy_z) / convertGraphLength, 2)

                                    Call copyTheTile(SelectCopy, px, py, 1)

                                    Exit Sub
                                End If
                            End If
                        Next
                    Case "supcool"
                        Dim i As Integer
                        ' Same lookup over the supcool array.
                        For i = 0 To SupCool_count - 1
                            If SupCoolobject(i).flag = True Then
                                If SelectCopy.Name = SupCoolobject(i).name Then
                                    SelectCopy = SupCoolobject(i).SupCoolGraphicobject
                                    DesignSurface1.SelectedObject = SelectCopy
                                    copy_x = CInt(SelectCopy.X)
                                    copy_z = CInt(SelectCopy.Y)
                                    new_x = CInt((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                                    new_z = CInt((DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                                    px = snapToGrid((new_x - copy_x) / convertGraphLength, 0)
                                    py = snapToGrid((new_z - copy_z) / convertGraphLength, 2)

                                    ' copytheSupCool takes an extra 0 before the trailing 1, as
                                    ' the baffle and block calls do.
                                    Call copytheSupCool(SelectCopy, px, py, 0, 1)


                                    Exit Sub
                                End If
                            End If
                        Next
                    Case "GRILL"
                        Dim i As Integer
                        ' Same lookup over the grill array, ending in copyTheGrill.
                        For i = 0 To gril_count - 1
                            If grilobject(i).flag = True Then
                                If SelectCopy.Name = grilobject(i).name Then
                                    SelectCopy = grilobject(i).grilGraphicobject
                                    DesignSurface1.SelectedObject = SelectCopy
                                    copy_x = CInt(SelectCopy.X)
                                    copy_z = CInt(SelectCopy.Y)
                                    new_x = CInt((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                                    new_z = CInt((DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                                    px = snapToGrid((new_x - copy_x) / convertGraphLength, 0)
                                    py = snapToGrid((new_z - copy_z) / convertGraphLength, 2)

                                    Call copyTheGrill(SelectCopy, px, py, 1)

                                    Exit Sub
                                End If
                            End If
                        Next
                    Case "CABLE"
                        Dim i As Integer
                        ' Same lookup over the cable array, ending in copyTheCable.
                        For i = 0 To cable_count - 1
                            If cableObject(i).flag = True Then
                                If SelectCopy.Name = cableObject(i).name Then
                                    SelectCopy = cableObject(i).cablegraphicobject
                                    DesignSurface1.SelectedObject = SelectCopy
                                    copy_x = CInt(SelectCopy.X)
                                    copy_z = CInt(SelectCopy.Y)
                                    new_x = CInt((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                                    new_z = CInt((DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                                    px = snapToGrid((new_x - copy_x) / convertGraphLength, 0)
                                    py = snapToGrid((new_z - copy_z) / convertGraphLength, 2)

                                    Call copyTheCable(SelectCopy, px, py, 1)

                                    Exit Sub
                                End If
                            End If
                        Next
                    Case "BAFFLE"
                        Dim i As Integer
                        ' Bounds come from the list's own Count rather than a separate counter,
                        ' and flag is tested as a Boolean directly.
                        For i = 0 To arlBaffleObject.Count - 1
                            If arlBaffleObject(i).flag Then
                                If SelectCopy.Name = arlBaffleObject(i).name Then
                                    SelectCopy = arlBaffleObject(i).baffleGraphicObject
                                    DesignSurface1.SelectedObject = SelectCopy
                                    copy_x = CInt(SelectCopy.X)
                                    copy_z = CInt(SelectCopy.Y)
                                    new_x = CInt((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                                    new_z = CInt((DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                                    px = snapToGrid((new_x - copy_x) / convertGraphLength, 0)
                                    py = snapToGrid((new_z - copy_z) / convertGraphLength, 2)

                                    Call copyTheBaffle(SelectCopy, px, py, 0, 1)

                                    Exit Sub
                                End If
                            End If
                        Next
                    Case "BLOCK"
                        Dim i As Integer
                        ' Same lookup over the block array, ending in copyTheBlock.
                        For i = 0 To block_count - 1
                            If blockObject(i).flag = True Then
                                If SelectCopy.Name = blockObject(i).name Then
                                    SelectCopy = blockObject(i).blockgraphicobject
                                    DesignSurface1.SelectedObject = SelectCopy
                                    copy_x = CInt(SelectCopy.X)
                                    copy_z = CInt(SelectCopy.Y)
                                    new_x = CInt((DesignSurface1.PointToClient(MousePosition).X - DesignSurface1.AutoScrollPosition.X) / DesignSurface1.Zoom)
                                    new_z = CInt((DesignSurface1.PointToClient(MousePosition).Y - DesignSurface1.AutoScrollPosition.Y) / DesignSurface1.Zoom)
                                    px = snapToGrid((new_x - copy_x) / convertGraphLength, 0)
                                    py = snapToGrid((new_z - copy_z) / convertGraphLength, 2)

                                    Call copyTheBlock(SelectCopy, px, py, 0, 1)

                                    Exit Sub
                                End If
                            End If
                        Next
                    Case "SELECT2"

                        Dim i As Integer
                        Dim createnew As Boolean = False
                        ' The m collections are working copies of the stored complex selection;
                        ' copyTheSelectWithOutlines works on them and on mselectrect.
                        mselectedobject.Clear()
                        ' Clearing before filling means each paste starts from exactly the stored
                        ' selection, with nothing left over from an earlier paste.
                        mselectobject2.Clear()
                        mselectobject3.Clear()
                        For i = 0 To cselectedobject.Count - 1
                            mselectedobject.Add(cselectedobject(i))
                        Next
                        For i = 0 To cselectobject2.Count - 1
                            mselectobject2.Add(cselectobject2(i))
                        Next
                        For i = 0 To cselectobject3.Count - 1
                            mselectobject3.Add(cselectobject3(i))
                        Next
                        mselectrect = cselectrect

                        ' Receives the rounded, sdx/sdz-adjusted px/py. On failure, the rectangle
                        ' and any outline objects still on the surface are removed. The Contains
                        ' check limits deletion to objects actually in drawingObjects, and the
                        ' exit skips both the empty-selection check and the origin reset.
                        If copyTheSelectWithOutlines(SelectCopy, px, py) = False Then
                            DesignSurface1.DeleteObject(mselectrect)
                            For i = 0 To mselectobject3.Count - 1
                                If DesignSurface1.drawingObjects.Contains(mselectobject3(i)) Then DesignSurface1.DeleteObject(mselectobject3(i))
                            Next

                            DesignSurface1.Invalidate()
                            Exit Sub
                        Else
                            ' Both branches write the working collections back into the stored
                            ' ones. The next paste therefore starts from the result of this one.
                            ' Each stored collection is cleared first so its contents match the
                            ' working copy exactly.
                            SelectCopy = DesignSurface1.SelectedObject
                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                ' Takes back whatever mselectrect holds after the copy routine
                                ' ran.
                                cselectrect = mselectrect

                                cselectobject2.Clear()
                                cselectobject3.Clear()

                                cselectedobject.Clear()
                                For i = 0 To mselectedobject.Count - 1
                                    cselectedobject.Add(mselectedobject(i))
                                Next
                                For i = 0 To mselectobject2.Count - 1
                                    cselectobject2.Add(mselectobject2(i))
                                Next
                                For i = 0 To mselectobject3.Count - 1
                                    cselectobject3.Add(mselectobject3(i))
                                Next
                            Else
                                cselectrect = mselectrect

                                cselectobject2.Clear()
                                cselectobject3.Clear()
                                cselectedobject.Clear()
                                For i = 0 To mselectedobject.Count - 1
                                    cselectedobject.Add(mselectedobject(i))
                                Next
                                For i = 0 To mselectobject2.Count - 1
                                    cselectobject2.Add(mselectobject2(i))
                                Next
                                For i = 0 To mselectobject3.Count - 1
                                    cselectobject3.Add(mselectobject3(i))
                                Next
                            End If

                            ' Removing the rectangle before adding it keeps it listed in
                            ' drawingObjects only once, at the end. It is then made the selection
                            ' and SelectCopy, so a further paste goes through SELECT2 again.
                            DesignSurface1.DeleteObject(mselectrect)
                            DesignSurface1.drawingObjects.Add(mselectrect)
                            DesignSurface1.SelectedObject = mselectrect
                            DesignSurface1.Invalidate()
                            SelectCopy = mselectrect
                        End If

                        ' If the copy left no selected objects, the rectangle is removed, the edit
                        ' panel hidden, and the origin reset skipped.
                        If mselectedobject.Count = 0 Then
                            Me.DesignSurface1.DeleteObject(mselectrect)
                            editPanel.Visible = False
                            Exit Sub
                        End If

                    ' Mirrors SELECT2 but uses selectedObject, selectobject2, selectobject3,
                    ' selectRect and copyTheSelect as its working state.
                    Case "SELECT"

                        Dim i As Integer
                        selectedObject.Clear()
                        selectobject2.Clear()
                        selectobject3.Clear()
                        For i = 0 To cselectedobject.Count - 1
                            selectedObject.Add(cselectedobject(i))
                        Next
                        For i = 0 To cselectobject2.Count - 1
                            selectobject2.Add(cselectobject2(i))
                        Next
                        For i = 0 To cselectobject3.Count - 1
                            selectobject3.Add(cselectobject3(i))
                        Next
                        selectRect = cselectrect

                        ' On failure, the rectangle and any selectobject3 members still on the
                        ' surface are deleted. The handler then returns after a redraw.
                        If copyTheSelect(SelectCopy, px, py) = False Then
                            DesignSurface1.DeleteObject(selectRect)
                            For i = 0 To selectobject3.Count - 1
                                If DesignSurface1.drawingObjects.Contains(selectobject3(i)) Then DesignSurface1.DeleteObject(selectobject3(i))
                            Next
                            DesignSurface1.Invalidate()
                            Exit Sub
                        Else
                            ' As in SELECT2, both branches replace the stored selection with the
                            ' working collections after a successful copy.
                            SelectCopy = DesignSurface1.SelectedObject
                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                cselectrect = selectRect

                                cselectobject2.Clear()
                                cselectobject3.Clear()

                                cselectedobject.Clear()
                                For i = 0 To selectedObject.Count - 1
                                    cselectedobject.Add(selectedObject(i))
                                Next
                                For i = 0 To selectobject2.Count - 1
                                    cselectobject2.Add(selectobject2(i))
                                Next
                                For i = 0 To selectobject3.Count - 1
                                    cselectobject3.Add(selectobject3(i))
                                Next
                            Else
                                cselectrect = selectRect

                                cselectobject2.Clear()
                                cselectobject3.Clear()
                                cselectedobject.Clear()
                                For i = 0 To selectedObject.Count - 1
                                    cselectedobject.Add(selectedObject(i))
                                Next
                                For i = 0 To selectobject2.Count - 1
                                    cselectobject2.Add(selectobject2(i))
                                Next
                                For i = 0 To selectobject3.Count - 1
                                    cselectobject3.Add(selectobject3(i))
                                Next

                            End If
                            ' Re-adding selectRect after deleting it leaves exactly one entry,
                            ' which becomes both the surface selection and SelectCopy.
                            DesignSurface1.DeleteObject(selectRect)
                            DesignSurface1.drawingObjects.Add(selectRect)
                            DesignSurface1.SelectedObject = selectRect
                            DesignSurface1.Invalidate()
                            SelectCopy = selectRect

                        End If
                        ' An empty result removes the rectangle and hides the edit panel before
                        ' the origin reset can run.
                        If selectedObject.Count = 0 Then
                            Me.DesignSurface1.DeleteObject(selectRect)
                            editPanel.Visible = False
                            Exit Sub
                        End If


                End Select
                ' Reached after a successful non-empty selection paste, where SelectedObject is
                ' the selection rectangle, and when a single-object lookup found no match or the
                ' type was not listed. The new copy origin follows the first-vertex rule for
                ' polygons and X/Y otherwise, so the next paste's offset is measured from here.
                If DesignSurface1.SelectedObject.polygon = True Then
                    copy_x = CInt(DesignSurface1.SelectedObject.pts(0).X)
                    copy_z = CInt(DesignSurface1.SelectedObject.pts(0).Y)
                Else
                    copy_x = CInt(DesignSurface1.SelectedObject.X)
                    copy_z = CInt(DesignSurface1.SelectedObject.Y)
                End If

            End If
        End If


    End Sub

End Class
