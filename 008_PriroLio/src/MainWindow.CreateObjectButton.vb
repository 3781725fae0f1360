' Handles the create-object button for a plan-view layout editor. Depending on objId, it reads one
' group of form inputs into a room, CRAC, block or baffle record, converts lengths to feet, scales
' them to pixels and passes them to drawing routines. The room case must run first, because it is
' the only place in this handler that sets convertGraphLength, the pixels-per-foot factor every
' other case multiplies by. Each object kind has its own counter, which picks its storage slot and
' prefills the next default name. The shared fields Pat, gObject and sbobjName carry results
' between this handler and the drawing methods.
Imports Welvoro.CoolSim
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any CDbl on non-numeric text throws InvalidCastException, and nothing here catches it. The
    ''' record being filled can then be left half-written, with its counter not advanced.
    ''' </summary>
    Private Sub createobjBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles createobjBttn.Click

        ' Every branch sits inside this test, so a click has no effect while testing is False.
        If testing Then
            ' objId chooses the object kind: 0 room, 1 CRAC, 2 rack row, 3 vent tiles, 4 block, 5
            ' baffle. Cases 2 and 3 only record the name and parse a count.
            Select Case objId
                Case 0

                    ' flag is a one-time guard, so the type lists are filled only on the first
                    ' room creation. The create list leaves out ROOM because only one room is
                    ' accepted, while the edit list includes it.
                    If flag = True Then
                        objTypesCreate.Items.Add("CRAC")
                        objTypesCreate.Items.Add("ROW OF RACK")
                        objTypesCreate.Items.Add("VENT TILES")
                        objTypesCreate.Items.Add("BLOCKS")
                        objTypesCreate.Items.Add("BAFFLES")
                        editobjTypeInput.Items.Add("ROOM")
                        editobjTypeInput.Items.Add("CRAC")
                        editobjTypeInput.Items.Add("ROW OF RACK")
                        editobjTypeInput.Items.Add("VENT TILES")
                        editobjTypeInput.Items.Add("BLOCKS")
                        editobjTypeInput.Items.Add("BAFFLES")
                        flag = False
                    End If

                    ' sbobjName is set before the room-count check, so it changes even when the
                    ' new room is refused.
                    sbobjName = roomName.Text
                    ' room_count limits creation to a single room; it is incremented only at the
                    ' end of this branch.
                    If room_count < 1 Then
                        ' These assignments from Text depend on implicit string-to-number
                        ' conversion. Length and width are then normalised to feet below; the
                        ' other values keep the entered figures until snapTheRoom.
                        objRoom.RoomName = roomName.Text
                        objRoom.RoomLength = roomLength.Text
                        objRoom.RoomWidth = roomWidth.Text
                        objRoom.RoomHeight = roomHeight.Text
                        objRoom.PlenumHeight = roomplenThick.Text
                        objRoom.RoomLUnit = roomlenUnit.Text
                        objRoom.RoomWUnit = roomwidUnit.Text
                        objRoom.RoomHUnit = roomhghUnit.Text
                        objRoom.RoomPUnit = roomptUnit.Text
                        objRoom.Roomcolor = createroomColor.BackColor
                        objRoom.IsroomFill = CBool(createRoomFill.CheckState)
                        objRoom.IsroomVisibility = CBool(createRoomVisible.CheckState)
                        ' Length is converted to feet by unit index. 12, 0.3048, 30.48 and 304.8
                        ' are inches, metres, centimetres and millimetres per foot, so 480 at
                        ' index 1 gives 40. Index 0 re-reads the text as feet. An index outside 0
                        ' to 4 keeps the implicitly converted text.
                        Select Case roomlenUnit.SelectedIndex
                            Case 0
                                objRoom.RoomLength = CDbl(roomLength.Text)
                            Case 1
                                objRoom.RoomLength = objRoom.RoomLength / 12
                            Case 2
                                objRoom.RoomLength = objRoom.RoomLength / 0.3048
                            Case 3
                                objRoom.RoomLength = objRoom.RoomLength / 30.48
                            Case 4
                                objRoom.RoomLength = objRoom.RoomLength / 304.8
                        End Select
                        ' Width uses the same conversion; for example 9.144 at index 2 gives 9.144
                        ' / 0.3048 = 30 feet.
                        Select Case roomwidUnit.SelectedIndex
                            Case 0
                                objRoom.RoomWidth = CDbl(roomWidth.Text)
                            Case 1
                                objRoom.RoomWidth = objRoom.RoomWidth / 12
                            Case 2
                                objRoom.RoomWidth = objRoom.RoomWidth / 0.3048
                            Case 3
                                objRoom.RoomWidth = objRoom.RoomWidth / 30.48
                            Case 4
                                objRoom.RoomWidth = objRoom.RoomWidth / 304.8
                        End Select

                        ' Pixels per foot, keeping 20 pixels of margin across the surface. An
                        ' 820-pixel surface and a 40-foot room give 800 / 40 = 20. A zero length
                        ' makes this Double division Infinity rather than an error.
                        convertGraphLength = (DesignSurface1.Width - 20) / objRoom.RoomLength
                        ' The grid is drawn from the converted but not yet snapped length and
                        ' width. The room outline below gets the snapped values.
                        CreateGrid(objRoom.RoomLength, objRoom.RoomWidth, Color.Green, True)
                        ' Each dimension goes to snapTheRoom with its own index 0, 1 or 2, and the
                        ' returned value replaces the stored one.
                        objRoom.RoomLength = snapTheRoom(objRoom.RoomLength, 0)
                        objRoom.RoomWidth = snapTheRoom(objRoom.RoomWidth, 1)
                        objRoom.RoomHeight = snapTheRoom(objRoom.RoomHeight, 2)

                        Dim temStr As String
                        ' Retplenum decides whether the room caption gets the ceiling plenum
                        ' return suffix; otherwise an empty suffix is passed.
                        If objRoom.Retplenum Then
                            temStr = "(Ceiling Plenum Return)"
                        Else
                            temStr = ""
                        End If

                        CreateobjRoom(objRoom.RoomLength, objRoom.RoomWidth, objRoom.Roomcolor, objRoom.RoomName, temStr)

                        ' The room region is built from Pat after CreateobjRoom, so it reflects
                        ' whatever that call and earlier calls have put into Pat.
                        objRoom.Reg = New Region(Pat)
                        ' The entered unit texts are copied into the temp1 to temp4 fields, which
                        ' outlive this handler.
                        temp1 = objRoom.RoomLUnit
                        temp2 = objRoom.RoomWUnit
                        temp3 = objRoom.RoomHUnit
                        temp4 = objRoom.RoomPUnit

                        room_count = room_count + 1
                        ' The name box is prefilled for the next room, e.g. "Room_1" after the
                        ' first, even though a second room will be refused.
                        roomName.Text = "Room_" + room_count.ToString
                    Else
                        ' Refusal leaves the room, convertGraphLength and all counters untouched.
                        MsgBox("More than one Room is not allowed!!")
                    End If

                Case 1
                    ' Values are written directly into crackObject at crack_count, the slot for
                    ' the next CRAC. crack_count advances only at the end of this case, so an
                    ' exception partway leaves the slot partly filled, and the next click reuses
                    ' it.
                    crackObject(crack_count).name = crackName.Text
                    crackObject(crack_count).XPos = CDbl(crackX.Text)
                    crackObject(crack_count).YPos = CDbl(crackY.Text)
                    crackObject(crack_count).Len = CDbl(crackLength.Text)
                    crackObject(crack_count).Wid = CDbl(crackWidth.Text)
                    crackObject(crack_count).Hgh = CDbl(crackHeight.Text)
                    crackObject(crack_count).Xunit = crackXUnit.SelectedIndex
                    crackObject(crack_count).Yunit = CrackYUnit.SelectedIndex
                    crackObject(crack_count).lenUnit = crackLenUnit.SelectedIndex
                    crackObject(crack_count).widUnit = crackWidUnit.SelectedIndex
                    crackObject(crack_count).hghUnit = crackHghUnit.SelectedIndex

                    ' CrackStatus holds the status list index; 0 and any other value lead to the
                    ' two ellipse branches below.
                    crackObject(crack_count).CrackStatus = crackStatus.SelectedIndex
                    crackObject(crack_count).turningVane = CBool(VaneselectionBttn.CheckState)
                    ' Vane values are read only when the turning-vane box is checked. Otherwise
                    ' FlowDirection is set to 0, and the slot's vane height keeps whatever it
                    ' already held.
                    If crackObject(crack_count).turningVane Then
                        crackObject(crack_count).FlowDirection = curvedDirInput.SelectedItem
                        crackObject(crack_count).TurningVaneHgh = txtVaneHgh.Text
                        crackObject(crack_count).TurninhVaneHghUnit = cmbVaneHghUnit.SelectedIndex

                    Else
                        crackObject(crack_count).FlowDirection = 0
                    End If
                    crackObject(crack_count).airFlow = crackaflowInput.Text
                    crackObject(crack_count).airFlowUnit = crackaflowUnit.SelectedIndex
                    crackObject(crack_count).ccSpec = crackccSpecificInput.SelectedIndex
                    ' ccSpec chooses which of three capacity inputs is stored: 0 heat rejection, 1
                    ' temperature drop, 2 supply temperature. The two others keep the slot's
                    ' previous values.
                    Select Case crackObject(crack_count).ccSpec
                        Case 0
                            crackObject(crack_count).heatRejec = heatrejecInput.Text
                            crackObject(crack_count).heatRejecUnit = heatrejecUnit.SelectedIndex
                        Case 1
                            crackObject(crack_count).tempDrop = temdropInput.Text
                            crackObject(crack_count).tempDropUnit = tempdropUnit.SelectedIndex
                        Case 2
                            crackObject(crack_count).supTemp = supTempInput.Text
                            crackObject(crack_count).supTempUnit = supTempUnit.SelectedIndex
                    End Select
                    crackObject(crack_count).color = createCrackColor.BackColor
                    crackObject(crack_count).Fill = CBool(createCrackFill.CheckState)
                    crackObject(crack_count).Visible = CBool(createCracVisible.CheckState)

                    ' X, Y, length and width go through the same divide-to-feet conversion as the
                    ' room, with factor 1 leaving feet unchanged at index 0. For example, X 120 at
                    ' index 1 becomes 10 feet. Height keeps its entered unit.
                    Select Case crackXUnit.SelectedIndex
                        Case 0
                            crackObject(crack_count).XPos = 1 * crackObject(crack_count).XPos

                        Case 1
                            crackObject(crack_count).XPos = (1 / 12) * crackObject(crack_count).XPos

                        Case 2
                            crackObject(crack_count).XPos = (1 / 0.3048) * crackObject(crack_count).XPos

                        Case 3
                            crackObject(crack_count).XPos = (1 / 30.48) * crackObject(crack_count).XPos


                        Case 4
                            crackObject(crack_count).XPos = (1 / 304.8) * crackObject(crack_count).XPos

                    End Select

                    Select Case CrackYUnit.SelectedIndex
                        Case 0
                            crackObject(crack_count).YPos = 1 * crackObject(crack_count).YPos

                        Case 1
                            crackObject(crack_count).YPos = (1 / 12) * crackObject(crack_count).YPos

                        Case 2
                            crackObject(crack_count).YPos = (1 / 0.3048) * crackObject(crack_count).YPos

                        Case 3
                            crackObject(crack_count).YPos = (1 / 30.48) * crackObject(crack_count).YPos


                        Case 4
                            crackObject(crack_count).YPos = (1 / 304.8) * crackObject(crack_count).YPos

                    End Select


                    Select Case crackLenUnit.SelectedIndex
                        Case 0
                            crackObject(crack_count).Len = 1 * crackObject(crack_count).Len

                        Case 1
                            crackObject(crack_count).Len = (1 / 12) * crackObject(crack_count).Len

                        Case 2
                            crackObject(crack_count).Len = (1 / 0.3048) * crackObject(crack_count).Len

                        Case 3
                            crackObject(crack_count).Len = (1 / 30.48) * crackObject(crack_count).Len


                        Case 4
                            crackObject(crack_count).Len = (1 / 304.8) * crackObject(crack_count).Len

                    End Select

                    Select Case crackWidUnit.SelectedIndex
                        Case 0
                            crackObject(crack_count).Wid = 1 * crackObject(crack_count).Wid

                        Case 1
                            crackObject(crack_count).Wid = (1 / 12) * crackObject(crack_count).Wid

                        Case 2
                            crackObject(crack_count).Wid = (1 / 0.3048) * crackObject(crack_count).Wid

                        Case 3
                            crackObject(crack_count).Wid = (1 / 30.48) * crackObject(crack_count).Wid


                        Case 4
                            crackObject(crack_count).Wid = (1 / 304.8) * crackObject(crack_count).Wid

                    End Select

                    ' Feet become pixels. At 20 pixels per foot, an X of 10 feet becomes 200, and
                    ' every drawing call for this CRAC below receives these pixel values.
                    crackObject(crack_count).XPos = (crackObject(crack_count).XPos) * convertGraphLength
                    crackObject(crack_count).YPos = (crackObject(crack_count).YPos) * convertGraphLength
                    crackObject(crack_count).Len = crackObject(crack_count).Len * convertGraphLength
                    crackObject(crack_count).Wid = crackObject(crack_count).Wid * convertGraphLength

                    ' With a vane, addArrow builds the direction marker from the pixel box and
                    ' FlowDirection. Without one, both vane graphics are cleared so
                    ' createCrackObject receives Nothing for them.
                    If crackObject(crack_count).turningVane = True Then
                        crackObject(crack_count).dirObject = addArrow(crackObject(crack_count).XPos, crackObject(crack_count).YPos, crackObject(crack_count).Wid, crackObject(crack_count).Len, crackObject(crack_count).FlowDirection)
                    Else
                        crackObject(crack_count).dirObject = Nothing
                        crackObject(crack_count).turobject = Nothing

                    End If
                    ' Both status branches build the same ellipse: one seventh of the shorter
                    ' side, offset 5 pixels into the box, so Len 140 and Wid 70 give 10. Its
                    ' colour ends up as the CRAC colour in either branch. statObject is set to
                    ' Nothing, so the ellipse is not kept on the record.
                    If crackObject(crack_count).CrackStatus = 0 Then
                        Dim ellip1 As EllipseGraphic
                        If crackObject(crack_count).Len > crackObject(crack_count).Wid Then
                            ellip1 = New EllipseGraphic(crackObject(crack_count).XPos + 5, crackObject(crack_count).YPos + 5, crackObject(crack_count).Wid / 7, crackObject(crack_count).Wid / 7)
                        Else
                            ellip1 = New EllipseGraphic(crackObject(crack_count).XPos + 5, crackObject(crack_count).YPos + 5, crackObject(crack_count).Len / 7, crackObject(crack_count).Len / 7)
                        End If
                        ellip1.LineColor = Color.Green
                        ellip1.FillColor = Color.Green
                        ellip1.LineColor = crackObject(crack_count).color
                        ellip1.FillColor = crackObject(crack_count).color
                        ellip1.Fill = True
                        crackObject(crack_count).statObject = Nothing
                    Else

                        Dim ellip1 As EllipseGraphic
                        If crackObject(crack_count).Len > crackObject(crack_count).Wid Then
                            ellip1 = New EllipseGraphic(crackObject(crack_count).XPos + 5, crackObject(crack_count).YPos + 5, crackObject(crack_count).Wid / 7, crackObject(crack_count).Wid / 7)
                        Else
                            ellip1 = New EllipseGraphic(crackObject(crack_count).XPos + 5, crackObject(crack_count).YPos + 5, crackObject(crack_count).Len / 7, crackObject(crack_count).Len / 7)
                        End If
                        ellip1.LineColor = Color.Red
                        ellip1.FillColor = Color.Red
                        ellip1.LineColor = crackObject(crack_count).color
                        ellip1.FillColor = crackObject(crack_count).color
                        ellip1.Fill = True
                        crackObject(crack_count).statObject = Nothing

                    End If
                    ' The library type text's length and value are passed to drawtext_crac; if
                    ' cracLibType is Nothing, reading Length throws NullReferenceException.
                    Dim cracLen1 As Integer = crackObject(crack_count).cracLibType.Length

                    Dim cracLibType1 As String = crackObject(crack_count).cracLibType
                    ' The label and the outline rectangle are built before createCrackObject,
                    ' because that call takes them as arguments along with status, vane data and
                    ' the slot index.
                    crackObject(crack_count).makeText = drawtext_crac(crackObject(crack_count).XPos, crackObject(crack_count).YPos, crackObject(crack_count).Len, crackObject(crack_count).Wid, Color.Black, 0, crackObject(crack_count).loc, cracLen1, cracLibType1)
                    crackObject(crack_count).recObject = drawrec_crac(crackObject(crack_count).XPos, crackObject(crack_count).YPos, crackObject(crack_count).Len, crackObject(crack_count).Wid, Color.Black, 0, crackObject(crack_count).loc)
                    createCrackObject(crackObject(crack_count).XPos, crackObject(crack_count).YPos, crackObject(crack_count).Len, crackObject(crack_count).Wid, crackObject(crack_count).color, crackObject(crack_count).name, crackObject(crack_count).CrackStatus, crackObject(crack_count).statObject, crackObject(crack_count).turningVane, crackObject(crack_count).dirObject, crackObject(crack_count).FlowDirection, crackObject(crack_count).turobject, crack_count, crackObject(crack_count).recObject, crackObject(crack_count).makeText, crackObject(crack_count).coilstat, crackObject(crack_count).FlowType)
                    ' Pat collects a rectangle for each CRAC, so the region made from it covers
                    ' every shape in Pat so far, not only this CRAC. Rectangle takes Integers, so
                    ' the Double pixel values are rounded by implicit conversion.
                    Pat.AddRectangle(New Rectangle(crackObject(crack_count).XPos, crackObject(crack_count).YPos, crackObject(crack_count).Len, crackObject(crack_count).Wid))
                    crackObject(crack_count).reg = New Region(Pat)

                    ' gObject is read after createCrackObject, so the record stores whatever that
                    ' call left in this shared field.
                    crackObject(crack_count).crackGraphicObject = gObject
                    crackObject(crack_count).flag = True
                    sbobjName = crackName.Text
                    ' Advancing the counter after storing makes the next click fill a fresh slot,
                    ' and the name box is prefilled as "CRAC_n".
                    crack_count = crack_count + 1
                    crackName.Text = "CRAC_" + crack_count.ToString
                Case 2
                    ' Racks and tiles record only the name and parse the count text into an
                    ' Integer local. Non-numeric text throws InvalidCastException here.
                    sbobjName = rackname.Text
                    Dim rstart As Integer = RackNum.Text
                Case 3
                    sbobjName = tileName.Text
                    Dim tend As Integer = tilesNum.Text

                Case 4
                    ' loc and type are list indexes. type is compared with the CType members cub,
                    ' cyl and poly to decide which shape fields are read.
                    blockObject(block_count).name = blockName.Text
                    blockObject(block_count).loc = blockLocation.SelectedIndex
                    blockObject(block_count).type = blockType.SelectedIndex
                    ' A cuboid's plan footprint uses X distance as screen X and Z distance as
                    ' screen Y. Y distance and height are stored with their units but not used for
                    ' drawing.
                    If blockObject(block_count).type = [CType].cub Then
                        blockObject(block_count).cub.length = CDbl(blockLen.Text)
                        blockObject(block_count).cub.width = CDbl(blockWid.Text)
                        blockObject(block_count).cub.height = CDbl(blockHgh.Text)
                        blockObject(block_count).cub.Xdist = CDbl(blockXDist.Text)
                        blockObject(block_count).cub.Ydist = CDbl(blockYDist.Text)
                        blockObject(block_count).cub.Zdist = CDbl(blockZDist.Text)
                        blockObject(block_count).cub.lUnit = blockLenUnit.SelectedIndex
                        blockObject(block_count).cub.wUnit = blockWidUnit.SelectedIndex
                        blockObject(block_count).cub.hUnit = blockHghUnit.SelectedIndex
                        blockObject(block_count).cub.xUnit = blockXUnit.SelectedIndex
                        blockObject(block_count).cub.yunit = blockYUnit.SelectedIndex
                        blockObject(block_count).cub.zUnit = blockZUnit.SelectedIndex

                        ' Only X, Z, length and width are converted to feet, using the same
                        ' divisors as the room; for example 60 at index 1 gives 5 feet.
                        Select Case blockXUnit.SelectedIndex
                            Case 0
                                blockObject(block_count).cub.Xdist = 1 * blockObject(block_count).cub.Xdist

                            Case 1
                                blockObject(block_count).cub.Xdist = (1 / 12) * blockObject(block_count).cub.Xdist

                            Case 2
                                blockObject(block_count).cub.Xdist = (1 / 0.3048) * blockObject(block_count).cub.Xdist

                            Case 3
                                blockObject(block_count).cub.Xdist = (1 / 30.48) * blockObject(block_count).cub.Xdist


                            Case 4
                                blockObject(block_count).cub.Xdist = (1 / 304.8) * blockObject(block_count).cub.Xdist

                        End Select

                        Select Case blockZUnit.SelectedIndex
                            Case 0
                                blockObject(block_count).cub.Zdist = 1 * blockObject(block_count).cub.Zdist

                            Case 1
                                blockObject(block_count).cub.Zdist = (1 / 12) * blockObject(block_count).cub.Zdist

                            Case 2
                                blockObject(block_count).cub.Zdist = (1 / 0.3048) * blockObject(block_count).cub.Zdist

                            Case 3
                                blockObject(block_count).cub.Zdist = (1 / 30.48) * blockObject(block_count).cub.Zdist


                            Case 4
                                blockObject(block_count).cub.Zdist = (1 / 304.8) * blockObject(block_count).cub.Zdist

                        End Select


                        Select Case blockLenUnit.SelectedIndex
                            Case 0
                                blockObject(block_count).cub.length = 1 * blockObject(block_count).cub.length

                            Case 1
                                blockObject(block_count).cub.length = (1 / 12) * blockObject(block_count).cub.length

                            Case 2
                                blockObject(block_count).cub.length = (1 / 0.3048) * blockObject(block_count).cub.length

                            Case 3
                                blockObject(block_count).cub.length = (1 / 30.48) * blockObject(block_count).cub.length


                            Case 4
                                blockObject(block_count).cub.length = (1 / 304.8) * blockObject(block_count).cub.length

                        End Select

                        Select Case blockWidUnit.SelectedIndex
                            Case 0
                                blockObject(block_count).cub.width = 1 * blockObject(block_count).cub.width

                            Case 1
                                blockObject(block_count).cub.width = (1 / 12) * blockObject(block_count).cub.width

                            Case 2
                                blockObject(block_count).cub.width = (1 / 0.3048) * blockObject(block_count).cub.width

                            Case 3
                                blockObject(block_count).cub.width = (1 / 30.48) * blockObject(block_count).cub.width


                            Case 4
                                blockObject(block_count).cub.width = (1 / 304.8) * blockObject(block_count).cub.width

                        End Select
                        ' The footprint is copied into the generic x, y, len, wid fields, which
                        ' every block type fills before the shared pixel scaling below.
                        blockObject(block_count).x = blockObject(block_count).cub.Xdist
                        blockObject(block_count).y = blockObject(block_count).cub.Zdist
                        blockObject(block_count).len = blockObject(block_count).cub.length
                        blockObject(block_count).wid = blockObject(block_count).cub.width
                    End If

                    ' A cylinder is drawn in its bounding square centred on the X and Z centres.
                    ' Xcent 10 and Rad 2 feet give x 8 and len 4, a 4-by-4-foot box.
                    If blockObject(block_count).type = [CType].cyl Then
                        blockObject(block_count).cyl.height = CDbl(blockCylHgh.Text)
                        blockObject(block_count).cyl.Xcent = CDbl(blockXCent.Text)
                        blockObject(block_count).cyl.Ycent = CDbl(blockYcent.Text)
                        blockObject(block_count).cyl.zcent = CDbl(blockZCent.Text)
                        blockObject(block_count).cyl.Rad = CDbl(blockRad.Text)
                        blockObject(block_count).cyl.hUnit = blockCylHghUnit.SelectedIndex
                        blockObject(block_count).cyl.xUnit = blockXcentUnit.SelectedIndex
                        blockObject(block_count).cyl.yUnit = blockYCentUnit.SelectedIndex
                        blockObject(block_count).cyl.zunit = blockZCentUnit.SelectedIndex
                        blockObject(block_count).cyl.rUnit = blockRadUnit.SelectedIndex
                        Select Case blockXcentUnit.SelectedIndex
                            Case 0
                                blockObject(block_count).cyl.Xcent = 1 * blockObject(block_count).cyl.Xcent

                            Case 1
                                blockObject(block_count).cyl.Xcent = (1 / 12) * blockObject(block_count).cyl.Xcent

                            Case 2
                                blockObject(block_count).cyl.Xcent = (1 / 0.3048) * blockObject(block_count).cyl.Xcent

                            Case 3
                                blockObject(block_count).cyl.Xcent = (1 / 30.48) * blockObject(block_count).cyl.Xcent


                            Case 4
                                blockObject(block_count).cyl.Xcent = (1 / 304.8) * blockObject(block_count).cyl.Xcent

                        End Select

                        Select Case blockZCentUnit.SelectedIndex
                            Case 0
                                blockObject(block_count).cyl.zcent = 1 * blockObject(block_count).cyl.zcent

                            Case 1
                                blockObject(block_count).cyl.zcent = (1 / 12) * blockObject(block_count).cyl.zcent

                            Case 2
                                blockObject(block_count).cyl.zcent = (1 / 0.3048) * blockObject(block_count).cyl.zcent

                            Case 3
                                blockObject(block_count).cyl.zcent = (1 / 30.48) * blockObject(block_count).cyl.zcent

                            Case 4
                                blockObject(block_count).cyl.zcent = (1 / 304.8) * blockObject(block_count).cyl.zcent

                        End Select

                        Select Case blockRadUnit.SelectedIndex
                            Case 0
                                blockObject(block_count).cyl.Rad = 1 * blockObject(block_count).cyl.Rad

                            Case 1
                                blockObject(block_count).cyl.Rad = (1 / 12) * blockObject(block_count).cyl.Rad

                            Case 2
                                blockObject(block_count).cyl.Rad = (1 / 0.3048) * blockObject(block_count).cyl.Rad

                            Case 3
                                blockObject(block_count).cyl.Rad = (1 / 30.48) * blockObject(block_count).cyl.Rad


                            Case 4
                                blockObject(block_count).cyl.Rad = (1 / 304.8) * blockObject(block_count).cyl.Rad

                        End Select
                        blockObject(block_count).x = blockObject(block_count).cyl.Xcent - blockObject(block_count).cyl.Rad
                        blockObject(block_count).y = blockObject(block_count).cyl.zcent - blockObject(block_count).cyl.Rad
                        blockObject(block_count).len = 2 * blockObject(block_count).cyl.Rad
                        blockObject(block_count).wid = 2 * blockObject(block_count).cyl.Rad
                    End If

                    If blockObject(block_count).type = [CType].poly Then
                        ' Only a regular polygon is read; if regularPoly is unchecked, the polygon
                        ' fields keep the slot's earlier values. returnToFeet receives the
                        ' selected unit item rather than its index.
                        If regularPoly.Checked Then
                            blockObject(block_count).poly.reg.num = editBlocknumSides.Text
                            blockObject(block_count).poly.reg.height = editblockReghgh.Text
                            blockObject(block_count).poly.reg.length = editblockreglen.Text
                            blockObject(block_count).poly.reg.startX = editblockstartX.Text
                            blockObject(block_count).poly.reg.StartY = editBlockstartY.Text
                            blockObject(block_count).poly.reg.startz = editBlockstartZ.Text
                            blockObject(block_count).poly.reg.sXUnit = editBlockSXUnit.SelectedIndex
                            blockObject(block_count).poly.reg.sYUnit = editBlockSYUnit.SelectedIndex
                            blockObject(block_count).poly.reg.sZUnit = editBlockSZUnit.SelectedIndex
                            blockObject(block_count).poly.reg.hUnit = editBlockHghregUnit.SelectedIndex
                            blockObject(block_count).poly.reg.lUnit = editblockreglenunit.SelectedIndex
                            Dim num As Double = blockObject(block_count).poly.reg.num
                            blockObject(block_count).poly.reg.startX = returnToFeet(blockObject(block_count).poly.reg.startX, editBlockSXUnit.SelectedItem)
                            blockObject(block_count).poly.reg.startz = returnToFeet(blockObject(block_count).poly.reg.startz, editBlockSZUnit.SelectedItem)
                            blockObject(block_count).poly.reg.length = returnToFeet(blockObject(block_count).poly.reg.length, editblockreglenunit.SelectedItem)
                            ' The regular polygon's square box starts at start X and start Z and
                            ' uses the side length for both len and wid.
                            blockObject(block_count).x = blockObject(block_count).poly.reg.startX
                            blockObject(block_count).y = blockObject(block_count).poly.reg.startz
                            blockObject(block_count).len = blockObject(block_count).poly.reg.length
                            blockObject(block_count).wid = blockObject(block_count).poly.reg.length
                            ' poly.type 0 is passed to createBlockObject together with the side
                            ' count and pts.
                            blockObject(block_count).poly.type = 0
                        Else
                        End If
                    End If
                    ' Heat, colour, fill and visibility are read for every block type, after the
                    ' shape-specific part.
                    blockObject(block_count).heat = CDbl(blockheatgenInput.Text)
                    blockObject(block_count).heatUnit = blockheatgenUnit.SelectedIndex
                    blockObject(block_count).color = createBlockColor.BackColor
                    blockObject(block_count).fill = CBool(createBlockFill.CheckState)
                    blockObject(block_count).visible = CBool(createBlockVisible.CheckState)

                    ' Whichever shape branch ran, x, y, len and wid are in feet here and become
                    ' pixels. If type matched no branch, the slot's earlier values are scaled
                    ' again.
                    blockObject(block_count).x = blockObject(block_count).x * convertGraphLength
                    blockObject(block_count).y = blockObject(block_count).y * convertGraphLength
                    blockObject(block_count).len = blockObject(block_count).len * convertGraphLength
                    blockObject(block_count).wid = blockObject(block_count).wid * convertGraphLength

                    Dim Status1 As Boolean
                    ' Status1 is True only for location index 1; it is the last argument to
                    ' createBlockObject.
                    If blockObject(block_count).loc = 1 Then Status1 = True Else Status1 = False

                    ' All three shape substructures are passed whatever the type, so
                    ' createBlockObject also receives cylinder and polygon data for a cuboid.
                    createBlockObject(blockObject(block_count).x, blockObject(block_count).y, blockObject(block_count).len, blockObject(block_count).wid, blockObject(block_count).color, blockObject(block_count).type, blockObject(block_count).name, blockObject(block_count).poly.reg.num, blockObject(block_count).poly.type, blockObject(block_count).poly.pts, blockObject(block_count).cyl.vert, blockObject(block_count).cyl.plane, Status1)
                    ' Count on the shared gObject receives this block's slot index, and then that
                    ' same object is stored on the record.
                    gObject.Count = block_count
                    blockObject(block_count).blockgraphicobject = gObject
                    blockObject(block_count).flag = True
                    sbobjName = blockName.Text
                    block_count = block_count + 1
                    blockName.Text = "Block_" + block_count.ToString
                Case 5
                    ' A baffle is built as a new BaffleVO and appended to arlBaffleObject, unlike
                    ' CRACs and blocks, which fill a slot chosen by their counter. baffle_count
                    ' serves only for the next default name.
                    Dim baff1 As New BaffleVO
                    baff1.name = baffleName.Text
                    baff1.loc = baffleLocation.SelectedIndex
                    baff1.plane = bafflePlane.SelectedIndex
                    baff1.Sx = CDbl(bafflestartX.Text)
                    baff1.Ex = CDbl(baffleEndX.Text)
                    baff1.Sy = CDbl(bafflestartY.Text)
                    baff1.Ey = CDbl(baffleEndY.Text)
                    baff1.Sz = CDbl(bafflestartZ.Text)
                    baff1.Ez = CDbl(baffleEndZ.Text)
                    baff1.SxUnit = bafflestartXUnit.SelectedIndex
                    baff1.ExUnit = baffleEndXUnit.SelectedIndex
                    baff1.SyUnit = bafflestartYUnit.SelectedIndex
                    baff1.EyUnit = baffleEndYUnit.SelectedIndex
                    baff1.SzUnit = bafflestartZUnit.SelectedIndex
                    baff1.EzUnit = baffleEndZUnit.SelectedIndex
                    baff1.allowFlow = CBool(baffleAllowFlowInput.CheckState)
                    baff1.percentOpenArea = CDbl(baffleOpenAreaInput.Text)
                    baff1.POAUnit = baffleOpenAreaUnit.SelectedIndex
                    baff1.Fill = CBool(CreateBaffleFilled.CheckState)
                    baff1.Visible = CBool(createBaffleVisible.CheckState)
                    baff1.color = createBaffleColor.BackColor
                    ' For either location, plane 0 makes end Z equal start Z and plane 1 makes end
                    ' X equal start X. Start text and unit are copied into the end controls so the
                    ' form shows the matched values. The unit copy has to come before the
                    ' conversions below, which convert Ez and Ex with the end unit index.
                    If baffleLocation.SelectedIndex = 0 And bafflePlane.SelectedIndex = 0 Then 'at X plane 
                        baff1.Ez = baff1.Sz
                        baffleEndZ.Text = bafflestartZ.Text
                        baffleEndZUnit.SelectedIndex = bafflestartZUnit.SelectedIndex
                    End If
                    If baffleLocation.SelectedIndex = 0 And bafflePlane.SelectedIndex = 1 Then 'at Z plane 
                        baff1.Ex = baff1.Sx
                        baffleEndX.Text = bafflestartX.Text
                        baffleEndXUnit.SelectedIndex = bafflestartXUnit.SelectedIndex
                    End If
                    If baffleLocation.SelectedIndex = 1 And bafflePlane.SelectedIndex = 0 Then 'at X plane 
                        baff1.Ez = baff1.Sz
                        baffleEndZ.Text = bafflestartZ.Text
                        baffleEndZUnit.SelectedIndex = bafflestartZUnit.SelectedIndex
                    End If
                    If baffleLocation.SelectedIndex = 1 And bafflePlane.SelectedIndex = 1 Then 'at Z plane 
                        baff1.Ex = baff1.Sx
                        baffleEndX.Text = bafflestartX.Text
                        baffleEndXUnit.SelectedIndex = bafflestartXUnit.SelectedIndex
                    End If

                    ' X and Z start and end values are converted to feet. The Y values are stored
                    ' as entered and never reach the drawing call.
                    Select Case bafflestartXUnit.SelectedIndex
                        Case 0
                            baff1.Sx = 1 * baff1.Sx

                        Case 1
                            baff1.Sx = (1 / 12) * baff1.Sx

                        Case 2
                            baff1.Sx = (1 / 0.3048) * baff1.Sx

                        Case 3
                            baff1.Sx = (1 / 30.48) * baff1.Sx


                        Case 4
                            baff1.Sx = (1 / 304.8) * baff1.Sx

                    End Select
                    Select Case baffleEndXUnit.SelectedIndex
                        Case 0
                            baff1.Ex = 1 * baff1.Ex

                        Case 1
                            baff1.Ex = (1 / 12) * baff1.Ex

                        Case 2
                            baff1.Ex = (1 / 0.3048) * baff1.Ex

                        Case 3
                            baff1.Ex = (1 / 30.48) * baff1.Ex


                        Case 4
                            baff1.Ex = (1 / 304.8) * baff1.Ex

                    End Select

                    Select Case bafflestartZUnit.SelectedIndex
                        Case 0
                            baff1.Sz = 1 * baff1.Sz

                        Case 1
                            baff1.Sz = (1 / 12) * baff1.Sz

                        Case 2
                            baff1.Sz = (1 / 0.3048) * baff1.Sz

                        Case 3
                            baff1.Sz = (1 / 30.48) * baff1.Sz


                        Case 4
                            baff1.Sz = (1 / 304.8) * baff1.Sz

                    End Select

                    Select Case baffleEndZUnit.SelectedIndex
                        Case 0
                            baff1.Ez = 1 * baff1.Ez

                        Case 1
                            baff1.Ez = (1 / 12) * baff1.Ez

                        Case 2
                            baff1.Ez = (1 / 0.3048) * baff1.Ez

                        Case 3
                            baff1.Ez = (1 / 30.48) * baff1.Ez


                        Case 4
                            baff1.Ez = (1 / 304.8) * baff1.Ez

                    End Select

                    ' Feet become pixels; for example Sx 5 feet at 20 pixels per foot gives 100.
                    ' createBaffleObject then receives the start and end X,Z pairs.
                    baff1.Sx = (baff1.Sx) * convertGraphLength
                    baff1.Ex = baff1.Ex * convertGraphLength
                    baff1.Sz = (baff1.Sz) * convertGraphLength
                    baff1.Ez = (baff1.Ez) * convertGraphLength

                    createBaffleObject(baff1.Sx, baff1.Sz, baff1.Ex, baff1.Ez, baff1.color, baff1.name)
                    ' The record is appended only after drawing, so an exception in
                    ' createBaffleObject leaves the list unchanged.
                    arlBaffleObject.Add(baff1)
                    sbobjName = baffleName.Text
                    baffle_count = baffle_count + 1
                    baffleName.Text = "Baffle_" + baffle_count.ToString
            End Select
        End If

    End Sub

End Class
