' Scans the design for physical clashes between main ducts and the other placed objects, and lists
' each clash in a failure form. Each pair is tested in two stages. First, plan-view footprints are
' built as GDI+ regions on a shared integer grid (model coordinates rounded to three decimals and
' multiplied by 1000) and intersected. Only when that overlap is non-empty are the two objects'
' vertical spans handed to ycheckIntersect. Ducts are checked against each other, then against
' racks, blocks, baffles and CRAC units, and each hit appends one four-column row to the form's
' intersectList. The shared field Pat is reset and reused for every duct footprint, and a Graphics
' from DesignSurface1 is created and disposed per pair to query the regions.
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Math

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills frm.intersectList with rows of the form name, kind, other name, other kind, where the
    ''' kinds are DUCT, ROW OF RACK, BLOCK, BAFFLE or CRAC. Rows are only added and the list is
    ''' never cleared here, so a caller wanting a fresh report must empty it before calling.
    ''' </summary>
    Private Sub InterSectionCheckForDuct(ByVal frm As IntersectChkFailForm)
        Dim i, j As Integer
        ' Each pair below is handled on its own: its path, regions and Graphics are created and
        ' disposed inside the loop body, so nothing carries over from one pair to the next except
        ' through the shared Pat.
        Try

            ' First I am checking each Main Duct each other
            For i = 0 To ArrAllDuctInfo.Count - 1
                ' Below it is checking each duct with all others for intersection
                For j = i + 1 To ArrAllDuctInfo.Count - 1
                    ' Starting j at i + 1 visits each unordered pair of ducts once and never
                    ' compares a duct with itself; with three ducts the pairs are (0,1), (0,2) and
                    ' (1,2). path1 holds the second duct's outline, while the first goes into the
                    ' shared Pat.
                    Dim path1 As New Drawing2D.GraphicsPath
                    Dim obj As PriroLio.GraphicObjects.GraphicObject
                    Dim mDuct1, mDuct2 As New MainDuctVO
                    Dim c1width, c1len, c1Z, c1Y As Double
                    Dim c2width, c2len, c2Z, c2Y As Double
                    Dim c1rotangle, c2rotangle As Double
                    Dim d1, d2, d, a, t1, t2, t3, t4 As Double
                    Dim temp As Integer
                    Dim rgn1, rgn2 As Region
                    Dim graphic As Graphics
                    mDuct1 = ArrAllDuctInfo(i)
                    mDuct2 = ArrAllDuctInfo(j)

                    Dim k As Integer = 0
                    ' Points holds the duct outline in design-surface coordinates. Each point is
                    ' shifted by the drawing origin, divided by convertGraphLength to get model
                    ' units, rounded to three decimals and multiplied by 1000. For example, X =
                    ' 250 with Origin_x = 50 and convertGraphLength = 20 gives 10 model units and
                    ' p1.X = 10000, so every shape later meets on one thousandths grid that
                    ' integer Rectangle values can also use.
                    Dim bx(mDuct1.PointCount) As Double
                    Dim by(mDuct1.PointCount) As Double
                    Dim p1(mDuct1.PointCount - 1) As PointF
                    Dim temp2 As PointF
                    For k = 0 To mDuct1.PointCount - 1
                        temp2 = New PointF
                        temp2 = CType(mDuct1.Points(k), PointF)
                        bx(k) = (CDbl(temp2.X) - Origin_x) / (convertGraphLength)
                        by(k) = (CDbl(temp2.Y) - Origin_y) / (convertGraphLength)
                        ' Rounding before scaling keeps only three decimals, so 10.0004 and
                        ' 10.0002 both land on 10000; differences below half a thousandth of a
                        ' model unit vanish before the regions are compared.
                        p1(k).X = CSng(Math.Round(bx(k), 3) * 1000)
                        p1(k).Y = CSng(Math.Round(by(k), 3) * 1000)
                    Next

                    k = 0
                    ' ReDim without Preserve discards the first duct's scaled values, which are
                    ' already copied into p1, and sizes the scratch arrays for the second duct.
                    ReDim bx(mDuct2.PointCount)
                    ReDim by(mDuct2.PointCount)
                    Dim p2(mDuct2.PointCount - 1) As PointF
                    Dim temp3 As PointF
                    For k = 0 To mDuct2.PointCount - 1
                        temp3 = New PointF
                        temp3 = CType(mDuct2.Points(k), PointF)
                        bx(k) = (CDbl(temp3.X) - Origin_x) / (convertGraphLength)
                        by(k) = (CDbl(temp3.Y) - Origin_y) / (convertGraphLength)
                        p2(k).X = CSng(Math.Round(bx(k), 3) * 1000)
                        p2(k).Y = CSng(Math.Round(by(k), 3) * 1000)
                    Next

                    ' Pat is a shared path, so it is reset before the first duct's polygon is
                    ' added; without the reset, outlines from earlier pairs would stay in it and
                    ' be included in rgn1.
                    Pat.Reset()
                    Pat.AddPolygon(p1)
                    rgn1 = New Region(Pat)
                    ' The Graphics only serves as the context for IsEmpty and GetBounds below and
                    ' is disposed at the end of each pair.
                    graphic = DesignSurface1.CreateGraphics()
                    path1.Reset()
                    path1.AddPolygon(p2)
                    rgn2 = New Region(path1)

                    ' Intersect replaces rgn1 with the plan-view overlap of both duct footprints;
                    ' rgn2 itself keeps the second duct's full outline.
                    rgn1.Intersect(rgn2)

                    temp = mDuct1.StartXUnit
                    ' Two filters must pass before heights are compared. The overlap must be
                    ' non-empty, and its bounding box must exceed 10 in both directions, which is
                    ' more than 0.01 model units on the thousandths grid. Footprints that only
                    ' touch along an edge, or share a sliver such as 0.005 by 3 units, are
                    ' therefore not reported.
                    If rgn1.IsEmpty(graphic) = False Then
                        Dim t5 = rgn1.GetBounds(graphic)
                        If t5.Width > 10 And t5.Height > 10 Then

                            Dim flag = True
                            Dim sz, ez, sy, ey As Double
                            ' sz..ez is the first duct's vertical span (StartY up to StartY plus
                            ' MainDuctHgh) and sy..ey the second's, each value converted by
                            ' returntofeetindex with its own unit field; StartY 8 with height 1.5
                            ' gives the span 8 to 9.5.
                            sz = returntofeetindex(mDuct1.StartY, mDuct1.StartYUnit)
                            ez = returntofeetindex(mDuct1.MainDuctHgh, mDuct1.HghUnit) + sz
                            sy = returntofeetindex(mDuct2.StartY, mDuct2.StartYUnit)
                            ey = returntofeetindex(mDuct2.MainDuctHgh, mDuct2.HghUnit) + sy

                            ' The Direction branches also derive plan extents from the duct and
                            ' its FirstCRAC, and set sz and ez again from StartY and MainDuctHgh
                            ' exactly as above; the block for mDuct2 does the same with sy and ey,
                            ' so the spans passed on do not depend on Direction.
                            If mDuct1.Direction = "X" Then
                                c1Y = returntofeetindex(mDuct1.StartX, mDuct1.StartXUnit)
                                c1len = returntofeetindex(mDuct1.MainDuctLen, mDuct1.LenUnit) + c1Y

                                c1Z = returntofeetindex(mDuct1.FirstCRAC.StartZ, mDuct1.FirstCRAC.UnitZ)
                                c1width = returntofeetindex(mDuct1.MainDuctWid, mDuct1.WidUnit) + c1Z
                                sz = returntofeetindex(mDuct1.StartY, mDuct1.StartYUnit)
                                ez = returntofeetindex(mDuct1.MainDuctHgh, mDuct1.HghUnit) + sz
                            Else
                                c1Y = returntofeetindex(mDuct1.FirstCRAC.StartX, mDuct1.FirstCRAC.UnitX)
                                c1len = returntofeetindex(mDuct1.MainDuctWid, mDuct1.WidUnit) + c1Z
                                c1Z = returntofeetindex(mDuct1.StartX, mDuct1.StartXUnit)
                                c1width = returntofeetindex(mDuct1.MainDuctLen, mDuct1.LenUnit) + c1Y
                                sz = returntofeetindex(mDuct1.StartY, mDuct1.StartYUnit)
                                ez = returntofeetindex(mDuct1.MainDuctHgh, mDuct1.HghUnit) + sz


                            End If
                            If mDuct2.Direction = "X" Then
                                c2Y = returntofeetindex(mDuct2.StartX, mDuct2.StartXUnit)
                                c2len = returntofeetindex(mDuct2.MainDuctLen, mDuct1.LenUnit) + c1Y
                                c2Z = returntofeetindex(mDuct2.FirstCRAC.StartZ, mDuct2.FirstCRAC.UnitZ)
                                c2width = returntofeetindex(mDuct2.MainDuctWid, mDuct2.WidUnit) + c1Z
                                sy = returntofeetindex(mDuct2.StartY, mDuct2.StartYUnit)
                                ey = returntofeetindex(mDuct2.MainDuctHgh, mDuct2.HghUnit) + sy
                            Else
                                c2Y = returntofeetindex(mDuct2.FirstCRAC.StartX, mDuct2.FirstCRAC.UnitX)
                                c2len = returntofeetindex(mDuct2.MainDuctWid, mDuct2.WidUnit) + c1Z
                                c2Z = returntofeetindex(mDuct2.StartX, mDuct2.StartXUnit)
                                c2width = returntofeetindex(mDuct2.MainDuctLen, mDuct2.LenUnit) + c1Y
                                sy = returntofeetindex(mDuct2.StartY, mDuct2.StartYUnit)
                                ey = returntofeetindex(mDuct2.MainDuctHgh, mDuct2.HghUnit) + sy

                            End If
                            ' A pair is reported only when the footprints overlap and
                            ' ycheckIntersect returns True for the two vertical spans; the row
                            ' names the first duct, DUCT, the second duct and DUCT.
                            If ycheckIntersect(sz, ez, sy, ey) Then
                                Dim item1 As New ListViewItem
                                item1.Text = mDuct1.Name
                                item1.SubItems.Add("DUCT")
                                item1.SubItems.Add(mDuct2.Name)
                                item1.SubItems.Add("DUCT")
                                frm.intersectList.Items.Add(item1)
                            End If
                        End If
                    End If
                    ' The Graphics, both regions and path1 are disposed for every pair whether or
                    ' not a clash was found; Pat is not disposed because it is shared and reset on
                    ' its next use.
                    graphic.Dispose()
                    rgn1.Dispose()
                    rgn2.Dispose()
                    path1.Dispose()
                Next
            Next

            ' Here We are comparing Each Ducts with Racks
            For i = 0 To ArrAllDuctInfo.Count - 1
                ' Racks are read from rackObject up to rack_count, and only entries whose flag is
                ' set are tested against the duct.
                For j = 0 To rack_count - 1
                    If rackObject(j).flag Then
                        Dim path1 As New Drawing2D.GraphicsPath
                        Dim obj As PriroLio.GraphicObjects.GraphicObject
                        Dim mDuct1 As New MainDuctVO
                        Dim rxpos, rypos, rzpos, rlen, rwid, rhgh As Double
                        Dim c1width, c1len, c1X, c1Y As Double
                        Dim rotangle As Double
                        Dim d1, d2, d, a, t1, t2, t3, t4 As Double
                        Dim temp As Integer
                        Dim rgn1, rgn2 As Region
                        Dim graphic As Graphics

                        mDuct1 = ArrAllDuctInfo(i)
                        Dim k As Integer = 0
                        Dim bx(mDuct1.PointCount) As Double
                        Dim by(mDuct1.PointCount) As Double
                        Dim p1(mDuct1.PointCount - 1) As PointF
                        Dim temp2 As PointF
                        For k = 0 To mDuct1.PointCount - 1
                            temp2 = New PointF
                            temp2 = CType(mDuct1.Points(k), PointF)
                            bx(k) = (CDbl(temp2.X) - Origin_x) / (convertGraphLength)
                            by(k) = (CDbl(temp2.Y) - Origin_y) / (convertGraphLength)
                            p1(k).X = CSng(Math.Round(bx(k), 3) * 1000)
                            p1(k).Y = CSng(Math.Round(by(k), 3) * 1000)
                        Next

                        ' The duct footprint is rebuilt for every rack because rgn1 is disposed at
                        ' the end of each pair.
                        Pat.Reset()
                        Pat.AddPolygon(p1)
                        rgn1 = New Region(Pat)
                        graphic = DesignSurface1.CreateGraphics()

                        path1.Reset()

                        obj = rackObject(j).rackGraphicobject
                        ' A rack row becomes an axis-aligned rectangle in plan. xPos and zPos give
                        ' its corner, and num multiplies the length when rackAlign is 0 or the
                        ' width otherwise, so the rectangle covers the whole row. For length 2,
                        ' num 5 and rackAlign 0, rlen is 10 model units, i.e. 10000 on the grid.
                        rxpos = Math.Round(returntofeetindex(rackObject(j).xPos, rackObject(j).xunit), 3) * 1000
                        If rackObject(j).rackAlign = 0 Then
                            rlen = Math.Round(returntofeetindex(rackObject(j).length, rackObject(j).lunit) * rackObject(j).num, 3) * 1000
                        Else
                            rlen = Math.Round(returntofeetindex(rackObject(j).length, rackObject(j).lunit), 3) * 1000
                        End If

                        rzpos = Math.Round(returntofeetindex(rackObject(j).zPos, rackObject(j).zunit), 3) * 1000
                        If rackObject(j).rackAlign = 0 Then
                            rwid = Math.Round(returntofeetindex(rackObject(j).width, rackObject(j).wunit), 3) * 1000
                        Else
                            rwid = Math.Round(returntofeetindex(rackObject(j).width, rackObject(j).wunit) * rackObject(j).num, 3) * 1000
                        End If

                        ' Rectangle takes integers, so each value is floored first; the rack's
                        ' zPos is laid on the same axis as the duct points' Y, putting both shapes
                        ' on one thousandths grid.
                        path1.AddRectangle(New Rectangle(Math.Floor(rxpos), Math.Floor(rzpos), Math.Floor(rlen), Math.Floor(rwid)))
                        rgn2 = New Region(path1)
                        ' The rack region is intersected with the duct region here, so rgn2 (not
                        ' rgn1) holds the overlap tested below.
                        rgn2.Intersect(rgn1)
                        temp = mDuct1.StartXUnit

                        If rgn2.IsEmpty(graphic) = False Then
                            Dim t5 = rgn2.GetBounds(graphic)
                            If t5.Width > 10 And t5.Height > 10 Then
                                Dim flag = True
                                Dim c2width, c2len, c2X, c2Y, rangle As Double
                                Dim sz, ez, sy, ey As Double
                                c2X = 0
                                ' A rack is treated as standing on the floor: its vertical span
                                ' runs from 0 (c2X is reused as the bottom) up to its height. For
                                ' a rack 7 high and a duct at StartY 8 with height 1.5, the spans
                                ' 8..9.5 and 0..7 are passed to ycheckIntersect.
                                c2Y = returntofeetindex(rackObject(j).height, rackObject(j).hunit) + c2X
                                sz = returntofeetindex(mDuct1.StartY, mDuct1.StartYUnit)
                                ez = returntofeetindex(mDuct1.MainDuctHgh, mDuct1.HghUnit) + sz
                                If ycheckIntersect(sz, ez, c2X, c2Y) Then
                                    Dim item1 As New ListViewItem
                                    item1.Text = mDuct1.Name
                                    item1.SubItems.Add("DUCT")
                                    item1.SubItems.Add(rackObject(j).name)
                                    item1.SubItems.Add("ROW OF RACK")
                                    frm.intersectList.Items.Add(item1)
                                End If
                            End If
                        End If
                        graphic.Dispose()
                        rgn1.Dispose()
                        rgn2.Dispose()
                        path1.Dispose()
                    End If
                Next
            Next

            ' Here We are comparing Each Ducts with Blocks
            For i = 0 To ArrAllDuctInfo.Count - 1
                ' Blocks are read from blockObject up to block_count, and only entries whose flag
                ' is set are tested.
                For j = 0 To block_count - 1
                    If blockObject(j).flag Then
                        Dim path1 As New Drawing2D.GraphicsPath
                        Dim obj As PriroLio.GraphicObjects.GraphicObject
                        Dim mDuct1 As New MainDuctVO
                        Dim c1width, c1len, c1X, c1Y As Double
                        Dim c2width, c2len, c2X, c2Y, c2ht, bangle, box As Double
                        Dim rotangle As Double
                        Dim d1, d2, d, a, t1, t2, t3, t4 As Double
                        Dim temp As Integer
                        Dim rgn1, rgn2 As Region
                        Dim graphic As Graphics
                        mDuct1 = ArrAllDuctInfo(i)
                        Dim k As Integer = 0
                        Dim bx(mDuct1.PointCount) As Double
                        Dim by(mDuct1.PointCount) As Double
                        Dim p1(mDuct1.PointCount - 1) As PointF
                        Dim p2() As PointF
                        Dim temp2 As PointF
                        For k = 0 To mDuct1.PointCount - 1
                            temp2 = New PointF
                            temp2 = CType(mDuct1.Points(k), PointF)
                            bx(k) = (CDbl(temp2.X) - Origin_x) / (convertGraphLength)
                            by(k) = (CDbl(temp2.Y) - Origin_y) / (convertGraphLength)
                            p1(k).X = CSng(Math.Round(bx(k), 3) * 1000)
                            p1(k).Y = CSng(Math.Round(by(k), 3) * 1000)
                        Next

                        Pat.Reset()
                        Pat.AddPolygon(p1)
                        rgn1 = New Region(Pat)
                        graphic = DesignSurface1.CreateGraphics()
                        ' Each block type yields a plan footprint on the thousandths grid; a cub
                        ' uses Xdist as its X corner and length as its X size.
                        If blockObject(j).type = [CType].cub Then
                            c2X = Math.Round(returntofeetindex(blockObject(j).cub.Xdist, blockObject(j).cub.xUnit), 3) * 1000
                            c2width = Math.Round(returntofeetindex(blockObject(j).cub.length, blockObject(j).cub.lUnit), 3) * 1000
                        End If
                        If blockObject(j).type = [CType].cyl Then
                            ' A vertical cylinder's footprint is the square around its circle:
                            ' corner at centre minus radius, side 2 × radius. Radius 1.25 at Xcent
                            ' 5 gives c2X = 3750 and c2width = 2500. A horizontal cylinder in
                            ' PLANEd.xy spans 2 × radius along X; in the other plane it starts at
                            ' Xcent and spans its height along X.
                            If blockObject(j).cyl.vert Then
                                c2X = Math.Round(returntofeetindex(blockObject(j).cyl.Xcent, blockObject(j).cyl.xUnit) - returntofeetindex(blockObject(j).cyl.Rad, blockObject(j).cyl.rUnit), 3) * 1000
                                c2width = 2000 * Math.Round(returntofeetindex(blockObject(j).cyl.Rad, blockObject(j).cyl.rUnit), 3)
                            Else
                                If blockObject(j).cyl.plane = PLANEd.xy Then
                                    c2X = Math.Round(returntofeetindex(blockObject(j).cyl.Xcent, blockObject(j).cyl.xUnit) - returntofeetindex(blockObject(j).cyl.Rad, blockObject(j).cyl.rUnit), 3) * 1000
                                    c2width = 2000 * Math.Round(returntofeetindex(blockObject(j).cyl.Rad, blockObject(j).cyl.rUnit), 3)
                                Else
                                    c2X = Math.Round(returntofeetindex(blockObject(j).cyl.Xcent, blockObject(j).cyl.xUnit), 3) * 1000
                                    c2width = Math.Round(returntofeetindex(blockObject(j).cyl.height, blockObject(j).cyl.hUnit), 3) * 1000
                                End If
                            End If
                        End If

                        If blockObject(j).type = [CType].poly Then
                            ' Polygon blocks reuse the points stored in blockgraphicobject.pts and
                            ' scale them exactly like the duct outline; poly.type 0 takes reg.num
                            ' points and type 1 takes irreg.num points.
                            If blockObject(j).poly.type = 0 Then
                                ReDim bx(blockObject(j).poly.reg.num)
                                ReDim by(blockObject(j).poly.reg.num)
                                ReDim p2(blockObject(j).poly.reg.num - 1)
                                For k = 0 To blockObject(j).poly.reg.num - 1
                                    bx(k) = (CDbl(blockObject(j).blockgraphicobject.pts(k).X) - Origin_x) / (convertGraphLength)
                                    by(k) = (CDbl(blockObject(j).blockgraphicobject.pts(k).Y) - Origin_y) / (convertGraphLength)
                                    p2(k).X = CSng(Math.Round(bx(k), 3) * 1000)
                                    p2(k).Y = CSng(Math.Round(by(k), 3) * 1000)
                                Next
                            End If
                            If blockObject(j).poly.type = 1 Then
                                ReDim bx(blockObject(j).poly.irreg.num)
                                ReDim by(blockObject(j).poly.irreg.num)
                                ReDim p2(blockObject(j).poly.irreg.num - 1)
                                For k = 0 To blockObject(j).poly.irreg.num - 1
                                    bx(k) = (CDbl(blockObject(j).blockgraphicobject.pts(k).X) - Origin_x) / (convertGraphLength)
                                    by(k) = (CDbl(blockObject(j).blockgraphicobject.pts(k).Y) - Origin_y) / (convertGraphLength)
                                    p2(k).X = CSng(Math.Round(bx(k), 3) * 1000)
                                    p2(k).Y = CSng(Math.Round(by(k), 3) * 1000)
                                Next
                            End If
                        End If
                        ' A cub's Z side starts at Zdist and spans its width.
                        If blockObject(j).type = [CType].cub Then
                            c2Y = Math.Round(returntofeetindex(blockObject(j).cub.Zdist, blockObject(j).cub.zUnit), 3) * 1000
                            c2ht = Math.Round(returntofeetindex(blockObject(j).cub.width, blockObject(j).cub.wUnit), 3) * 1000
                        End If
                        ' The Z side follows the X cases in reverse: vertical cylinders and those
                        ' not in PLANEd.xy span zcent minus radius over 2 × radius, while xy-plane
                        ' cylinders start at zcent and span their height.
                        If blockObject(j).type = [CType].cyl Then
                            If blockObject(j).cyl.vert Then
                                c2Y = Math.Round(returntofeetindex(blockObject(j).cyl.zcent, blockObject(j).cyl.zunit) - returntofeetindex(blockObject(j).cyl.Rad, blockObject(j).cyl.rUnit), 3) * 1000
                                c2ht = 2000 * Math.Round(returntofeetindex(blockObject(j).cyl.Rad, blockObject(j).cyl.rUnit), 3)
                            Else
                                If blockObject(j).cyl.plane = PLANEd.xy Then
                                    c2Y = Math.Round(returntofeetindex(blockObject(j).cyl.zcent, blockObject(j).cyl.zunit), 3) * 1000
                                    c2ht = Math.Round(returntofeetindex(blockObject(j).cyl.height, blockObject(j).cyl.hUnit), 3) * 1000
                                Else
                                    c2Y = Math.Round(returntofeetindex(blockObject(j).cyl.zcent, blockObject(j).cyl.zunit) - returntofeetindex(blockObject(j).cyl.Rad, blockObject(j).cyl.rUnit), 3) * 1000
                                    c2ht = 2000 * Math.Round(returntofeetindex(blockObject(j).cyl.Rad, blockObject(j).cyl.rUnit), 3)
                                End If
                            End If

                        End If
                        path1.Reset()

                        obj = blockObject(j).blockgraphicobject
                        ' Cubes become rectangles, cylinders become ellipses inscribed in the same
                        ' box, and polygons use the scaled point list; for a vertical cylinder the
                        ' ellipse is the exact circle of its footprint.
                        If blockObject(j).type = [CType].cub Then path1.AddRectangle(New Rectangle(Math.Floor(c2X), Math.Floor(c2Y), Math.Floor(c2width), Math.Floor(c2ht)))
                        If blockObject(j).type = [CType].cyl Then path1.AddEllipse(New Rectangle(Math.Floor(c2X), Math.Floor(c2Y), Math.Floor(c2width), Math.Floor(c2ht)))
                        If blockObject(j).type = [CType].poly Then path1.AddPolygon(p2)
                        rgn2 = New Region(path1)
                        ' As with racks, the block region is intersected with the duct region,
                        ' leaving the overlap in rgn2.
                        rgn2.Intersect(rgn1)
                        temp = mDuct1.StartXUnit

                        If rgn2.IsEmpty(graphic) = False Then
                            Dim t5 = rgn2.GetBounds(graphic)
                            If t5.Width > 10 And t5.Height > 10 Then
                                Dim flag = True
                                Dim sz, ez, sy, ey As Double
                                ' Vertical spans by type: a cub runs from Ydist over its height, a
                                ' vertical cylinder from Ycent over its height, a horizontal
                                ' cylinder from Ycent minus radius over 2 × radius, and a polygon
                                ' from StartY (regular) or its first vertex's y (irregular) over
                                ' its height.
                                If blockObject(j).type = [CType].cub Then
                                    sy = returntofeetindex(blockObject(j).cub.Ydist, blockObject(j).cub.yunit)
                                    ey = returntofeetindex(blockObject(j).cub.height, blockObject(j).cub.hUnit) + sy
                                End If
                                If blockObject(j).type = [CType].cyl Then
                                    If blockObject(j).cyl.vert Then
                                        sy = returntofeetindex(blockObject(j).cyl.Ycent, blockObject(j).cyl.yUnit)
                                        ey = returntofeetindex(blockObject(j).cyl.height, blockObject(j).cyl.hUnit) + sy
                                    Else
                                        sy = returntofeetindex(blockObject(j).cyl.Ycent, blockObject(j).cyl.yUnit) - returntofeetindex(blockObject(j).cyl.Rad, blockObject(j).cyl.rUnit)
                                        ey = 2 * returntofeetindex(blockObject(j).cyl.Rad, blockObject(j).cyl.rUnit) + sy
                                    End If
                                End If
                                If blockObject(j).type = [CType].poly Then
                                    If blockObject(j).poly.type = 0 Then
                                        sy = returntofeetindex(blockObject(j).poly.reg.StartY, blockObject(j).poly.reg.sYUnit)
                                        ey = returntofeetindex(blockObject(j).poly.reg.height, blockObject(j).poly.reg.hUnit) + sy
                                    End If
                                    If blockObject(j).poly.type = 1 Then
                                        sy = returntofeetindex(blockObject(j).poly.irreg.vert(0).y, blockObject(j).poly.irreg.vert(0).yunit)
                                        ey = returntofeetindex(blockObject(j).poly.irreg.height, blockObject(j).poly.irreg.hunit) + sy
                                    End If
                                End If
                                ' The duct's span is computed the same way as in the other passes
                                ' and passed first, ahead of the block's span.
                                sz = returntofeetindex(mDuct1.StartY, mDuct1.StartYUnit)
                                ez = returntofeetindex(mDuct1.MainDuctHgh, mDuct1.HghUnit) + sz
                                If ycheckIntersect(sz, ez, sy, ey) Then
                                    Dim item1 As New ListViewItem
                                    item1.Text = mDuct1.Name
                                    item1.SubItems.Add("DUCT")
                                    item1.SubItems.Add(blockObject(j).name)
                                    item1.SubItems.Add("BLOCK")
                                    frm.intersectList.Items.Add(item1)
                                End If
                            End If
                        End If
                        graphic.Dispose()
                        rgn1.Dispose()
                        rgn2.Dispose()
                        path1.Dispose()
                    End If
                Next
            Next

            ' Here We are comparing Each Ducts with Baffles

            For i = 0 To ArrAllDuctInfo.Count - 1
                ' Every baffle in arlBaffleObject is tested; unlike racks, blocks and CRAC units
                ' there is no flag check here.
                For j = 0 To arlBaffleObject.Count - 1

                    Dim path1 As New Drawing2D.GraphicsPath
                    Dim obj As PriroLio.GraphicObjects.GraphicObject
                    Dim b1 As New BaffleVO
                    Dim mDuct1 As New MainDuctVO

                    Dim c1width, c1len, c1X, c1Y As Double
                    Dim c2width, c2len, c2X, c2Y, c2ht, bangle, box As Double
                    Dim center_x, center_y, hght, wdth As Double
                    Dim rotangle As Double
                    Dim d1, d2, d, a, t1, t2, t3, t4 As Double
                    Dim temp As Integer
                    Dim rgn1, rgn2 As Region
                    Dim graphic As Graphics
                    mDuct1 = ArrAllDuctInfo(i)
                    b1 = arlBaffleObject(j)
                    Dim k As Integer = 0
                    Dim bx(mDuct1.PointCount) As Double
                    Dim by(mDuct1.PointCount) As Double
                    Dim p1(mDuct1.PointCount - 1) As PointF
                    Dim temp2 As PointF
                    For k = 0 To mDuct1.PointCount - 1
                        temp2 = New PointF
                        temp2 = CType(mDuct1.Points(k), PointF)
                        bx(k) = (CDbl(temp2.X) - Origin_x) / (convertGraphLength)
                        by(k) = (CDbl(temp2.Y) - Origin_y) / (convertGraphLength)
                        p1(k).X = CSng(Math.Round(bx(k), 3) * 1000)
                        p1(k).Y = CSng(Math.Round(by(k), 3) * 1000)
                    Next

                    Pat.Reset()
                    Pat.AddPolygon(p1)
                    rgn1 = New Region(Pat)
                    graphic = DesignSurface1.CreateGraphics()
                    path1.Reset()
                    obj = b1.baffleGraphicObject
                    ' The baffle's plan rectangle runs from Sx to Ex along X and from Sz to Ez
                    ' along the duct points' Y axis; c2X and c2Y give its corner on the
                    ' thousandths grid.
                    c2X = Math.Round(returntofeetindex(arlBaffleObject(j).Sx, arlBaffleObject(j).SxUnit), 3) * 1000
                    c2width = Math.Round(returntofeetindex(arlBaffleObject(j).Ex, arlBaffleObject(j).ExUnit) - c2X, 3) * 1000
                    c2Y = Math.Round(returntofeetindex(arlBaffleObject(j).Sz, arlBaffleObject(j).SzUnit), 3) * 1000
                    c2ht = Math.Round(returntofeetindex(arlBaffleObject(j).Ez, arlBaffleObject(j).EzUnit) - c2Y, 3) * 1000

                    ' center_x and center_y are the same start values kept in model units. hght =
                    ' (Ex − Sx) × 1000 therefore becomes the rectangle's X size and wdth = (Ez −
                    ' Sz) × 1000 its other size; Sx 2 and Ex 6 give hght 4000.
                    center_x = Math.Round(returntofeetindex(arlBaffleObject(j).Sx, arlBaffleObject(j).SxUnit), 3)
                    center_y = Math.Round(returntofeetindex(arlBaffleObject(j).Sz, arlBaffleObject(j).SzUnit), 3)
                    hght = Math.Round(returntofeetindex(arlBaffleObject(j).Ex, arlBaffleObject(j).ExUnit) - center_x, 3) * 1000
                    wdth = Math.Round(returntofeetindex(arlBaffleObject(j).Ez, arlBaffleObject(j).EzUnit) - center_y, 3) * 1000

                    ' A baffle drawn as a plate has zero extent along one axis. Forcing that size
                    ' to 3 (0.003 model units) gives its region a non-zero area, so Intersect can
                    ' still find an overlap with the duct.
                    If wdth = 0 Then wdth = 3
                    If hght = 0 Then hght = 3

                    path1.Reset()
                    ' Math.Round is used for the rectangle here, where the rack, block and CRAC
                    ' passes use Math.Floor.
                    path1.AddRectangle(New Rectangle(Math.Round(c2X), Math.Round(c2Y), Math.Round(hght), Math.Round(wdth)))
                    rgn2 = New Region(path1)
                    rgn2.Intersect(rgn1)
                    temp = mDuct1.StartXUnit
                    ' Baffles skip the 10-by-10 size filter used in the other passes. A plate 3
                    ' units thick could never pass it, so any non-empty overlap goes straight to
                    ' the height test.
                    If rgn2.IsEmpty(graphic) = False Then
                        Dim t5 = rgn2.GetBounds(graphic)
                        Dim flag = True
                        Dim sz, ez, sy, ey As Double
                        ' The baffle's span Sy to Ey is passed first and the duct's span second;
                        ' Ey is taken as an end position as stored, not added to Sy.
                        sz = returntofeetindex(arlBaffleObject(j).Sy, arlBaffleObject(j).SyUnit)
                        ez = returntofeetindex(arlBaffleObject(j).Ey, arlBaffleObject(j).EyUnit)
                        sy = returntofeetindex(mDuct1.StartY, mDuct1.StartYUnit)
                        ey = returntofeetindex(mDuct1.MainDuctHgh, mDuct1.HghUnit) + sy
                        If ycheckIntersect(sz, ez, sy, ey) Then
                            Dim item1 As New ListViewItem
                            item1.Text = mDuct1.Name
                            item1.SubItems.Add("DUCT")
                            item1.SubItems.Add(b1.name)
                            item1.SubItems.Add("BAFFLE")
                            frm.intersectList.Items.Add(item1)
                        End If
                    End If
                    graphic.Dispose()
                    rgn1.Dispose()
                    rgn2.Dispose()
                    path1.Dispose()
                Next
            Next
            ' Here We are comparing Each Ducts with Crack
            For i = 0 To ArrAllDuctInfo.Count - 1
                ' CRAC units are read from crackObject up to crack_count, and only entries whose
                ' flag is set are tested.
                For j = 0 To crack_count - 1
                    If crackObject(j).flag Then
                        Dim path1 As New Drawing2D.GraphicsPath
                        Dim obj As PriroLio.GraphicObjects.GraphicObject
                        Dim mDuct1 As New MainDuctVO

                        Dim c1width, c1len, c1X, c1Y As Double
                        Dim c2width, c2len, c2X, c2Y, c2ht, bangle, box As Double
                        Dim rotangle As Double
                        Dim d1, d2, d, a, t1, t2, t3, t4 As Double
                        Dim temp As Integer
                        Dim rgn1, rgn2 As Region
                        Dim graphic As Graphics
                        mDuct1 = ArrAllDuctInfo(i)


                        Dim k As Integer = 0
                        Dim bx(mDuct1.PointCount) As Double
                        Dim by(mDuct1.PointCount) As Double
                        Dim p1(mDuct1.PointCount - 1) As PointF
                        Dim temp2 As PointF
                        For k = 0 To mDuct1.PointCount - 1
                            temp2 = New PointF
                            temp2 = CType(mDuct1.Points(k), PointF)
                            bx(k) = (CDbl(temp2.X) - Origin_x) / (convertGraphLength)
                            by(k) = (CDbl(temp2.Y) - Origin_y) / (convertGraphLength)
                            p1(k).X = CSng(Math.Round(bx(k), 3) * 1000)
                            p1(k).Y = CSng(Math.Round(by(k), 3) * 1000)
                        Next


                        Pat.Reset()
                        Pat.AddPolygon(p1)
                        rgn1 = New Region(Pat)
                        graphic = DesignSurface1.CreateGraphics()

                        path1.Reset()

                        obj = crackObject(j).crackGraphicObject
                        ' The CRAC footprint uses XPos and YPos as its plan corner, with YPos laid
                        ' on the same axis as the duct points' Y, and Len and Wid as its sizes.
                        ' Len and Wid are divided by convertGraphLength before returntofeetindex,
                        ' whereas the other sizes in this method are converted directly.
                        c2X = Math.Round(returntofeetindex(crackObject(j).XPos, crackObject(j).Xunit), 3) * 1000
                        If crackObject(j).allign = 0 Then
                            c2width = Math.Round(returntofeetindex(crackObject(j).Len / convertGraphLength, crackObject(j).lenUnit), 3) * 1000
                        Else
                            c2width = Math.Round(returntofeetindex(crackObject(j).Len / convertGraphLength, crackObject(j).lenUnit), 3) * 1000
                        End If

                        c2Y = Math.Round(returntofeetindex(crackObject(j).YPos, crackObject(j).Yunit), 3) * 1000
                        If crackObject(j).allign = 0 Then
                            c2ht = Math.Round(returntofeetindex(crackObject(j).Wid / convertGraphLength, crackObject(j).widUnit), 3) * 1000
                        Else
                            c2ht = Math.Round(returntofeetindex(crackObject(j).Wid / convertGraphLength, crackObject(j).widUnit), 3) * 1000
                        End If

                        ' As in the other passes, the floored rectangle is intersected with the
                        ' duct region and the overlap must exceed 10 by 10 grid units before
                        ' heights are compared.
                        path1.AddRectangle(New Rectangle(Math.Floor(c2X), Math.Floor(c2Y), Math.Floor(c2width), Math.Floor(c2ht)))
                        rgn2 = New Region(path1)
                        rgn2.Intersect(rgn1)
                        temp = mDuct1.StartXUnit
                        If rgn2.IsEmpty(graphic) = False Then
                            Dim t5 = rgn2.GetBounds(graphic)
                            If t5.Width > 10 And t5.Height > 10 Then
                                Dim flag = True
                                Dim sz, ez, sy, ey As Double
                                ' A CRAC unit is treated as standing on the floor, spanning 0 up
                                ' to Hgh, and a clash is listed with the kind CRAC.
                                sy = 0
                                ey = returntofeetindex(crackObject(j).Hgh, crackObject(j).hghUnit) + sy
                                sz = returntofeetindex(mDuct1.StartY, mDuct1.StartYUnit)
                                ez = returntofeetindex(mDuct1.MainDuctHgh, mDuct1.HghUnit) + sz
                                If ycheckIntersect(sz, ez, sy, ey) Then
                                    Dim item1 As New ListViewItem
                                    item1.Text = mDuct1.Name
                                    item1.SubItems.Add("DUCT")
                                    item1.SubItems.Add(crackObject(j).name)
                                    item1.SubItems.Add("CRAC")
                                    frm.intersectList.Items.Add(item1)
                                End If
                            End If
                        End If
                        graphic.Dispose()
                        rgn1.Dispose()
                        rgn2.Dispose()
                        path1.Dispose()
                    End If
                Next
            Next
        Catch ex As Exception
            ' Any exception ends the whole scan, including any passes not yet run. Rows added
            ' before the failure stay in the form, and the user sees only the exception's message
            ' text.
            MessageBox.Show("The intersection check could not be completed: " & ex.Message)
        End Try
    End Sub
End Class
