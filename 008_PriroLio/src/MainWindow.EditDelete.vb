' Deletes whatever is selected on the drawing surface when the delete menu or toolbar button is
' clicked. The handler works in a fixed order. It first handles grid objects and a mode check that
' can offer to save the result as a new model. It then asks for confirmation, saves the scratch
' state, and sends the selected object to the matching type-specific delete routine. For the two
' group-selection kinds, it deletes each member one by one and then clears the selection lists,
' the selection rectangle and the copy buffer. If the user chose to save as a new model, it then
' opens the save-as flow.
Imports Tool.DrawArea
Imports Tool.ArrowLine
Imports Tool.GraphicsList
Imports Tool.Rectangles
Imports Tool.UpdateRestore
Imports Tool.Connector

Imports System.IO.Ports
Imports Microsoft.Win32
Imports System.Math
Imports PriroLio.Structures
Imports PriroLio.GlobalFns


Imports PriroLio.GraphicObjects


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Private selected As Boolean

#Region "Delete Menu/Toolbar Button Click"
    ''' <summary>
    ''' Single entry point for deleting. The delete routines called from here run only after this
    ''' handler has set DesignSurface1.SelectedObject and the matching id field for the object being
    ''' removed.
    ''' </summary>
    Private Sub editDeleteBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editDeleteBttn.Click
        Dim myValue As Integer
        Dim roomValue As Integer
        Dim roomvalue1 As Integer

        Dim cache As GraphicObjects.GraphicObject
        cache = DesignSurface1.SelectedObject
        ' A value of -1 means "no save-as requested". It becomes 0 only when the user accepts the
        ' save-as-new-model prompt, and that value is what triggers the block at the end of the
        ' handler.
        roomvalue1 = -1
        ' With nothing selected there is nothing to delete, and every later step reads
        ' SelectedObject.Type, so the handler exits at once.
        If DesignSurface1.SelectedObject Is Nothing Then
            Exit Sub
        End If
        ' Grid objects ("GRID" or "BGRID") are removed immediately, without the confirmation
        ' prompt that other objects get.
        If DesignSurface1.SelectedObject.Type = "GRID" Or DesignSurface1.SelectedObject.Type = "BGRID" Then
            DesignSurface1.DeleteObject(DesignSurface1.SelectedObject)
        End If
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' The save-as prompt appears only when dis_mode1 is 0 and dis_mode2 is non-zero. With
            ' any other combination the handler goes straight to the confirmation prompt.
            If ModeModule.dis_mode1 = 0 Then
                If ModeModule.dis_mode2 <> 0 Then
                    ' Choosing OK here does not save anything yet. It only records the choice in
                    ' roomvalue1, and the save-as dialog opens after the deletion has finished.
                    roomValue = MsgBox("The model will be modified, do you want to save it as a new model?", MsgBoxStyle.OkCancel, "CoolSim")
                    If roomValue = MsgBoxResult.Ok Then
                        roomvalue1 = 0
                    Else
                        ' On Cancel the delete is abandoned. The room becomes the selected object,
                        ' only the room edit tab is shown and refreshed, dis_mode2 is set to 1,
                        ' and any dummy block is removed before exiting.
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
                        If Not dummyblock Is Nothing Then
                            DesignSurface1.DeleteObject(dummyblock)
                            dummyblock = Nothing
                        End If
                        Exit Sub
                    End If
                End If

            End If
        End If

        ' Restores the selection captured at entry, so the confirmation prompt and the type
        ' dispatch below act on the object the user originally selected.
        DesignSurface1.SelectedObject = cache

        ' The dummy block is removed from the surface whether or not the user then confirms the
        ' deletion.
        If Not dummyblock Is Nothing Then
            DesignSurface1.DeleteObject(dummyblock)
            dummyblock = Nothing
        End If

        ' Only OK continues. Cancel leaves everything as it is apart from the dummy block that was
        ' already removed.
        myValue = MsgBox("Are you sure you want to delete the selected object? ", MsgBoxStyle.OkCancel, "Delete Selected Object")

        If myValue = MsgBoxResult.Ok Then
            ' The scratch state is saved once, before any object is removed, including before
            ' every member of a group selection.
            SaveTheScratch()
            ' objectType keeps its default value of 0 when no test below matches, so any unlisted
            ' type (for example the room) reaches Case 0. The type strings are compared exactly,
            ' so "supcool" must be lowercase. For example, Type "RACKS" maps to 2, and the
            ' dispatch then calls deletetheRack.
            Dim objectType As Integer
            If DesignSurface1.SelectedObject.Type = "CRAC" Then
                objectType = 1 ' CRACs
            End If
            If DesignSurface1.SelectedObject.Type = "RACK" Or DesignSurface1.SelectedObject.Type = "RACKS" Then
                objectType = 2 ' Racks
            End If
            If DesignSurface1.SelectedObject.Type = "TILE" Or DesignSurface1.SelectedObject.Type = "TILES" Then
                objectType = 3 ' Tiles
            End If
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                objectType = 4 ' Block
            End If
            If DesignSurface1.SelectedObject.Type = "BAFFLE" Then
                objectType = 5 ' BAFFLE
            End If
            If DesignSurface1.SelectedObject.Type = "CABLE" Then
                objectType = 6 ' CABLE
            End If
            If DesignSurface1.SelectedObject.Type = "GRILL" Then
                objectType = 7 ' GRILL
            End If
            If DesignSurface1.SelectedObject.Type = "supcool" Then
                objectType = 8 'supcool
            End If

            ' "SELECT2" and "SELECT" are the two group selections. Each is backed by its own set
            ' of lists and its own selection rectangle, handled by Case 10 and Case 9
            ' respectively.
            If DesignSurface1.SelectedObject.Type = "SELECT2" Then
                objectType = 10
            End If
            If DesignSurface1.SelectedObject.Type = "SELECT" Then
                objectType = 9
            End If


            Select Case objectType
                ' Types that were not recognised are refused with a message, and nothing is
                ' deleted.
                Case 0
                    MsgBox(" Deletion of Room is not allowed", MsgBoxStyle.Information)

                ' Clears SelectedObject first, then deletes each member of selectedObject through
                ' the same per-type routine used for a single selection.
                Case 9
                    DesignSurface1.SelectedObject = Nothing
                    ' For each member, the code finds the live entry (flag = True) in that type's
                    ' array whose name matches, and makes it the current selection. For example, a
                    ' RACK matching rackObject(3) sets SelectedObject to
                    ' rackObject(3).rackGraphicobject, calls editrackUpdate, sets Rack_id to 3,
                    ' and only then calls deletetheRack.
                    For i As Integer = 0 To selectedObject.Count - 1
                        Dim otype As String = selectedObject(i).Type
                        Select Case otype
                            Case "CRAC"
                                ' Exit For stops at the first live match, so if two live CRACs
                                ' share a name, only the lower index is used.
                                For k As Integer = 0 To crack_count - 1
                                    If crackObject(k).flag = True Then
                                        If selectedObject(i).Name = crackObject(k).name Then
                                            DesignSurface1.SelectedObject = crackObject(k).crackGraphicObject
                                            editCrackUpdate()
                                            Me.Crac_id = k
                                            Exit For
                                        End If
                                    End If
                                Next
                                ' The delete routine is called after the search loop, whether or
                                ' not the search found a match.
                                deletetheCRAC()
                            Case "RACK"
                                For l As Integer = 0 To rack_count - 1
                                    If rackObject(l).flag = True Then
                                        If selectedObject(i).Name = rackObject(l).name Then
                                            DesignSurface1.SelectedObject = rackObject(l).rackGraphicobject
                                            editrackUpdate()
                                            Me.Rack_id = l
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheRack()
                            Case "TILE"
                                For m As Integer = 0 To tile_count - 1
                                    If tileobject(m).flag = True Then
                                        If selectedObject(i).Name = tileobject(m).name Then
                                            DesignSurface1.SelectedObject = tileobject(m).tileGraphicobject
                                            editTileUpdate()
                                            Me.Tile_id = m
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheTile()
                            Case "supcool"
                                For n As Integer = 0 To SupCool_count - 1
                                    If SupCoolobject(n).flag = True Then
                                        If selectedObject(i).Name = SupCoolobject(n).name Then
                                            DesignSurface1.SelectedObject = SupCoolobject(n).SupCoolGraphicobject
                                            editSupCoolUpdate()
                                            Me.SupCool_id = n
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheSupcool()
                            Case "GRILL"
                                For j As Integer = 0 To gril_count - 1
                                    If grilobject(j).flag = True Then
                                        If selectedObject(i).Name = grilobject(j).name Then
                                            DesignSurface1.SelectedObject = grilobject(j).grilGraphicobject
                                            editGrilUpdate()
                                            Me.Gril_id = j
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheGril()
                            Case "CABLE"
                                For k As Integer = 0 To cable_count - 1
                                    If cableObject(k).flag = True Then
                                        If selectedObject(i).Name = cableObject(k).name Then
                                            DesignSurface1.SelectedObject = cableObject(k).cablegraphicobject
                                            editcableUpdate()
                                            Me.Cable_id = k
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletethecable()
                            Case "BAFFLE"
                                ' Baffles are held in the arlBaffleObject list rather than in an
                                ' array with a separate count, so the loop is bounded by the
                                ' list's Count.
                                For j As Integer = 0 To arlBaffleObject.Count - 1
                                    If arlBaffleObject(j).flag Then
                                        If selectedObject(i).Name = arlBaffleObject(j).name Then
                                            DesignSurface1.SelectedObject = arlBaffleObject(j).baffleGraphicObject
                                            editBaffleupdate()
                                            Me.Baffle_id = j
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheBaffle()
                        


                            Case "BLOCK"
                                For l As Integer = 0 To block_count - 1
                                    If blockObject(l).flag = True Then
                                        If selectedObject(i).Name = blockObject(l).name Then
                                            DesignSurface1.SelectedObject = blockObject(l).blockgraphicobject
                                            editblockupdate()
                                            Me.Block_id = l
                                            Exit For
                                        End If

                                    End If

                                Next
                                deletetheBlock()
                            ' Member types with no delete routine are skipped silently and stay on
                            ' the surface.
                            Case Else

                        End Select

                    Next
                    ' After every member has been handled, the selection list and its rectangle
                    ' are discarded, so a later delete cannot act on the same group again.
                    selectedObject.Clear()
                    DesignSurface1.DeleteObject(selectRect)
                    selectRect = Nothing
                    ' The helper objects in selectobject2 and selectobject3 are deleted only if
                    ' the surface still holds them, because some may already have been removed.
                    ' The lists are cleared afterwards either way.
                    For i As Integer = 0 To selectobject2.Count - 1
                        If DesignSurface1.DrawingObjects.Contains(selectobject2.Item(i)) Then
                            DesignSurface1.DeleteObject(selectobject2.Item(i))
                            DesignSurface1.Invalidate()
                        End If
                    Next
                    selectobject2.Clear()
                    For i As Integer = 0 To selectobject3.Count - 1
                        If DesignSurface1.DrawingObjects.Contains(selectobject3.Item(i)) Then
                            DesignSurface1.DeleteObject(selectobject3.Item(i))
                            DesignSurface1.Invalidate()
                        End If
                    Next
                    selectobject3.Clear()
                    ' Empties the copy lists (cselected*) and SelectCopy, so a later paste cannot
                    ' bring back the objects that were just deleted.
                    cselectedobject.Clear()
                    cselectobject2.Clear()
                    cselectobject3.Clear()
                    Me.SelectCopy = Nothing
                ' Does the same work as Case 9, but for the second group selection, using
                ' mselectedobject, mselectrect and mselectobject2/3.
                Case 10
                    DesignSurface1.SelectedObject = Nothing
                    ' Each member is matched by name against live entries and made the current
                    ' selection, with its id field set, before its type's delete routine is
                    ' called.
                    For j As Integer = 0 To mselectedobject.Count - 1
                        Dim otype As String = mselectedobject(j).Type
                        Select Case otype
                            Case "CRAC"
                                For k As Integer = 0 To crack_count - 1
                                    If crackObject(k).flag = True Then
                                        If mselectedobject(j).Name = crackObject(k).name Then
                                            DesignSurface1.SelectedObject = crackObject(k).crackGraphicObject
                                            editCrackUpdate()
                                            Me.Crac_id = k
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheCRAC()
                            Case "RACK"
                                For l As Integer = 0 To rack_count - 1
                                    If rackObject(l).flag = True Then
                                        If mselectedobject(j).Name = rackObject(l).name Then
                                            DesignSurface1.SelectedObject = rackObject(l).rackGraphicobject
                                            editrackUpdate()
                                            Me.Rack_id = l
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheRack()
                            Case "TILE"
                                For m As Integer = 0 To tile_count - 1
                                    If tileobject(m).flag = True Then
                                        If mselectedobject(j).Name = tileobject(m).name Then
                                            DesignSurface1.SelectedObject = tileobject(m).tileGraphicobject
                                            editTileUpdate()
                                            Me.Tile_id = m
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheTile()
                            Case "supcool"
                                For n As Integer = 0 To SupCool_count - 1
                                    If SupCoolobject(n).flag = True Then
                                        If mselectedobject(j).Name = SupCoolobject(n).name Then
                                            DesignSurface1.SelectedObject = SupCoolobject(n).SupCoolGraphicobject
                                            editSupCoolUpdate()
                                            Me.SupCool_id = n
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheSupcool()
                            Case "GRILL"
                                For o As Integer = 0 To gril_count - 1
                                    If grilobject(o).flag = True Then
                                        If mselectedobject(j).Name = grilobject(o).name Then
                                            DesignSurface1.SelectedObject = grilobject(o).grilGraphicobject
                                            editGrilUpdate()
                                            Me.Gril_id = o
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheGril()
                            Case "CABLE"
                                For p As Integer = 0 To cable_count - 1
                                    If cableObject(p).flag = True Then
                                        If mselectedobject(j).Name = cableObject(p).name Then
                                            DesignSurface1.SelectedObject = cableObject(p).cablegraphicobject
                                            editcableUpdate()
                                            Me.Cable_id = p
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletethecable()
                            Case "BAFFLE"
                                For k As Integer = 0 To arlBaffleObject.Count - 1
                                    If arlBaffleObject(k).flag Then
                                        If mselectedobject(j).Name = arlBaffleObject(k).name Then
                                            DesignSurface1.SelectedObject = arlBaffleObject(k).baffleGraphicObject
                                            editBaffleupdate()
                                            Me.Baffle_id = k
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheBaffle()

                            Case "BLOCK"
                                For p As Integer = 0 To block_count - 1
                                    If blockObject(p).flag = True Then
                                        If mselectedobject(j).Name = blockObject(p).name Then
                                            DesignSurface1.SelectedObject = blockObject(p).blockgraphicobject
                                            editblockupdate()
                                            Me.Block_id = p
                                            Exit For
                                        End If
                                    End If
                                Next
                                deletetheBlock()
                            Case Else

                        End Select

                    Next
                    ' Discards the second group selection and its rectangle after all of its
                    ' members have been handled.
                    mselectedobject.Clear()
                    DesignSurface1.DeleteObject(mselectrect)
                    mselectrect = Nothing
                    ' The Contains check means only helper objects still on the surface are
                    ' deleted, and Invalidate asks for a repaint after each removal.
                    For j As Integer = 0 To mselectobject2.Count - 1
                        If DesignSurface1.DrawingObjects.Contains(mselectobject2.Item(j)) Then
                            DesignSurface1.DeleteObject(mselectobject2.Item(j))
                            DesignSurface1.Invalidate()
                        End If
                    Next
                    mselectobject2.Clear()
                    For j As Integer = 0 To mselectobject3.Count - 1
                        If DesignSurface1.DrawingObjects.Contains(mselectobject3.Item(j)) Then
                            DesignSurface1.DeleteObject(mselectobject3.Item(j))
                            DesignSurface1.Invalidate()
                        End If
                    Next
                    mselectobject3.Clear()

                    ' The copy lists and SelectCopy are cleared here as well, just as after the
                    ' first group selection.
                    cselectedobject.Clear()
                    cselectobject2.Clear()
                    cselectobject3.Clear()

                    Me.SelectCopy = Nothing
                Case 1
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
            End Select

            ' Runs only when the user accepted the save-as-new-model prompt earlier.
            If roomvalue1 = 0 Then

                ' dis_mode2 is set to 2 and dis_mode1 to 1 for the duration of the save-as call,
                ' and both stay at those values if the dialog does not change fname.
                ModeModule.dis_mode2 = 2
                ModeModule.dis_mode1 = 1
                Dim temp As String
                ' The current file name is kept so the code can tell afterwards whether the
                ' save-as actually produced a new file.
                temp = fname
                DesignSurface1.SelectedObject = Nothing
                ' SimName and SimLoc are emptied before the save-as call, and again if the file
                ' name changes.
                SimName = ""
                SimLoc = ""
                ' Reuses the Save As menu handler, passing on this click's sender and event
                ' arguments.
                saveAsMenu_Click(sender, e)

                ' A changed fname means a new file was saved, so both mode flags go back to 0 and
                ' the simulation name and location are cleared again.
                If temp <> fname Then
                    ModeModule.dis_mode2 = 0
                    ModeModule.dis_mode1 = 0
                    SimName = ""
                    SimLoc = ""
                    Exit Sub
                End If

            End If
        End If

    End Sub

#End Region

    
End Class
