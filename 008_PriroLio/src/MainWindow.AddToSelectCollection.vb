' Keeps the form's selection set and its on-screen highlight in step. A single toggle method
' either drops a graphic from selectedObject with its overlays, or adds it and walks the crack,
' rack, tile, grill, cable, SupCool, baffle and block tables looking for entries that own that
' graphic. Each match produces an outline kept in selectobject2 and a filled copy kept in
' selectobject3, and both also go into DesignSurface1.drawingObjects, so the two lists and the
' surface list must be changed together. Overlays carry their owner's name and type, and those two
' values are the only link the removal path uses to find them again.
Imports System
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO.IsolatedStorage
Imports System.Math
Imports Microsoft.Win32
Imports GraphicsSurface
Imports PriroLio.GraphicObjects
Imports Welvoro.Comm.Graphics

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles gobj in selectedObject, then scans each kind of item for the one whose graphic is
    ''' gobj and adds two overlays to the drawing surface: an outline (a) and a half-transparent
    ''' filled copy (b). Items whose flag is False or that are hidden never get overlays. When the
    ''' toggle removes gobj, its overlays are taken off instead and no scan runs.
    ''' </summary>
    Public Sub addToTheSelectCollection(ByVal gobj As GraphicObject)
        '***************************************************************
        '* Insert Select Object intoCollection
        '*
        If selectedObject.Contains(gobj) Then
            ' gobj was already selected, so this call takes it out, with its outline and fill
            ' overlays, found by Name and Type as the shift-click removal finds them.
            selectedObject.Remove(gobj)
            ' Both overlay lists are swept, because a selected item keeps its outline in
            ' selectobject2 and its fill in selectobject3.
            For Each overlays As GraphicObjectCollection In {selectobject2, selectobject3}
                ' Walking from the end means RemoveAt only shifts entries that were already
                ' checked. For example, with 3 overlays, removing index 1 moves the old index 2
                ' down, but index 2 has already been visited, so nothing is skipped.
                For k As Integer = overlays.Count - 1 To 0 Step -1
                    ' The match is by value, not identity, so every overlay whose Name and Type
                    ' equal gobj's is removed, including a pair owned by another item that shares
                    ' both values. And evaluates both comparisons on every pass.
                    If overlays(k).Name = gobj.Name And overlays(k).Type = gobj.Type Then
                        ' The overlay leaves the surface first, while overlays(k) still refers to
                        ' it; after RemoveAt that index points at a different entry or is out of
                        ' range.
                        DesignSurface1.DeleteObject(overlays(k))
                        overlays.RemoveAt(k)
                    End If
                Next
            Next
            ' The repaint makes the removed highlight disappear. Exit Sub stops the scan below
            ' from running, which would otherwise add overlays again for the object just
            ' deselected.
            Me.DesignSurface1.Invalidate()
            Exit Sub
        Else
            ' gobj joins the selection even if no table below owns it; in that case it stays
            ' selected with no overlay drawn.
            selectedObject.Add(gobj)
        End If

        Dim i As Integer = 0
        ' dimension1 is shared by every table except blocks, but it is rebuilt from the matching
        ' item's graphic before each use, so no stale bounds reach an overlay.
        Dim dimension1 As New System.Drawing.RectangleF
        'Crack
        For i = 0 To Me.crack_count - 1
            ' Three checks in turn: the slot is live (flag), shown (visiblility), and its graphic
            ' is the same reference as gobj. A hidden crack never gets overlays even when gobj is
            ' its graphic. The loop does not stop on a match, so two crack entries sharing gobj
            ' would each add a pair.
            If crackObject(i).flag = True Then
                If crackObject(i).visiblility = True Then
                    If crackObject(i).crackGraphicObject Is gobj Then
                        ' The bounds are copied from the crack graphic, and the overlays are new
                        ' rectangles over the same box, so changing an overlay leaves the crack
                        ' graphic itself untouched.
                        dimension1 = New System.Drawing.RectangleF(crackObject(i).crackGraphicObject.X, crackObject(i).crackGraphicObject.Y, crackObject(i).crackGraphicObject.Width, crackObject(i).crackGraphicObject.Height)

                        '************
                        'initialization
                        '
                        Dim a As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)
                        ' a becomes the outline and b the filled highlight; both start from
                        ' identical bounds.
                        Dim b As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)

                        '************
                        'line width setting
                        '
                        a.LineColor = Color.Black
                        a.rotation = 360.0F
                        ' The overlay stroke is a fifth of the form's line_width: line_width 10
                        ' gives 2. The / operator is floating division, so 7 gives 1.4 before any
                        ' conversion to LineWidth's type.
                        a.LineWidth = line_width / 5

                        ' b's LineColor is written twice, and the later Color.Black assignment is
                        ' the one that stays.
                        b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                        b.Fill = True
                        b.LineWidth = line_width / 5
                        b.LineColor = Color.Black
                        ' An alpha of 128 out of 255 makes the fill about half opaque, so the item
                        ' underneath shows through. The red component comes from LightSeaGreen,
                        ' while green and blue come from LightGray.
                        b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                        a.endY = -975
                        b.endY = -475

                        '************
                        'specifing topname and type
                        '
                        a.name = crackObject(i).crackGraphicObject.name
                        ' name and type are copied from the owner so the deselect path can find
                        ' this pair again. VB names are case-insensitive, so name here is the same
                        ' member as the Name that path compares.
                        a.type = crackObject(i).crackGraphicObject.type
                        b.name = crackObject(i).crackGraphicObject.name
                        b.type = crackObject(i).crackGraphicObject.type

                        ' Each overlay goes into its selection list and into drawingObjects. The
                        ' removal path deletes from both, so adding to only one would leave an
                        ' overlay that either stays on screen or cannot be found.
                        selectobject2.Add(a)
                        selectobject3.Add(b)
                        ' b is appended after a, so in drawingObjects the fill follows the
                        ' outline.
                        DesignSurface1.drawingObjects.Add(a)
                        DesignSurface1.drawingObjects.Add(b)
                    End If
                End If
            End If
        Next

        'rack
        For i = 0 To Me.rack_count - 1
            ' Same filter as for cracks: live, visible, then identity. The members here are
            ' spelled visibility and rackGraphicobject, so each table's property names must be
            ' kept exactly as that table defines them.
            If rackObject(i).flag = True Then
                If rackObject(i).visibility = True Then
                    If rackObject(i).rackGraphicobject Is gobj Then
                        ' The rack overlay box equals the rack graphic's X, Y, Width and Height,
                        ' so a rack 40 wide and 20 high gets a 40 by 20 outline and fill at the
                        ' same origin.
                        dimension1 = New System.Drawing.RectangleF(rackObject(i).rackGraphicobject.X, rackObject(i).rackGraphicobject.Y, rackObject(i).rackGraphicobject.Width, rackObject(i).rackGraphicobject.Height)

                        '***************************
                        'initialization
                        '
                        Dim a As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)
                        Dim b As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)

                        '*****************************
                        'line width setting
                        '
                        a.LineColor = Color.Black
                        a.rotation = 360.0F
                        a.LineWidth = line_width / 5

                        b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                        b.Fill = True
                        b.LineWidth = line_width / 5
                        b.LineColor = Color.Black
                        b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                        '************
                        'specifing topname and type
                        '
                        a.name = rackObject(i).rackGraphicobject.name
                        a.type = rackObject(i).rackGraphicobject.type
                        b.name = rackObject(i).rackGraphicobject.name
                        b.type = rackObject(i).rackGraphicobject.type

                        a.endY = -975
                        b.endY = -475

                        ' Rack overlays join the same two lists as crack overlays, so a later
                        ' deselect tells them apart only by the name and type copied above.
                        selectobject2.Add(a)
                        selectobject3.Add(b)
                        DesignSurface1.drawingObjects.Add(a)
                        DesignSurface1.drawingObjects.Add(b)

                    End If
                End If
            End If
        Next

        'tile
        For i = 0 To Me.tile_count - 1
            ' Tiles are checked after racks. No table exits early, so a graphic referenced from
            ' several tables gets one overlay pair per referencing entry.
            If tileobject(i).flag = True Then
                If tileobject(i).visibility = True Then
                    If tileobject(i).tileGraphicobject Is gobj Then
                        ' The box is recomputed from this tile's graphic, replacing whatever an
                        ' earlier table left in dimension1.
                        dimension1 = New System.Drawing.RectangleF(tileobject(i).tileGraphicobject.X, tileobject(i).tileGraphicobject.Y, tileobject(i).tileGraphicobject.Width, tileobject(i).tileGraphicobject.Height)

                        '***************************
                        'initialization
                        '
                        Dim a As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)
                        Dim b As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)

                        '***************************
                        'line width setting
                        '
                        a.LineColor = Color.Black
                        a.rotation = 360.0F
                        a.LineWidth = line_width / 5

                        b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                        b.Fill = True
                        b.LineWidth = line_width / 5
                        b.LineColor = Color.Black
                        b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                        '************
                        'specifing topname and type
                        '
                        a.name = tileobject(i).tileGraphicobject.name
                        a.type = tileobject(i).tileGraphicobject.type
                        b.name = tileobject(i).tileGraphicobject.name
                        b.type = tileobject(i).tileGraphicobject.type

                        a.endY = -975
                        b.endY = -475

                        selectobject2.Add(a)
                        selectobject3.Add(b)
                        DesignSurface1.drawingObjects.Add(a)
                        DesignSurface1.drawingObjects.Add(b)
                    End If
                End If
            End If
        Next

        'grill
        For i = 0 To Me.gril_count - 1
            ' The grill table is bounded by gril_count, so entries at or past that count are never
            ' examined even if the grilobject array is longer; with gril_count 0 the body never
            ' runs.
            If grilobject(i).flag = True Then
                If grilobject(i).visibility = True Then
                    If grilobject(i).grilGraphicobject Is gobj Then
                        ' Grill overlays use the grilGraphicobject bounds in the same rectangular
                        ' form as the earlier tables.
                        dimension1 = New System.Drawing.RectangleF(grilobject(i).grilGraphicobject.X, grilobject(i).grilGraphicobject.Y, grilobject(i).grilGraphicobject.Width, grilobject(i).grilGraphicobject.Height)

                        '******************
                        'initialization
                        '
                        Dim a As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)
                        Dim b As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)

                        '*****************
                        'line width
                        '
                        a.LineColor = Color.Black
                        a.rotation = 360.0F
                        a.LineWidth = line_width / 5

                        b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                        b.Fill = True
                        b.LineWidth = line_width / 5
                        b.LineColor = Color.Black
                        b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                        '************
                        'specifing topname and type
                        '
                        a.name = grilobject(i).grilGraphicobject.name
                        a.type = grilobject(i).grilGraphicobject.type
                        b.name = grilobject(i).grilGraphicobject.name
                        b.type = grilobject(i).grilGraphicobject.type

                        a.endY = -975
                        b.endY = -475

                        selectobject2.Add(a)
                        selectobject3.Add(b)
                        DesignSurface1.drawingObjects.Add(a)
                        DesignSurface1.drawingObjects.Add(b)
                    End If
                End If
            End If
        Next

        'cable
        For i = 0 To Me.cable_count - 1
            ' A cable is highlighted with a rectangle over its graphic's bounding box, whatever
            ' shape the cable graphic itself draws.
            If cableObject(i).flag = True Then
                If cableObject(i).visibility = True Then
                    If cableObject(i).cablegraphicobject Is gobj Then
                        dimension1 = New System.Drawing.RectangleF(cableObject(i).cablegraphicobject.X, cableObject(i).cablegraphicobject.Y, cableObject(i).cablegraphicobject.Width, cableObject(i).cablegraphicobject.Height)

                        '****************
                        'initialization
                        '
                        Dim a As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)
                        Dim b As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)

                        '****************
                        'line width setting
                        '
                        a.LineColor = Color.Black
                        a.rotation = 360.0F
                        a.LineWidth = line_width / 5

                        b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                        b.Fill = True
                        b.LineWidth = line_width / 5
                        b.LineColor = Color.Black
                        b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                        '************
                        'specifing topname and type
                        '
                        a.name = cableObject(i).cablegraphicobject.name
                        a.type = cableObject(i).cablegraphicobject.type
                        b.name = cableObject(i).cablegraphicobject.name
                        b.type = cableObject(i).cablegraphicobject.type

                        a.endY = -975
                        b.endY = -475

                        selectobject2.Add(a)
                        selectobject3.Add(b)
                        DesignSurface1.drawingObjects.Add(a)
                        DesignSurface1.drawingObjects.Add(b)
                    End If
                End If
            End If
        Next

        'SupCool
        For i = 0 To Me.SupCool_count - 1
            ' SupCool is the last table driven by a separate counter. Slots at SupCool_count and
            ' beyond are never read.
            If SupCoolobject(i).flag = True Then
                If SupCoolobject(i).visibility = True Then
                    If SupCoolobject(i).SupCoolGraphicobject Is gobj Then
                        dimension1 = New System.Drawing.RectangleF(SupCoolobject(i).SupCoolGraphicobject.X, SupCoolobject(i).SupCoolGraphicobject.Y, SupCoolobject(i).SupCoolGraphicobject.Width, SupCoolobject(i).SupCoolGraphicobject.Height)

                        '*****************
                        'initialization
                        '
                        Dim a As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)
                        Dim b As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)

                        '*****************
                        'line width
                        '
                        a.LineColor = Color.Black
                        a.rotation = 360.0F
                        a.LineWidth = line_width / 5

                        b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                        b.Fill = True
                        b.LineWidth = line_width / 5
                        b.LineColor = Color.Black
                        b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                        '************
                        'specifing topname and type
                        '
                        a.name = SupCoolobject(i).SupCoolGraphicobject.name
                        a.type = SupCoolobject(i).SupCoolGraphicobject.type
                        b.name = SupCoolobject(i).SupCoolGraphicobject.name
                        b.type = SupCoolobject(i).SupCoolGraphicobject.type

                        a.endY = -975
                        b.endY = -475

                        selectobject2.Add(a)
                        selectobject3.Add(b)
                        DesignSurface1.drawingObjects.Add(a)
                        DesignSurface1.drawingObjects.Add(b)
                    End If
                End If
            End If
        Next
        'Baffle
        For i = 0 To arlBaffleObject.Count - 1
            ' Baffles are bounded by the list's own Count rather than a separate counter, so every
            ' entry in arlBaffleObject is visited.
            If arlBaffleObject.Item(i).flag = True Then
                If arlBaffleObject.Item(i).visibility = True Then
                    ' Unlike the other tables, bounds are built for each live, visible baffle
                    ' before the identity test, so dimension1 ends up holding the last such
                    ' baffle's box. Only the box just built for the matching baffle feeds its
                    ' overlays.
                    dimension1 = New System.Drawing.RectangleF(arlBaffleObject.Item(i).bafflerecObject.X, arlBaffleObject.Item(i).bafflerecObject.Y, arlBaffleObject.Item(i).bafflerecObject.Width, arlBaffleObject.Item(i).bafflerecObject.Height)

                    ' The graphic compared here is bafflerecObject itself, so gobj must be that
                    ' exact object for a baffle to be highlighted.
                    If arlBaffleObject.Item(i).bafflerecObject Is gobj Then


                        '*****************
                        'initialization
                        '
                        Dim a As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)
                        Dim b As New GraphicObjects.RectangleGraphic(dimension1.X, dimension1.Y, dimension1.Width, dimension1.Height)

                        '*****************
                        'line width
                        '
                        a.LineColor = Color.Black
                        ' Baffle overlays take the same stroke, fill and endY settings as every
                        ' other table, so a change to the look must be repeated in each branch.
                        a.rotation = 360.0F
                        a.LineWidth = line_width / 5

                        b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                        b.Fill = True
                        b.LineWidth = line_width / 5
                        b.LineColor = Color.Black
                        b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                        '************
                        'specifing topname and type
                        '
                        a.name = arlBaffleObject.Item(i).bafflerecObject.name
                        a.type = arlBaffleObject.Item(i).bafflerecObject.type
                        b.name = arlBaffleObject.Item(i).bafflerecObject.name
                        b.type = arlBaffleObject.Item(i).bafflerecObject.type

                        a.endY = -975
                        b.endY = -475

                        selectobject2.Add(a)
                        selectobject3.Add(b)
                        DesignSurface1.drawingObjects.Add(a)
                        DesignSurface1.drawingObjects.Add(b)
                    End If
                End If
            End If
        Next
        'block
        Dim dimension As System.Drawing.RectangleF
        ' dimension is declared outside the loop, so it keeps its last value between items.
        ' Polygon blocks do not update it, but the polygon branch builds from points and never
        ' reads it.
        For i = 0 To Me.block_count - 1
            If blockObject(i).flag = True Then
                If blockObject(i).visibility = True Then
                    ' Only non-polygon blocks get a bounding box, taken from the block graphic's
                    ' X, Y, Width and Height.
                    If blockObject(i).type <> [CType].poly Then
                        dimension = New System.Drawing.RectangleF(blockObject(i).blockgraphicobject.X, blockObject(i).blockgraphicobject.Y, blockObject(i).blockgraphicobject.Width, blockObject(i).blockgraphicobject.Height)
                    Else
                        Dim rr As System.Drawing.PointF() = blockObject(i).blockgraphicobject.pts
                    End If
                    ' The overlay shape follows the block's type: cub gives rectangles, cyl gives
                    ' ellipses or rectangles, and poly gives polygons. A block of any other type
                    ' is selected without overlays.
                    If blockObject(i).blockgraphicobject Is gobj Then

                        'rect
                        If blockObject(i).type = [CType].cub Then
                            '********************
                            'initialization
                            '
                            Dim a As New GraphicObjects.RectangleGraphic(dimension.X, dimension.Y, dimension.Width, dimension.Height)
                            Dim b As New GraphicObjects.RectangleGraphic(dimension.X, dimension.Y, dimension.Width, dimension.Height)

                            '********************
                            'line width setting
                            '
                            a.LineColor = Color.Black
                            a.rotation = 360.0F
                            a.LineWidth = line_width / 5

                            b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                            b.Fill = True
                            b.LineWidth = line_width / 5
                            b.LineColor = Color.Black
                            b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                            '*******************
                            'specifing topname and type
                            '
                            a.name = blockObject(i).blockgraphicobject.name
                            a.type = blockObject(i).blockgraphicobject.type
                            b.name = blockObject(i).blockgraphicobject.name
                            b.type = blockObject(i).blockgraphicobject.type

                            a.endY = -975
                            b.endY = -475

                            selectobject2.Add(a)
                            selectobject3.Add(b)
                            DesignSurface1.drawingObjects.Add(a)
                            DesignSurface1.drawingObjects.Add(b)
                        End If
                        'ellipse
                        If blockObject(i).type = [CType].cyl Then
                            ' Vertical cylinders are shown as ellipses; any other cylinder is
                            ' highlighted by its bounding rectangle.
                            If blockObject(i).cyl.vert Then
                                '*****************
                                'initialization
                                '
                                Dim a As New GraphicObjects.EllipseGraphic(CInt(dimension.X), CInt(dimension.Y), CInt(dimension.Width), CInt(dimension.Height))
                                ' These ellipses take whole-number bounds through CInt, which
                                ' rounds to the nearest integer with ties to even: X 10.6 becomes
                                ' 11, 2.5 becomes 2 and 3.5 becomes 4.
                                Dim b As New GraphicObjects.EllipseGraphic(CInt(dimension.X), CInt(dimension.Y), CInt(dimension.Width), CInt(dimension.Height))

                                '******************
                                'line width setting
                                '
                                a.LineColor = Color.Black
                                a.rotation = 360.0F
                                a.LineWidth = line_width / 5

                                b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                b.Fill = True
                                b.LineWidth = line_width / 5
                                b.LineColor = Color.Black
                                b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                                '************
                                'specifing topname and type
                                '
                                a.name = blockObject(i).blockgraphicobject.name
                                a.type = blockObject(i).blockgraphicobject.type
                                b.name = blockObject(i).blockgraphicobject.name
                                b.type = blockObject(i).blockgraphicobject.type

                                a.endY = -975
                                b.endY = -475

                                selectobject2.Add(a)
                                selectobject3.Add(b)
                                DesignSurface1.drawingObjects.Add(a)
                                DesignSurface1.drawingObjects.Add(b)
                            Else
                                ' Non-vertical cylinders keep the float bounds unrounded in a
                                ' rectangle overlay.
                                Dim a As New GraphicObjects.RectangleGraphic(dimension.X, dimension.Y, dimension.Width, dimension.Height)
                                Dim b As New GraphicObjects.RectangleGraphic(dimension.X, dimension.Y, dimension.Width, dimension.Height)

                                a.LineColor = Color.Black
                                a.rotation = 360.0F
                                a.LineWidth = line_width / 5

                                b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                b.Fill = True
                                b.LineWidth = line_width / 5
                                b.LineColor = Color.Black
                                b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                                '************
                                'specifing topname and type
                                '
                                a.name = blockObject(i).blockgraphicobject.name
                                a.type = blockObject(i).blockgraphicobject.type
                                b.name = blockObject(i).blockgraphicobject.name
                                b.type = blockObject(i).blockgraphicobject.type

                                a.endY = -975
                                b.endY = -475

                                selectobject2.Add(a)
                                selectobject3.Add(b)
                                DesignSurface1.drawingObjects.Add(a)
                                DesignSurface1.drawingObjects.Add(b)

                            End If
                        End If
                        'polygon
                        If blockObject(i).type = [CType].poly Then
                            ' pp has the same length as the block's pts. A block with no points
                            ' gives an empty array (upper bound -1), and the copy loop does
                            ' nothing.
                            Dim pp(blockObject(i).blockgraphicobject.pts.Length - 1) As PointF
                            Dim j As Integer
                            ' Points are copied one by one into pp, so the overlays are built from
                            ' a separate array rather than the block's own pts.
                            For j = 0 To pp.Length - 1
                                Dim p1 As PointF
                                p1.X = blockObject(i).blockgraphicobject.pts(j).X
                                p1.Y = blockObject(i).blockgraphicobject.pts(j).Y
                                pp(j) = p1
                            Next
                            ' The same pp array is passed to both constructors. Pens.Black is only
                            ' the starting pen; the LineColor and LineWidth assignments below set
                            ' the final stroke.
                            Dim a As New GraphicObjects.PolygonGraphic(Pens.Black, pp)
                            Dim b As New GraphicObjects.PolygonGraphic(Pens.Black, pp)
                            '********************
                            'initialization
                            '
                            a.LineColor = Color.Black
                            a.rotation = 360.0F
                            a.LineWidth = line_width / 5

                            b.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                            b.Fill = True
                            b.LineWidth = line_width / 5
                            b.LineColor = Color.Black
                            b.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                            ' In this branch the pair joins the selection lists before its name
                            ' and type are assigned, unlike the other tables.
                            selectobject2.Add(a)
                            selectobject3.Add(b)
                            a.name = blockObject(i).blockgraphicobject.name
                            a.type = blockObject(i).blockgraphicobject.type
                            b.name = blockObject(i).blockgraphicobject.name
                            b.type = blockObject(i).blockgraphicobject.type

                            a.endY = -975
                            b.endY = -475

                            ' The polygon overlays are added to the surface last, after name, type
                            ' and endY are set, matching the other tables.
                            DesignSurface1.drawingObjects.Add(a)
                            DesignSurface1.drawingObjects.Add(b)
                        End If
                    End If
                End If
            End If
        Next
        ' A single repaint after all tables are scanned shows every overlay added above. It runs
        ' even when no table matched gobj.
        Me.DesignSurface1.Invalidate()
    End Sub

End Class
