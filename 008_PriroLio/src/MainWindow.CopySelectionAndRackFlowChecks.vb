' Copies a whole group selection to an offset position, checks rack air flow before use, and
' provides a few geometry and unit helpers for the room layout. copyTheSelect first tests the
' shifted selection rectangle against the room. It then moves the outline shapes in selectobject3.
' For each selected item it finds the matching live object by name, runs that type's edit-update
' and copy routines, and swaps the new copy into the three parallel selection lists.
' checkTheRackCFM and checkTheRackCableflow walk the active racks and stop at the first failing
' rack with a message box and False, while FindRackForModelFile supplies the stored model entries
' that checkTheRackCFM reads for rack-builder racks.
Imports PriroLio.GraphicObjects
Imports System.Drawing.Drawing2D
Imports PriroLio.BusinessLogics
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    '--------------------Copy the complete selection----------------------
    '------------end1--------------------------------------------

    Public Function copyTheSelect(ByVal selectobj As GraphicObject, ByVal dx As Double, ByVal dz As Double) As Boolean
        ' Returns False and changes nothing if the shifted selection fails the room test;
        ' otherwise it copies the supported items by dx, dz and moves the selection rectangle onto
        ' the copies. selectedObject, selectobject2 and selectobject3 are indexed together by i,
        ' so they must hold the same items in the same order.
        Dim X, Y As Integer
        ' A separate rectangle is built so the room test can use the shifted position while
        ' selectRect itself stays put until the copies are made.
        Dim rectselect As New RectangleGraphic(selectRect.X, selectRect.Y, selectRect.Width, selectRect.Height)
        X = CInt(rectselect.X)
        Y = CInt(rectselect.Y)
        ' dx and dz are model offsets; multiplying by convertGraphLength turns them into drawing
        ' units, e.g. dx = 2 with a factor of 20 shifts X by 40.
        rectselect.X += dx * convertGraphLength
        rectselect.Y += dz * convertGraphLength

        ' Pat is form-level and reused, so it is cleared before the shifted rectangle is added;
        ' the rectangle's values are rounded to integers by CInt.
        Pat.Reset()
        With rectselect
            Pat.AddRectangle(New Rectangle(CInt(.X), CInt(.Y), CInt(.Width), CInt(.Height)))
        End With
        Dim R As New Region(Pat)
        ' Only the Boolean result of intersect_select is kept, so the Region can be disposed
        ' straight away.
        Dim outsideRoom As Boolean = intersect_select(R)
        R.Dispose()
        If outsideRoom = True Then
            MsgBox("The group of objects will go outside the Room. Hence not creating the copy of the group.", MsgBoxStyle.Information, "CoolSim")
            Return False
        Else
            ' One collection per selection list for items whose copy did not produce an active new
            ' object.
            Dim removeObject As New GraphicObjectCollection
            Dim rSelectObj2 As New GraphicObjectCollection
            Dim rSelectObj3 As New GraphicObjectCollection

            Dim i, j, h, l As Integer
            ' Outlines are shifted before any copy is made. Polygon outlines carry their shape in
            ' pts, so each point is moved instead of X and Y.
            l = selectobject3.Count - 1
            For i = 0 To l
                If selectobject3.Item(i).polygon = False Then
                    selectobject3.Item(i).X += dx * convertGraphLength
                    selectobject3.Item(i).Y += dz * convertGraphLength
                Else
                    For j = 0 To selectobject3.Item(i).pts.Length - 1
                        selectobject3.Item(i).pts(j).X += dx * convertGraphLength
                        selectobject3.Item(i).pts(j).Y += dz * convertGraphLength
                    Next
                End If
            Next
            DesignSurface1.Invalidate()
            l = selectedObject.Count - 1
            ' Every case follows the same steps: find the active object whose name matches, make
            ' it the surface selection, call the type's edit-update, remember its index in the
            ' form-level id, copy it with the offset, then inspect the last slot of that type's
            ' store.
            For i = 0 To l
                Select Case selectedObject.Item(i).Type
                    ' A type not listed here falls through, so its entries stay in all three lists
                    ' with only the earlier outline shift applied.
                    Case "CRAC"
                        For h = 0 To crack_count - 1
                            If crackObject(h).flag = True Then
                                If selectedObject.Item(i).Name = crackObject(h).name Then
                                    DesignSurface1.SelectedObject = crackObject(h).crackGraphicObject
                                    editCrackUpdate()
                                    ' Crac_id is form-level state and keeps its value after the
                                    ' loop; copyTheCRAC reads the object at that index.
                                    Crac_id = h
                                    Exit For
                                End If
                            End If
                        Next
                        ' The last argument 1 is passed by every copy call here; the supcool,
                        ' baffle and block calls also take an extra 0 before it.
                        copyTheCRAC(crackObject(Crac_id).crackGraphicObject, dx, dz, 1)
                        ' Success is judged by the last slot, crack_count - 1, being active, which
                        ' is where the new copy is expected. Its type and name then replace slot i
                        ' in all three lists, so the selection now follows the copy. The surface
                        ' selection then goes back to selectRect.
                        If crackObject(crack_count - 1).flag = True Then
                            selectobject2.Item(i).Type = crackObject(crack_count - 1).crackGraphicObject.Type
                            selectobject2.Item(i).Name = crackObject(crack_count - 1).crackGraphicObject.Name
                            selectobject3.Item(i).Type = crackObject(crack_count - 1).crackGraphicObject.Type
                            selectobject3.Item(i).Name = crackObject(crack_count - 1).crackGraphicObject.Name
                            selectedObject.Item(i) = crackObject(crack_count - 1).crackGraphicObject
                            DesignSurface1.SelectedObject = selectRect
                        Else
                            ' Failed items are only collected here, because removing them inside
                            ' the loop would shift the indices that i still uses across the three
                            ' lists.
                            removeObject.Add(selectedObject.Item(i))
                            rSelectObj2.Add(selectobject2.Item(i))
                            rSelectObj3.Add(selectobject3.Item(i))
                        End If

                    Case "RACK"
                        For h = 0 To rack_count - 1
                            If rackObject(h).flag = True Then
                                If selectedObject.Item(i).Name = rackObject(h).name Then
                                    DesignSurface1.SelectedObject = rackObject(h).rackGraphicobject
                                    editrackUpdate()
                                    Rack_id = h
                                    Exit For
                                End If
                            End If
                        Next
                        copyTheRack(rackObject(Rack_id).rackGraphicobject, dx, dz, 1)
                        If rackObject(rack_count - 1).flag = True Then
                            selectobject2.Item(i).Type = rackObject(rack_count - 1).rackGraphicobject.Type
                            selectobject2.Item(i).Name = rackObject(rack_count - 1).rackGraphicobject.Name
                            selectobject3.Item(i).Type = rackObject(rack_count - 1).rackGraphicobject.Type
                            selectobject3.Item(i).Name = rackObject(rack_count - 1).rackGraphicobject.Name
                            selectedObject.Item(i) = rackObject(rack_count - 1).rackGraphicobject
                            DesignSurface1.SelectedObject = selectRect
                        Else
                            removeObject.Add(selectedObject.Item(i))
                            rSelectObj2.Add(selectobject2.Item(i))
                            rSelectObj3.Add(selectobject3.Item(i))
                        End If

                    Case "TILE"
                        For h = 0 To tile_count - 1
                            If tileobject(h).flag = True Then
                                If selectedObject.Item(i).Name = tileobject(h).name Then
                                    DesignSurface1.SelectedObject = tileobject(h).tileGraphicobject
                                    editTileUpdate()
                                    Tile_id = h
                                    Exit For
                                End If
                            End If
                        Next
                        copyTheTile(tileobject(Tile_id).tileGraphicobject, dx, dz, 1)
                        If tileobject(tile_count - 1).flag = True Then
                            selectobject2.Item(i).Type = tileobject(tile_count - 1).tileGraphicobject.Type
                            selectobject2.Item(i).Name = tileobject(tile_count - 1).tileGraphicobject.Name
                            selectobject3.Item(i).Type = tileobject(tile_count - 1).tileGraphicobject.Type
                            selectobject3.Item(i).Name = tileobject(tile_count - 1).tileGraphicobject.Name
                            selectedObject.Item(i) = tileobject(tile_count - 1).tileGraphicobject
                            DesignSurface1.SelectedObject = selectRect
                        Else
                            removeObject.Add(selectedObject.Item(i))
                            rSelectObj2.Add(selectobject2.Item(i))
                            rSelectObj3.Add(selectobject3.Item(i))
                        End If

                    Case "supcool"
                        For h = 0 To SupCool_count - 1
                            If SupCoolobject(h).flag = True Then
                                If selectedObject.Item(i).Name = SupCoolobject(h).name Then
                                    DesignSurface1.SelectedObject = SupCoolobject(h).SupCoolGraphicobject
                                    editSupCoolUpdate()
                                    SupCool_id = h
                                    Exit For
                                End If
                            End If
                        Next
                        copytheSupCool(SupCoolobject(SupCool_id).SupCoolGraphicobject, dx, dz, 0, 1)
                        If SupCoolobject(SupCool_count - 1).flag = True Then
                            selectobject2.Item(i).Type = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Type
                            selectobject2.Item(i).Name = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Name
                            selectobject3.Item(i).Type = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Type
                            selectobject3.Item(i).Name = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Name
                            selectedObject.Item(i) = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject
                            DesignSurface1.SelectedObject = selectRect
                        Else
                            removeObject.Add(selectedObject.Item(i))
                            rSelectObj2.Add(selectobject2.Item(i))
                            rSelectObj3.Add(selectobject3.Item(i))
                        End If

                    Case "GRILL"
                        For h = 0 To gril_count - 1
                            If grilobject(h).flag = True Then
                                If selectedObject.Item(i).Name = grilobject(h).name Then
                                    DesignSurface1.SelectedObject = grilobject(h).grilGraphicobject
                                    editGrilUpdate()
                                    Gril_id = h
                                    Exit For
                                End If
                            End If
                        Next
                        copyTheGrill(grilobject(Gril_id).grilGraphicobject, dx, dz, 1)
                        If grilobject(gril_count - 1).flag = True Then
                            selectobject2.Item(i).Type = grilobject(gril_count - 1).grilGraphicobject.Type
                            selectobject2.Item(i).Name = grilobject(gril_count - 1).grilGraphicobject.Name
                            selectobject3.Item(i).Type = grilobject(gril_count - 1).grilGraphicobject.Type
                            selectobject3.Item(i).Name = grilobject(gril_count - 1).grilGraphicobject.Name
                            selectedObject.Item(i) = grilobject(gril_count - 1).grilGraphicobject
                            DesignSurface1.SelectedObject = selectRect
                        Else
                            removeObject.Add(selectedObject.Item(i))
                            rSelectObj2.Add(selectobject2.Item(i))
                            rSelectObj3.Add(selectobject3.Item(i))
                        End If

                    Case "CABLE"
                        For h = 0 To cable_count - 1
                            If cableObject(h).flag = True Then
                                If selectedObject.Item(i).Name = cableObject(h).name Then
                                    DesignSurface1.SelectedObject = cableObject(h).cablegraphicobject
                                    editcableUpdate()
                                    Cable_id = h
                                    Exit For
                                End If
                            End If
                        Next
                        copyTheCable(cableObject(Cable_id).cablegraphicobject, dx, dz, 1)
                        If cableObject(cable_count - 1).flag = True Then
                            selectobject2.Item(i).Type = cableObject(cable_count - 1).cablegraphicobject.Type
                            selectobject2.Item(i).Name = cableObject(cable_count - 1).cablegraphicobject.Name
                            selectobject3.Item(i).Type = cableObject(cable_count - 1).cablegraphicobject.Type
                            selectobject3.Item(i).Name = cableObject(cable_count - 1).cablegraphicobject.Name
                            selectedObject.Item(i) = cableObject(cable_count - 1).cablegraphicobject
                            DesignSurface1.SelectedObject = selectRect
                        Else
                            removeObject.Add(selectedObject.Item(i))
                            rSelectObj2.Add(selectobject2.Item(i))
                            rSelectObj3.Add(selectobject3.Item(i))
                        End If

                    Case "BAFFLE"
                        ' Baffles are kept in the list arlBaffleObject, so the search runs to its
                        ' Count rather than to a separate counter.
                        For h = 0 To arlBaffleObject.Count - 1
                            If arlBaffleObject(h).flag Then
                                If selectedObject.Item(i).Name = arlBaffleObject(h).name Then
                                    DesignSurface1.SelectedObject = arlBaffleObject(h).bafflerecObject
                                    editBaffleupdate()
                                    Baffle_id = h
                                    Exit For
                                End If
                            End If
                        Next
                        copyTheBaffle(arlBaffleObject(Baffle_id).bafflerecObject, dx, dz, 0, 1)
                        If arlBaffleObject(baffle_count - 1).flag Then
                            selectobject2.Item(i).Type = arlBaffleObject(baffle_count - 1).bafflerecObject.Type
                            selectobject2.Item(i).Name = arlBaffleObject(baffle_count - 1).bafflerecObject.Name
                            selectobject3.Item(i).Type = arlBaffleObject(baffle_count - 1).bafflerecObject.Type
                            selectobject3.Item(i).Name = arlBaffleObject(baffle_count - 1).bafflerecObject.Name
                            selectedObject.Item(i) = arlBaffleObject(baffle_count - 1).bafflerecObject
                            DesignSurface1.SelectedObject = selectRect
                        Else
                            removeObject.Add(selectedObject.Item(i))
                            rSelectObj2.Add(selectobject2.Item(i))
                            rSelectObj3.Add(selectobject3.Item(i))
                        End If

                    Case "BLOCK"
                        For h = 0 To block_count - 1
                            If blockObject(h).flag = True Then
                                If selectedObject.Item(i).Name = blockObject(h).name Then
                                    DesignSurface1.SelectedObject = blockObject(h).blockgraphicobject
                                    editblockupdate()
                                    Block_id = h
                                    Exit For
                                End If
                            End If
                        Next
                        copyTheBlock(blockObject(Block_id).blockgraphicobject, dx, dz, 0, 1)
                        If blockObject(block_count - 1).flag = True Then
                            selectobject2.Item(i).Type = blockObject(block_count - 1).blockgraphicobject.Type
                            selectobject2.Item(i).Name = blockObject(block_count - 1).blockgraphicobject.Name
                            selectobject3.Item(i).Type = blockObject(block_count - 1).blockgraphicobject.Type
                            selectobject3.Item(i).Name = blockObject(block_count - 1).blockgraphicobject.Name
                            selectedObject.Item(i) = blockObject(block_count - 1).blockgraphicobject
                            DesignSurface1.SelectedObject = selectRect
                        Else
                            removeObject.Add(selectedObject.Item(i))
                            rSelectObj2.Add(selectobject2.Item(i))
                            rSelectObj3.Add(selectobject3.Item(i))
                        End If

                End Select
            Next
            ' Removal happens after the loop, and each list drops only its own failed entries.
            If removeObject.Count > 0 Then
                For j = 0 To removeObject.Count - 1
                    selectedObject.Remove(removeObject.Item(j))
                Next
            End If
            If rSelectObj2.Count > 0 Then
                For j = 0 To rSelectObj2.Count - 1
                    selectobject2.Remove(rSelectObj2.Item(j))
                Next
            End If
            If rSelectObj3.Count > 0 Then
                For j = 0 To rSelectObj3.Count - 1
                    selectobject3.Remove(rSelectObj3.Item(j))
                    ' Outlines of failed items are also deleted from the design surface so no
                    ' shape stays behind for an item that was not copied.
                    DesignSurface1.DeleteObject(rSelectObj3.Item(j))
                Next
            End If
            ' Only after the copies does selectRect move by the same offset, and init_x and init_z
            ' take its new corner, so they match the copied group.
            DesignSurface1.SelectedObject = selectRect
            selectRect.X += dx * convertGraphLength
            selectRect.Y += dz * convertGraphLength
            init_x = selectRect.X
            init_z = selectRect.Y
            ' Each remaining outline is deleted and then added again, which puts it at the end of
            ' drawingObjects.
            For i = 0 To selectobject3.Count - 1
                DesignSurface1.DeleteObject(selectobject3.Item(i))
                DesignSurface1.drawingObjects.Add(selectobject3.Item(i))
            Next
            DesignSurface1.Invalidate()
            Return True
        End If
    End Function

    Public Function findtheNumVert(ByVal xs As Double, ByVal zs As Double, ByVal len As Double, ByVal wid As Double, ByVal id As Integer) As Integer
        Dim num As Integer
        Select Case id
            Case 0
                ' xs cancels on both sides, so each test is simply len below a threshold, and the
                ' thresholds rise in order. For example, len = 0.7 fails the first two tests and
                ' passes the third, giving 13, while a len at or above the last threshold gives
                ' 16. Any id other than 0 leaves num at 0.
                If (xs - 0.5877800000000004) < (xs - len) Then
                    num = 11
                ElseIf (xs - 0.6541000000000015) < (xs - len) Then
                    num = 12
                ElseIf (xs - 0.7167100000000008) < (xs - len) Then
                    num = 13
                ElseIf (xs - 0.7620000000000005) < (xs - len) Then
                    num = 14
                ElseIf (xs - 0.7620000000000005) < (xs - len) Then
                    num = 14
                Else
                    num = 16
                End If
        End Select
        Return num
    End Function

    Public Function FindRackForModelFile(ByVal strrackname As String) As Object()
        ' Scans ArrAllRackInfo for an entry whose first element is a RackBuilderVO with
        ' RackUnitName equal to strrackname, and returns that whole Object array, whose elements
        ' checkTheRackCFM reads by rack position. With no match, or after an exception message is
        ' shown, the function falls through and returns Nothing.
        Dim llindex As Integer
        Try
            For llindex = 0 To Me.ArrAllRackInfo.Count - 1
                Dim objField() As Object
                objField = CType(Me.ArrAllRackInfo.Item(llindex), Object())
                Dim objRackInfo As New RackBuilderVO
                ' Entries whose first element is Nothing are skipped rather than cast.
                If Not objField(0) Is Nothing Then
                    objRackInfo = CType(objField(0), RackBuilderVO)
                    If objRackInfo.RackUnitName = strrackname Then
                        Return objField
                    End If
                End If
            Next
        Catch _ex As Exception
            MsgBox(_ex.Message)
        End Try
    End Function

    Public Function returntoMeter(ByVal val As Double) As Double
        ' Multiplies by 0.3048 and rounds to five decimals, e.g. 10 gives 3.048.
        Return Math.Round(val * 0.3048, 5)
    End Function

    Public Function findtheXLoc(ByVal col As Integer) As Double
        Dim t1 As Double = returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit)
        Dim t2 As Double = returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit)
        ' The result depends only on col, sdx and convertGraphLength: col = 3 with sdx /
        ' convertGraphLength = 4 gives 6 + 0.5 * 4 = 8.
        Return 2 * col + 0.5 * sdx / convertGraphLength
    End Function
    Public Function findtheZLoc(ByVal row As Integer) As Double
        Dim t1 As Double = returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit)
        Dim t2 As Double = returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit)
        ' Same rule as findtheXLoc but with row and sdz, so row 0 gives just 0.5 * sdz /
        ' convertGraphLength.
        Return 2 * row + 0.5 * sdz / convertGraphLength
    End Function
    Public Function findthePolygonArea(ByVal pts() As System.Drawing.PointF) As Double
        ' Signed shoelace area of a closed polygon whose first point is not repeated at the end,
        ' because the wrap-around terms are added after each loop. At least one point is required,
        ' since an empty array makes n = -1.
        Dim n As Integer = pts.Length - 1
        Dim xp(n), yp(n) As Double
        Dim forwardSum, backwardSum As Double
        Dim k As Integer
        For k = 0 To n
            xp(k) = pts(k).X
            yp(k) = pts(k).Y
        Next
        ' Example: (0,0), (1,0), (1,1), (0,1) gives forwardSum = 2 and backwardSum = 0, so the area is 1. The
        ' reverse order gives -1.
        forwardSum = 0
        For k = 0 To n - 1
            forwardSum = forwardSum + xp(k) * yp(k + 1)
        Next
        forwardSum = forwardSum + xp(n) * yp(0)
        backwardSum = 0
        For k = 0 To n - 1
            backwardSum = backwardSum + xp(k + 1) * yp(k)
        Next
        backwardSum = backwardSum + xp(0) * yp(n)
        Return 0.5 * (forwardSum - backwardSum)
    End Function

    ''' <summary>
    ''' Returns False with a message at the first active rack, position or server whose estimated
    ''' rise is over 50 or whose flow is below 0.001. It returns True only when every check passes.
    ''' </summary>
    Public Function checkTheRackCFM() As Boolean
        Dim k As Integer
        Dim i, j As Integer
        Dim temp As Double
        Dim den As Double
        ' den comes from the stored density when density.method is set and from the height
        ' otherwise. It is then divided by 16.019 before being used as the divisor of each
        ' estimate.
        If density.method Then
            den = returnDenusingUnit(density.density, density.denunit)
        Else
            den = returnTheDensity(returntoKm(density.height, density.hghunit))
        End If
        den = den / 16.019
        For k = 0 To rack_count - 1
            If rackObject(k).flag Then
                ' Racks with RackBuilderFlag 0 are checked from their own heat load, flow and rise
                ' arrays; other racks are checked server by server from their model entry.
                If rackObject(k).RackBuilderFlag = 0 Then
                    ' With inds set, each of the num positions is checked; otherwise only position
                    ' 0 is checked.
                    If rackObject(k).inds = True Then
                        For j = 0 To rackObject(k).num - 1
                            If rackObject(k).thermalCond = 0 Then
                                ' With thermalCond 0, the rise is estimated as watts * 3.4123 /
                                ' (CFM * 60 * 0.24) / den. For example, 1000 W at 200 CFM gives
                                ' 3412.3 / 2880 ≈ 1.185, and with den = 1.2 / 16.019 ≈ 0.0749 the
                                ' rise is about 15.8, under 50. Other thermalCond values use
                                ' tempRise converted by returntempusingUnit.
                                temp = returntoWatt(rackObject(k).heatload(j), rackObject(k).heatloadunit(j))
                                temp = temp * 3.4123 / (returntoCFM(rackObject(k).flowRate(j), rackObject(k).flowRateUnit(j)) * 60 * 0.24)
                                temp = temp / den
                            Else
                                temp = CDbl(returntempusingUnit(rackObject(k).tempRise(j), rackObject(k).tempRiseunit(j)))
                            End If
                            If temp > 50 Then
                                MsgBox("Estimated temperature rise across rack """ & rackObject(k).name & """ is greater than 50 F." & vbLf & vbCr & "Please change the heat load or the CFM thorugh this rack.", MsgBoxStyle.Information, "CoolSim")
                                Return False
                            End If
                            ' The flow test runs even when the rise passed, so a position with a
                            ' stored rise but a converted flow below 0.001 still fails.
                            If returntoCFM(rackObject(k).flowRate(j), rackObject(k).flowRateUnit(j)) < 0.001 Then
                                MsgBox("CFM thorugh a Rack can not be zero. Please specify a non zero CFM thorugh """ & rackObject(k).name & """.", MsgBoxStyle.Information, "CoolSim")
                                Return False
                            End If
                        Next
                    Else
                        If rackObject(k).thermalCond = 0 Then
                            temp = returntoWatt(rackObject(k).heatload(0), rackObject(k).heatloadunit(0))
                            temp = temp * 3.4123 / (returntoCFM(rackObject(k).flowRate(0), rackObject(k).flowRateUnit(0)) * 60 * 0.24)
                            temp = temp / den
                        Else
                            temp = CDbl(returntempusingUnit(rackObject(k).tempRise(0), rackObject(k).tempRiseunit(0)))
                        End If
                        If temp > 50 Then
                            MsgBox("Estimated temperature rise across rack """ & rackObject(k).name & """ is greater than 50 F." & vbLf & vbCr & "Please change the heat load or the CFM thorugh this rack.", MsgBoxStyle.Information, "CoolSim")
                            Return False
                        End If
                        If returntoCFM(rackObject(k).flowRate(0), rackObject(k).flowRateUnit(0)) < 0.001 Then
                            MsgBox("CFM thorugh a Rack can not be zero. Please specify a non zero CFM thorugh """ & rackObject(k).name & """.", MsgBoxStyle.Information, "CoolSim")
                            Return False
                        End If
                    End If
                Else
                    Dim modelObjectfields() As Object
                    ' A rack with no matching model entry gets Nothing back and is skipped without
                    ' any check.
                    modelObjectfields = FindRackForModelFile(rackObject(k).name)
                    If Not modelObjectfields Is Nothing Then
                        Dim servnum As Integer = 0
                        Dim serverTempRise As Double = 0.0
                        Dim rackVP As New RackBuilderVO
                        Dim arlRackServerInfo As New ArrayList
                        For i = 0 To rackObject(k).num - 1
                            ' modelObjectfields is indexed by rack position i. When an element is
                            ' Nothing, arlRackServerInfo keeps the previous position's list, or
                            ' the new empty list when i is 0.
                            rackVP = CType(modelObjectfields(i), RackBuilderVO)
                            If rackVP IsNot Nothing Then
                                arlRackServerInfo = rackVP.ArrServerInfo
                            End If
                            servnum = 0
                            For m As Integer = 0 To arlRackServerInfo.Count - 1
                                Dim servervo As New ServerVO
                                servervo = CType(arlRackServerInfo(m), ServerVO)
                                ' Only entries whose Type is "server" in any letter case and whose
                                ' flow is non-zero are tested. These use DeratedHeatLoad in the
                                ' same formula as above.
                                If servervo.Type.ToLower = "server" And servervo.FlowRate <> 0 Then
                                    serverTempRise = returntoWatt(servervo.DeratedHeatLoad, servervo.HeatLoadUnit)
                                    serverTempRise = serverTempRise * 3.4123 / (returntoCFM(servervo.FlowRate, servervo.FlowRateUnit) * 60 * 0.24)
                                    serverTempRise = serverTempRise / den
                                    If serverTempRise > 50 Then
                                        MsgBox("Estimated temperature rise across server """ & servervo.Model & """ in rack """ & rackObject(k).name & """ is greater than 50 F." & vbLf & vbCr & "Please change the heat load or the CFM thorugh this server.", MsgBoxStyle.Information, "CoolSim")
                                        Return False
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns False at the first active rack that has a cable cutout marked at a position whose
    ''' perflow is below 0.001. Positions with no cutout are not checked.
    ''' </summary>
    Public Function checkTheRackCableflow() As Boolean
        Dim k As Integer
        Dim j As Integer
        For k = 0 To rack_count - 1
            If rackObject(k).flag Then
                For j = 0 To rackObject(k).num - 1
                    If rackObject(k).cable.cable(j) Then
                        If rackObject(k).cable.perflow(j) < 0.001 Then
                            MsgBox("Flow through a cable cutout under a Rack can not be zero. Please specify a non zero flow thorugh cable cutout under """ & rackObject(k).name & """.", MsgBoxStyle.Information, "CoolSim")
                            Return False
                        End If
                    End If
                Next
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' No return type is declared, so the Double comes back as an Object. val is treated as watts,
    ''' since id 1 leaves it unchanged, and is divided by the factor for the unit id. For example,
    ''' id 0 turns 2500 into 2.5 and id 6 turns 7034 into 2. An id outside 0 to 6 returns val
    ''' unchanged.
    ''' </summary>
    Public Function returnCCapUsingUnit(ByVal val As Double, ByVal id As Integer)
        Select Case id
            Case 0 'kw
                val = val / 1000
            Case 1 'Watt
                val = val
            Case 2
                val = val / 1.3558
            Case 3 'HP
                val = val / 745.6999
            Case 4
                val = val / 0.2930833333333333
            Case 5 'Ergs/sec
                ' Dividing by 0.0000001 multiplies by ten million, so 1 becomes 10000000.
                val = val / 0.0000001
            Case 6 'Ton AC Units
                val = val / 3517
        End Select
        Return val
    End Function

End Class
