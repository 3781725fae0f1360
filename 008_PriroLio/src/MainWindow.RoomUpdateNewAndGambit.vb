' Rebuilds the drawing list of DesignSurface2 from the form's shared object arrays: the room,
' grid, CRAC units, racks, cables, grills, tiles, baffles, blocks and the three kinds of supply
' cooler, each gated by its own show flag. A switch value can hold back one category even when its
' show flag is set. Before the CRAC units are drawn, duct graphics are rebuilt and each CRAC unit
' is linked to its duct by name. The rest of the file holds helpers: server counts from the rack
' builder data, two unit conversions, launching an external batch job and polling for its result
' file, a name lookup in a user library file, and a confirmation step before a model that has
' already been run is changed.
Option Strict Off
Option Explicit On

Imports Welvoro.Comm.Gui
Imports Welvoro.Comm.Graphics
Imports Welvoro.CoolSim
Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds graphic objects to DesignSurface2.drawingObjects in a fixed order: the room rectangle,
    ''' the grid, the axis arrows and labels, then duct updates, then each category. A show argument
    ''' must equal 1 to draw its category. A switch of 2, 3, 5, 6, 7 or 8 skips racks, tiles,
    ''' grills, XDV, XDO or diffusers respectively. Apart from removing DUCT items, nothing here
    ''' empties the list first. No value is assigned to the function result.
    ''' </summary>
    Public Function roomUpdate_new(ByVal switch As Integer, ByVal showCRAC As Integer, ByVal showRack As Integer, ByVal showTile As Integer, ByVal showBaffle As Integer, ByVal showBlock As Integer, ByVal showCable As Integer, ByVal showGrill As Integer, ByVal showXDV As Integer, ByVal showXDO As Integer, ByVal showDIFF As Integer, ByVal show1Duct As Integer)
        Dim j, d As Integer
        Dim b, a As Integer
        Dim i As Integer
        Dim w, x, y, z As Double
        Dim colorIndex As Integer = 0
        ' Resets the three shared counters to zero before the grid is rebuilt by CreateGrid_new.
        gridObjectCount1 = 0
        rowObjectCount1 = 0
        colObjectCount1 = 0
        '------------------------Draws room and grid-----------------------------------
        If switch = -1 Then
            drawRec(roomGraphicobject.X, roomGraphicobject.Y,
                    roomGraphicobject.Width, roomGraphicobject.Height, Color.White, colorIndex, True, Color.Black, 2)
        Else
            drawRec(roomGraphicobject.X, roomGraphicobject.Y,
                    roomGraphicobject.Width, roomGraphicobject.Height, Color.White, colorIndex, True, Color.Black, 2)
        End If
        ' colorIndex goes up after each shape is drawn, so each drawRec call gets its own index.
        ' The room uses 0 and the first drawn CRAC unit gets 1.
        colorIndex = colorIndex + 1
        CreateGrid_new(objRoom.RoomLength, objRoom.RoomWidth, Color.Green, True)
        DesignSurface2.drawingObjects.Add(arrowObject1)
        DesignSurface2.drawingObjects.Add(arrowObject2)
        DesignSurface2.drawingObjects.Add(textObject1)
        DesignSurface2.drawingObjects.Add(textObject2)

        ' The flag is 1 only when the raised floor box is unchecked, and only then are ducts
        ' rebuilt and CRAC duct links refreshed.
        Dim tempraisedFloorCheck As Integer
        If (raisedFloor.Checked = True) Then
            tempraisedFloorCheck = 0
        Else
            tempraisedFloorCheck = 1
        End If

        If tempraisedFloorCheck = 1 Then
            If Not (ArrAllDuctInfo Is Nothing) Then
                ' Walks the list from the end, so if DeleteObject removes items from
                ' drawingObjects, the indices of items not yet visited still hold.
                For j = DesignSurface2.drawingObjects.Count - 1 To 0 Step -1
                    gObject = DesignSurface2.drawingObjects.Item(j)
                    If Not gObject Is Nothing Then
                        If gObject.Type = "DUCT" Then
                            DesignSurface2.DeleteObject(gObject)
                        End If
                    End If
                Next
                ' These two lists stay parallel: entry i of ArrDuctName is the name of the duct
                ' that owns inline entry i, because both get one Add per inner iteration.
                Dim ArrAllInlineCrack As Collections.ArrayList = New Collections.ArrayList()
                Dim ArrDuctName As Collections.ArrayList = New Collections.ArrayList()
                For j = 0 To ArrAllDuctInfo.Count - 1
                    Dim ObjMainDuctInfo As New MainDuctVO
                    ObjMainDuctInfo = ArrAllDuctInfo.Item(j)
                    ' Regenerates each duct's graphics by name after the old DUCT objects have
                    ' been removed above.
                    GenrateDuctForCoolView(ObjMainDuctInfo.Name)
                    For i = 0 To ObjMainDuctInfo.ArrInlineCrackInfo.Count - 1
                        Dim OBJInline As New InlineCrackInfoVO
                        OBJInline = ObjMainDuctInfo.ArrInlineCrackInfo.Item(i)
                        ArrAllInlineCrack.Add(OBJInline)
                        ArrDuctName.Add(ObjMainDuctInfo.Name)
                    Next
                Next
                ' Clears every CRAC unit's duct link first, so a unit that is no longer listed in
                ' any duct ends up with Ductflag 0 and an empty DuctName.
                For d = 0 To crack_count - 1
                    crackObject(d).Ductflag = 0
                    crackObject(d).DuctName = ""
                Next
                ' Matches CRAC units to inline entries by name, and the first match wins because
                ' of Exit For. For example, if unit "C2" matches inline entry 4, it gets Ductflag
                ' 1, ccSpec 3 and DuctName = ArrDuctName(4).
                For d = 0 To crack_count - 1
                    For i = 0 To ArrAllInlineCrack.Count - 1
                        Dim OBJInline As New InlineCrackInfoVO
                        OBJInline = ArrAllInlineCrack.Item(i)
                        If OBJInline.CrackName = crackObject(d).name Then
                            crackObject(d).Ductflag = 1
                            crackObject(d).ccSpec = 3
                            crackObject(d).DuctName = ArrDuctName.Item(i)
                            Exit For
                        End If
                    Next
                Next

            End If
        End If

        '-------------------------------------Draws CRACS-----------------------------------------------
        If showCRAC = 1 Then
            ' Only units with flag True are drawn. Each gets its filled body rectangle, and then
            ' each optional part is added only when it is not Nothing.
            For a = 0 To (crack_count - 1)
                If crackObject(a).flag = True Then

                    drawRec(crackObject(a).crackGraphicObject.X, crackObject(a).crackGraphicObject.Y,
                            crackObject(a).crackGraphicObject.Width, crackObject(a).crackGraphicObject.Height, crackObject(a).color, colorIndex, True, Color.Gray, 2, crackObject(a).crackGraphicObject.Type, crackObject(a).crackGraphicObject.Name)

                    ' recObject is drawn as an unfilled black outline of width 1 over the body.
                    If crackObject(a).recObject IsNot Nothing Then
                        drawRec(crackObject(a).recObject.X, crackObject(a).recObject.Y,
                                crackObject(a).recObject.Width, crackObject(a).recObject.Height, Color.Black, colorIndex, False, Color.Black, 1)
                    End If

                    If crackObject(a).makeText IsNot Nothing Then
                        DesignSurface2.drawingObjects.Add(crackObject(a).makeText)
                    End If

                    If crackObject(a).dirObject IsNot Nothing Then
                        DesignSurface2.drawingObjects.Add(crackObject(a).dirObject)
                    End If

                    If crackObject(a).turobject IsNot Nothing Then
                        DesignSurface2.drawingObjects.Add(crackObject(a).turobject)
                    End If

                    If crackObject(a).statObject IsNot Nothing Then
                        DesignSurface2.drawingObjects.Add(crackObject(a).statObject)
                    End If

                    If crackObject(a).text IsNot Nothing Then
                        DesignSurface2.drawingObjects.Add(crackObject(a).text)
                    End If

                    If crackObject(a).arrow IsNot Nothing Then
                        DesignSurface2.drawingObjects.Add(crackObject(a).arrow)
                    End If
                    If crackObject(a).cross_coil IsNot Nothing Then
                        DesignSurface2.drawingObjects.Add(crackObject(a).cross_coil)
                    End If

                    If crackObject(a).cross_fan IsNot Nothing Then
                        DesignSurface2.drawingObjects.Add(crackObject(a).cross_fan)
                    End If
                    If crackObject(a).coilstatObject IsNot Nothing Then
                        DesignSurface2.drawingObjects.Add(crackObject(a).coilstatObject)
                    End If
                    ' Invalidate is called once per drawn unit, so the surface repaints as units
                    ' are added.
                    DesignSurface2.Invalidate()
                    colorIndex = colorIndex + 1
                End If

            Next
        End If

        '-------------------------------------Draws Racks-----------------------------------------------

        j = 0
        d = 0
        ' Not applies to the comparison before And, so racks are drawn whenever showRack is 1 and
        ' switch is anything other than 2.
        If (Not switch = 2 And showRack = 1) Then

            For a = 0 To (rack_count - 1)
                If rackObject(a).flag = True Then

                    x = rackObject(a).rackGraphicobject.X
                    y = rackObject(a).rackGraphicobject.Y
                    w = rackObject(a).rackGraphicobject.Width
                    z = rackObject(a).rackGraphicobject.Height
                    ' A rack of num units is split into equal slices: along X when rackAlign is 0,
                    ' otherwise along Y. For example, width 60 with num 3 gives three 20-wide
                    ' rectangles at x, x+20 and x+40.
                    If rackObject(a).rackAlign = 0 Then
                        w = w / rackObject(a).num
                    Else
                        z = z / rackObject(a).num
                    End If
                    For i = 0 To rackObject(a).num - 1
                        drawRec(x, y, w, z, rackObject(a).color, colorIndex, True, Color.Blue, 2, rackObject(a).rackGraphicobject.Type, rackObject(a).rackGraphicobject.Name)
                        colorIndex = colorIndex + 1
                        If rackObject(a).rackAlign = 0 Then
                            x = x + w
                        Else
                            y = y + z
                        End If

                        ' cableGraphicObject is indexed by slice, so its array must have at least
                        ' num entries for each drawn rack.
                        If Not (rackObject(a).cableGraphicObject(i) Is Nothing) Then
                            DesignSurface2.drawingObjects.Add(rackObject(a).cableGraphicObject(i))
                            DesignSurface2.Invalidate()
                        End If
                    Next

                    ' Restores the rack origin and recomputes the full size from the stored length
                    ' and width in their units. The size is converted to feet and scaled by
                    ' convertGraphLength, rather than using the sliced w and z from the loop
                    ' above.
                    x = rackObject(a).rackGraphicobject.X
                    y = rackObject(a).rackGraphicobject.Y
                    w = returntofeetindex(rackObject(a).length, rackObject(a).lunit) * convertGraphLength
                    z = returntofeetindex(rackObject(a).width, rackObject(a).wunit) * convertGraphLength
                    createRackgraphics(x, y, w, z, rackObject(a).num, Color.Green, "grid", d, rackObject(a).rackAlign, rackObject(a).type, rackObject(a).flowDir, rackObject(a).VED)

                End If
                ' d is advanced for every index, including racks with flag False, so it always
                ' equals a when passed to createRackgraphics.
                d = d + 1
            Next
        End If

        '-------------------------------------Draws Cables-----------------------------------------------

        If showCable = 1 Then
            For a = 0 To (cable_count - 1)
                If cableObject(a).flag = True Then
                    drawRec(cableObject(a).cablegraphicobject.X, cableObject(a).cablegraphicobject.Y,
                            cableObject(a).cablegraphicobject.Width, cableObject(a).cablegraphicobject.Height, cableObject(a).clr, colorIndex, True, Color.Green, 2, cableObject(a).cablegraphicobject.Type, cableObject(a).cablegraphicobject.Name)
                    colorIndex = colorIndex + 1
                End If
            Next

        End If
        '--------------------------------------- Draws Grill----------------------------------------------------------
        If (Not switch = 5 And showGrill = 1) Then

            ' Each grill with flag True adds its outline and both line arrays. lineobject1 and
            ' lineobject2 must not be Nothing, because their Length is read.
            For a = 0 To (gril_count - 1)

                If grilobject(a).flag = True Then
                    DesignSurface2.drawingObjects.Add(grilobject(a).grilGraphicobject)
                    For b = 0 To grilobject(a).lineobject1.Length - 1
                        DesignSurface2.drawingObjects.Add(grilobject(a).lineobject1(b))
                    Next
                    For b = 0 To grilobject(a).lineobject2.Length - 1
                        DesignSurface2.drawingObjects.Add(grilobject(a).lineobject2(b))
                    Next
                    DesignSurface2.Invalidate()
                    colorIndex = colorIndex + 1
                End If

            Next

        End If

        '-------------------------------------------------- Draws Tiles----------------------------------------------------------
        If Not switch = 3 And showTile = 1 Then

            ' Tile colour indices restart at 0 and run independently of the indices used by
            ' earlier categories.
            colorIndex = 0
            For a = 0 To (tile_count - 1)
                If tileobject(a).flag = True Then
                    x = tileobject(a).tileGraphicobject.X
                    y = tileobject(a).tileGraphicobject.Y
                    w = tileobject(a).tileGraphicobject.Width
                    z = tileobject(a).tileGraphicobject.Height
                    ' Tiles use the same slicing as racks. align 0 divides the width by num, and
                    ' createTilegraphics receives the slice size together with num.
                    If tileobject(a).align = 0 Then
                        w = w / tileobject(a).num
                    Else
                        z = z / tileobject(a).num
                    End If

                    createTilegraphics(x, y, w, z, tileobject(a).name, Color.White, tileobject(a).align, colorIndex, tileobject(a).num)
                    colorIndex = colorIndex + 1
                End If
            Next
        End If

        '------------------------------------------Draws Baffels----------------------------------------------------
        If showBaffle = 1 Then
            ' A baffle with loc 1 is drawn only when show1Plenum is 1, and every other baffle only
            ' when show1Room is 1. Its start and end coordinates on X and Z are scaled by
            ' convertGraphLength.
            For a = 0 To (arlBaffleObject.Count - 1)

                If arlBaffleObject(a).flag Then
                    If arlBaffleObject(a).loc = 1 Then

                        If show1Plenum = 1 Then

                            createBafflegraphics(arlBaffleObject(a).Sx * convertGraphLength, arlBaffleObject(a).Sz * convertGraphLength, arlBaffleObject(a).Ex * convertGraphLength, arlBaffleObject(a).Ez * convertGraphLength, arlBaffleObject(a).color, arlBaffleObject(a).name)

                        End If

                    Else
                        If show1Room = 1 Then

                            createBafflegraphics(arlBaffleObject(a).Sx * convertGraphLength, arlBaffleObject(a).Sz * convertGraphLength, arlBaffleObject(a).Ex * convertGraphLength, arlBaffleObject(a).Ez * convertGraphLength, arlBaffleObject(a).color, arlBaffleObject(a).name)

                        End If

                    End If

                End If
            Next
        End If

        ' Blocks use the same loc gating as baffles. Only blocks outside loc 1 also add their text
        ' object.
        If showBlock = 1 Then

            For a = 0 To (block_count - 1)
                If blockObject(a).flag = True Then
                    If blockObject(a).loc = 1 Then
                        If show1Plenum = 1 Then
                            DesignSurface2.drawingObjects.Add(blockObject(a).blockgraphicobject)
                            DesignSurface2.Invalidate()
                        End If
                    Else
                        If show1Room = 1 Then
                            DesignSurface2.drawingObjects.Add(blockObject(a).blockgraphicobject)
                            If Not blockObject(a).textobject Is Nothing Then
                                DesignSurface2.drawingObjects.Add(blockObject(a).textobject)
                            End If

                            DesignSurface2.Invalidate()
                        End If
                    End If
                End If

            Next
        End If
        '----------------------------------------Draws supply coolers-XDV---------------------------------------------------------

        If Not switch = 6 And showXDV = 1 Then

            ' XDV units, XDO units and diffusers share the SupCoolobject array, and make selects
            ' which branch draws an entry.
            For a = 0 To SupCool_count - 1
                If SupCoolobject(a).flag = True Then

                    If SupCoolobject(a).make = SupCoolList.XDV Then
                        Dim flag As Boolean
                        Dim ii As Integer
                        flag = True

                        DesignSurface2.drawingObjects.Add(SupCoolobject(a).SupCoolGraphicobject)

                        If SupCoolobject(a).XDV.stackobject IsNot Nothing Then
                            DesignSurface2.drawingObjects.Add(SupCoolobject(a).XDV.stackobject)
                        End If
                        DesignSurface2.drawingObjects.Add(SupCoolobject(a).lnobject)
                        ' Adds num - 1 separator lines, one fewer than the unit count. For
                        ' example, num 3 adds lineobject(0) and lineobject(1).
                        For ii = 0 To SupCoolobject(a).num - 2
                            DesignSurface2.drawingObjects.Add(SupCoolobject(a).lineobject(ii))
                        Next

                        DesignSurface2.drawingObjects.Add(SupCoolobject(a).arrowobject)

                        ' Each per-unit part array is scanned over num entries, and entries that
                        ' are Nothing are skipped.
                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).statObject(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).statObject(i))
                            End If
                        Next
                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).fan3object(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).fan3object(i))
                            End If
                        Next
                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).cross_coilobject(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).cross_coilobject(i))
                            End If
                        Next
                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).cross_statobject(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).cross_statobject(i))
                            End If
                        Next
                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).coilObject(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).coilObject(i))
                            End If
                        Next
                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).fan1object(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).fan1object(i))
                            End If
                        Next
                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).fan2object(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).fan2object(i))
                            End If
                        Next
                        ' The Contains check keeps a fan3object from entering the list a second
                        ' time.
                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).fan3object(i) Is Nothing) AndAlso Not DesignSurface2.drawingObjects.Contains(SupCoolobject(a).fan3object(i)) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).fan3object(i))
                            End If
                        Next
                    End If
                End If
            Next
        End If
        '--------------------------------------- Draws supply coolers-XDO-----------------------------------------

        If Not switch = 7 And showXDO = 1 Then

            For a = 0 To SupCool_count - 1

                If SupCoolobject(a).flag = True Then

                    ' XDO units add their body, per-unit parts and separator lines, then every
                    ' non-null entry of the XDO's own lineobject array.
                    If SupCoolobject(a).make = SupCoolList.XDO Then
                        Dim flag As Boolean
                        Dim ii As Integer
                        flag = True
                        DesignSurface2.drawingObjects.Add(SupCoolobject(a).SupCoolGraphicobject)

                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).statObject(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).statObject(i))
                            End If
                        Next

                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).coilObject(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).coilObject(i))
                            End If
                        Next

                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).cross_coilobject(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).cross_coilobject(i))
                            End If
                        Next

                        For i = 0 To SupCoolobject(a).num - 1

                            If Not (SupCoolobject(a).cross_statobject(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).cross_statobject(i))
                            End If
                        Next
                        For ii = 0 To SupCoolobject(a).num - 2
                            DesignSurface2.drawingObjects.Add(SupCoolobject(a).lineobject(ii))
                        Next

                        For ii = 0 To SupCoolobject(a).XDO.lineobject.Length - 1

                            If Not (SupCoolobject(a).XDO.lineobject(ii) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).XDO.lineobject(ii))
                            End If
                        Next
                    End If
                End If
            Next

        End If
        '-------------------------------------------Draws Difusers-----------------------------------------------
        If Not switch = 8 And showDIFF = 1 Then

            ' Diffusers draw only their body, arrow, per-unit stat objects and num - 1 separator
            ' lines, with no coil or fan parts.
            For a = 0 To SupCool_count - 1

                If SupCoolobject(a).flag = True Then

                    If SupCoolobject(a).make = 2 Then

                        DesignSurface2.drawingObjects.Add(SupCoolobject(a).SupCoolGraphicobject)

                        DesignSurface2.drawingObjects.Add(SupCoolobject(a).arrowobject)

                        For i = 0 To SupCoolobject(a).num - 1
                            If Not (SupCoolobject(a).statObject(i) Is Nothing) Then
                                DesignSurface2.drawingObjects.Add(SupCoolobject(a).statObject(i))
                            End If
                        Next

                        For i = 0 To SupCoolobject(a).num - 2

                            DesignSurface2.drawingObjects.Add(SupCoolobject(a).lineobject(i))
                        Next

                    End If

                End If
            Next

        End If
    End Function
    ''' <summary>
    ''' Removes every non-null rack arrow and rack text from DesignSurface2. Only the local variable
    ''' is set to Nothing, so arlRackArrow and arlRackText keep their entries.
    ''' </summary>
    Public Function delrackgraphics()
        Dim i As Integer
        Dim objRackArrow, objRackText As GraphicObject

        For i = 0 To arlRackArrow.Count - 1
            objRackArrow = arlRackArrow.Item(i)
            If Not objRackArrow Is Nothing Then
                DesignSurface2.DeleteObject(objRackArrow)
                objRackArrow = Nothing
            End If
        Next

        For i = 0 To arlRackText.Count - 1
            objRackText = arlRackText.Item(i)
            If Not objRackText Is Nothing Then
                DesignSurface2.DeleteObject(objRackText)
                objRackText = Nothing
            End If
        Next
    End Function
    ''' <summary>
    ''' Each ArrAllRackInfo item is an array of RackBuilderVO, and the rack is identified by the
    ''' RackUnitName of element 0. For the first matching rack, the counts of all builders in that
    ''' array are summed. A builder with IndividualFlag 0 counts its ArrServerInfo entries whose
    ''' Type, lowercased, is "server". Any other flag counts as 1. If no rack matches, the result is
    ''' 0.
    ''' </summary>
    Public Function ReturnRackBuildrCount(ByVal RackName As String) As Integer
        Dim i, b As Integer
        Dim ServerCount As Integer = 0
        For i = 0 To ArrAllRackInfo.Count - 1
            Dim arrRackDetails As Object()
            Dim objRackbuilder As New RackBuilderVO
            arrRackDetails = ArrAllRackInfo.Item(i)
            objRackbuilder = arrRackDetails(0)
            If objRackbuilder.RackUnitName = RackName Then
                ' Example: builders with types {server, switch, Server} and IndividualFlag 0, plus
                ' one builder with IndividualFlag 1, give 2 + 1 = 3.
                For b = 0 To arrRackDetails.Count - 1
                    objRackbuilder = arrRackDetails(b)
                    Dim ServerCountLocal As Integer = 0
                    If objRackbuilder.IndividualFlag = 0 Then
                        For j = 0 To objRackbuilder.ArrServerInfo.Count - 1
                            Dim objserver As New ServerVO
                            objserver = objRackbuilder.ArrServerInfo.Item(j)
                            If objserver.Type.ToString().ToLower = "server" Then
                                ServerCountLocal = ServerCountLocal + 1
                            End If
                        Next
                    Else
                        ServerCountLocal = ServerCountLocal + 1
                    End If
                    ServerCount = ServerCount + ServerCountLocal
                Next
                Return ServerCount
            End If
        Next
        Return ServerCount
    End Function
    ''' <summary>
    ''' Same lookup as ReturnRackBuildrCount, but only the builder at position ID in the matched
    ''' array is counted, so ID must lie within that array. The result is the number of "server"
    ''' entries, or 1 when IndividualFlag is not 0.
    ''' </summary>
    Public Function ReturnServerCount(ByVal RackName As String, ByVal ID As Integer) As Integer
        Dim i As Integer
        Dim ServerCount As Integer = 0
        For i = 0 To ArrAllRackInfo.Count - 1
            Dim arrRackDetails As Object()
            Dim objRackbuilder As New RackBuilderVO
            arrRackDetails = ArrAllRackInfo.Item(i)
            objRackbuilder = arrRackDetails(0)
            If objRackbuilder.RackUnitName = RackName Then
                objRackbuilder = arrRackDetails(ID)
                If objRackbuilder.IndividualFlag = 0 Then
                    For j = 0 To objRackbuilder.ArrServerInfo.Count - 1
                        Dim objserver As New ServerVO
                        objserver = objRackbuilder.ArrServerInfo.Item(j)
                        If objserver.Type.ToString().ToLower = "server" Then
                            ServerCount = ServerCount + 1
                        End If
                    Next
                Else
                    ServerCount = ServerCount + 1
                End If
                Return ServerCount
            End If
        Next
        Return ServerCount
    End Function
    ''' <summary>
    ''' Multiplies by 2118.88, the number of cubic feet per minute in one cubic metre per second.
    ''' For example, 0.5 gives 1059.44.
    ''' </summary>
    Public Function convertTOcfm(ByVal flow As Double) As Double
        flow = (2118.88 * flow)
        Return flow
    End Function
    ''' <summary>
    ''' Multiplies by about 1/3517. For example, 10000 gives about 2.843, in line with the note
    ''' above when heat is given in watts.
    ''' </summary>
    Public Function returntoTon(ByVal heat As Double) As Double
        '1 KW=0.28 T
        heat = 0.0002843332385555871 * heat
        Return heat
    End Function
    ''' <summary>
    ''' Writes a batch file into AppDir that sets Path and FLUENT_INC to folders under AppDir and
    ''' then runs a journal file. The batch is started hidden, and the function returns whether the
    ''' result file appears.
    ''' </summary>
    Public Function startTheGambit() As Boolean
        Dim pinfo As New System.Diagnostics.ProcessStartInfo
        Dim dir As String = System.IO.Directory.GetCurrentDirectory
        Dim objFS As New System.IO.FileStream(AppDir + "\lic_gambit.bat", IO.FileMode.Create)
        Dim objwriter As New System.IO.StreamWriter(objFS)

        objwriter.WriteLine("set Path=" & AppDir & "\Fluent.Inc\ntbin\ntx86")
        objwriter.WriteLine("set FLUENT_INC=")
        objwriter.WriteLine("set FLUENT_INC=" & AppDir & "\Fluent.Inc")
        objwriter.WriteLine("gambit -inp lic_test.jou")
        ' The writer and stream are closed before the batch is started, so its lines are on disk
        ' when it runs.
        objwriter.Close()
        objFS.Close()

        ' The batch's relative journal name resolves against this directory, because the started
        ' process inherits the current directory. The process-wide current directory stays at
        ' CoolSim_Lic after this function returns.
        System.IO.Directory.SetCurrentDirectory(AppDir & "\CoolSim_Lic")
        pinfo.FileName = AppDir + "\lic_gambit.bat"
        pinfo.WindowStyle = Diagnostics.ProcessWindowStyle.Hidden
        Dim proc As System.Diagnostics.Process = System.Diagnostics.Process.Start(pinfo)
        Dim a As Boolean = waitForGambitFile(proc, AppDir & "\CoolSim_Lic")
        Return a
    End Function

    ''' <summary>
    ''' Success means lic-find.jou exists in path. Whenever it is found, it is deleted, so the next
    ''' call starts from a clean folder. If the process has already exited, the file is checked once
    ''' with no wait. If the file is already there while the process runs, the result is True
    ''' without deleting it.
    ''' </summary>
    Public Function waitForGambitFile(ByVal proc As System.Diagnostics.Process, ByVal path As String) As Boolean

        Dim filename As String = path + "\lic-find.jou"
        If (proc.HasExited = False) Then
            If Not System.IO.File.Exists(filename) Then
                Dim iCount As Integer = 0
                ' Polls every 2 seconds. Tracing iCount through 0, 1, 2 and 3 gives four sleeps,
                ' so the function gives up after about 8 seconds. It never waits for the process
                ' to exit.
                Do
                    System.Threading.Thread.Sleep(2000)
                    If System.IO.File.Exists(filename) Then
                        System.IO.File.Delete(filename)
                        waitForGambitFile = True
                        Exit Do
                    End If
                    If iCount = 3 Then
                        If System.IO.File.Exists(filename) Then
                            System.IO.File.Delete(filename)
                            waitForGambitFile = True
                            Exit Do
                        Else
                            waitForGambitFile = False
                            Exit Do
                        End If
                    End If
                    iCount = iCount + 1
                Loop While iCount <= 3
            Else
                waitForGambitFile = True
            End If
        Else
            If Not System.IO.File.Exists(filename) Then
                waitForGambitFile = False
            Else
                System.IO.File.Delete(filename)
                waitForGambitFile = True
            End If
        End If
        Return waitForGambitFile
    End Function

    ''' <summary>
    ''' Reads New-Lib.jou from the user's CRAC library folder. Its first line holds a number n,
    ''' followed by n + 1 names at indices 0 to n. CracDelLibModule.nameList is replaced with those
    ''' names as a side effect. The function returns True if any name equals item exactly, with case
    ''' counted. If the folder or file is missing, it returns False and leaves nameList untouched.
    ''' </summary>
    Public Function checkfromUserLib(ByVal item As String) As Boolean
        Dim arrcrac() As String
        Dim path As String
        Dim libDir As String
        Dim count As Integer = 0
        Dim status As Boolean = False
        path = findDir()
        libDir = getUserWorkingDir() + "\CoolSim_Files\" + "User_Lib\" + "CRAC_Lib" + "\"
        If System.IO.Directory.Exists(libDir) Then
            If System.IO.File.Exists(libDir + "New-Lib.jou") Then
                Dim objReader As New System.IO.StreamReader(libDir + "New-Lib.jou")
                Dim i As Integer
                ' Under Option Strict Off the first line is converted to Integer implicitly, so a
                ' non-numeric first line throws here. For example, a file of "2", "A", "B", "C"
                ' yields three names.
                count = objReader.ReadLine()
                ReDim arrcrac(count)
                ReDim CracDelLibModule.nameList(count)
                For i = 0 To count
                    arrcrac(i) = objReader.ReadLine
                    CracDelLibModule.nameList(i) = arrcrac(i)
                    If item = CracDelLibModule.nameList(i) Then
                        status = True
                    End If
                Next
                objReader.Close()
            End If
        End If
        Return status
    End Function

    ''' <summary>
    ''' Acts only when something is selected on DesignSurface1, dis_mode1 is 0 and dis_mode2 is not
    ''' 0, and in every other case returns True. True lets the change go ahead. False means the user
    ''' declined and the room editor is shown again.
    ''' </summary>
    Public Function outputIsThere() As Boolean

        If Not DesignSurface1.SelectedObject Is Nothing Then

            If ModeModule.dis_mode1 = 0 Then
                If (ModeModule.dis_mode2 <> 0) Then
                    Dim msg As Integer = 0

                    msg = MsgBox("You are attempting to modify a model that has already been run. Do you want to save a new model?",
                                     MsgBoxStyle.OkCancel, "CoolSim")
                    If msg = MsgBoxResult.Ok Then
                        ModeModule.dis_mode2 = 2

                        ' fname is captured so the code can tell whether save-as produced a new
                        ' name. If the name is unchanged, dis_mode2 stays 2 and the function still
                        ' returns True.
                        Dim tempfname As String = fname

                        DesignSurface1.SelectedObject = Nothing
                        SimName = ""
                        SimLoc = ""

                        saveAsMenu_Click(Nothing, Nothing)
                        Dim newfname As String = fname

                        ' Only when the model was saved under a different name are both modes
                        ' reset to 0, marking the new copy as not yet run.
                        If Not (tempfname = newfname) Then

                            ModeModule.dis_mode2 = 0
                            ModeModule.dis_mode1 = 0
                            SimName = ""
                            SimLoc = ""
                        End If

                        Return True
                    Else

                        ' On Cancel, the room is reselected and only the room edit tab is shown.
                        ' editroomupdate refreshes it, dis_mode2 is set to 1, and any dummy block
                        ' is removed from DesignSurface1.
                        DesignSurface1.SelectedObject = roomGraphicobject

                        editblockTabControl.Visible = False
                        editbaffleTabControl.Visible = False
                        editTileTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editRoomTabControl.Visible = True
                        editroomupdate()
                        ModeModule.dis_mode2 = 1
                        If dummyblock IsNot Nothing Then
                            DesignSurface1.DeleteObject(dummyblock)
                            dummyblock = Nothing
                        End If

                        Return False
                    End If
                Else
                    Return True
                End If
            End If
        End If

        Return True
    End Function
End Class
