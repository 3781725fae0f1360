' Copies every object in the current multi-selection to a position offset by (dx, dz), but only if
' the shifted selection box passes the room check in intersect_select. The three parallel
' collections mselectedobject, mselectobject2 and mselectobject3 share indices: slot i of each
' describes the same selected item, and mselectobject3 holds the outline drawn on the design
' surface. Each item is dispatched by its Type string to a per-kind copy routine, and the slots
' are then repointed at the new copy or dropped. On refusal nothing is copied, a message is shown
' and SBox is put back.
Imports System.Drawing.Color
Imports System.Collections
Imports System.Math

Imports PriroLio.GraphicObjects
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic
Imports PriroLio.GraphicsSurface
Imports System.Collections.Generic
Imports PriroLio.GraphicObjects.DpFpOper

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bounding box of the whole selection; it is shifted by the copy offset and tested against the
    ''' room before any object is copied.
    ''' </summary>
    Private SBox As GraphicObject
    ''' <summary>
    ''' Shared path rebuilt on every call from SBox's current rectangle; it is reset first so
    ''' earlier figures never leak into the tested region.
    ''' </summary>
    Dim Pat As GraphicsPath


    ''' <summary>
    ''' Returns True when the copy is made and False when the shifted group is refused; the
    ''' selectobj argument is not read, so the work is driven entirely by the shared selection
    ''' collections.
    ''' </summary>
    Public Function copyTheSelectWithOutlines(ByVal selectobj As GraphicObject, ByVal dx As Double, ByVal dz As Double) As Boolean

        Dim br_x As Integer
        Dim br_y As Integer
        Dim region As Region

        ' The old position is saved as integers, so a refused copy restores a rounded position:
        ' CInt rounds half to even, so 12.5 comes back as 12.
        br_x = CInt(SBox.X)
        br_y = CInt(SBox.Y)
        ' Offsets are scaled by convertGraphLength into drawing units; if that factor were 10, dx
        ' = 2 and dz = -1 would move the box by +20 in X and -10 in Y.
        SBox.X = SBox.X + dx * convertGraphLength
        SBox.Y = SBox.Y + dz * convertGraphLength
        Pat.Reset()
        ' The rectangle is built from rounded integer coordinates, so the tested region can differ
        ' from SBox by up to half a unit on each edge.
        Pat.AddRectangle(New Rectangle(CInt(SBox.X), CInt(SBox.Y), CInt(SBox.Width), CInt(SBox.Height)))
        region = New Region(Pat)
        ' intersect_select decides whether the moved box is acceptable; a True result means the
        ' copy is refused, and the region is disposed right after the test either way.
        Dim refused As Boolean = intersect_select(region)
        region.Dispose()
        If refused = False Then
            Dim i As Integer
            Dim n As Integer
            Dim selectedcollection_copy As GraphicObjectCollection
            Dim selectobjectcollection2 As GraphicObjectCollection
            Dim selectobjectcollection3 As GraphicObjectCollection
            Dim ss As Double

            ' Items whose copy is not created are queued here and removed after the loop, because
            ' removing them inside the loop would shift the indices that i still walks.
            selectedcollection_copy = New GraphicObjectCollection()
            selectobjectcollection2 = New GraphicObjectCollection()
            selectobjectcollection3 = New GraphicObjectCollection()

            ss = 0

            Dim k As Integer
            ' Moves each outline to the destination before the copies are made, using the same
            ' scaled offset as SBox.
            For k = 0 To mselectobject3.Count - 1

                ' Non-polygon outlines move by their X/Y origin; polygon outlines have no single
                ' origin, so every vertex in pts is shifted instead.
                If Not mselectobject3.Item(k).polygon Then
                    mselectobject3.Item(k).X = mselectobject3.Item(k).X + dx * convertGraphLength
                    mselectobject3.Item(k).Y = mselectobject3.Item(k).Y + dz * convertGraphLength

                Else

                    Dim o As Integer
                    For o = 0 To mselectobject3.Item(k).pts.Length - 1

                        mselectobject3.Item(k).pts(o).X = mselectobject3.Item(k).pts(o).X + dx * convertGraphLength
                        mselectobject3.Item(k).pts(o).Y = mselectobject3.Item(k).pts(o).Y + dz * convertGraphLength
                    Next o


                End If

            Next k

            ' Repaints so the moved outlines show while the per-object copies run.
            DesignSurface1.Invalidate()
            ' Slot i of mselectedobject must match slot i of mselectobject2 and mselectobject3,
            ' since the result of each copy is written back into all three at the same index.
            For i = 0 To mselectedobject.Count - 1

                ' Types not listed in any Case are neither copied nor queued for removal, so their
                ' outlines stay moved but still point at the original object.
                Select Case mselectedobject.Item(i).Type

                    Case "CRAC"
                        Dim j As Integer
                        ' Finds the active crack entry with the selected name, makes it the
                        ' surface selection and loads it into the editor, then records its index.
                        ' Crac_id is only assigned on a match; otherwise it keeps whatever value
                        ' it held before.
                        For j = 0 To crack_count - 1
                            If crackObject(j).flag = True Then
                                If mselectedobject.Item(i).Name = crackObject(j).name Then
                                    DesignSurface1.SelectedObject = crackObject(j).crackGraphicObject
                                    editCrackUpdate()
                                    Crac_id = j
                                    Exit For
                                End If
                            End If

                        Next j
                        ' The trailing 1 is passed the same way to every copy routine in this
                        ' method.
                        copyTheCRAC(crackObject(Crac_id).crackGraphicObject, dx, dz, 1)

                        ' The last used slot of the crack array is read as the result of the copy:
                        ' when it is flagged, it is the new crack, and its Type and Name replace
                        ' those in all three collections.
                        If (crackObject(crack_count - 1).flag = True) Then
                            mselectobject2.Item(i).Type = crackObject(crack_count - 1).crackGraphicObject.Type
                            mselectobject2.Item(i).Name = crackObject(crack_count - 1).crackGraphicObject.Name
                            mselectobject3.Item(i).Type = crackObject(crack_count - 1).crackGraphicObject.Type
                            mselectobject3.Item(i).Name = crackObject(crack_count - 1).crackGraphicObject.Name
                            ' From here on, the selection refers to the new copy rather than the
                            ' original, so the group moves on with the copies.
                            mselectedobject.Item(i) = crackObject(crack_count - 1).crackGraphicObject
                            ' Returns the surface selection to the group rectangle after the
                            ' editor was pointed at a single object during the lookup.
                            DesignSurface1.SelectedObject = mselectrect
                        Else
                            ' When the last slot is not flagged, the copy is treated as not made,
                            ' and all three entries for this item are queued for removal.
                            selectedcollection_copy.Add(mselectedobject.Item(i))
                            selectobjectcollection2.Add(mselectobject2.Item(i))
                            selectobjectcollection3.Add(mselectobject3.Item(i))
                        End If


                    ' Same lookup, copy and last-slot check as the crack case, applied to the rack
                    ' array, rack_count and Rack_id.
                    Case "RACK"
                        Dim j As Integer
                        For j = 0 To rack_count - 1
                            If rackObject(j).flag = True Then
                                If mselectedobject.Item(i).Name = rackObject(j).name Then
                                    DesignSurface1.SelectedObject = rackObject(j).rackGraphicobject
                                    editrackUpdate()
                                    Rack_id = j
                                    Exit For
                                End If
                            End If

                        Next j
                        copyTheRack(rackObject(Rack_id).rackGraphicobject, dx, dz, 1)


                        ' As with cracks, only the flag of the last rack slot decides whether the
                        ' selection is repointed at a new rack.
                        If (rackObject(rack_count - 1).flag = True) Then
                            mselectobject2.Item(i).Type = rackObject(rack_count - 1).rackGraphicobject.Type
                            mselectobject2.Item(i).Name = rackObject(rack_count - 1).rackGraphicobject.Name
                            mselectobject3.Item(i).Type = rackObject(rack_count - 1).rackGraphicobject.Type
                            mselectobject3.Item(i).Name = rackObject(rack_count - 1).rackGraphicobject.Name
                            mselectedobject.Item(i) = rackObject(rack_count - 1).rackGraphicobject
                            DesignSurface1.SelectedObject = mselectrect
                        Else
                            selectedcollection_copy.Add(mselectedobject.Item(i))
                            selectobjectcollection2.Add(mselectobject2.Item(i))
                            selectobjectcollection3.Add(mselectobject3.Item(i))
                        End If


                    ' Tile case: identical pattern using tileobject, tile_count and Tile_id.
                    Case "TILE"

                        Dim j As Integer
                        For j = 0 To tile_count - 1
                            If tileobject(j).flag = True Then
                                If mselectedobject.Item(i).Name = tileobject(j).name Then
                                    DesignSurface1.SelectedObject = tileobject(j).tileGraphicobject
                                    editTileUpdate()
                                    Tile_id = j
                                    Exit For
                                End If
                            End If

                        Next j
                        copyTheTile(tileobject(Tile_id).tileGraphicobject, dx, dz, 1)

                        If (tileobject(tile_count - 1).flag = True) Then
                            mselectobject2.Item(i).Type = tileobject(tile_count - 1).tileGraphicobject.Type
                            mselectobject2.Item(i).Name = tileobject(tile_count - 1).tileGraphicobject.Name
                            mselectobject3.Item(i).Type = tileobject(tile_count - 1).tileGraphicobject.Type
                            mselectobject3.Item(i).Name = tileobject(tile_count - 1).tileGraphicobject.Name
                            mselectedobject.Item(i) = tileobject(tile_count - 1).tileGraphicobject
                            DesignSurface1.SelectedObject = mselectrect
                        Else
                            selectedcollection_copy.Add(mselectedobject.Item(i))
                            selectobjectcollection2.Add(mselectobject2.Item(i))
                            selectobjectcollection3.Add(mselectobject3.Item(i))
                        End If


                    ' Case labels are compared exactly, so this Type must be the lowercase
                    ' "supcool" for the branch to run.
                    Case "supcool"

                        Dim j As Integer
                        For j = 0 To SupCool_count - 1
                            If SupCoolobject(j).flag = True Then
                                If mselectedobject.Item(i).Name = SupCoolobject(j).name Then
                                    DesignSurface1.SelectedObject = SupCoolobject(j).SupCoolGraphicobject
                                    editSupCoolUpdate()
                                    SupCool_id = j
                                    Exit For
                                End If
                            End If

                        Next j
                        ' This routine takes an extra 0 ahead of the 1, unlike the crack, rack,
                        ' tile, grill and cable copies.
                        copytheSupCool(SupCoolobject(SupCool_id).SupCoolGraphicobject, dx, dz, 0, 1)

                        If (SupCoolobject(SupCool_count - 1).flag = True) Then
                            mselectobject2.Item(i).Type = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Type
                            mselectobject2.Item(i).Name = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Name
                            mselectobject3.Item(i).Type = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Type
                            mselectobject3.Item(i).Name = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Name
                            mselectedobject.Item(i) = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject
                            DesignSurface1.SelectedObject = mselectrect
                        Else
                            selectedcollection_copy.Add(mselectedobject.Item(i))
                            selectobjectcollection2.Add(mselectobject2.Item(i))
                            selectobjectcollection3.Add(mselectobject3.Item(i))
                        End If


                    ' Grill case: identical pattern using grilobject, gril_count and Gril_id.
                    Case "GRILL"
                        Dim j As Integer
                        For j = 0 To gril_count - 1
                            If grilobject(j).flag = True Then
                                If mselectedobject.Item(i).Name = grilobject(j).name Then
                                    DesignSurface1.SelectedObject = grilobject(j).grilGraphicobject
                                    editGrilUpdate()
                                    Gril_id = j
                                    Exit For
                                End If
                            End If

                        Next j
                        copyTheGrill(grilobject(Gril_id).grilGraphicobject, dx, dz, 1)

                        If (grilobject(gril_count - 1).flag = True) Then
                            mselectobject2.Item(i).Type = grilobject(gril_count - 1).grilGraphicobject.Type
                            mselectobject2.Item(i).Name = grilobject(gril_count - 1).grilGraphicobject.Name
                            mselectobject3.Item(i).Type = grilobject(gril_count - 1).grilGraphicobject.Type
                            mselectobject3.Item(i).Name = grilobject(gril_count - 1).grilGraphicobject.Name
                            mselectedobject.Item(i) = grilobject(gril_count - 1).grilGraphicobject
                            DesignSurface1.SelectedObject = mselectrect
                        Else
                            selectedcollection_copy.Add(mselectedobject.Item(i))
                            selectobjectcollection2.Add(mselectobject2.Item(i))
                            selectobjectcollection3.Add(mselectobject3.Item(i))
                        End If


                    ' Cable case: identical pattern using cableObject, cable_count and Cable_id.
                    Case "CABLE"
                        Dim j As Integer
                        For j = 0 To cable_count - 1
                            If cableObject(j).flag = True Then
                                If mselectedobject.Item(i).Name = cableObject(j).name Then
                                    DesignSurface1.SelectedObject = cableObject(j).cablegraphicobject
                                    editcableUpdate()
                                    Cable_id = j
                                    Exit For
                                End If
                            End If

                        Next j
                        copyTheCable(cableObject(Cable_id).cablegraphicobject, dx, dz, 1)


                        If (cableObject(cable_count - 1).flag = True) Then
                            mselectobject2.Item(i).Type = cableObject(cable_count - 1).cablegraphicobject.Type
                            mselectobject2.Item(i).Name = cableObject(cable_count - 1).cablegraphicobject.Name
                            mselectobject3.Item(i).Type = cableObject(cable_count - 1).cablegraphicobject.Type
                            mselectobject3.Item(i).Name = cableObject(cable_count - 1).cablegraphicobject.Name
                            mselectedobject.Item(i) = cableObject(cable_count - 1).cablegraphicobject
                            DesignSurface1.SelectedObject = mselectrect
                        Else
                            selectedcollection_copy.Add(mselectedobject.Item(i))
                            selectobjectcollection2.Add(mselectobject2.Item(i))
                            selectobjectcollection3.Add(mselectobject3.Item(i))
                        End If

                    Case "BAFFLE"

                        Dim j As Integer
                        ' The baffle lookup scans the list up to arlBaffleObject.Count, while the
                        ' result check below indexes with baffle_count.
                        For j = 0 To arlBaffleObject.Count - 1
                            If arlBaffleObject(j).flag Then
                                If mselectedobject.Item(i).Name = arlBaffleObject(j).name Then
                                    DesignSurface1.SelectedObject = arlBaffleObject(j).bafflerecObject
                                    editBaffleupdate()
                                    Baffle_id = j
                                    Exit For
                                End If
                            End If

                        Next j
                        ' Like the supcool and block copies, the baffle copy takes the extra 0
                        ' argument.
                        copyTheBaffle(arlBaffleObject(Baffle_id).bafflerecObject, dx, dz, 0, 1)

                        ' The flag is tested directly as a Boolean here; the meaning is the same
                        ' as the "= True" checks in the other cases.
                        If (arlBaffleObject(baffle_count - 1).flag) Then
                            mselectobject2.Item(i).Type = arlBaffleObject(baffle_count - 1).bafflerecObject.Type
                            mselectobject2.Item(i).Name = arlBaffleObject(baffle_count - 1).bafflerecObject.Name
                            mselectobject3.Item(i).Type = arlBaffleObject(baffle_count - 1).bafflerecObject.Type
                            mselectobject3.Item(i).Name = arlBaffleObject(baffle_count - 1).bafflerecObject.Name
                            mselectedobject.Item(i) = arlBaffleObject(baffle_count - 1).bafflerecObject
                            DesignSurface1.SelectedObject = mselectrect
                        Else
                            selectedcollection_copy.Add(mselectedobject.Item(i))
                            selectobjectcollection2.Add(mselectobject2.Item(i))
                            selectobjectcollection3.Add(mselectobject3.Item(i))
                        End If


                    ' Block case: identical pattern using blockObject, block_count and Block_id,
                    ' with the extra 0 argument.
                    Case "BLOCK"

                        Dim j As Integer
                        For j = 0 To block_count - 1
                            If blockObject(j).flag = True Then
                                If mselectedobject.Item(i).Name = blockObject(j).name Then
                                    DesignSurface1.SelectedObject = blockObject(j).blockgraphicobject
                                    editblockupdate()
                                    Block_id = j
                                    Exit For
                                End If
                            End If

                        Next j
                        copyTheBlock(blockObject(Block_id).blockgraphicobject, dx, dz, 0, 1)

                        If (blockObject(block_count - 1).flag = True) Then
                            mselectobject2.Item(i).Type = blockObject(block_count - 1).blockgraphicobject.Type
                            mselectobject2.Item(i).Name = blockObject(block_count - 1).blockgraphicobject.Name
                            mselectobject3.Item(i).Type = blockObject(block_count - 1).blockgraphicobject.Type
                            mselectobject3.Item(i).Name = blockObject(block_count - 1).blockgraphicobject.Name
                            mselectedobject.Item(i) = blockObject(block_count - 1).blockgraphicobject
                            DesignSurface1.SelectedObject = mselectrect
                        Else
                            selectedcollection_copy.Add(mselectedobject.Item(i))
                            selectobjectcollection2.Add(mselectobject2.Item(i))
                            selectobjectcollection3.Add(mselectobject3.Item(i))
                        End If

                End Select

            Next i

            If (selectedcollection_copy.Count > 0) Then

                For n = 0 To selectedcollection_copy.Count - 1
                    ' Items are removed by reference rather than by index, so the earlier removals
                    ' do not disturb the later ones.
                    mselectedobject.Remove(selectedcollection_copy.Item(n))

                Next n

            End If

            If (selectobjectcollection2.Count > 0) Then

                For n = 0 To selectobjectcollection2.Count - 1
                    ' Removes the matching entries from the second parallel collection, keeping it
                    ' aligned with mselectedobject.
                    mselectobject2.Remove(selectobjectcollection2.Item(n))

                Next n

            End If

            If (selectobjectcollection3.Count > 0) Then

                For n = 0 To selectobjectcollection3.Count - 1
                    ' Failed items lose their outline from both the outline list and the design
                    ' surface, so only copied items stay drawn.
                    mselectobject3.Remove(selectobjectcollection3.Item(n))
                    DesignSurface1.DeleteObject(selectobjectcollection3.Item(n))

                Next n

            End If

            ' The group rectangle becomes the active selection again and moves by the same scaled
            ' offset, so it frames the copies.
            DesignSurface1.SelectedObject = mselectrect
            mselectrect.X = mselectrect.X + dx * convertGraphLength
            mselectrect.Y = mselectrect.Y + dz * convertGraphLength

            ' The new rectangle origin is stored in init_x and init_z as the starting point for
            ' later moves of the group.
            init_x = mselectrect.X
            init_z = mselectrect.Y

            ' Each remaining outline is deleted and then appended again, which places it at the
            ' end of drawingObjects.
            For k = 0 To mselectobject3.Count - 1

                DesignSurface1.DeleteObject(mselectobject3.Item(k))
                DesignSurface1.drawingObjects.Add(mselectobject3.Item(k))
            Next k

            ' A final repaint shows the new copies, their outlines and the moved group rectangle
            ' together.
            DesignSurface1.Invalidate()
            ' True is returned once the copy pass has run, even if some items were dropped in the
            ' Else branches.
            Return True
        Else

            ' Refusal path: nothing has been copied or moved yet except SBox, so restoring SBox is
            ' the only undo needed.
            MsgBox("The group of objects will go outside the Room. Hence not creating the copy of the group.", vbInformation, "CoolSim")
            SBox.X = br_x
            SBox.Y = br_y
            ' False tells the caller that the group was left unchanged.
            Return False

        End If


    End Function
End Class
