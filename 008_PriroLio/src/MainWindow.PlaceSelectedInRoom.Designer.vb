Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Public Sub placeInRoom()
        Dim objNum As Integer

        If (Not DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "CRAC" Then
                objNum = 1
            End If
            If DesignSurface1.SelectedObject.Type = "RACK" Then
                objNum = 2
            End If
            If DesignSurface1.SelectedObject.Type = "TILE" Then
                objNum = 3
            End If
            If DesignSurface1.SelectedObject.Type = "CABLE" Then
                objNum = 4
            End If
            If DesignSurface1.SelectedObject.Type = "BAFFLE" Then
                objNum = 5
            End If
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                objNum = 6
            End If
            If DesignSurface1.SelectedObject.Type = "GRILL" Then
                objNum = 7
            End If
            If DesignSurface1.SelectedObject.Type = "supcool" Then
                objNum = 8
            End If

            Select Case objNum
                Case 1 'Crac
                    Dim updatecrac As Integer = 0
                    If (crackObject(Crac_id).XPos < 0) Then
                        editCrackXInput.Text = 0
                        updatecrac = 1
                    End If
                    If (crackObject(Crac_id).YPos < 0) Then
                        editCrackYInput.Text = 0
                        updatecrac = 1
                    End If
                    Dim xdist, width, xroom, ydist, length, yroom As Double

                    xdist = returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit)
                    width = returntofeetindex(crackObject(Crac_id).Len / convertGraphLength, 0)
                    xroom = objRoom.RoomLength
                    ydist = returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit)
                    length = returntofeetindex(crackObject(Crac_id).Wid / convertGraphLength, 0)
                    yroom = objRoom.RoomWidth

                    If ((xdist + width) > xroom) Then
                        xdist = xroom - width
                        xdist = returnUsingUnit(xdist, crackObject(Crac_id).Xunit)
                        If xdist < 0 Then
                            xdist = 0
                        End If
                        editCrackXInput.Text = xdist
                        updatecrac = 1
                    End If

                    If ((ydist + length) > yroom) Then
                        ydist = yroom - length
                        ydist = returnUsingUnit(ydist, crackObject(Crac_id).Yunit)
                        If ydist < 0 Then
                            ydist = 0
                        End If
                        editCrackYInput.Text = ydist
                        updatecrac = 1
                    End If

                    If updatecrac = 1 Then
                        updating_obj()
                    End If

                Case 2 'Rack
                    Dim updaterack As Integer = 0
                    If (rackObject(Rack_id).xPos < 0) Then
                        editRackXDistInput.Text = 0
                        updaterack = 1
                    End If
                    If (rackObject(Rack_id).zPos < 0) Then
                        editRackZDistInput.Text = 0
                        updaterack = 1
                    End If
                    Dim xdist, width, xroom, ydist, length, yroom As Double

                    xdist = returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit)
                    width = returntofeetindex(rackObject(Rack_id).rackGraphicobject.Width / convertGraphLength, 0)
                    xroom = objRoom.RoomLength
                    ydist = returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit)
                    length = returntofeetindex(rackObject(Rack_id).rackGraphicobject.Height / convertGraphLength, 0)
                    yroom = objRoom.RoomWidth

                    If ((xdist + width) > xroom) Then
                        xdist = xroom - width
                        xdist = returnUsingUnit(xdist, rackObject(Rack_id).xunit)
                        If xdist < 0 Then
                            xdist = 0
                        End If
                        editRackXDistInput.Text = xdist
                        updaterack = 1
                    End If

                    If ((ydist + length) > yroom) Then
                        ydist = yroom - length
                        ydist = returnUsingUnit(ydist, rackObject(Rack_id).zunit)
                        If ydist < 0 Then
                            ydist = 0
                        End If
                        editRackZDistInput.Text = ydist
                        updaterack = 1
                    End If
                    If updaterack = 1 Then
                        updating_obj()
                    End If

                Case 8 ' Supply/Cooling Device
                    Dim updatesupcool As Integer = 0

                    If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                        If (SupCoolobject(SupCool_id).XDV.sx < 0) Then
                            editXDVStartX.Text = 0
                            updatesupcool = 1
                        End If
                        If (SupCoolobject(SupCool_id).XDV.sz < 0) Then
                            editXDVStartZ.Text = 0
                            updatesupcool = 1
                        End If
                        Dim xdist, width, xroom, ydist, length, yroom As Double

                        xdist = returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit)
                        width = returntofeetindex(SupCoolobject(SupCool_id).SupCoolGraphicobject.Width / convertGraphLength, 0)
                        xroom = objRoom.RoomLength
                        ydist = returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)
                        length = returntofeetindex(SupCoolobject(SupCool_id).SupCoolGraphicobject.Height / convertGraphLength, 0)
                        yroom = objRoom.RoomWidth

                        If (xdist + width) > xroom Then
                            xdist = xroom - width
                            xdist = returnUsingUnit(xdist, SupCoolobject(SupCool_id).XDV.sxunit)
                            If xdist < 0 Then
                                xdist = 0
                            End If
                            editXDVStartX.Text = xdist
                            updatesupcool = 1
                        End If

                        If ((ydist + length) > yroom) Then
                            ydist = yroom - length
                            ydist = returnUsingUnit(ydist, SupCoolobject(SupCool_id).XDV.szunit)
                            If ydist < 0 Then
                                ydist = 0
                            End If
                            editXDVStartZ.Text = ydist
                            updatesupcool = 1
                        End If

                    ElseIf SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                        If (SupCoolobject(SupCool_id).XDO.sx < 0) Then
                            editXDOStartX.Text = 0
                            updatesupcool = 1
                        End If
                        If (SupCoolobject(SupCool_id).XDO.sz < 0) Then
                            editXDOStartZ.Text = 0
                            updatesupcool = 1
                        End If
                        Dim xdist, width, xroom, ydist, length, yroom As Double

                        xdist = returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit)
                        width = returntofeetindex(SupCoolobject(SupCool_id).SupCoolGraphicobject.Width / convertGraphLength, 0)
                        xroom = objRoom.RoomLength
                        ydist = returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit)
                        length = returntofeetindex(SupCoolobject(SupCool_id).SupCoolGraphicobject.Height / convertGraphLength, 0)
                        yroom = objRoom.RoomWidth

                        If ((xdist + width) > xroom) Then
                            xdist = xroom - width
                            xdist = returnUsingUnit(xdist, SupCoolobject(SupCool_id).XDO.sxunit)
                            If xdist < 0 Then
                                xdist = 0
                            End If
                            editXDOStartX.Text = xdist
                            updatesupcool = 1
                        End If
                        If ((ydist + length) > yroom) Then
                            ydist = yroom - length
                            ydist = returnUsingUnit(ydist, SupCoolobject(SupCool_id).XDO.szunit)
                            If ydist < 0 Then
                                ydist = 0
                            End If
                            editXDOStartZ.Text = ydist
                            updatesupcool = 1
                        End If
                    Else
                        If (SupCoolobject(SupCool_id).Diff.sx < 0) Then
                            editDiffStartX.Text = 0
                            updatesupcool = 1
                        End If
                        If (SupCoolobject(SupCool_id).Diff.sz < 0) Then
                            editDiffStartZ.Text = 0
                            updatesupcool = 1
                        End If
                        Dim xdist, width, xroom, ydist, length, yroom As Double

                        xdist = returntofeetindex(SupCoolobject(SupCool_id).Diff.sx, SupCoolobject(SupCool_id).Diff.sxunit)
                        width = returntofeetindex(SupCoolobject(SupCool_id).SupCoolGraphicobject.Width / convertGraphLength, 0)
                        xroom = objRoom.RoomLength
                        ydist = returntofeetindex(SupCoolobject(SupCool_id).Diff.sz, SupCoolobject(SupCool_id).Diff.szunit)
                        length = returntofeetindex(SupCoolobject(SupCool_id).SupCoolGraphicobject.Height / convertGraphLength, 0)
                        yroom = objRoom.RoomWidth

                        If ((xdist + width) > xroom) Then
                            xdist = xroom - width
                            xdist = returnUsingUnit(xdist, SupCoolobject(SupCool_id).Diff.sxunit)
                            If xdist < 0 Then
                                xdist = 0
                            End If
                            editDiffStartX.Text = xdist
                            updatesupcool = 1
                        End If

                        If ((ydist + length) > yroom) Then
                            ydist = yroom - length
                            ydist = returnUsingUnit(ydist, SupCoolobject(SupCool_id).Diff.szunit)
                            If ydist < 0 Then
                                ydist = 0
                            End If
                            editDiffStartZ.Text = ydist
                            updatesupcool = 1
                        End If

                    End If

                    If updatesupcool = 1 Then
                        updating_obj()
                    End If

                Case 3 'Tile
                    Dim updatetile As Integer = 0
                    If (tileobject(Tile_id).xdist < 0) Then
                        editTileXDistInput.Text = 0
                        updatetile = 1
                    End If
                    If (tileobject(Tile_id).zdist < 0) Then
                        editTileZDistInput.Text = 0
                        updatetile = 1
                    End If

                    Dim xdist, width, xroom, ydist, length, yroom As Double

                    xdist = returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit)
                    width = returntofeetindex(tileobject(Tile_id).tileGraphicobject.Width / convertGraphLength, 0)

                    xroom = objRoom.RoomLength
                    ydist = returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit)
                    length = returntofeetindex(tileobject(Tile_id).tileGraphicobject.Height / convertGraphLength, 0)

                    yroom = objRoom.RoomWidth

                    If ((xdist + width) > xroom) Then
                        If DO_TILE_SNAP = True Then
                            If objRoom.RoomLayout = 0 Or objRoom.RoomLayout = 3 Or objRoom.RoomLayout = 4 Then
                                xdist = xroom - returnUsingUnit(width, 0) - OFF_X / convertGraphLength
                            Else
                                xdist = xroom - returnUsingUnit(width, 0)
                            End If
                        Else
                            xdist = xroom - returnUsingUnit(width, 0)
                        End If

                        If (xdist < 0) Then
                            xdist = 0
                        End If
                        xdist = returnUsingUnit(xdist, tileobject(Tile_id).xunit)

                        editTileXDistInput.Text = xdist
                        updatetile = 1
                    End If


                    If ((ydist + length) > yroom) Then
                        If DO_TILE_SNAP = True Then
                            If objRoom.RoomLayout = 0 Or objRoom.RoomLayout = 3 Or objRoom.RoomLayout = 4 Then
                                ydist = yroom - returnUsingUnit(length, 0) - OFF_Z / convertGraphLength
                            Else
                                ydist = yroom - returnUsingUnit(length, 0)
                            End If
                        Else
                            ydist = yroom - returnUsingUnit(length, 0)
                        End If


                        If (ydist < 0) Then
                            ydist = 0
                        End If
                        ydist = returnUsingUnit(ydist, tileobject(Tile_id).zunit)
                        editTileZDistInput.Text = ydist
                        updatetile = 1
                    End If


                    If updatetile = 1 Then
                        updating_obj()
                    End If

                Case 7 'Grille
                    Dim updategrile As Integer = 0
                    If (grilobject(Gril_id).xdist < 0) Then
                        editGrilStartX.Text = 0
                        updategrile = 1
                    End If
                    If (grilobject(Gril_id).zdist < 0) Then
                        editGrilStartZ.Text = 0
                        updategrile = 1
                    End If
                    Dim xdist, width, xroom, ydist, length, yroom As Double

                    xdist = returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit)
                    width = returntofeetindex(grilobject(Gril_id).grilGraphicobject.Width / convertGraphLength, 0)
                    xroom = objRoom.RoomLength
                    ydist = returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit)
                    length = returntofeetindex(grilobject(Gril_id).grilGraphicobject.Height / convertGraphLength, 0)
                    yroom = objRoom.RoomWidth

                    If ((xdist + width) > xroom) Then
                        xdist = xroom - returnUsingUnit(width, 0)
                        xdist = returnUsingUnit(xdist, grilobject(Gril_id).xunit)
                        If (xdist < 0) Then
                            xdist = 0
                        End If
                        editGrilStartX.Text = xdist
                        updategrile = 1
                    End If
                    If ((ydist + length) > yroom) Then
                        ydist = yroom - returnUsingUnit(length, 0)
                        ydist = returnUsingUnit(ydist, grilobject(Gril_id).zunit)
                        If (ydist < 0) Then
                            ydist = 0
                        End If
                        editGrilStartZ.Text = ydist
                        updategrile = 1
                    End If
                    If updategrile = 1 Then
                        updating_obj()
                    End If

                Case 4 'Cable
                    Dim updatecable As Integer = 0
                    If (cableObject(Cable_id).x < 0) Then
                        editCableXDist.Text = 0
                        updatecable = 1
                    End If
                    If (cableObject(Cable_id).z < 0) Then
                        editCableZDist.Text = 0
                        updatecable = 1
                    End If

                    Dim xdist, width, xroom, ydist, length, yroom As Double

                    xdist = returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit)
                    width = returntofeetindex(cableObject(Cable_id).cablegraphicobject.Width / convertGraphLength, 0)

                    xroom = objRoom.RoomLength
                    ydist = returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit)
                    length = returntofeetindex(cableObject(Cable_id).cablegraphicobject.Height / convertGraphLength, 0)
                    yroom = objRoom.RoomWidth


                    If ((xdist + width) > xroom) Then
                        xdist = xroom - width
                        xdist = returnUsingUnit(xdist, cableObject(Cable_id).xunit)
                        If (xdist < 0) Then
                            xdist = 0
                        End If
                        editCableXDist.Text = xdist
                        updatecable = 1
                    End If

                    If ((ydist + length) > yroom) Then
                        ydist = yroom - length
                        ydist = returnUsingUnit(ydist, cableObject(Cable_id).zunit)

                        If (ydist < 0) Then
                            ydist = 0
                        End If
                        editCableZDist.Text = ydist
                        updatecable = 1
                    End If

                    If updatecable = 1 Then
                        updating_obj()
                    End If

                Case 5 ' Baffle

                    'VSS272, Prevents the end point of baffle from going off x & z direction 
                    Dim updatebaf As Integer
                    If (arlBaffleObject(Baffle_id).Sx < 0) Then
                        editbaffleEndX.Text = CDbl(editbaffleEndX.Text) - (returnUsingUnit(returntofeetindex(CDbl(editbafflestartX.Text), editbafflestartXUnit.SelectedIndex), editbaffleEndXUnit.SelectedIndex))
                        editbafflestartX.Text = 0
                        arlBaffleObject(Baffle_id).Sx = CDbl(editbafflestartX.Text)
                        arlBaffleObject(Baffle_id).Ex = CDbl(editbaffleEndX.Text)
                        updatebaf = 1
                    End If

                    If (arlBaffleObject(Baffle_id).Sz < 0) Then
                        editbaffleEndZ.Text = CDbl(editbaffleEndZ.Text) - (returnUsingUnit(returntofeetindex(CDbl(editbafflestartZ.Text), editbafflestartZUnit.SelectedIndex), editbaffleEndZUnit.SelectedIndex))
                        editbafflestartZ.Text = 0
                        arlBaffleObject(Baffle_id).Sz = CDbl(editbafflestartZ.Text)
                        arlBaffleObject(Baffle_id).Ez = CDbl(editbaffleEndZ.Text)
                        updatebaf = 1
                    End If
                    Dim xdist, width, xroom, ydist, length, yroom As Double

                    xdist = returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit)
                    width = returntofeetindex(arlBaffleObject(Baffle_id).baffleGraphicObject.Width / convertGraphLength, 0)
                    xroom = objRoom.RoomLength
                    ydist = returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit)
                    length = returntofeetindex(arlBaffleObject(Baffle_id).baffleGraphicObject.Height / convertGraphLength, 0)
                    yroom = objRoom.RoomWidth

                    If ((xdist + width) > xroom) Then
                        xdist = xroom - width
                        width = returnUsingUnit(width, arlBaffleObject(Baffle_id).ExUnit)
                        editbaffleEndX.Text = returnUsingUnit(xdist, editbaffleEndXUnit.SelectedIndex) + width

                        If arlBaffleObject(Baffle_id).plane = 1 Then
                            xdist = returnUsingUnit(xdist - 0.25, arlBaffleObject(Baffle_id).SxUnit)
                        Else
                            xdist = returnUsingUnit(xdist, arlBaffleObject(Baffle_id).SxUnit)
                        End If

                        If (xdist < 0) Then
                            xdist = 0
                        End If
                        editbafflestartX.Text = xdist
                        updatebaf = 1
                    End If

                    If ((ydist + length) > yroom) Then
                        ydist = yroom - length
                        length = returnUsingUnit(length, arlBaffleObject(Baffle_id).EzUnit)
                        editbaffleEndZ.Text = returnUsingUnit(ydist, editbaffleEndZUnit.SelectedIndex) + length

                        If arlBaffleObject(Baffle_id).plane = 0 Then
                            ydist = returnUsingUnit(ydist - 0.25, arlBaffleObject(Baffle_id).SzUnit)
                        Else
                            ydist = returnUsingUnit(ydist, arlBaffleObject(Baffle_id).SzUnit)
                        End If

                        If (ydist < 0) Then
                            ydist = 0
                        End If
                        editbafflestartZ.Text = ydist
                        updatebaf = 1
                    End If

                    If updatebaf = 1 Then
                        updating_obj()
                    End If


                Case 6 ' Block

                    Dim updateBlock As Integer

                    If blockObject(Block_id).type = [CType].cub Then
                        If blockObject(Block_id).cub.Xdist < 0 Then
                            editblockXDistInput.Text = 0
                            updateBlock = 1
                        End If
                        If blockObject(Block_id).cub.Zdist < 0 Then
                            editblockZDistInput.Text = 0
                            updateBlock = 1
                        End If
                        Dim xdist, width, xroom, ydist, length, yroom As Double

                        xdist = returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit)
                        width = returntofeetindex(blockObject(Block_id).blockgraphicobject.Width / convertGraphLength, 0)
                        xroom = objRoom.RoomLength
                        ydist = returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit)
                        length = returntofeetindex(blockObject(Block_id).blockgraphicobject.Height / convertGraphLength, 0)
                        yroom = objRoom.RoomWidth

                        If ((xdist + width) > xroom) Then
                            xdist = xroom - width
                            xdist = returnUsingUnit(xdist, blockObject(Block_id).cub.xUnit)
                            If xdist < 0 Then
                                xdist = 0
                            End If
                            editblockXDistInput.Text = xdist
                            updateBlock = 1
                        End If

                        If ((ydist + length) > yroom) Then
                            ydist = yroom - length
                            ydist = returnUsingUnit(ydist, blockObject(Block_id).cub.zUnit)
                            If ydist < 0 Then
                                ydist = 0
                            End If
                            editblockZDistInput.Text = ydist
                            updateBlock = 1
                        End If

                    End If

                    If blockObject(Block_id).type = [CType].cyl Then
                        Dim xdist, width, xroom, ydist, length, yroom As Double
                        If blockObject(Block_id).cyl.vert = True Then
                            If returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit) - returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit) < 0 Then
                                editBlockXcent.Text = 0 + returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit), blockObject(Block_id).cyl.xUnit)
                                updateBlock = 1
                            End If
                            If returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit) - returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit) < 0 Then
                                editBlockZcent.Text = 0 + returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit), blockObject(Block_id).cyl.zunit)
                                updateBlock = 1
                            End If


                            xdist = returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit)
                            width = returntofeetindex(blockObject(Block_id).blockgraphicobject.Width / convertGraphLength, 0) / 2
                            xroom = objRoom.RoomLength
                            ydist = returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)
                            length = returntofeetindex(blockObject(Block_id).blockgraphicobject.Height / convertGraphLength, 0) / 2
                            yroom = objRoom.RoomWidth

                            If ((xdist + width) > xroom) Then
                                xdist = xroom - width
                                xdist = returnUsingUnit(xdist, blockObject(Block_id).cyl.xUnit)
                                editBlockXcent.Text = xdist
                                updateBlock = 1
                            End If

                            If ((ydist + length) > yroom) Then
                                ydist = yroom - length
                                ydist = returnUsingUnit(ydist, blockObject(Block_id).cyl.zunit)
                                editBlockZcent.Text = ydist
                                updateBlock = 1
                            End If


                        Else


                            If blockObject(Block_id).cyl.plane = PLANEd.xy Then
                                If returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit) - returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit) < 0 Then
                                    editcylxyplanexinput.Text = 0 + returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit), blockObject(Block_id).cyl.xUnit)
                                    updateBlock = 1
                                End If
                                If returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit) < 0 Then
                                    editcylxyplanezinput.Text = 0
                                    updateBlock = 1
                                End If

                                xdist = returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit)
                                width = returntofeetindex(blockObject(Block_id).blockgraphicobject.Width / convertGraphLength, 0) / 2
                                xroom = objRoom.RoomLength
                                ydist = returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)
                                length = returntofeetindex(blockObject(Block_id).blockgraphicobject.Height / convertGraphLength, 0)
                                yroom = objRoom.RoomWidth

                                If ((xdist + width) > xroom) Then
                                    xdist = xroom - width
                                    xdist = returnUsingUnit(xdist, blockObject(Block_id).cyl.xUnit)
                                    editcylxyplanexinput.Text = xdist
                                    updateBlock = 1
                                End If

                                If ((ydist + length) > yroom) Then
                                    ydist = yroom - length
                                    ydist = returnUsingUnit(ydist, blockObject(Block_id).cyl.zunit)
                                    editcylxyplanezinput.Text = ydist
                                    updateBlock = 1
                                End If

                            End If

                            If blockObject(Block_id).cyl.plane = PLANEd.yz Then

                                If returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit) < 0 Then
                                    editcylyzplanexinput.Text = 0
                                    updateBlock = 1
                                End If
                                If returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit) - returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit) < 0 Then
                                    editcylyzplanezinput.Text = 0 + ReturnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit), blockObject(Block_id).cyl.zunit)
                                    updateBlock = 1
                                End If

                                xdist = returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit)
                                width = returntofeetindex(blockObject(Block_id).blockgraphicobject.Width / convertGraphLength, 0)
                                xroom = objRoom.RoomLength
                                ydist = returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)
                                length = returntofeetindex(blockObject(Block_id).blockgraphicobject.Height / convertGraphLength, 0) / 2
                                yroom = objRoom.RoomWidth

                                If ((xdist + width) > xroom) Then
                                    xdist = xroom - width
                                    xdist = returnUsingUnit(xdist, blockObject(Block_id).cyl.xUnit)
                                    editcylyzplanexinput.Text = xdist
                                    updateBlock = 1
                                End If

                                If ((ydist + length) > yroom) Then
                                    ydist = yroom - length
                                    ydist = returnUsingUnit(ydist, blockObject(Block_id).cyl.zunit)
                                    editcylyzplanezinput.Text = ydist
                                    updateBlock = 1
                                End If

                            End If
                        End If

                    End If

                    If blockObject(Block_id).type = [CType].poly Then
                        Dim xroom As Double = objRoom.RoomLength
                        Dim zroom As Double = objRoom.RoomWidth
                        If blockObject(Block_id).poly.type = 0 Then
                            Dim i As Integer
                            Dim vertx(blockObject(Block_id).poly.reg.num) As Double
                            Dim vertz(blockObject(Block_id).poly.reg.num) As Double

                            For i = 0 To blockObject(Block_id).poly.reg.num - 1
                                vertx(i) = (blockObject(Block_id).blockgraphicobject.pts(i).X - Origin_x) / convertGraphLength 'change from pixels to ft
                                vertz(i) = (blockObject(Block_id).blockgraphicobject.pts(i).Y - Origin_y) / convertGraphLength 'change from pixels to ft
                            Next

                            Array.Sort(vertx)
                            If vertx(0) < 0 Then
                                Dim xDist As Double = -vertx(0) + 0.25

                                blockObject(Block_id).poly.reg.startX = ReturnUsingUnit(xDist, blockObject(Block_id).poly.reg.sXUnit) + blockObject(Block_id).poly.reg.startX
                                editblockstartX.Text = blockObject(Block_id).poly.reg.startX
                                updateBlock = 1
                            End If

                            Array.Sort(vertz)
                            If vertz(0) < 0 Then
                                Dim zDist As Double = -vertz(0)

                                blockObject(Block_id).poly.reg.startz = ReturnUsingUnit(zDist, blockObject(Block_id).poly.reg.sZUnit) + blockObject(Block_id).poly.reg.startz
                                editBlockstartZ.Text = blockObject(Block_id).poly.reg.startz
                                updateBlock = 1
                            End If

                            If vertx(vertx.Length - 1) > xroom Then
                                Dim xDist As Double = vertx(vertx.Length - 1) - xroom + 0.25
                                blockObject(Block_id).poly.reg.startX = -ReturnUsingUnit(xDist, blockObject(Block_id).poly.reg.sXUnit) + blockObject(Block_id).poly.reg.startX
                                editblockstartX.Text = blockObject(Block_id).poly.reg.startX
                                updateBlock = 1
                            End If

                            If vertz(vertz.Length - 1) > zroom Then
                                Dim zDist As Double = vertz(vertx.Length - 1) - zroom + 0.25
                                blockObject(Block_id).poly.reg.startz = -ReturnUsingUnit(zDist, blockObject(Block_id).poly.reg.sZUnit) + blockObject(Block_id).poly.reg.startz
                                editBlockstartZ.Text = blockObject(Block_id).poly.reg.startz
                                updateBlock = 1
                            End If


                        End If
                        If blockObject(Block_id).poly.type = 1 Then
                            Dim i As Integer
                            Dim vertx(blockObject(Block_id).poly.irreg.num) As Double
                            Dim vertz(blockObject(Block_id).poly.irreg.num) As Double

                            For i = 0 To blockObject(Block_id).poly.irreg.num - 1
                                vertx(i) = (blockObject(Block_id).blockgraphicobject.pts(i).X - Origin_x) / convertGraphLength 'change from pixels to ft
                                vertz(i) = (blockObject(Block_id).blockgraphicobject.pts(i).Y - Origin_y) / convertGraphLength 'change from pixels to ft
                            Next

                            Array.Sort(vertx)
                            If vertx(0) < 0 Then
                                Dim xDist As Double = -vertx(0)

                                For i = 0 To blockObject(Block_id).poly.irreg.num - 1
                                    blockObject(Block_id).poly.irreg.vert(i).x = blockObject(Block_id).poly.irreg.vert(i).x + returnUsingUnit(xDist, blockObject(Block_id).poly.irreg.vert(i).xunit)
                                Next
                                editblockupdate()
                                updateBlock = 1
                            End If


                            Array.Sort(vertz)
                            If vertz(0) < 0 Then
                                Dim zDist As Double = -vertz(0)

                                For i = 0 To blockObject(Block_id).poly.irreg.num - 1
                                    blockObject(Block_id).poly.irreg.vert(i).z = blockObject(Block_id).poly.irreg.vert(i).z + returnUsingUnit(zDist, blockObject(Block_id).poly.irreg.vert(i).zunit)
                                Next
                                editblockupdate()
                                updateBlock = 1

                            End If

                            If vertx(vertx.Length - 1) > xroom Then
                                Dim xDist As Double = vertx(vertx.Length - 1) - xroom
                                For i = 0 To blockObject(Block_id).poly.irreg.num - 1
                                    blockObject(Block_id).poly.irreg.vert(i).x = blockObject(Block_id).poly.irreg.vert(i).x - returnUsingUnit(xDist, blockObject(Block_id).poly.irreg.vert(i).xunit)
                                Next
                                editblockupdate()
                                updateBlock = 1
                            End If

                            If vertz(vertz.Length - 1) > zroom Then
                                Dim zDist As Double = vertz(vertx.Length - 1) - zroom
                                For i = 0 To blockObject(Block_id).poly.irreg.num - 1
                                    blockObject(Block_id).poly.irreg.vert(i).z = blockObject(Block_id).poly.irreg.vert(i).z - returnUsingUnit(zDist, blockObject(Block_id).poly.irreg.vert(i).zunit)
                                Next
                                editblockupdate()
                                updateBlock = 1

                            End If

                        End If

                    End If

                    If updateBlock = 1 Then
                        updating_obj()
                    End If

            End Select


        End If

    End Sub

End Class
