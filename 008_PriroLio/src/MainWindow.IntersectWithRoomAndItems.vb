' Decides whether a dragged or edited item's footprint region lies outside the room, or whether it
' overlaps another item in both plan and height. With in_on False, the footprint is clipped
' against four large bands framing the room rectangle, and any overlap thicker than 1.5 units on
' both axes sets out_room. With in_on True, a region and a tagged graphic object are built for
' every other flagged item, each is intersected with the footprint, and the item's vertical span
' is compared with the hit item's through ycheckIntersect. The eight index arguments say which
' item is moving: the one that is not negative names its list and slot, and that item is left out
' of the candidates.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.Win32


Imports myDll = Welvoro.RSFLib
Imports System.Windows.Forms

Imports System.Drawing.Imaging

Imports PriroLio.GraphicObjects
Imports System.Drawing.Printing.PrintDocument
Imports PriroLio.EO
Imports PriroLio.worksheet
Imports PriroLio.SelectObject

Imports Welvoro.CoolSim
Imports Welvoro.CoolSim.basis
Imports Welvoro.Comm
Imports GraphicsSurface
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ' A band cut to the bounds box (an empty band at its corner when they don't meet), so a
    ' region made of it stays small enough for the graphics library to combine.
    Private Shared Function clipToBox(band As RectangleF, box As RectangleF) As RectangleF
        ' Testing IntersectsWith first keeps a band that misses the box from turning into
        ' RectangleF.Empty at the origin. The zero-size rectangle at the box corner gives a region
        ' that IsEmpty reports as empty, so the later size check never fires for it.
        Return If(band.IntersectsWith(box), RectangleF.Intersect(band, box), New RectangleF(box.Location, SizeF.Empty))
    End Function

    ''' <summary>
    ''' reg1 is the tested footprint in design-surface coordinates. j, l, bf, rc, tl, cbc, grl and
    ''' spl index the crack, block, baffle, rack, tile, cable, grill and supcool lists, and a
    ''' negative value means the moving item is not of that kind. The result is True when the
    ''' footprint leaves the room (in_on False) or clashes with another item (in_on True).
    ''' </summary>
    Public Function intersect(ByVal reg1 As Region, ByVal j As Integer, ByVal l As Integer, ByVal bf As Integer, ByVal rc As Integer, ByVal tl As Integer, ByVal cbc As Integer, ByVal grl As Integer, ByVal spl As Integer, ByVal in_on As Boolean) As Boolean
        Dim gTest As Graphics
        Dim i As Integer
        ' Room-boundary mode: only out_room and the return value are set, and the item lists are
        ' not read.
        If in_on = False Then
            Dim regout(4) As Region
            Dim rect As New Drawing2D.GraphicsPath
            Dim ans As Boolean = False


            ' This graphics context is used only to measure region bounds and emptiness. Finally
            ' disposes it on every exit, including the early Returns inside the Try.
            gTest = Me.DesignSurface1.CreateGraphics()
            Try
            rect.Reset()
            ' Each band is cut to the bounds of reg1 before the regions meet. The overlap is the same,
            ' and the region stays small enough for the graphics library to combine.
            Dim box As RectangleF = reg1.GetBounds(gTest)
            ' An item wholly beyond the room lies outside it, also past the bands' depth.
            If Not box.IntersectsWith(New RectangleF(roomGraphicobject.X, roomGraphicobject.Y, roomGraphicobject.Width, roomGraphicobject.Height)) Then
                ' An item whose bounding box does not touch the room rectangle at all is reported
                ' outside at once. This check is needed because an item can sit farther away than
                ' the bands reach.
                out_room = True
                Return True
            End If

            ' The four bands frame the room. For a room at X=100, Y=50, W=200, H=100, the top band
            ' runs from x=-900 to 1100 and y=-450 to 50. The right band starts at x=300, the
            ' bottom band starts at y=150, and the left band ends at x=100.
            Dim x_out As Double = roomGraphicobject.X - 5 * roomGraphicobject.Width
            Dim y_out As Double = roomGraphicobject.Y - 5 * roomGraphicobject.Height
            Dim rt_out As RectangleGraphic = New RectangleGraphic(x_out, y_out, 10 * roomGraphicobject.Width, 5 * roomGraphicobject.Height)

            ' Under Option Strict Off, the Double coordinates are rounded to Integer for
            ' Rectangle, which widens implicitly to the RectangleF that clipToBox expects.
            rect.AddRectangle(clipToBox(New Rectangle(x_out, y_out, 10 * roomGraphicobject.Width, 5 * roomGraphicobject.Height), box))
            ' rect is not reset between bands. Each later region therefore holds every band added
            ' so far, and regout(3) covers the whole frame.
            regout(0) = New Region(rect)

            x_out = roomGraphicobject.X + roomGraphicobject.Width
            y_out = roomGraphicobject.Y
            rt_out = New RectangleGraphic(x_out, y_out, 5 * roomGraphicobject.Width, 5 * roomGraphicobject.Height)

            rect.AddRectangle(clipToBox(New Rectangle(x_out, y_out, 5 * roomGraphicobject.Width, 5 * roomGraphicobject.Height), box))
            regout(1) = New Region(rect)

            x_out = roomGraphicobject.X - 5 * roomGraphicobject.Width
            y_out = roomGraphicobject.Y + roomGraphicobject.Height

            rect.AddRectangle(clipToBox(New Rectangle(x_out, y_out, 10 * roomGraphicobject.Width, 5 * roomGraphicobject.Height), box))
            regout(2) = New Region(rect)

            x_out = roomGraphicobject.X - 5 * roomGraphicobject.Width
            y_out = roomGraphicobject.Y

            rect.AddRectangle(clipToBox(New Rectangle(x_out, y_out, 5 * roomGraphicobject.Width, 5 * roomGraphicobject.Height), box))
            regout(3) = New Region(rect)

            ' regout has five slots but only the first four are filled, so the loop stops at
            ' Length - 2.
            For i = 0 To regout.Length - 2
                ' Region.Intersect changes regout(i) in place, so its bounds afterwards are those
                ' of the overlap with the footprint.
                regout(i).Intersect(reg1)

                Dim rect1 As RectangleF = regout(i).GetBounds(gTest)
                If regout(i).IsEmpty(gTest) Then
                    ans = False
                Else
                    ' The overlap must exceed 1.5 in both width and height. A footprint that only
                    ' touches the room edge leaves a sliver of about one pixel from integer
                    ' rounding, and that sliver is not counted as outside.
                    If rect1.Width > 1.5 And rect1.Height > 1.5 Then
                        out_room = True
                        Return True
                    Else
                        ans = False
                    End If

                End If
            Next
            ' ans is never set True on this path, so reaching here always clears out_room and
            ' returns False.
            out_room = ans
            Return ans
            Finally
                gTest.Dispose()
            End Try
        Else
            ' Slot layout for both arrays: cracks first, then four slots for the room bands, then
            ' blocks, baffles, racks, tiles, cables, grills and supcools, each at its list index
            ' after the running offset. The upper bound of 4 + counts leaves one spare slot that
            ' stays Nothing.
            Dim st_coll(4 + Me.crack_count + Me.block_count + Me.baffle_count + Me.rack_count + Me.tile_count + Me.cable_count + Me.gril_count + Me.SupCool_count) As Region
            Dim graphic_coll(4 + Me.crack_count + Me.block_count + Me.baffle_count + Me.rack_count + Me.tile_count + Me.cable_count + Me.gril_count + Me.SupCool_count) As GraphicObject
            Dim crac_graphic As GraphicObject

            Dim crac_rect As GraphicsPath = New GraphicsPath()

            Dim gTest2 As Graphics
            gTest2 = Me.DesignSurface1.CreateGraphics()
            Try


            ' The moving crack j and any unflagged crack get no region, so they can never be
            ' reported as a clash.
            For i = 0 To Me.crack_count - 1
                If i <> j And crackObject(i).flag = True Then

                    crac_graphic = crackObject(i).crackGraphicObject
                    crac_rect.Reset()
                    ' The crack footprint is its graphic object's rectangle, with Double
                    ' coordinates rounded to Integer.
                    crac_rect.AddRectangle(New Rectangle(crac_graphic.X, crac_graphic.Y, crac_graphic.Width, crac_graphic.Height))
                    st_coll(i) = New Region(crac_rect)
                    graphic_coll(i) = crackObject(i).crackGraphicObject
                    ' The tag and name are written onto the crack's own graphic object, not a
                    ' copy. Its Type reads CRAC from then on, and the test loop uses that Type to
                    ' pick the lookup.
                    graphic_coll(i).Type = "CRAC"
                    graphic_coll(i).Name = crackObject(i).name
                Else

                    st_coll(i) = Nothing

                End If
            Next

            Dim indx As Integer
            ' indx is now the first band slot. Each later group advances it by its own count, so a
            ' group's slots are indx + list index.
            indx = crack_count
            Dim rt1 As RectangleGraphic
            crac_rect.Reset()

            ' Same four bands as the boundary mode. Here they fill graphic_coll only.
            Dim x_out As Double = roomGraphicobject.X - 5 * roomGraphicobject.Width
            Dim y_out As Double = roomGraphicobject.Y - 5 * roomGraphicobject.Height
            rt1 = New RectangleGraphic(x_out, y_out, 10 * roomGraphicobject.Width, 5 * roomGraphicobject.Height)

            crac_rect.AddRectangle(New Rectangle(x_out, y_out, 10 * roomGraphicobject.Width, 5 * roomGraphicobject.Height))
            ' The band slots keep st_coll as Nothing, so the test loop passes over them and the
            ' bands never count as obstacles.
            st_coll(indx) = Nothing
            graphic_coll(indx) = rt1

            x_out = roomGraphicobject.X + roomGraphicobject.Width
            y_out = roomGraphicobject.Y
            rt1 = New RectangleGraphic(x_out, y_out, 5 * roomGraphicobject.Width, 5 * roomGraphicobject.Height)

            crac_rect.AddRectangle(New Rectangle(x_out, y_out, 5 * roomGraphicobject.Width, 5 * roomGraphicobject.Height))
            st_coll(indx + 1) = Nothing
            graphic_coll(indx + 1) = rt1


            x_out = roomGraphicobject.X - 5 * roomGraphicobject.Width
            y_out = roomGraphicobject.Y + roomGraphicobject.Height
            rt1 = New RectangleGraphic(x_out, y_out, 10 * roomGraphicobject.Width, 5 * roomGraphicobject.Height)

            crac_rect.AddRectangle(New Rectangle(x_out, y_out, 10 * roomGraphicobject.Width, 5 * roomGraphicobject.Height))
            st_coll(indx + 2) = Nothing
            graphic_coll(indx + 2) = rt1

            x_out = roomGraphicobject.X - 5 * roomGraphicobject.Width
            y_out = roomGraphicobject.Y
            rt1 = New RectangleGraphic(x_out, y_out, 5 * roomGraphicobject.Width, 5 * roomGraphicobject.Height)

            crac_rect.AddRectangle(New Rectangle(x_out, y_out, 5 * roomGraphicobject.Width, 5 * roomGraphicobject.Height))
            st_coll(indx + 3) = Nothing
            graphic_coll(indx + 3) = rt1

            ' The reset drops the band figures added to crac_rect above, so the first block path
            ' starts empty.
            crac_rect.Reset()
            For i = 0 To Me.block_count - 1 ''loop for block
                ' Block l is the moving block when the caller passes a non-negative l, and it is
                ' skipped like the others.
                If blockObject(i).flag = True And i <> l Then

                    crac_graphic = blockObject(i).blockgraphicobject
                    crac_rect.Reset()
                    ' The footprint is chosen by block type. Cuboids and horizontal cylinders use
                    ' the bounding rectangle, vertical cylinders an ellipse, and polygons their
                    ' point list.
                    If blockObject(i).type = [CType].cub Then
                        crac_rect.Reset()
                        crac_rect.AddRectangle(New Rectangle(crac_graphic.X, crac_graphic.Y, crac_graphic.Width, crac_graphic.Height))
                        st_coll(indx + 4 + i) = New Region(crac_rect)
                        graphic_coll(indx + 4 + i) = crac_graphic
                        graphic_coll(indx + 4 + i).Type = "BLOCK"
                        graphic_coll(indx + 4 + i).Name = blockObject(i).name
                    End If
                    If blockObject(i).type = [CType].cyl Then
                        ' A vertical cylinder's plan is a circle, so the ellipse inscribed in the
                        ' rectangle is used. Its corners are then not counted as overlap.
                        If blockObject(i).cyl.vert = True Then
                            crac_rect.Reset()

                            crac_rect.AddEllipse(New Rectangle(crac_graphic.X, crac_graphic.Y, crac_graphic.Width, crac_graphic.Height))
                            st_coll(indx + 4 + i) = New Region(crac_rect)
                            graphic_coll(indx + 4 + i) = crac_graphic
                            graphic_coll(indx + 4 + i).Type = "BLOCK"
                            graphic_coll(indx + 4 + i).Name = blockObject(i).name
                        Else
                            ' A lying cylinder projects to a rectangle in either plane, so both
                            ' branches build the same region.
                            If blockObject(i).cyl.plane = PLANEd.xy Then
                                crac_rect.Reset()
                                crac_rect.AddRectangle(New Rectangle(crac_graphic.X, crac_graphic.Y, crac_graphic.Width, crac_graphic.Height))
                                st_coll(indx + 4 + i) = New Region(crac_rect)
                                graphic_coll(indx + 4 + i) = crac_graphic
                                graphic_coll(indx + 4 + i).Type = "BLOCK"
                                graphic_coll(indx + 4 + i).Name = blockObject(i).name
                            Else
                                crac_rect.Reset()
                                crac_rect.AddRectangle(New Rectangle(crac_graphic.X, crac_graphic.Y, crac_graphic.Width, crac_graphic.Height))
                                st_coll(indx + 4 + i) = New Region(crac_rect)
                                graphic_coll(indx + 4 + i) = crac_graphic
                                graphic_coll(indx + 4 + i).Type = "BLOCK"
                                graphic_coll(indx + 4 + i).Name = blockObject(i).name
                            End If
                        End If
                    End If

                    If blockObject(i).type = [CType].poly Then
                        crac_rect.Reset()
                        ' pts is passed straight to AddPolygon, so the region follows the drawn
                        ' outline.
                        crac_rect.AddPolygon(crac_graphic.pts)
                        st_coll(indx + 4 + i) = New Region(crac_rect)
                        graphic_coll(indx + 4 + i) = crac_graphic
                        graphic_coll(indx + 4 + i).Type = "BLOCK"
                        graphic_coll(indx + 4 + i).Name = blockObject(i).name
                    End If

                Else
                    ' Clearing both slots keeps the later Select from meeting a descriptor without
                    ' a region.
                    st_coll(indx + 4 + i) = Nothing
                    graphic_coll(indx + 4 + i) = Nothing

                End If
            Next
            ' The offset jumps past the four band slots and every block slot, whether or not a
            ' block was skipped.
            indx = indx + 4 + Me.block_count
            For i = 0 To Me.arlBaffleObject.Count - 1 ''loop for baffle

                If arlBaffleObject(i).flag And i <> bf Then
                    crac_graphic = arlBaffleObject(i).baffleGraphicObject

                    crac_rect.Reset()
                    ' Baffle extents are converted with returntofeetindex and scaled by
                    ' convertGraphLength into drawing units. With Sx=2, Ex=5 and a factor of 10,
                    ' the width is 50-20=30.
                    Dim bafSx As Double = returntofeetindex(arlBaffleObject(i).Sx, arlBaffleObject(i).SxUnit) * convertGraphLength
                    Dim bafSz As Double = returntofeetindex(arlBaffleObject(i).Sz, arlBaffleObject(i).SzUnit) * convertGraphLength
                    Dim bafXlen As Double = returntofeetindex(arlBaffleObject(i).Ex, arlBaffleObject(i).ExUnit) * convertGraphLength - bafSx
                    Dim bafZlen As Double = returntofeetindex(arlBaffleObject(i).Ez, arlBaffleObject(i).EzUnit) * convertGraphLength - bafSz
                    ' A baffle with zero extent on one axis is a line. Widening it to 3 gives its
                    ' region a size above the 1.5 threshold, so a clash with it can be detected.
                    If bafZlen = 0 Then bafZlen = 3
                    If bafXlen = 0 Then bafXlen = 3
                    ' The position comes from the baffle's graphic object, but the size comes from
                    ' the computed lengths, not from the object's Width and Height.
                    crac_rect.AddRectangle(New Rectangle(crac_graphic.X, crac_graphic.Y, bafXlen, bafZlen))
                    st_coll(indx + i) = New Region(crac_rect)
                    ' A stand-in of the region carries the tag: the baffle's own line keeps its type BGRID.
                    graphic_coll(indx + i) = New RectangleGraphic(crac_graphic.X, crac_graphic.Y, bafXlen, bafZlen)
                    graphic_coll(indx + i).Type = "BAFFLE"
                    graphic_coll(indx + i).Name = arlBaffleObject(i).name

                Else
                    st_coll(indx + i) = Nothing
                    graphic_coll(indx + i) = Nothing

                End If

            Next

            ' The offset advances by baffle_count, while the loop above ran over
            ' arlBaffleObject.Count.
            indx = indx + baffle_count

            ' Racks, tiles, cables, grills and supcools all use their graphic object's rectangle
            ' directly, and each skips its own moving index (rc, tl, cbc, grl, spl).
            For i = 0 To Me.rack_count - 1 ''loop for rack
                If rackObject(i).flag And i <> rc Then
                    crac_graphic = rackObject(i).rackGraphicobject
                    crac_rect.Reset()
                    Dim rck_x As Double = crac_graphic.X
                    Dim rck_z As Double = crac_graphic.Y
                    Dim rck_xl As Double = crac_graphic.Width
                    Dim rck_zl As Double = crac_graphic.Height
                    crac_rect.AddRectangle(New Rectangle(rck_x, rck_z, rck_xl, rck_zl))

                    st_coll(indx + i) = New Region(crac_rect)

                    ' As with cracks, the rack's own graphic object receives the RACK tag and
                    ' name.
                    graphic_coll(indx + i) = crac_graphic
                    graphic_coll(indx + i).Type = "RACK"
                    graphic_coll(indx + i).Name = rackObject(i).name

                Else
                    st_coll(indx + i) = Nothing
                    graphic_coll(indx + i) = Nothing

                End If

            Next
            indx = indx + Me.rack_count

            For i = 0 To tile_count - 1
                If tileobject(i).flag And i <> tl Then

                    crac_graphic = tileobject(i).tileGraphicobject
                    crac_rect.Reset()
                    Dim tl_x As Double = crac_graphic.X
                    Dim tl_z As Double = crac_graphic.Y
                    Dim tl_xl As Double = crac_graphic.Width
                    Dim tl_zl As Double = crac_graphic.Height
                    crac_rect.AddRectangle(New Rectangle(tl_x, tl_z, tl_xl, tl_zl))
                    ' Each tile region is built from a fresh path because crac_rect was reset just
                    ' above.
                    st_coll(indx + i) = New Region(crac_rect)
                    graphic_coll(indx + i) = crac_graphic
                    graphic_coll(indx + i).Type = "TILE"
                    graphic_coll(indx + i).Name = tileobject(i).name

                Else

                    st_coll(indx + i) = Nothing
                    graphic_coll(indx + i) = Nothing

                End If
            Next
            indx = indx + tile_count

            For i = 0 To cable_count - 1

                If cableObject(i).flag And i <> cbc Then

                    crac_graphic = cableObject(i).cablegraphicobject

                    crac_rect.Reset()
                    Dim csb_x As Double = crac_graphic.X
                    Dim csb_z As Double = crac_graphic.Y
                    Dim csb_xl As Double = crac_graphic.Width
                    Dim csb_zl As Double = crac_graphic.Height

                    crac_rect.AddRectangle(New Rectangle(csb_x, csb_z, csb_xl, csb_zl))
                    st_coll(indx + i) = New Region(crac_rect)
                    graphic_coll(indx + i) = crac_graphic
                    ' The CABLE tag on the shared graphic object picks the cable height rule in
                    ' the test loop.
                    graphic_coll(indx + i).Type = "CABLE"
                    graphic_coll(indx + i).Name = cableObject(i).name

                Else

                    st_coll(indx + i) = Nothing
                    graphic_coll(indx + i) = Nothing

                End If
            Next
            indx = indx + cable_count

            For i = 0 To gril_count - 1
                If grilobject(i).flag And i <> grl Then

                    crac_graphic = grilobject(i).grilGraphicobject
                    crac_rect.Reset()
                    Dim grl_x As Double = crac_graphic.X
                    Dim grl_z As Double = crac_graphic.Y
                    Dim grl_xl As Double = crac_graphic.Width
                    Dim grl_zl As Double = crac_graphic.Height

                    crac_rect.AddRectangle(New Rectangle(grl_x, grl_z, grl_xl, grl_zl))
                    st_coll(indx + i) = New Region(crac_rect)
                    graphic_coll(indx + i) = crac_graphic
                    ' The GRILL tag later maps the grill to a thin layer just under the room
                    ' height.
                    graphic_coll(indx + i).Type = "GRILL"
                    graphic_coll(indx + i).Name = grilobject(i).name

                Else
                    st_coll(indx + i) = Nothing
                    graphic_coll(indx + i) = Nothing

                End If
            Next
            indx = indx + gril_count
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag And i <> spl Then

                    crac_graphic = SupCoolobject(i).SupCoolGraphicobject
                    crac_rect.Reset()
                    Dim Spl_x As Double = crac_graphic.X
                    Dim Spl_z As Double = crac_graphic.Y
                    Dim Spl_xl As Double = crac_graphic.Width
                    Dim Spl_zl As Double = crac_graphic.Height
                    crac_rect.AddRectangle(New Rectangle(Spl_x, Spl_z, Spl_xl, Spl_zl))
                    st_coll(indx + i) = New Region(crac_rect)
                    graphic_coll(indx + i) = crac_graphic
                    ' The tag is lowercase supcool, and the Select below matches that exact
                    ' spelling.
                    graphic_coll(indx + i).Type = "supcool"
                    graphic_coll(indx + i).Name = SupCoolobject(i).name

                Else
                    st_coll(indx + i) = Nothing
                    graphic_coll(indx + i) = Nothing
                End If

            Next

            ' roomstartY and roomHgt hold the moving item's vertical span as bottom and top, not
            ' bottom and height. BlockY and BlockHgt hold the same pair for each hit item.
            Dim roomstartY As Double
            Dim roomHgt As Double
            Dim chkBlock As Boolean = False
            Dim BlockY, BlockHgt As Double
            Dim roomYunit, roomHgtunit As String
            Dim BlockYunit As String

            ' Each of the following blocks fires only when every index except its own is negative,
            ' so exactly one non-negative index selects the moving kind. If none or several are
            ' non-negative, both spans stay 0.
            If j < 0 And bf < 0 And rc < 0 And tl < 0 And cbc < 0 And grl < 0 And spl < 0 Then
                Dim l_ij As Integer = l


                chkBlock = True
                ' For a cuboid, the span runs from Ydist to Ydist plus height, both converted. For
                ' example, Ydist 2 and height 3 give 2 to 5.
                If blockObject(l_ij).type = [CType].cub Then  '''cub
                    roomstartY = blockObject(l_ij).cub.Ydist
                    roomYunit = Me.editBlockYDistUnit.SelectedItem
                    roomstartY = returntofeetindex(roomstartY, blockObject(l_ij).cub.yunit)

                    roomHgt = blockObject(l_ij).cub.height
                    roomHgtunit = Me.editblockHghUnit.SelectedItem
                    roomHgt = returntofeetindex(roomHgt, blockObject(l_ij).cub.hUnit) + roomstartY


                End If

                If blockObject(l_ij).type = [CType].cyl Then ''' Cyl
                    ' A vertical cylinder spans from Ycent up by its height.
                    If blockObject(l_ij).cyl.vert = True Then

                        roomstartY = blockObject(l_ij).cyl.Ycent
                        roomstartY = returntofeetindex(roomstartY, blockObject(l_ij).cyl.yUnit)
                        roomHgt = blockObject(l_ij).cyl.height
                        roomHgt = returntofeetindex(roomHgt, blockObject(l_ij).cyl.hUnit) + roomstartY

                    Else

                        ' A lying cylinder spans one diameter centred on Ycent. Ycent 4 and Rad 1
                        ' give 3 to 5.
                        If blockObject(l_ij).cyl.plane = PLANEd.xy Then

                            roomstartY = blockObject(l_ij).cyl.Ycent
                            roomstartY = returntofeetindex(roomstartY, blockObject(l_ij).cyl.yUnit) - returntofeetindex(blockObject(l_ij).cyl.Rad, blockObject(l_ij).cyl.rUnit)

                            roomHgt = 2 * blockObject(l_ij).cyl.Rad
                            roomHgt = returntofeetindex(roomHgt, blockObject(l_ij).cyl.rUnit) + roomstartY

                        End If
                        If blockObject(l_ij).cyl.plane = PLANEd.yz Then

                            roomstartY = blockObject(l_ij).cyl.Ycent
                            roomstartY = returntofeetindex(roomstartY, blockObject(l_ij).cyl.yUnit) - returntofeetindex(blockObject(l_ij).cyl.Rad, blockObject(l_ij).cyl.rUnit)
                            roomHgt = 2 * blockObject(l_ij).cyl.Rad
                            roomHgt = returntofeetindex(roomHgt, blockObject(l_ij).cyl.rUnit) + roomstartY

                        End If
                    End If
                End If
                If blockObject(l_ij).type = [CType].poly Then
                    ' poly.type 0 reads the regular shape's StartY and height. Type 1 takes the
                    ' base from the first irregular vertex.
                    If blockObject(l_ij).poly.type = 0 Then
                        roomstartY = blockObject(l_ij).poly.reg.StartY
                        roomstartY = returntofeetindex(roomstartY, blockObject(l_ij).poly.reg.sYUnit)

                        roomHgt = blockObject(l_ij).poly.reg.height
                        roomHgt = returntofeetindex(roomHgt, blockObject(l_ij).poly.reg.hUnit) + roomstartY

                    End If
                    If blockObject(l_ij).poly.type = 1 Then

                        roomstartY = blockObject(l_ij).poly.irreg.vert(0).y
                        roomstartY = returntofeetindex(roomstartY, blockObject(l_ij).poly.irreg.vert(0).yunit)

                        roomHgt = blockObject(l_ij).poly.irreg.height
                        roomHgt = returntofeetindex(roomHgt, blockObject(l_ij).poly.irreg.hunit) + roomstartY

                    End If
                End If
            End If

            ' A crack stands on the floor, so its span is 0 to its converted height.
            If l < 0 And bf < 0 And rc < 0 And tl < 0 And cbc < 0 And grl < 0 And spl < 0 Then
                Dim j_ij As Integer = j
                roomstartY = 0
                roomHgt = crackObject(j_ij).Hgh
                roomHgtunit = Me.editCrackHghUnit.Text

                roomHgt = returntofeetindex(roomHgt, crackObject(j_ij).hghUnit) + roomstartY

            End If

            ''For baffle
            If l < 0 And j < 0 And rc < 0 And tl < 0 And cbc < 0 And grl < 0 And spl < 0 Then
                Dim f_ij As Integer = bf
                ' A baffle's top is Ey itself, not Sy plus a length. With loc equal to 1, 1/12 is
                ' added to the top.
                roomstartY = arlBaffleObject(f_ij).Sy
                roomstartY = returntofeetindex(roomstartY, arlBaffleObject(f_ij).SyUnit)

                roomHgt = arlBaffleObject(f_ij).Ey
                roomHgt = returntofeetindex(roomHgt, arlBaffleObject(f_ij).EyUnit)


                If arlBaffleObject(f_ij).loc = 1 Then
                    roomHgt = returntofeetindex(arlBaffleObject(f_ij).Ey, arlBaffleObject(f_ij).EyUnit) + 1 / 12
                End If

            End If

            ''For rack
            If l < 0 And j < 0 And bf < 0 And tl < 0 And cbc < 0 And grl < 0 And spl < 0 Then
                Dim r_ij As Integer = rc
                ' A rack also starts at 0 and reaches its converted height.
                roomstartY = 0
                roomHgt = Me.rackObject(r_ij).height
                roomHgt = returntofeetindex(roomHgt, rackObject(r_ij).hunit)

            End If


            If l < 0 And j < 0 And bf < 0 And rc < 0 And cbc < 0 And grl < 0 And spl < 0 Then
                ''tile
                Dim t_ij As Integer = tl
                ' A tile occupies a fixed thin layer from -0.25 up to 1/12.
                roomstartY = -0.25
                roomHgt = 1 / 12
            End If

            If l < 0 And j < 0 And bf < 0 And rc < 0 And tl < 0 And grl < 0 And spl < 0 Then
                ''cable
                Dim c_ij As Integer = cbc
                ' Cables use the same fixed layer as tiles, so a cable can meet a tile in height.
                roomstartY = -0.25
                roomHgt = 1 / 12

            End If

            If l < 0 And j < 0 And bf < 0 And rc < 0 And tl < 0 And cbc < 0 And spl < 0 Then
                ''gril
                Dim gr_ij As Integer = grl
                ' A grill sits in the top 1/12 of the room height.
                roomstartY = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - 1 / 12
                roomHgt = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

            End If

            If l < 0 And j < 0 And bf < 0 And rc < 0 And tl < 0 And cbc < 0 And grl < 0 Then
                ''supcool
                Dim sc_i As Integer = spl
                ' Supcools have fixed heights above their converted sy: 1.16 for XDV and 1.875 for
                ' XDO. For example, sy 0.5 gives XDV a span of 0.5 to 1.66. Any other make leaves
                ' the span unset.
                If SupCoolobject(sc_i).make = SupCoolList.XDV Then
                    roomstartY = returntofeetindex(SupCoolobject(sc_i).XDV.sy, SupCoolobject(sc_i).XDV.syunit)
                    roomHgt = 1.16 + roomstartY
                End If
                If SupCoolobject(sc_i).make = SupCoolList.XDO Then
                    roomstartY = returntofeetindex(SupCoolobject(sc_i).XDO.sy, SupCoolobject(sc_i).XDO.syunit)
                    roomHgt = 1.875 + roomstartY
                End If

            End If
            ' Every candidate is tested in slot order, and the first one that overlaps in plan and
            ' height ends the call with True.
            For i = 0 To st_coll.Length - 1
                If st_coll(i) IsNot Nothing Then
                    Dim obj As GraphicObject = graphic_coll(i)
                    ' The intersection replaces the stored region, so every later GetBounds on
                    ' st_coll(i) measures only the overlap with the footprint.
                    st_coll(i).Intersect(reg1)

                    If st_coll(i).IsEmpty(gTest2) Then
                        ' intersect is the function's return variable. On this path it is only
                        ' ever set to False, so only a Return True can make the call succeed.
                        intersect = False


                    Else


                        Dim rectange As RectangleF
                        rectange = st_coll(i).GetBounds(gTest2)

                        ' A thin overlap is not skipped here. The size test is repeated before
                        ' each height check below.
                        If rectange.Width < 1.5 Or rectange.Height < 1.5 Then
                            intersect = False
                        End If
                        If obj IsNot Nothing Then
                            ' intersect_with is set for any non-empty plan overlap, even one that
                            ' then fails the height test, so it ends up naming the last such
                            ' candidate examined.
                            intersect_with = obj
                            Dim BlockHgtunit As String
                            Dim l_ij As Integer

                            ' The Type tag set in the building loops selects how the hit item's
                            ' vertical span is found.
                            Select Case obj.Type

                                Case "CRAC"
                                    ' The item is found by name. If several cracks share a name,
                                    ' each is tested in turn.
                                    For l_ij = 0 To crack_count - 1
                                        If crackObject(l_ij).name = obj.Name Then

                                            BlockY = 0

                                            BlockHgt = crackObject(l_ij).Hgh
                                            BlockHgtunit = editCrackHghUnit.SelectedItem
                                            BlockHgt = returntofeetindex(BlockHgt, crackObject(l_ij).hghUnit) + BlockY

                                            ' The bounds are those of the overlap region, so the
                                            ' 1.5 rule compares overlap size, not item size.
                                            rectange = st_coll(i).GetBounds(gTest2)

                                            If rectange.Width > 1.5 And rectange.Height > 1.5 Then

                                                ' ycheckIntersect receives the moving span and the
                                                ' hit span as start and top pairs.
                                                If ycheckIntersect(roomstartY, roomHgt, BlockY, BlockHgt) Then
                                                    Return True
                                                End If
                                            End If


                                        End If
                                    Next

                                Case "BAFFLE"

                                    For l_ij = 0 To arlBaffleObject.Count - 1
                                        ' The baffle name is read from graphic_coll because the
                                        ' tag lives on the separate RectangleGraphic built
                                        ' earlier.
                                        If arlBaffleObject(l_ij).name = graphic_coll(i).Name Then

                                            BlockY = returntofeetindex(arlBaffleObject(l_ij).Sy, arlBaffleObject(l_ij).SyUnit)

                                            ' As for the moving baffle, Ey is used as the top, but
                                            ' no 1/12 is added for loc here.
                                            BlockHgt = returntofeetindex(arlBaffleObject(l_ij).Ey, arlBaffleObject(l_ij).EyUnit)
                                            rectange = st_coll(i).GetBounds(gTest2)

                                            If rectange.Width > 1.5 And rectange.Height > 1.5 Then

                                                If ycheckIntersect(roomstartY, roomHgt, BlockY, BlockHgt) Then
                                                    Return True
                                                End If
                                            End If

                                        End If
                                    Next

                                Case "RACK"
                                    For l_ij = 0 To rack_count - 1
                                        If rackObject(l_ij).name = graphic_coll(i).Name Then

                                            ' The hit rack spans from the floor to its converted
                                            ' height.
                                            BlockY = 0

                                            BlockHgt = returntofeetindex(rackObject(l_ij).height, rackObject(l_ij).hunit)
                                            rectange = st_coll(i).GetBounds(gTest2)

                                            If rectange.Width > 1.5 And rectange.Height > 1.5 Then


                                                If ycheckIntersect(roomstartY, roomHgt, BlockY, BlockHgt) Then
                                                    Return True
                                                End If
                                            End If

                                        End If
                                    Next
                                    ''supcool
                                Case "supcool"
                                    For l_ij = 0 To SupCool_count - 1
                                        If SupCoolobject(l_ij).name = graphic_coll(i).Name Then

                                            ' The fixed supcool heights match those of the
                                            ' moving-item branch, so two supcools of the same make
                                            ' and sy get equal spans.
                                            If SupCoolobject(l_ij).make = SupCoolList.XDV Then
                                                BlockY = returntofeetindex(SupCoolobject(l_ij).XDV.sy, SupCoolobject(l_ij).XDV.syunit)

                                                BlockHgt = 1.16 + BlockY
                                            End If
                                            If SupCoolobject(l_ij).make = SupCoolList.XDO Then
                                                BlockY = returntofeetindex(SupCoolobject(l_ij).XDO.sy, SupCoolobject(l_ij).XDO.syunit)

                                                BlockHgt = 1.875 + BlockY
                                            End If
                                            rectange = st_coll(i).GetBounds(gTest2)

                                            If rectange.Width > 1.5 And rectange.Height > 1.5 Then
                                                If ycheckIntersect(roomstartY, roomHgt, BlockY, BlockHgt) Then
                                                    Return True
                                                End If
                                            End If
                                        End If
                                    Next
                                Case "TILE"
                                    For l_ij = 0 To tile_count - 1
                                        If tileobject(l_ij).name = graphic_coll(i).Name Then

                                            ' Tiles and cables share the layer from -0.25 to 1/12.
                                            BlockY = -0.25

                                            BlockHgt = 1 / 12
                                            rectange = st_coll(i).GetBounds(gTest2)

                                            If rectange.Width > 1.5 And rectange.Height > 1.5 Then

                                                If ycheckIntersect(roomstartY, roomHgt, BlockY, BlockHgt) Then
                                                    Return True
                                                End If
                                            End If

                                        End If
                                    Next

                                Case "GRILL"

                                    For l_ij = 0 To gril_count - 1
                                        If grilobject(l_ij).name = graphic_coll(i).Name Then

                                            ' The grill layer is recomputed from the room height
                                            ' for each hit.
                                            BlockY = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - 1 / 12
                                            BlockHgt = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

                                            rectange = st_coll(i).GetBounds(gTest2)

                                            If rectange.Width > 1.5 And rectange.Height > 1.5 Then
                                                If ycheckIntersect(roomstartY, roomHgt, BlockY, BlockHgt) Then
                                                    Return True
                                                End If
                                            End If

                                        End If
                                    Next
                                Case "CABLE"
                                    For l_ij = 0 To Me.cable_count - 1
                                        If cableObject(l_ij).name = graphic_coll(i).Name Then

                                            ' A cable hit uses the tile layer, so two cables, or a
                                            ' cable and a tile, meet in height whenever their
                                            ' plans overlap.
                                            BlockY = -0.25

                                            BlockHgt = 1 / 12

                                            rectange = st_coll(i).GetBounds(gTest2)

                                            If rectange.Width > 1.5 And rectange.Height > 1.5 Then

                                                If ycheckIntersect(roomstartY, roomHgt, BlockY, BlockHgt) Then
                                                    Return True
                                                End If
                                            End If

                                        End If
                                    Next

                                Case "BLOCK"
                                    Dim bl_count As Integer = 0
                                    ' The hit block's span follows the same rules as the moving
                                    ' block's. The exception is lying cylinders: here the diameter
                                    ' rule applies without checking plane.
                                    For bl_count = 0 To block_count - 1
                                        If blockObject(bl_count).name = graphic_coll(i).Name Then
                                            If blockObject(bl_count).type = [CType].cub Then  '''cub
                                                BlockY = blockObject(bl_count).cub.Ydist
                                                ' The unit fields read from the edit controls are
                                                ' not used in the conversion, which takes each
                                                ' block's stored unit.
                                                BlockYunit = Me.editBlockYDistUnit.Text

                                                BlockY = returntofeetindex(BlockY, blockObject(bl_count).cub.yunit)

                                                BlockHgt = blockObject(bl_count).cub.height
                                                BlockHgtunit = Me.editblockHghUnit.SelectedItem
                                                BlockHgt = returntofeetindex(BlockHgt, blockObject(bl_count).cub.hUnit) + BlockY


                                            End If
                                            If blockObject(bl_count).type = [CType].cyl Then ''' Cyl
                                                If blockObject(bl_count).cyl.vert = True Then

                                                    BlockY = blockObject(bl_count).cyl.Ycent
                                                    BlockY = returntofeetindex(BlockY, blockObject(bl_count).cyl.yUnit)
                                                    BlockHgt = blockObject(bl_count).cyl.height
                                                    BlockHgt = returntofeetindex(BlockHgt, blockObject(bl_count).cyl.hUnit) + BlockY

                                                Else


                                                    ' Every non-vertical cylinder spans Ycent minus Rad
                                                    ' to Ycent plus Rad.
                                                    BlockY = blockObject(bl_count).cyl.Ycent
                                                    BlockY = returntofeetindex(BlockY, blockObject(bl_count).cyl.yUnit) - returntofeetindex(blockObject(bl_count).cyl.Rad, blockObject(bl_count).cyl.rUnit)

                                                    BlockHgt = 2 * blockObject(bl_count).cyl.Rad
                                                    BlockHgt = returntofeetindex(BlockHgt, blockObject(bl_count).cyl.rUnit) + BlockY
                                                End If
                                            End If
                                            If blockObject(bl_count).type = [CType].poly Then
                                                If blockObject(bl_count).poly.type = 0 Then
                                                    BlockY = blockObject(bl_count).poly.reg.StartY
                                                    BlockY = returntofeetindex(BlockY, blockObject(bl_count).poly.reg.sYUnit)

                                                    BlockHgt = blockObject(bl_count).poly.reg.height
                                                    BlockHgt = returntofeetindex(BlockHgt, blockObject(bl_count).poly.reg.hUnit) + BlockY

                                                End If
                                                If blockObject(bl_count).poly.type = 1 Then

                                                    ' An irregular polygon's base is taken from its
                                                    ' first vertex only.
                                                    BlockY = blockObject(bl_count).poly.irreg.vert(0).y
                                                    BlockY = returntofeetindex(BlockY, blockObject(bl_count).poly.irreg.vert(0).yunit)

                                                    BlockHgt = blockObject(bl_count).poly.irreg.height
                                                    BlockHgt = returntofeetindex(BlockHgt, blockObject(bl_count).poly.irreg.hunit) + BlockY

                                                End If
                                            End If
                                            rectange = st_coll(i).GetBounds(gTest2)

                                            ' The overlap must exceed 1.5 on both axes before the
                                            ' height check is made.
                                            If rectange.Width > 1.5 And rectange.Height > 1.5 Then
                                                If ycheckIntersect(roomstartY, roomHgt, BlockY, BlockHgt) Then
                                                    Return True
                                                End If
                                            End If
                                        End If
                                    Next
                            End Select


                        End If
                    End If
                End If

            Next
            ' Reaching here means no candidate overlapped in both plan and height, and intersect
            ' is False.
            Return intersect
            Finally
                ' This graphics context belongs to the in_on True path only, and Finally releases
                ' it after any return.
                gTest2.Dispose()
            End Try
        End If
    End Function


End Class
