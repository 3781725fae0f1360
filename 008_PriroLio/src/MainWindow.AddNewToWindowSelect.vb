' Marks one graphic object as selected by laying overlay shapes over it on the design surface. It
' walks the crack, rack, tile, gril, cable, SupCool, baffle and block collections and looks for
' entries with flag set whose graphic object is the very instance passed in. Each hit yields a
' pair of shapes with the same geometry: an unfilled black frame and a half-transparent filled
' copy. Frames go into mselectobject2 and filled copies into mselectobject3, and both go into
' DesignSurface1.drawingObjects. The surface is invalidated once at the end so the new shapes get
' painted.
Imports PriroLio.GraphicObjects
Imports PriroLio.GraphicsSurface
Imports Welvoro.RSFLib
Imports System.Math
Imports System.Data.OleDb
Imports System.Windows.Forms.Control
Imports System

Imports PriroLio.DTCCalculations._4_Tank_Engineering_Calc.DTC5230
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Matching uses reference identity (Is), not Name or Type. A different instance with the same
    ''' Name does not match. Each match adds one frame and one filled shape, and nothing already in
    ''' the selection lists is checked. So calling this twice with the same object, or having one
    ''' object referenced by entries in several collections, stacks extra overlay pairs. The method
    ''' returns nothing and changes only the two selection lists, the surface's drawing list and its
    ''' paint state.
    ''' </summary>
    Public Sub addNewtoWindowselect(ByVal gobj As PriroLio.GraphicObjects.GraphicObject)
        ' Each variable holds the current frame for its collection. A variable is reassigned on
        ' every match, so after the loops it holds only the last frame built. The list entries
        ' added along the way keep the earlier shapes. gobjr is shared by the gril loop and the
        ' cylinder-block branches.
        Dim [cobj], robj, tobj, gobjr, bobj, hobj, cacobj, sobj As PriroLio.GraphicObjects.GraphicObject

        ' Loop counters, one per collection. For the count-driven loops, a count of zero makes "0
        ' To -1" run no iterations, so empty collections add nothing.
        Dim ccnt, rcnt, tcnt, gcnt, bcnt, hcnt, caccnt, scnt As Integer

        ' The loop runs to crack_count - 1 rather than to the array's own bound, so only the first
        ' crack_count entries are looked at.
        For ccnt = 0 To crack_count - 1
            With crackObject(ccnt)
                If crackObject(ccnt).flag Then
                    ' Continue For skips to the next index without leaving the With block's loop.
                    ' Entries whose flag is False are never compared.
                    If Not (crackObject(ccnt).crackGraphicObject Is gobj) Then Continue For
                    ' The bounds are read once into a RectangleF, so both shapes of the pair start
                    ' from the same X, Y, Width and Height. Changing the source object later does
                    ' not resize the overlays.
                    Dim rect As System.Drawing.RectangleF = New RectangleF( _
                      crackObject(ccnt).crackGraphicObject.X, crackObject(ccnt).crackGraphicObject.Y, _
                        crackObject(ccnt).crackGraphicObject.Width, crackObject(ccnt).crackGraphicObject.Height)
                    'Create the two rectangles.
                    [cobj] = New PriroLio.GraphicObjects.RectangleGraphic(rect.X, rect.Y, rect.Width, rect.Height)
                    ' The second rectangle is built from the same numbers but is a separate
                    ' object. It can take its own fill and colours without touching the frame.
                    Dim cobj1 As New RectangleGraphic(rect.X, rect.Y, rect.Width, rect.Height)
                    ' The frame is typed as GraphicObject, so it is cast to ShapeGraphic to reach
                    ' LineColor and LineWidth. The cast succeeds because it was just created as a
                    ' RectangleGraphic.
                    CType([cobj], PriroLio.GraphicObjects.ShapeGraphic).LineColor = System.Drawing.Color.Black
                    [cobj].Rotation = 360
                    ' VB's "/" is floating-point division, so a line_width of 10 gives 2 and a
                    ' line_width of 3 gives 0.6. Overlay lines scale with the current line_width
                    ' at the time of the call.
                    CType([cobj], PriroLio.GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
                    ' The colour built here is fully opaque black. It is overwritten by
                    ' Color.Black three lines below, so the later assignment is the one that
                    ' stays.
                    cobj1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                    cobj1.Fill = True
                    cobj1.LineWidth = line_width / 5
                    cobj1.LineColor = Color.Black
                    ' The alpha of 128 out of 255 makes the fill about half transparent, so the
                    ' source shape stays visible under it. The red channel comes from
                    ' LightSeaGreen, while green and blue come from LightGray.
                    cobj1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                    ' Every branch in this method gives frames endY -1000 and filled shapes endY
                    ' -500. Any code that reads endY therefore sees the same two values whatever
                    ' the source kind.
                    [cobj].endY = -1000
                    cobj1.endY = -500
                    ' Name and Type are copied from the source. The overlays therefore report the
                    ' same identity as the object they cover.
                    [cobj].Name = crackObject(ccnt).crackGraphicObject.Name
                    [cobj].Type = crackObject(ccnt).crackGraphicObject.Type
                    cobj1.Name = crackObject(ccnt).crackGraphicObject.Name
                    cobj1.Type = crackObject(ccnt).crackGraphicObject.Type
                    ' The two selection lists grow in lockstep: each match appends exactly one
                    ' item to each. The n-th frame in mselectobject2 pairs with the n-th filled
                    ' shape in mselectobject3.
                    mselectobject2.Add([cobj])
                    mselectobject3.Add(cobj1)
                    ' The frame is appended before the filled shape, so in list order the filled
                    ' copy comes after its frame.
                    DesignSurface1.drawingObjects.Add([cobj])
                    DesignSurface1.drawingObjects.Add(cobj1)

                End If
            End With
        Next
        ' The rack pass repeats the crack pass step for step. Only the source array, its count and
        ' the graphic-object field differ, so a change to overlay styling has to be made in every
        ' pass.
        For rcnt = 0 To rack_count - 1
            With rackObject(rcnt)
                If rackObject(rcnt).flag Then
                    ' This check is the same reference match as for cracks. Only the instance
                    ' given in gobj qualifies.
                    If Not (rackObject(rcnt).rackGraphicobject Is gobj) Then Continue For

                    ' The rectangle is built after the identity test, so no bounds are read for
                    ' entries that do not match.
                    Dim rect1 As System.Drawing.RectangleF = New RectangleF( _
                    rackObject(rcnt).rackGraphicobject.X, rackObject(rcnt).rackGraphicobject.Y, _
                   rackObject(rcnt).rackGraphicobject.Width, rackObject(rcnt).rackGraphicobject.Height)
                    'Create the two rectangles.
                    robj = New PriroLio.GraphicObjects.RectangleGraphic(rect1.X, rect1.Y, rect1.Width, rect1.Height)
                    Dim robj1 As New RectangleGraphic(rect1.X, rect1.Y, rect1.Width, rect1.Height)
                    CType(robj, PriroLio.GraphicObjects.ShapeGraphic).LineColor = System.Drawing.Color.Black
                    robj.Rotation = 360
                    CType(robj, PriroLio.GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
                    robj1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                    robj1.Fill = True
                    robj1.LineWidth = line_width / 5
                    robj1.LineColor = Color.Black
                    robj1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                    robj.Name = rackObject(rcnt).rackGraphicobject.Name
                    robj.Type = rackObject(rcnt).rackGraphicobject.Type
                    robj1.Name = rackObject(rcnt).rackGraphicobject.Name
                    robj1.Type = rackObject(rcnt).rackGraphicobject.Type
                    ' endY is set after Name and Type here, the reverse of the crack pass. The
                    ' order does not matter because these properties are independent assignments.
                    robj.endY = -1000
                    robj1.endY = -500
                    mselectobject2.Add(robj)
                    mselectobject3.Add(robj1)
                    DesignSurface1.drawingObjects.Add(robj)
                    DesignSurface1.drawingObjects.Add(robj1)

                End If
            End With
        Next
        ' The tile pass follows the same pattern. It reads tile_count and the tileGraphicobject of
        ' each flagged entry.
        For tcnt = 0 To tile_count - 1
            With tileobject(tcnt)
                If tileobject(tcnt).flag Then
                    If Not (tileobject(tcnt).tileGraphicobject Is gobj) Then Continue For
                    Dim rect2 As System.Drawing.RectangleF = New RectangleF( _
                    tileobject(tcnt).tileGraphicobject.X, tileobject(tcnt).tileGraphicobject.Y, _
                   tileobject(tcnt).tileGraphicobject.Width, tileobject(tcnt).tileGraphicobject.Height)
                    'Create the two rectangles.
                    tobj = New PriroLio.GraphicObjects.RectangleGraphic(rect2.X, rect2.Y, rect2.Width, rect2.Height)
                    Dim tobj1 As New RectangleGraphic(rect2.X, rect2.Y, rect2.Width, rect2.Height)
                    CType(tobj, PriroLio.GraphicObjects.ShapeGraphic).LineColor = System.Drawing.Color.Black
                    tobj.Rotation = 360
                    CType(tobj, PriroLio.GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
                    tobj1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                    tobj1.Fill = True
                    tobj1.LineWidth = line_width / 5
                    tobj1.LineColor = Color.Black
                    tobj1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                    tobj.Name = tileobject(tcnt).tileGraphicobject.Name
                    tobj.Type = tileobject(tcnt).tileGraphicobject.Type
                    tobj1.Name = tileobject(tcnt).tileGraphicobject.Name
                    tobj1.Type = tileobject(tcnt).tileGraphicobject.Type
                    tobj.endY = -1000
                    tobj1.endY = -500
                    mselectobject2.Add(tobj)
                    mselectobject3.Add(tobj1)
                    DesignSurface1.drawingObjects.Add(tobj)
                    DesignSurface1.drawingObjects.Add(tobj1)

                End If
            End With
        Next
        ' The gril pass stores its frame in gobjr, not gobj, because gobj is the parameter being
        ' matched. Reusing that name would replace the target for the rest of the method.
        For gcnt = 0 To gril_count - 1
            With grilobject(gcnt)
                If grilobject(gcnt).flag Then
                    If Not (grilobject(gcnt).grilGraphicobject Is gobj) Then Continue For
                    Dim rect3 As System.Drawing.RectangleF = New RectangleF( _
                    grilobject(gcnt).grilGraphicobject.X, grilobject(gcnt).grilGraphicobject.Y, _
                   grilobject(gcnt).grilGraphicobject.Width, grilobject(gcnt).grilGraphicobject.Height)
                    'Create the two rectangles.
                    gobjr = New PriroLio.GraphicObjects.RectangleGraphic(rect3.X, rect3.Y, rect3.Width, rect3.Height)
                    ' gobj1 here is a local filled shape and has nothing to do with the gobj
                    ' parameter, despite the similar name.
                    Dim gobj1 As New RectangleGraphic(rect3.X, rect3.Y, rect3.Width, rect3.Height)
                    CType(gobjr, PriroLio.GraphicObjects.ShapeGraphic).LineColor = System.Drawing.Color.Black
                    gobjr.Rotation = 360
                    CType(gobjr, PriroLio.GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
                    gobj1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                    gobj1.Fill = True
                    gobj1.LineWidth = line_width / 5
                    gobj1.LineColor = Color.Black
                    gobj1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                    gobjr.Name = grilobject(gcnt).grilGraphicobject.Name
                    gobjr.Type = grilobject(gcnt).grilGraphicobject.Type
                    gobj1.Name = grilobject(gcnt).grilGraphicobject.Name
                    gobj1.Type = grilobject(gcnt).grilGraphicobject.Type
                    gobjr.endY = -1000
                    gobj1.endY = -500
                    mselectobject2.Add(gobjr)
                    mselectobject3.Add(gobj1)
                    DesignSurface1.drawingObjects.Add(gobjr)
                    DesignSurface1.drawingObjects.Add(gobj1)
                End If
            End With
        Next
        ' The cable pass follows the same pattern, bounded by cable_count.
        For caccnt = 0 To cable_count - 1
            With cableObject(caccnt)
                If cableObject(caccnt).flag Then
                    If Not (cableObject(caccnt).cablegraphicobject Is gobj) Then Continue For
                    Dim rect4 As System.Drawing.RectangleF = New RectangleF( _
                    cableObject(caccnt).cablegraphicobject.X, cableObject(caccnt).cablegraphicobject.Y, _
                   cableObject(caccnt).cablegraphicobject.Width, cableObject(caccnt).cablegraphicobject.Height)
                    'Create the two rectangles.
                    cacobj = New PriroLio.GraphicObjects.RectangleGraphic(rect4.X, rect4.Y, rect4.Width, rect4.Height)
                    Dim cacobj1 As New RectangleGraphic(rect4.X, rect4.Y, rect4.Width, rect4.Height)
                    CType(cacobj, PriroLio.GraphicObjects.ShapeGraphic).LineColor = System.Drawing.Color.Black
                    cacobj.Rotation = 360
                    CType(cacobj, PriroLio.GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
                    cacobj1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                    cacobj1.Fill = True
                    cacobj1.LineWidth = line_width / 5
                    cacobj1.LineColor = Color.Black
                    cacobj1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                    cacobj.Name = cableObject(caccnt).cablegraphicobject.Name
                    cacobj.Type = cableObject(caccnt).cablegraphicobject.Type
                    cacobj1.Name = cableObject(caccnt).cablegraphicobject.Name
                    cacobj1.Type = cableObject(caccnt).cablegraphicobject.Type
                    cacobj.endY = -1000
                    cacobj1.endY = -500
                    mselectobject2.Add(cacobj)
                    mselectobject3.Add(cacobj1)
                    DesignSurface1.drawingObjects.Add(cacobj)
                    DesignSurface1.drawingObjects.Add(cacobj1)

                End If
            End With
        Next
        ' The SupCool pass follows the same pattern, bounded by SupCool_count.
        For scnt = 0 To SupCool_count - 1
            With SupCoolobject(scnt)
                If SupCoolobject(scnt).flag Then
                    If Not (SupCoolobject(scnt).SupCoolGraphicobject Is gobj) Then Continue For
                    Dim rect5 As System.Drawing.RectangleF = New RectangleF( _
                    SupCoolobject(scnt).SupCoolGraphicobject.X, SupCoolobject(scnt).SupCoolGraphicobject.Y, _
                   SupCoolobject(scnt).SupCoolGraphicobject.Width, SupCoolobject(scnt).SupCoolGraphicobject.Height)
                    'Create the two rectangles.
                    sobj = New PriroLio.GraphicObjects.RectangleGraphic(rect5.X, rect5.Y, rect5.Width, rect5.Height)
                    Dim sobj1 As New RectangleGraphic(rect5.X, rect5.Y, rect5.Width, rect5.Height)
                    CType(sobj, PriroLio.GraphicObjects.ShapeGraphic).LineColor = System.Drawing.Color.Black
                    sobj.Rotation = 360
                    CType(sobj, PriroLio.GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
                    sobj1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                    sobj1.Fill = True
                    sobj1.LineWidth = line_width / 5
                    sobj1.LineColor = Color.Black
                    sobj1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                    sobj.Name = SupCoolobject(scnt).SupCoolGraphicobject.Name
                    sobj.Type = SupCoolobject(scnt).SupCoolGraphicobject.Type
                    sobj1.Name = SupCoolobject(scnt).SupCoolGraphicobject.Name
                    sobj1.Type = SupCoolobject(scnt).SupCoolGraphicobject.Type
                    sobj.endY = -1000
                    sobj1.endY = -500
                    mselectobject2.Add(sobj)
                    mselectobject3.Add(sobj1)
                    DesignSurface1.drawingObjects.Add(sobj)
                    DesignSurface1.drawingObjects.Add(sobj1)

                End If
            End With
        Next
        ' Baffles are kept in a collection with its own Count, so no separate counter is needed.
        ' Flagged entries are considered in index order.
        For bcnt = 0 To arlBaffleObject.Count - 1
            If (arlBaffleObject(bcnt).flag) Then
                ' Geometry comes from bafflerecObject, while the identity test below uses
                ' baffleGraphicObject. The overlay therefore takes the bounds of the rect object
                ' of the entry whose graphic object matched. The rectangle is built for every
                ' flagged baffle, before the match is known.
                Dim rect6 As System.Drawing.RectangleF = New RectangleF( _
                arlBaffleObject(bcnt).bafflerecObject.X, arlBaffleObject(bcnt).bafflerecObject.Y, _
               arlBaffleObject(bcnt).bafflerecObject.Width, arlBaffleObject(bcnt).bafflerecObject.Height)
                ' There is no Continue For here: the whole body sits inside this If, which gives
                ' the same skip-on-mismatch behaviour.
                If arlBaffleObject(bcnt).baffleGraphicObject Is gobj Then
                    'Create the two rectangles.
                    bobj = New PriroLio.GraphicObjects.RectangleGraphic(rect6.X, rect6.Y, rect6.Width, rect6.Height)
                    Dim bobj1 As New RectangleGraphic(rect6.X, rect6.Y, rect6.Width, rect6.Height)
                    CType(bobj, PriroLio.GraphicObjects.ShapeGraphic).LineColor = System.Drawing.Color.Black
                    bobj.Rotation = 360
                    CType(bobj, PriroLio.GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
                    bobj1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                    bobj1.Fill = True
                    bobj1.LineWidth = line_width / 5
                    bobj1.LineColor = Color.Black
                    bobj1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                    ' Name and Type likewise come from bafflerecObject, not from the matched
                    ' baffleGraphicObject.
                    bobj.Name = arlBaffleObject(bcnt).bafflerecObject.Name
                    bobj.Type = arlBaffleObject(bcnt).bafflerecObject.Type
                    bobj1.Name = arlBaffleObject(bcnt).bafflerecObject.Name
                    bobj1.Type = arlBaffleObject(bcnt).bafflerecObject.Type
                    bobj.endY = -1000
                    bobj1.endY = -500
                    mselectobject2.Add(bobj)
                    mselectobject3.Add(bobj1)
                    DesignSurface1.drawingObjects.Add(bobj)
                    DesignSurface1.drawingObjects.Add(bobj1)

                End If
            End If
        Next

        ' Blocks can be rectangles, cylinders or polygons, so this pass picks the overlay shape
        ' from the block's type.
        For hcnt = 0 To block_count - 1
            ' Both locals are declared inside the loop. For polygon blocks rect7 is not assigned
            ' in this pass and only the points are used.
            Dim rect7 As System.Drawing.RectangleF
            Dim poly As Drawing.PointF() = Nothing

            With blockObject(hcnt)
                If blockObject(hcnt).flag Then
                    ' For any type other than PolygonBlock the bounds come from X, Y, Width and
                    ' Height. For PolygonBlock the point array is taken instead.
                    If Not blockObject(hcnt).type = Conversions.DataTypeBlock.PolygonBlock Then
                        rect7 = New RectangleF( _
                        blockObject(hcnt).blockgraphicobject.X, blockObject(hcnt).blockgraphicobject.Y, _
                       blockObject(hcnt).blockgraphicobject.Width, blockObject(hcnt).blockgraphicobject.Height)
                    Else
                        ' Arrays are reference types, so poly refers to the block's own pts array.
                        ' No points are copied here; the polygon branch below does its own copy.
                        poly = blockObject(hcnt).blockgraphicobject.pts
                    End If
                    'Create the two rectangles.
                    If (blockObject(hcnt).blockgraphicobject Is gobj) Then
                        ' The three type checks are separate Ifs. A block type other than
                        ' RectBlock, CylBlock or PolygonBlock matches none of them and gets no
                        ' overlay, even when its graphic object is gobj.
                        If blockObject(hcnt).type = Conversions.DataTypeBlock.RectBlock Then
                            hobj = New PriroLio.GraphicObjects.RectangleGraphic(rect7.X, rect7.Y, rect7.Width, rect7.Height)
                            Dim hobj1 As New RectangleGraphic(rect7.X, rect7.Y, rect7.Width, rect7.Height)
                            CType(hobj, PriroLio.GraphicObjects.ShapeGraphic).LineColor = System.Drawing.Color.Black
                            hobj.Rotation = 360
                            CType(hobj, PriroLio.GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
                            hobj1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                            hobj1.Fill = True
                            hobj1.LineWidth = line_width / 5
                            hobj1.LineColor = Color.Black
                            hobj1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                            hobj.Name = blockObject(hcnt).blockgraphicobject.Name
                            hobj.Type = blockObject(hcnt).blockgraphicobject.Type
                            hobj1.Name = blockObject(hcnt).blockgraphicobject.Name
                            hobj1.Type = blockObject(hcnt).blockgraphicobject.Type
                            hobj.endY = -1000
                            hobj1.endY = -500
                            mselectobject2.Add(hobj)
                            mselectobject3.Add(hobj1)
                            DesignSurface1.drawingObjects.Add(hobj)
                            DesignSurface1.drawingObjects.Add(hobj1)
                        End If
                        ' A cylinder is drawn as an ellipse when vert is set, and as a rectangle
                        ' otherwise.
                        If blockObject(hcnt).type = Conversions.DataTypeBlock.CylBlock Then
                            If blockObject(hcnt).cyl.vert Then
                                ' EllipseGraphic gets Integer arguments, so each bound goes
                                ' through CInt. CInt rounds half to even, so 12.5 becomes 12, 13.5
                                ' becomes 14 and 7.6 becomes 8. A value outside the Integer range
                                ' raises OverflowException.
                                gobjr = New PriroLio.GraphicObjects.EllipseGraphic(CInt(rect7.X), CInt(rect7.Y), CInt(rect7.Width), CInt(rect7.Height))
                                Dim gobjr1 As New EllipseGraphic(CInt(rect7.X), CInt(rect7.Y), CInt(rect7.Width), CInt(rect7.Height))
                                CType(gobjr, PriroLio.GraphicObjects.ShapeGraphic).LineColor = System.Drawing.Color.Black
                                gobjr.Rotation = 360
                                CType(gobjr, PriroLio.GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
                                gobjr1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                gobjr1.Fill = True
                                gobjr1.LineWidth = line_width / 5
                                gobjr1.LineColor = Color.Black
                                gobjr1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                gobjr.Name = blockObject(hcnt).blockgraphicobject.Name
                                gobjr.Type = blockObject(hcnt).blockgraphicobject.Type
                                gobjr1.Name = blockObject(hcnt).blockgraphicobject.Name
                                gobjr1.Type = blockObject(hcnt).blockgraphicobject.Type
                                gobjr.endY = -1000
                                gobjr1.endY = -500
                                mselectobject2.Add(gobjr)
                                mselectobject3.Add(gobjr1)
                                DesignSurface1.drawingObjects.Add(gobjr)
                                DesignSurface1.drawingObjects.Add(gobjr1)
                            Else
                                ' The non-vertical cylinder keeps the Single bounds unrounded, the
                                ' same way the RectBlock branch does.
                                gobjr = New PriroLio.GraphicObjects.RectangleGraphic(rect7.X, rect7.Y, rect7.Width, rect7.Height)
                                Dim gobjr1 As New RectangleGraphic(rect7.X, rect7.Y, rect7.Width, rect7.Height)
                                CType(gobjr, PriroLio.GraphicObjects.ShapeGraphic).LineColor = System.Drawing.Color.Black
                                gobjr.Rotation = 360
                                CType(gobjr, PriroLio.GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
                                gobjr1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                gobjr1.Fill = True
                                gobjr1.LineWidth = line_width / 5
                                gobjr1.LineColor = Color.Black
                                gobjr1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                                gobjr.Name = blockObject(hcnt).blockgraphicobject.Name
                                gobjr.Type = blockObject(hcnt).blockgraphicobject.Type
                                gobjr1.Name = blockObject(hcnt).blockgraphicobject.Name
                                gobjr1.Type = blockObject(hcnt).blockgraphicobject.Type
                                gobjr.endY = -1000
                                gobjr1.endY = -500
                                mselectobject2.Add(gobjr)
                                mselectobject3.Add(gobjr1)
                                DesignSurface1.drawingObjects.Add(gobjr)
                                DesignSurface1.drawingObjects.Add(gobjr1)
                            End If
                        End If
                        ' Polygon overlays follow the block's points rather than its bounding box.
                        ' The fill therefore covers the exact outline, including concave corners.
                        If blockObject(hcnt).type = Conversions.DataTypeBlock.PolygonBlock Then
                            ' ptsCopy is a new array sized to pts, so its points are copies and the
                            ' block's own points stay untouched. An empty pts gives an empty
                            ' array.
                            Dim ptsCopy(blockObject(hcnt).blockgraphicobject.pts.Length - 1) As System.Drawing.PointF
                            ' pcnt indexes ptsCopy and pts together. ptsCopy is the same length as
                            ' pts, so the indexes stay in range for both.
                            Dim pcnt As Integer
                            For pcnt = 0 To ptsCopy.Length - 1
                                ptsCopy(pcnt).X = blockObject(hcnt).blockgraphicobject.pts(pcnt).X
                                ptsCopy(pcnt).Y = blockObject(hcnt).blockgraphicobject.pts(pcnt).Y
                            Next
                            ' Pens.Black is a shared system pen. The shapes receive a reference to
                            ' it and it is not disposed here.
                            Dim poby As New PolygonGraphic(Pens.Black, ptsCopy)
                            ' Both polygons are built from the same ptsCopy array.
                            Dim poby1 As New PolygonGraphic(Pens.Black, ptsCopy)
                            poby.LineColor = System.Drawing.Color.Black
                            poby.Rotation = 360
                            poby.LineWidth = line_width / 5
                            poby1.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                            poby1.Fill = True
                            poby1.LineWidth = line_width / 5
                            poby1.LineColor = Color.Black
                            poby1.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)
                            ' Unlike the other branches, this one adds the polygons to the
                            ' selection lists before setting Name, Type and endY.
                            mselectobject2.Add(poby)
                            mselectobject3.Add(poby1)
                            poby.Name = blockObject(hcnt).blockgraphicobject.Name
                            poby.Type = blockObject(hcnt).blockgraphicobject.Type
                            poby1.Name = blockObject(hcnt).blockgraphicobject.Name
                            poby1.Type = blockObject(hcnt).blockgraphicobject.Type
                            ' The frame and filled polygon get the same endY pair as every other
                            ' branch.
                            poby.endY = -1000
                            poby1.endY = -500
                            DesignSurface1.drawingObjects.Add(poby)
                            DesignSurface1.drawingObjects.Add(poby1)
                        End If
                    End If
                End If
            End With
        Next
        ' Called once, after all passes, rather than per match. The surface repaints even when
        ' nothing matched, and all overlays added in this call appear together.
        DesignSurface1.Invalidate()
    End Sub
End Class
