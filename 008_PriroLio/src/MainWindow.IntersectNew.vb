' Decides whether a footprint region, reg1, collides with something on the design surface. With
' in_on False it builds strips around roomGraphicobject, intersects each with reg1, stores the
' outcome in out_room and returns it. With in_on True it builds a region and a tagged graphic
' entry for every flagged crack, block, baffle, rack, tile, cable, grill and supcool unit, plus
' four room strips, leaving out the one object whose index is passed. It then works out that
' object's vertical band, and for each region still overlapping reg1 it finds the other object by
' name and asks ycheckIntersect whether the two bands meet. Any True returns at once, and the
' Finally block disposes the regions, the path and the Graphics on every path.
Imports PriroLio.GraphicObjects

Imports System.Drawing.Drawing2D
Imports System.Math

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' reg1 is the footprint being placed. j, l, bf, rc, tl, cbc, grl and spl index the crack,
    ''' block, baffle, rack, tile, cable, grill and supcool unit being handled. One of them is
    ''' expected to be non-negative and the rest negative, so that object is left out of the regions
    ''' and its height band is chosen below. in_on selects the room-strip test or the object test.
    ''' </summary>
    Public Function intersect_new(reg1 As Region, ByVal j As Integer, ByVal l As Integer, ByVal bf As Integer, ByVal rc As Integer, ByVal tl As Integer, ByVal cbc As Integer, ByVal grl As Integer, ByVal spl As Integer, ByVal in_on As Boolean) As Boolean
        Dim i, ind As Integer
        Dim g_r(), ref_reg() As Region
        Dim g_objct() As GraphicObject
        Dim rect As GraphicsPath
        Dim graphs As Graphics
        Dim bol As Boolean
        Dim found As Boolean
        Dim over_lap As Boolean

        If in_on = False Then
            ' g_r gets five slots; the loops below use indexes 0 to 3.
            ReDim g_r(4)
            rect = New GraphicsPath()
            over_lap = False
            ' The Graphics from the design surface serves only as the coordinate context for
            ' GetBounds and IsEmpty, and it is disposed before the branch returns.
            graphs = DesignSurface1.CreateGraphics()
            rect.Reset()
            ' Each strip is cut to the bounds of reg1 before the regions meet, as in intersect, so the
            ' region stays small enough for the graphics library to combine.
            Dim box As RectangleF = reg1.GetBounds(graphs)
            Dim A, B As Double
            Dim room_rc As RectangleGraphic
            ' The first strip starts 50 room widths left of the room's corner and 50 room heights
            ' above it, and is 100 widths wide and 50 heights tall, so its bottom edge lies on the
            ' room's top. E.g. a room at (10, 10) sized 4 by 2 gives the rectangle (-190, -90,
            ' 400, 100), whose bottom is at y 10.
            A = roomGraphicobject.X - 50.0 * roomGraphicobject.Width
            B = roomGraphicobject.Y - 50.0 * roomGraphicobject.Height
            room_rc = New RectangleGraphic(A, B, 100.0 * roomGraphicobject.Width, 50.0 * roomGraphicobject.Height)
            ' The Double coordinates become Integer when passed to Rectangle, rounded by implicit
            ' conversion.
            rect.AddRectangle(clipToBox(New Rectangle(A, B, 100.0 * roomGraphicobject.Width, 50.0 * roomGraphicobject.Height), box))
            g_r(0) = New Region(rect)
            ' The second strip starts at the room's right edge, level with its top, and runs 50
            ' widths across and 5 heights down.
            A = roomGraphicobject.X + roomGraphicobject.Width
            B = roomGraphicobject.Y
            room_rc = New RectangleGraphic(A, B, 50.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height)
            rect.AddRectangle(clipToBox(New Rectangle(A, B, 50.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height), box))

            g_r(1) = New Region(rect)
            ' The third strip has the first strip's size but begins at the room's bottom edge, so
            ' it covers the area below the room.
            A = roomGraphicobject.X - 50.0 * roomGraphicobject.Width
            B = roomGraphicobject.Y + roomGraphicobject.Height
            rect.AddRectangle(clipToBox(New Rectangle(A, B, 100.0 * roomGraphicobject.Width, 50.0 * roomGraphicobject.Height), box))
            g_r(2) = New Region(rect)
            ' The fourth strip begins 50 widths left of the room at its top and is 50 widths
            ' across, so its right edge meets the room's left edge at x = X.
            A = roomGraphicobject.X - 50.0 * roomGraphicobject.Width
            B = roomGraphicobject.Y
            rect.AddRectangle(clipToBox(New Rectangle(A, B, 50.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height), box))
            g_r(3) = New Region(rect)
            For ind = 0 To g_r.Length - 2
                ' Intersect changes each strip in place, leaving only the part shared with reg1;
                ' IsEmpty then tells whether anything of the strip is left.
                g_r(ind).Intersect(reg1)
                If g_r(ind).IsEmpty(graphs) = True Then
                    over_lap = False
                Else
                    over_lap = True
                End If
            Next
            For ind = 0 To g_r.Length - 2
                g_r(ind).Dispose()
            Next
            rect.Dispose()
            graphs.Dispose()
            ' out_room is not local, so the room result stays readable after the call as well as
            ' through the return value.
            out_room = over_lap
            Return over_lap

        Else
            ' Slot layout: cracks first, then four room strips, then blocks, baffles, racks,
            ' tiles, cables, grills and supcool units, each group starting where the previous one
            ' ends. ReDim with upper bound 4 plus the counts gives one slot beyond those used; it
            ' stays Nothing and the scan passes over it.
            ReDim ref_reg(4 + crack_count + block_count + baffle_count + rack_count + tile_count + cable_count + gril_count + SupCool_count)
            ' g_objct runs parallel to ref_reg, so the entry at a region's index tells the scan
            ' which object that region came from.
            ReDim g_objct(4 + crack_count + block_count + baffle_count + rack_count + tile_count + cable_count + gril_count + SupCool_count)
            rect = New GraphicsPath()
            graphs = DesignSurface1.CreateGraphics()
            ' The Try makes the disposal in Finally run even when the scan returns True early.
            Try

            For i = 0 To crack_count - 1

                ' The crack at index j and cracks whose flag is False get no region, so they can
                ' never collide with reg1.
                If i <> j And crackObject(i).flag = True Then
                    Dim c_gra As GraphicObject
                    c_gra = crackObject(i).crackGraphicObject
                    rect.Reset()
                    ' Each crack region is the bounding rectangle of its graphic. rect is reset
                    ' first so shapes from earlier passes are not carried into it.
                    rect.AddRectangle(New Rectangle(c_gra.X, c_gra.Y, c_gra.Width, c_gra.Height))
                    ref_reg(i) = New Region(rect)
                    g_objct(i) = crackObject(i).crackGraphicObject
                    ' The CRAC tag and the crack's name are what the scan matches to find this
                    ' crack's height.
                    g_objct(i).Type = "CRAC"
                    g_objct(i).Name = crackObject(i).name
                Else
                    ref_reg(i) = Nothing
                End If

            Next
            Dim k1 As Integer
            ' k1 marks the first slot after the cracks; the four room strips take k1 to k1+3.
            k1 = crack_count
            rect.Reset()
            Dim A, B As Double
            Dim room_rc As RectangleGraphic
            ' These room strips use 5 and 10 room multiples rather than 50 and 100, and they are
            ' not clipped to reg1's bounds. E.g. a room at (10, 10) sized 4 by 2 gives (-10, 0,
            ' 40, 10) for the first strip.
            A = roomGraphicobject.X - 5.0 * roomGraphicobject.Width
            B = roomGraphicobject.Y - 5.0 * roomGraphicobject.Height
            room_rc = New RectangleGraphic(A, B, 10.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height)
            rect.AddRectangle(New Rectangle(A, B, 10.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height))
            ref_reg(k1) = New Region(rect)
            ' No Type is assigned to room entries here, so a hit on one reaches the scan with
            ' whatever Type RectangleGraphic starts with.
            g_objct(k1) = room_rc
            A = roomGraphicobject.X + roomGraphicobject.Width
            B = roomGraphicobject.Y
            room_rc = New RectangleGraphic(A, B, 5.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height)
            rect.AddRectangle(New Rectangle(A, B, 5.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height))

            ref_reg(k1 + 1) = New Region(rect)
            g_objct(k1 + 1) = room_rc
            A = roomGraphicobject.X - 5.0 * roomGraphicobject.Width
            B = roomGraphicobject.Y + roomGraphicobject.Height
            room_rc = New RectangleGraphic(A, B, 10.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height)
            rect.AddRectangle(New Rectangle(A, B, 10.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height))
            ref_reg(k1 + 2) = New Region(rect)
            g_objct(k1 + 2) = room_rc
            A = roomGraphicobject.X - 5.0 * roomGraphicobject.Width
            B = roomGraphicobject.Y

            room_rc = New RectangleGraphic(A, B, 5.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height)
            rect.AddRectangle(New Rectangle(A, B, 5.0 * roomGraphicobject.Width, 5.0 * roomGraphicobject.Height))

            ref_reg(k1 + 3) = New Region(rect)
            g_objct(k1 + 3) = room_rc
            rect.Reset()

            For i = 0 To block_count - 1
                ' Blocks take slots k1+4+i, after the room strips, and the block at index l is
                ' left out.
                If blockObject(i).flag = True And i <> l Then
                    Dim c_gra As GraphicObject
                    c_gra = blockObject(i).blockgraphicobject
                    rect.Reset()


                    ' A block's shape picks its outline. Cuboids use the bounding rectangle,
                    ' vertical cylinders an ellipse inside it, lying cylinders the rectangle, and
                    ' polygons the graphic's pts. A block of any other type gets no region, and
                    ' its slot stays Nothing.
                    If blockObject(i).type = [CType].cub Then
                        rect.Reset()
                        rect.AddRectangle(New Rectangle(c_gra.X, c_gra.Y, c_gra.Width, c_gra.Height))

                        ref_reg(k1 + 4 + i) = New Region(rect)
                        g_objct(k1 + 4 + i) = c_gra
                        g_objct(k1 + 4 + i).Type = "BLOCK"
                        g_objct(k1 + 4 + i).Name = blockObject(i).name
                    End If

                    If blockObject(i).type = [CType].cyl Then
                        rect.Reset()
                        If blockObject(i).cyl.vert = True Then
                            rect.AddEllipse(New Rectangle(c_gra.X, c_gra.Y, c_gra.Width, c_gra.Height))
                        Else
                            rect.AddRectangle(New Rectangle(c_gra.X, c_gra.Y, c_gra.Width, c_gra.Height))

                        End If
                        ref_reg(k1 + 4 + i) = New Region(rect)
                        g_objct(k1 + 4 + i) = c_gra
                        g_objct(k1 + 4 + i).Type = "BLOCK"
                        g_objct(k1 + 4 + i).Name = blockObject(i).name
                    End If
                    If blockObject(i).type = [CType].poly Then
                        rect.Reset()
                        rect.AddPolygon(c_gra.pts)
                        ref_reg(k1 + 4 + i) = New Region(rect)
                        g_objct(k1 + 4 + i) = c_gra
                        g_objct(k1 + 4 + i).Type = "BLOCK"
                        g_objct(k1 + 4 + i).Name = blockObject(i).name
                    End If
                Else
                    ref_reg(k1 + 4 + i) = Nothing
                    g_objct(k1 + 4 + i) = Nothing
                End If

            Next
            ' Baffle slots start after the blocks.
            k1 = k1 + 4 + block_count

            For i = 0 To arlBaffleObject.Count - 1
                ' A baffle's footprint size comes from its start and end coordinates, not from its
                ' graphic's width and height.
                If arlBaffleObject.Item(i).flag And i <> bf Then
                    Dim c_gra As GraphicObject
                    c_gra = arlBaffleObject.Item(i).baffleGraphicObject
                    rect.Reset()
                    Dim s1, s2, e1, e2 As Double


                    ' s1 and s2 are the start X and Z, converted by returntofeetindex with their
                    ' units and scaled by convertGraphLength into drawing units. e1 and e2 are the
                    ' extents from start to end in the same units.
                    s1 = (returntofeetindex(arlBaffleObject.Item(i).Sx, arlBaffleObject.Item(i).SxUnit)) * convertGraphLength
                    s2 = (returntofeetindex(arlBaffleObject.Item(i).Sz, arlBaffleObject.Item(i).SzUnit)) * convertGraphLength
                    e1 = ((returntofeetindex(arlBaffleObject.Item(i).Ex, arlBaffleObject.Item(i).ExUnit)) * convertGraphLength) - s1
                    e2 = ((returntofeetindex(arlBaffleObject.Item(i).Ez, arlBaffleObject.Item(i).EzUnit)) * convertGraphLength) - s2
                    ' A baffle whose start and end share a coordinate would give a zero-size
                    ' rectangle and an empty region. Substituting 3 drawing units keeps it
                    ' testable; e.g. equal Sz and Ez give e2 = 0, which becomes 3.
                    If e2 = 0 Then
                        e2 = 3
                    End If
                    If e1 = 0 Then
                        e1 = 3
                    End If
                    ' The rectangle is anchored at the graphic's X and Y, while its size comes
                    ' from the baffle coordinates.
                    rect.AddRectangle(New Rectangle(c_gra.X, c_gra.Y, e1, e2))
                    ref_reg(k1 + i) = New Region(rect)
                    ' A stand-in of the region carries the tag: the baffle's own line keeps its type BGRID.
                    g_objct(k1 + i) = New RectangleGraphic(c_gra.X, c_gra.Y, e1, e2)
                    g_objct(k1 + i).Type = "BAFFLE"
                    g_objct(k1 + i).Name = arlBaffleObject.Item(i).name
                Else
                    ref_reg(k1 + i) = Nothing
                    g_objct(k1 + i) = Nothing
                End If

            Next
            ' Rack slots start after the baffles, advancing k1 by baffle_count.
            k1 = k1 + baffle_count
            For i = 0 To rack_count - 1

                ' Racks, tiles, cables, grills and supcool units all follow one pattern. Each gets
                ' the bounding rectangle of its graphic and is tagged with a type string and its
                ' name. The unit at the passed index and unflagged units are skipped.
                If rackObject(i).flag = True And i <> rc Then
                    Dim c_gra As GraphicObject
                    c_gra = rackObject(i).rackGraphicobject
                    rect.Reset()
                    Dim s1, s2, e1, e2 As Double
                    s1 = c_gra.X
                    s2 = c_gra.Y
                    e1 = c_gra.Width
                    e2 = c_gra.Height
                    rect.AddRectangle(New Rectangle(s1, s2, e1, e2))
                    ref_reg(k1 + i) = New Region(rect)
                    g_objct(k1 + i) = c_gra
                    g_objct(k1 + i).Type = "RACK"
                    g_objct(k1 + i).Name = rackObject(i).name
                Else
                    ref_reg(k1 + i) = Nothing
                    g_objct(k1 + i) = Nothing
                End If

            Next
            k1 = k1 + rack_count
            For i = 0 To tile_count - 1
                If tileobject(i).flag = True And i <> tl Then
                    Dim c_gra As GraphicObject
                    c_gra = tileobject(i).tileGraphicobject
                    rect.Reset()
                    Dim s1, s2, e1, e2 As Double
                    s1 = c_gra.X
                    s2 = c_gra.Y
                    e1 = c_gra.Width
                    e2 = c_gra.Height
                    rect.AddRectangle(New Rectangle(s1, s2, e1, e2))
                    ref_reg(k1 + i) = New Region(rect)
                    g_objct(k1 + i) = c_gra
                    g_objct(k1 + i).Type = "TILE"
                    g_objct(k1 + i).Name = tileobject(i).name
                Else
                    ref_reg(k1 + i) = Nothing
                    g_objct(k1 + i) = Nothing
                End If

            Next
            k1 = k1 + tile_count
            For i = 0 To cable_count - 1
                If cableObject(i).flag = True And i <> cbc Then
                    Dim c_gra As GraphicObject
                    c_gra = cableObject(i).cablegraphicobject
                    rect.Reset()
                    Dim s1, s2, e1, e2 As Double
                    s1 = c_gra.X
                    s2 = c_gra.Y
                    e1 = c_gra.Width
                    e2 = c_gra.Height
                    rect.AddRectangle(New Rectangle(s1, s2, e1, e2))
                    ref_reg(k1 + i) = New Region(rect)
                    g_objct(k1 + i) = c_gra
                    g_objct(k1 + i).Type = "CABLE"
                    g_objct(k1 + i).Name = cableObject(i).name
                Else
                    ref_reg(k1 + i) = Nothing
                    g_objct(k1 + i) = Nothing
                End If

            Next
            k1 = k1 + cable_count
            For i = 0 To gril_count - 1
                If grilobject(i).flag = True And i <> grl Then
                    Dim c_gra As GraphicObject
                    c_gra = grilobject(i).grilGraphicobject
                    rect.Reset()
                    Dim s1, s2, e1, e2 As Double
                    s1 = c_gra.X
                    s2 = c_gra.Y
                    e1 = c_gra.Width
                    e2 = c_gra.Height
                    rect.AddRectangle(New Rectangle(s1, s2, e1, e2))
                    ref_reg(k1 + i) = New Region(rect)
                    g_objct(k1 + i) = c_gra
                    g_objct(k1 + i).Type = "GRILL"
                    g_objct(k1 + i).Name = grilobject(i).name
                Else
                    ref_reg(k1 + i) = Nothing
                    g_objct(k1 + i) = Nothing
                End If

            Next
            k1 = k1 + gril_count
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag = True And i <> spl Then
                    Dim c_gra As GraphicObject
                    c_gra = SupCoolobject(i).SupCoolGraphicobject
                    rect.Reset()
                    Dim s1, s2, e1, e2 As Double
                    s1 = c_gra.X
                    s2 = c_gra.Y
                    e1 = c_gra.Width
                    e2 = c_gra.Height
                    rect.AddRectangle(New Rectangle(s1, s2, e1, e2))
                    ref_reg(k1 + i) = New Region(rect)
                    g_objct(k1 + i) = c_gra
                    ' The tag here is lowercase, and the scan compares it exactly as "supcool".
                    g_objct(k1 + i).Type = "supcool"
                    g_objct(k1 + i).Name = SupCoolobject(i).name
                Else
                    ref_reg(k1 + i) = Nothing
                    g_objct(k1 + i) = Nothing
                End If

            Next
            Dim b_ind As Integer
            Dim dst, hgh As Double
            Dim unt, unt1 As String

            ' Each of the following blocks fires only when every index except its own is negative,
            ' and it sets dst as the bottom and hgh as the top of the handled object's band. If
            ' two indexes are non-negative, none fires and dst and hgh stay 0.
            If j < 0 And bf < 0 And rc < 0 And tl < 0 And cbc < 0 And grl < 0 And spl < 0 Then

                ' A block's band starts at its Y distance and ends at that distance plus its
                ' height, each converted with its own stored unit. E.g. Ydist 2 and height 3 in
                ' one unit give the band 2 to 5 before conversion.
                b_ind = l
                bol = True
                If (blockObject(b_ind).type = [CType].cub) Then
                    dst = blockObject(b_ind).cub.Ydist
                    unt = CStr(editBlockYDistUnit.SelectedItem)
                    dst = returntofeetindex(dst, blockObject(b_ind).cub.yunit)
                    hgh = blockObject(b_ind).cub.height
                    unt1 = CStr(editblockHghUnit.SelectedItem)
                    hgh = returntofeetindex(hgh, blockObject(b_ind).cub.hUnit) + dst
                End If
                If (blockObject(b_ind).type = [CType].cyl) Then

                    If (blockObject(b_ind).cyl.vert = True) Then

                        dst = blockObject(b_ind).cyl.Ycent
                        dst = returntofeetindex(dst, blockObject(b_ind).cyl.yUnit)
                        hgh = blockObject(b_ind).cyl.height
                        hgh = returntofeetindex(hgh, blockObject(b_ind).cyl.hUnit) + dst

                    Else

                        ' A lying cylinder spans its centre height minus the radius up to that
                        ' bottom plus twice the radius. E.g. Ycent 3 and Rad 1 give 2 to 4 before
                        ' conversion.
                        dst = blockObject(b_ind).cyl.Ycent
                        dst = returntofeetindex(dst, Me.blockObject(b_ind).cyl.yUnit) -
                                returntofeetindex(Me.blockObject(b_ind).cyl.Rad, Me.blockObject(b_ind).cyl.rUnit)
                        hgh = 2.0 * Me.blockObject(b_ind).cyl.Rad
                        hgh = returntofeetindex(hgh, Me.blockObject(b_ind).cyl.rUnit) + dst

                    End If
                End If
                If (blockObject(b_ind).type = [CType].poly) Then
                    ' Polygon type 0 takes its base from StartY, and type 1 from the first
                    ' vertex's y; in both cases the top is base plus height.
                    If (blockObject(b_ind).poly.type = 0) Then
                        dst = blockObject(b_ind).poly.reg.StartY
                        dst = returntofeetindex(dst, blockObject(b_ind).poly.reg.sYUnit)
                        hgh = blockObject(b_ind).poly.reg.height
                        hgh = returntofeetindex(hgh, blockObject(b_ind).poly.reg.hUnit) + dst
                    End If
                    If (blockObject(b_ind).poly.type = 1) Then
                        dst = blockObject(b_ind).poly.irreg.vert(0).y
                        dst = returntofeetindex(dst, blockObject(b_ind).poly.irreg.vert(0).yunit)
                        hgh = blockObject(b_ind).poly.irreg.height
                        hgh = returntofeetindex(hgh, blockObject(b_ind).poly.irreg.hunit) + dst
                    End If

                End If
            End If

            If l < 0 And bf < 0 And rc < 0 And tl < 0 And cbc < 0 And grl < 0 And spl < 0 Then

                ' A crack stands on the floor, so its band runs from 0 to its converted height.
                b_ind = j
                dst = 0.0
                hgh = Me.crackObject(b_ind).Hgh
                unt1 = Me.editCrackHghUnit.Text
                hgh = returntofeetindex(hgh, Me.crackObject(b_ind).hghUnit) + dst

            End If

            If l < 0 And j < 0 And rc < 0 And tl < 0 And cbc < 0 And grl < 0 And spl < 0 Then
                ' A baffle spans its converted Sy to Ey. With loc 1 the top gains 1/12, so a
                ' converted Ey of 8 becomes 8 1/12.
                b_ind = bf
                dst = arlBaffleObject.Item(b_ind).Sy
                dst = returntofeetindex(dst, arlBaffleObject.Item(b_ind).SyUnit)
                hgh = arlBaffleObject.Item(b_ind).Ey
                hgh = returntofeetindex(hgh, arlBaffleObject.Item(b_ind).EyUnit)
                If arlBaffleObject.Item(b_ind).loc = 1 Then
                    hgh = returntofeetindex(arlBaffleObject.Item(b_ind).Ey, arlBaffleObject.Item(b_ind).EyUnit) + (1.0 / 12.0)
                End If
            End If

            If l < 0 And j < 0 And bf < 0 And tl < 0 And cbc < 0 And grl < 0 And spl < 0 Then
                ' A rack stands on the floor, so its band runs from 0 to its converted height.
                b_ind = rc
                dst = 0.0
                hgh = Me.rackObject(b_ind).height
                hgh = returntofeetindex(hgh, Me.rackObject(b_ind).hunit)

            End If

            If l < 0 And j < 0 And bf < 0 And rc < 0 And cbc < 0 And grl < 0 And spl < 0 Then
                ' Tiles get a fixed band from -0.25 to 1/12 regardless of their own fields.
                b_ind = tl
                dst = -0.25
                hgh = 1.0 / 12.0
            End If

            If l < 0 And j < 0 And bf < 0 And rc < 0 And tl < 0 And grl < 0 And spl < 0 Then
                ' Cables get the same fixed band as tiles, so tiles and cables always meet in
                ' height.
                b_ind = cbc
                dst = -0.25
                hgh = 1.0 / 12.0
            End If

            If l < 0 And j < 0 And bf < 0 And rc < 0 And tl < 0 And cbc < 0 And spl < 0 Then
                ' A grill sits at the ceiling, in a band from room height minus 5/60 up to room
                ' height. E.g. a room height of 10 gives 9 11/12 to 10.
                b_ind = grl
                dst = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - (5.0 / 60.0)
                hgh = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
            End If
            If l < 0 And j < 0 And bf < 0 And rc < 0 And tl < 0 And cbc < 0 And grl < 0 Then
                b_ind = spl
                ' A supcool band starts at its converted sy and adds a fixed height chosen by
                ' make: 1.16 for XDV and 15/8 for XDO. E.g. sy 6 gives 6 to 7.16 for XDV. Other
                ' makes leave dst and hgh at 0.
                If SupCoolobject(b_ind).make = SupCoolList.XDV Then
                    dst = returntofeetindex(SupCoolobject(b_ind).XDV.sy, SupCoolobject(b_ind).XDV.syunit)
                    hgh = 1.16 + dst
                End If
                If SupCoolobject(b_ind).make = SupCoolList.XDO Then
                    dst = returntofeetindex(SupCoolobject(b_ind).XDO.sy, SupCoolobject(b_ind).XDO.syunit)
                    hgh = (15.0 / 8.0) + dst
                End If


            End If

            ' Each slot is intersected with reg1 in place. An empty result means the footprints
            ' don't overlap; a non-empty one leads to the vertical check against that object's
            ' band.
            For i = 0 To ref_reg.Length - 1

                If ref_reg(i) IsNot Nothing Then
                    Dim cnt As Integer
                    ref_reg(i).Intersect(reg1)

                    If ref_reg(i).IsEmpty(graphs) = True Then
                        found = False
                    Else
                        Dim name_l, unt11 As String
                        Dim dst1, hgh1 As Double
                        ' The object behind a region is found by tag and then by name, so its
                        ' height fields come from the live object list. Every object sharing that
                        ' name is tested, and any one match is enough.
                        If g_objct(i) IsNot Nothing Then
                            name_l = g_objct(i).Type
                            If name_l = "CRAC" Then
                                For cnt = 0 To crack_count - 1
                                    If crackObject(cnt).name = g_objct(i).Name Then

                                        dst1 = 0.0
                                        hgh1 = Me.crackObject(cnt).Hgh
                                        unt11 = CStr(Me.editCrackHghUnit.SelectedItem)
                                        hgh1 = returntofeetindex(hgh1, Me.crackObject(cnt).hghUnit) + dst1
                                        ' The first pair whose bands meet ends the whole call with
                                        ' True, and the Finally block still disposes everything.
                                        If ycheckIntersect(dst, hgh, dst1, hgh1) = True Then
                                            Return True
                                        End If
                                    End If
                                Next
                            End If

                            If name_l = "BAFFLE" Then
                                For cnt = 0 To arlBaffleObject.Count - 1
                                    If arlBaffleObject.Item(cnt).name = g_objct(i).Name Then
                                        ' Other baffles are tested over their Sy to Ey band
                                        ' without the 1/12 added for a moving baffle with loc 1.
                                        dst1 = returntofeetindex(arlBaffleObject.Item(cnt).Sy, arlBaffleObject.Item(cnt).SyUnit)
                                        hgh1 = returntofeetindex(arlBaffleObject.Item(cnt).Ey, arlBaffleObject.Item(cnt).EyUnit)
                                        If ycheckIntersect(dst, hgh, dst1, hgh1) = True Then
                                            Return True
                                        End If
                                    End If
                                Next
                            End If

                            If name_l = "RACK" Then
                                For cnt = 0 To rack_count - 1
                                    If rackObject(cnt).name = g_objct(i).Name Then
                                        dst1 = 0.0
                                        hgh1 = returntofeetindex(Me.rackObject(cnt).height, Me.rackObject(cnt).hunit)
                                        If ycheckIntersect(dst, hgh, dst1, hgh1) = True Then
                                            Return True
                                        End If
                                    End If

                                Next
                            End If
                            If name_l = "supcool" Then
                                For cnt = 0 To SupCool_count - 1
                                    If SupCoolobject(cnt).name = g_objct(i).Name Then

                                        ' These are the same make-based bands as for the moving
                                        ' supcool unit, so two XDV units overlap in height only
                                        ' when their sy values are within 1.16 of each other.
                                        If SupCoolobject(cnt).make = SupCoolList.XDV Then
                                            dst1 = returntofeetindex(SupCoolobject(cnt).XDV.sy, SupCoolobject(cnt).XDV.syunit)
                                            hgh1 = 1.16 + dst1
                                        End If
                                        If SupCoolobject(cnt).make = SupCoolList.XDO Then
                                            dst1 = returntofeetindex(SupCoolobject(cnt).XDO.sy, SupCoolobject(cnt).XDO.syunit)
                                            hgh1 = (15.0 / 8.0) + dst1
                                        End If


                                        If ycheckIntersect(dst, hgh, dst1, hgh1) = True Then
                                            Return True
                                        End If
                                    End If
                                Next
                            End If
                            If name_l = "TILE" Then
                                For cnt = 0 To tile_count - 1
                                    If tileobject(cnt).name = g_objct(i).Name Then
                                        ' Tiles use the fixed -0.25 to 1/12 band, which always
                                        ' meets a moving tile or cable.
                                        dst1 = -0.25
                                        hgh1 = 1.0 / 12.0
                                        If ycheckIntersect(dst, hgh, dst1, hgh1) = True Then
                                            Return True
                                        End If
                                    End If
                                Next

                            End If

                            If name_l = "GRILL" Then
                                For cnt = 0 To gril_count - 1
                                    If grilobject(cnt).name = g_objct(i).Name Then
                                        ' Every grill has the same ceiling band, so any two grills
                                        ' whose footprints overlap are reported as meeting.
                                        dst1 = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - (5.0 / 60.0)
                                        hgh1 = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                                        If ycheckIntersect(dst, hgh, dst1, hgh1) = True Then
                                            Return True
                                        End If
                                    End If
                                Next

                            End If
                            If name_l = "CABLE" Then
                                For cnt = 0 To cable_count - 1
                                    If cableObject(cnt).name = g_objct(i).Name Then
                                        dst1 = -0.25
                                        hgh1 = 1.0 / 12.0
                                        If ycheckIntersect(dst, hgh, dst1, hgh1) = True Then
                                            Return True
                                        End If
                                    End If
                                Next

                            End If
                            ' Blocks here use the same shape-by-shape formulas as the moving block
                            ' above, applied to the block found by name.
                            If name_l = "BLOCK" Then
                                For cnt = 0 To block_count - 1
                                    If blockObject(cnt).name = g_objct(i).Name Then


                                        If blockObject(cnt).type = [CType].cub Then
                                            dst1 = blockObject(cnt).cub.Ydist
                                            unt11 = editBlockYDistUnit.Text
                                            dst1 = returntofeetindex(dst1, blockObject(cnt).cub.yunit)
                                            hgh1 = blockObject(cnt).cub.height
                                            unt11 = CStr(editblockHghUnit.SelectedItem)
                                            hgh1 = returntofeetindex(hgh1, blockObject(cnt).cub.hUnit) + dst1

                                        End If

                                        If blockObject(cnt).type = [CType].cyl Then
                                            If blockObject(cnt).cyl.vert = True Then

                                                dst1 = blockObject(cnt).cyl.Ycent
                                                dst1 = returntofeetindex(dst1, blockObject(cnt).cyl.yUnit)
                                                hgh1 = blockObject(cnt).cyl.height
                                                hgh1 = returntofeetindex(hgh1, blockObject(cnt).cyl.hUnit) + dst1

                                            Else

                                                dst1 = blockObject(cnt).cyl.Ycent
                                                dst1 = returntofeetindex(dst1, blockObject(cnt).cyl.yUnit) -
                                                        returntofeetindex(blockObject(cnt).cyl.Rad, blockObject(cnt).cyl.rUnit)
                                                hgh1 = 2.0 * blockObject(cnt).cyl.Rad
                                                hgh1 = returntofeetindex(hgh1, blockObject(cnt).cyl.rUnit) + dst1

                                            End If
                                        End If
                                        If blockObject(cnt).type = [CType].poly Then
                                            If blockObject(cnt).poly.type = 0 Then
                                                dst1 = blockObject(cnt).poly.reg.StartY
                                                dst1 = returntofeetindex(dst1, blockObject(cnt).poly.reg.sYUnit)
                                                hgh1 = blockObject(cnt).poly.reg.height
                                                hgh1 = returntofeetindex(hgh1, blockObject(cnt).poly.reg.hUnit) + dst1
                                            End If
                                            If blockObject(cnt).poly.type = 1 Then
                                                dst1 = blockObject(cnt).poly.irreg.vert(0).y
                                                dst1 = returntofeetindex(dst1, blockObject(cnt).poly.irreg.vert(0).yunit)
                                                hgh1 = blockObject(cnt).poly.irreg.height
                                                hgh1 = returntofeetindex(hgh1, blockObject(cnt).poly.irreg.hunit) + dst1
                                            End If
                                        End If

                                        If ycheckIntersect(dst, hgh, dst1, hgh1) = True Then
                                            Return True
                                        End If
                                    End If
                                Next

                            End If

                            ' A tagged entry whose Type is Nothing ends the whole scan with False,
                            ' so the slots after it are not checked.
                            If name_l Is Nothing Then
                                Return False
                            End If
                        End If
                    End If

                End If
            Next
            ' Reaching here means no overlapping pair matched in height. found is never set True,
            ' so this returns False.
            Return found

            Finally
                ' This disposal covers both the normal path and the early-return path. Skipped
                ' slots are Nothing and are passed over.
                For i = 0 To ref_reg.Length - 1
                    If ref_reg(i) IsNot Nothing Then
                        ref_reg(i).Dispose()
                    End If
                Next
                rect.Dispose()
                graphs.Dispose()
            End Try

        End If


    End Function


End Class
