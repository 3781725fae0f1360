' Rebuilds the selection after a rectangle (mselectrect) is dragged on DesignSurface1. It first
' empties mselectedobject and deletes the highlight shapes left by the previous call, using
' mselectobject2 and mselectobject3 to find them. It then walks eight object collections in turn:
' crack, rack, tile, gril, cable, SupCool, baffle and block. Each entry whose flag and visibility
' are both True is tested for lying wholly inside the rectangle. Each entry that passes goes into
' mselectedobject and gets two overlays with its bounds, a plain outline and a half-transparent
' filled copy, which are recorded in mselectobject2 and mselectobject3 and appended to
' DesignSurface1.drawingObjects. Those two lists must hold exactly the overlays added here, or the
' next call cannot remove them.
Imports System.Drawing.Text
Imports PriroLio.GraphicObjects
Imports PriroLio.GraphicsSurface

Partial Public Class MainWindow

    Inherits System.Windows.Forms.Form

    'Creat function use for add rect graphic to window
    Public Function addtowindowSelect() As Boolean
        ' Working region for the containment test, rebuilt from the selection rectangle for every
        ' candidate object because Intersect changes it in place.
        Dim reg As Region
        ' Path holding the selection rectangle; reset and refilled before each rebuild of reg.
        Dim pth As Drawing2D.GraphicsPath
        ' The selection rectangle as a RectangleF, shared by every loop below.
        Dim rf As RectangleF
        ' Graphics used only as the context for GetBounds and IsEmpty; it is recreated before each
        ' collection and disposed at the end.
        Dim gc As Graphics

        'clear the mselectobj
        mselectedobject.Clear()

        'clear the mselectobj2
        For i As Integer = 0 To mselectobject2.Count - 1
            ' Overlays from the previous selection are removed from the surface one by one; the
            ' surface is invalidated after each removal.
            DesignSurface1.DeleteObject(mselectobject2.Item(i))
            DesignSurface1.Invalidate()
        Next
        ' Cleared only after the loop, so the indices stay valid while the overlays are deleted.
        mselectobject2.Clear()

        'clear the mselectobj3
        For i As Integer = 0 To mselectobject3.Count - 1
            ' The filled overlays from the previous call are removed the same way as the outlines
            ' above.
            DesignSurface1.DeleteObject(mselectobject3.Item(i))
            DesignSurface1.Invalidate()
        Next

        ' With both overlay lists empty, only overlays made in this call will be deleted next
        ' time.
        mselectobject3.Clear()

        ' Stores the position of the surface's currently selected object in last_x1 and last_y1
        ' before the new selection is built.
        last_x1 = DesignSurface1.SelectedObject.X
        last_y1 = DesignSurface1.SelectedObject.Y
        ' The edit panel is hidden whenever a new area selection is made, whatever the result.
        editPanel.Visible = False

        'if use pointdown function to select area of some graphic
        reg = New Region()
        pth = New Drawing2D.GraphicsPath()
        ' Each field of mselectrect is converted to Single, so the rectangle can go into a
        ' GraphicsPath and be compared with float bounds.
        rf = New RectangleF(CSng(mselectrect.X), CSng(mselectrect.Y), CSng(mselectrect.Width), CSng(mselectrect.Height))
        ' The rectangle's X goes to init_x and its Y goes to init_z.
        init_x = mselectrect.X
        init_z = mselectrect.Y

        ' Context for the crack loop; the loops that follow each create a fresh one.
        gc = DesignSurface1.CreateGraphics()

        ' Bounded by crack_count rather than the array length, so entries past crack_count are
        ' never tested.
        For i As Integer = 0 To (crack_count - 1) Step +1
            ' Entries that are unflagged or not visible are skipped, even if they lie inside the
            ' rectangle.
            If crackObject(i).flag = True Then
                If crackObject(i).visiblility = True Then
                    ' Discards the region left over from the previous candidate and rebuilds it
                    ' from rf. Without this step, each test would start from a region already cut
                    ' down by earlier intersections.
                    reg.Dispose()
                    pth.Reset()
                    pth.AddRectangle(rf)
                    reg = New Region(pth)

                    'Find the region that crack r is on 
                    Dim region3 As Region = New Region()
                    'Reset region for every time select region change            
                    Dim path3 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

                    ' The candidate's axis-aligned bounds, read from its graphic object.
                    Dim rectf3 As RectangleF = New RectangleF(crackObject(i).crackGraphicObject.X, crackObject(i).crackGraphicObject.Y, crackObject(i).crackGraphicObject.Width, crackObject(i).crackGraphicObject.Height)
                    path3.Reset()
                    path3.AddRectangle(rectf3)
                    region3.Dispose()
                    region3 = New Region(path3)
                    ' After this call, reg holds only the part of the selection rectangle that
                    ' overlaps the candidate.
                    reg.Intersect(region3)
                    region3.Dispose()
                    path3.Dispose()
                    Dim regionrect3 As RectangleF = New RectangleF
                    ' Bounds of the overlap. When the candidate lies wholly inside the selection,
                    ' these equal the candidate's own bounds.
                    regionrect3 = reg.GetBounds(gc)

                    'check the reg is include the crack r
                    If Not (reg.IsEmpty(gc)) Then
                        ' Containment is decided by size, with a tolerance under one unit.
                        ' Example: selection (0,0,100,100) and object (10,10,20,20) overlap in
                        ' (10,10,20,20), so both differences are 0 and the object is taken. For
                        ' object (90,10,20,20) the overlap is (90,10,10,20), the width differs by
                        ' 10, and it is rejected.
                        If Math.Abs(rectf3.Width - regionrect3.Width) < 1 And Math.Abs(rectf3.Height - regionrect3.Height) < 1 Then
                            'add the crackobject to mselectobject
                            mselectedobject.Add(crackObject(i).crackGraphicObject)
                            ' Two separate shapes are made with the crack's bounds: outlineShape stays an
                            ' unfilled outline and filledShape is filled.
                            Dim outlineShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                            ' Built from the same rectangle as the outline; only the fill settings
                            ' below tell the two apart.
                            Dim filledShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)

                            outlineShape.LineColor = Color.Black
                            ' The outline width is a fifth of the form's line_width, so with
                            ' line_width 10 it is 2. The same value is assigned again two lines
                            ' below.
                            outlineShape.LineWidth = Me.line_width / 5
                            outlineShape.Rotation = 360
                            outlineShape.LineWidth = Me.line_width / 5

                            ' Alpha 255 with black's components gives opaque black, and the later
                            ' assignment of Color.Black leaves the same final value.
                            filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                            filledShape.Fill = True
                            filledShape.LineWidth = Me.line_width / 5
                            filledShape.LineColor = Color.Black
                            ' Alpha 128 makes the fill half-transparent, so the object beneath
                            ' remains visible. The red component is taken from one named color and
                            ' green and blue from another.
                            filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                            ' Both overlays copy the source object's Name and Type, so they carry
                            ' the same identifiers as the object they mark.
                            outlineShape.Name = crackObject(i).crackGraphicObject.Name
                            outlineShape.Type = crackObject(i).crackGraphicObject.Type

                            filledShape.Name = crackObject(i).crackGraphicObject.Name
                            filledShape.Type = crackObject(i).crackGraphicObject.Type

                            ' Recording the overlays here is what lets the next call delete them
                            ' from the surface.
                            mselectobject2.Add(outlineShape)
                            mselectobject3.Add(filledShape)
                            ' The two overlays get different fixed endY values.
                            outlineShape.endY = -1000
                            filledShape.endY = -500

                            ' The outline is appended before the filled shape, so it sits earlier
                            ' in drawingObjects.
                            DesignSurface1.drawingObjects.Add(outlineShape)
                            DesignSurface1.drawingObjects.Add(filledShape)
                        End If
                    End If
                End If
            End If
        Next

        ' The Graphics is disposed and recreated between collections; it is only read from, never
        ' drawn on.
        gc.Dispose()
        gc = DesignSurface1.CreateGraphics()

        ' The rack loop applies the same flag, visibility and bounds test as the crack loop, and
        ' builds the same pair of rectangle overlays.
        For i As Integer = 0 To (rack_count - 1) Step +1
            If rackObject(i).flag = True Then
                If rackObject(i).visibility = True Then
                    reg.Dispose()
                    pth.Reset()
                    pth.AddRectangle(rf)
                    ' Rebuilt from rf, because the previous candidate's Intersect shrank reg.
                    reg = New Region(pth)

                    'Find the region that crack r is on 
                    Dim region3 As Region = New Region()
                    'Reset region for every time select region change            
                    Dim path3 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

                    Dim rectf3 As RectangleF = New RectangleF(rackObject(i).rackGraphicobject.X, rackObject(i).rackGraphicobject.Y, rackObject(i).rackGraphicobject.Width, rackObject(i).rackGraphicobject.Height)
                    path3.Reset()
                    path3.AddRectangle(rectf3)
                    region3.Dispose()
                    region3 = New Region(path3)
                    reg.Intersect(region3)
                    region3.Dispose()
                    path3.Dispose()
                    Dim regionrect3 As RectangleF = New RectangleF
                    ' Overlap bounds compared below against the rack object's bounds.
                    regionrect3 = reg.GetBounds(gc)

                    'check the reg is include the crack r
                    If Not (reg.IsEmpty(gc)) Then
                        ' Same tolerance of under one unit on width and height as the crack test.
                        If Math.Abs(rectf3.Width - regionrect3.Width) < 1 And Math.Abs(rectf3.Height - regionrect3.Height) < 1 Then
                            'add the crackobject to mselectobject
                            mselectedobject.Add(rackObject(i).rackGraphicobject)
                            Dim outlineShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                            Dim filledShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                            outlineShape.LineColor = Color.Black
                            ' LineWidth is set twice to the same fifth of line_width.
                            outlineShape.LineWidth = Me.line_width / 5
                            outlineShape.Rotation = 360
                            outlineShape.LineWidth = Me.line_width / 5

                            filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                            filledShape.Fill = True
                            filledShape.LineWidth = Me.line_width / 5
                            filledShape.LineColor = Color.Black
                            filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                            outlineShape.Name = rackObject(i).rackGraphicobject.Name
                            outlineShape.Type = rackObject(i).rackGraphicobject.Type

                            filledShape.Name = rackObject(i).rackGraphicobject.Name
                            filledShape.Type = rackObject(i).rackGraphicobject.Type

                            ' Overlays are recorded for deletion on the next call, then added to
                            ' the surface.
                            mselectobject2.Add(outlineShape)
                            mselectobject3.Add(filledShape)
                            outlineShape.endY = -1000
                            filledShape.endY = -500

                            DesignSurface1.drawingObjects.Add(outlineShape)
                            DesignSurface1.drawingObjects.Add(filledShape)
                        End If
                    End If
                End If
            End If
        Next

        gc.Dispose()
        gc = DesignSurface1.CreateGraphics()
        ' Tiles are tested the same way. Here the outline's LineWidth is set once, after Rotation.
        For i As Integer = 0 To (tile_count - 1) Step +1
            If tileobject(i).flag = True Then
                If tileobject(i).visibility = True Then
                    reg.Dispose()
                    pth.Reset()
                    pth.AddRectangle(rf)
                    ' A fresh region from the selection rectangle for this tile.
                    reg = New Region(pth)

                    'Find the region that crack r is on 
                    Dim region3 As Region = New Region()
                    'Reset region for every time select region change            
                    Dim path3 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

                    Dim rectf3 As RectangleF = New RectangleF(tileobject(i).tileGraphicobject.X, tileobject(i).tileGraphicobject.Y, tileobject(i).tileGraphicobject.Width, tileobject(i).tileGraphicobject.Height)
                    path3.Reset()
                    path3.AddRectangle(rectf3)
                    region3.Dispose()
                    region3 = New Region(path3)
                    reg.Intersect(region3)
                    region3.Dispose()
                    path3.Dispose()
                    Dim regionrect3 As RectangleF = New RectangleF
                    regionrect3 = reg.GetBounds(gc)

                    'check the reg is include the crack r
                    If Not (reg.IsEmpty(gc)) Then
                        ' A tile counts as selected only if the overlap matches its bounds to
                        ' within one unit on both axes.
                        If Math.Abs(rectf3.Width - regionrect3.Width) < 1 And Math.Abs(rectf3.Height - regionrect3.Height) < 1 Then
                            'add the crackobject to mselectobject
                            mselectedobject.Add(tileobject(i).tileGraphicobject)

                            Dim outlineShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                            Dim filledShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                            outlineShape.LineColor = Color.Black

                            outlineShape.Rotation = 360
                            outlineShape.LineWidth = Me.line_width / 5

                            filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                            filledShape.Fill = True
                            filledShape.LineWidth = Me.line_width / 5
                            filledShape.LineColor = Color.Black
                            filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                            outlineShape.Name = tileobject(i).tileGraphicobject.Name
                            outlineShape.Type = tileobject(i).tileGraphicobject.Type

                            filledShape.Name = tileobject(i).tileGraphicobject.Name
                            filledShape.Type = tileobject(i).tileGraphicobject.Type

                            ' In this loop endY is set before the overlays are recorded; the
                            ' objects are the same either way.
                            outlineShape.endY = -1000
                            filledShape.endY = -500

                            mselectobject2.Add(outlineShape)
                            mselectobject3.Add(filledShape)
                            DesignSurface1.drawingObjects.Add(outlineShape)
                            DesignSurface1.drawingObjects.Add(filledShape)
                        End If
                    End If
                End If
            End If
        Next

        gc.Dispose()
        gc = DesignSurface1.CreateGraphics()

        ' Gril entries go through the same test and overlay steps.
        For i As Integer = 0 To (gril_count - 1) Step +1
            If grilobject(i).flag = True Then
                If grilobject(i).visibility = True Then
                    reg.Dispose()
                    pth.Reset()
                    pth.AddRectangle(rf)
                    ' Reset region so earlier gril candidates do not affect this one.
                    reg = New Region(pth)

                    'Find the region that crack r is on 
                    Dim region3 As Region = New Region()
                    'Reset region for every time select region change            
                    Dim path3 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

                    Dim rectf3 As RectangleF = New RectangleF(grilobject(i).grilGraphicobject.X, grilobject(i).grilGraphicobject.Y, grilobject(i).grilGraphicobject.Width, grilobject(i).grilGraphicobject.Height)
                    path3.Reset()
                    path3.AddRectangle(rectf3)
                    region3.Dispose()
                    region3 = New Region(path3)
                    reg.Intersect(region3)
                    region3.Dispose()
                    path3.Dispose()
                    Dim regionrect3 As RectangleF = New RectangleF
                    regionrect3 = reg.GetBounds(gc)

                    'check the reg is include the crack r
                    If Not (reg.IsEmpty(gc)) Then
                        ' Same containment check, comparing the overlap's width and height with
                        ' the gril bounds.
                        If Math.Abs(rectf3.Width - regionrect3.Width) < 1 And Math.Abs(rectf3.Height - regionrect3.Height) < 1 Then
                            'add the crackobject to mselectobject
                            mselectedobject.Add(grilobject(i).grilGraphicobject)

                            Dim outlineShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                            Dim filledShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)

                            outlineShape.LineColor = Color.Black

                            outlineShape.Rotation = 360
                            outlineShape.LineWidth = Me.line_width / 5

                            filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                            filledShape.Fill = True
                            filledShape.LineWidth = Me.line_width / 5
                            filledShape.LineColor = Color.Black
                            filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                            outlineShape.Name = grilobject(i).grilGraphicobject.Name
                            outlineShape.Type = grilobject(i).grilGraphicobject.Type

                            filledShape.Name = grilobject(i).grilGraphicobject.Name
                            filledShape.Type = grilobject(i).grilGraphicobject.Type

                            outlineShape.endY = -1000
                            filledShape.endY = -500

                            mselectobject2.Add(outlineShape)
                            mselectobject3.Add(filledShape)
                            DesignSurface1.drawingObjects.Add(outlineShape)
                            DesignSurface1.drawingObjects.Add(filledShape)

                        End If
                    End If
                End If
            End If
        Next

        gc.Dispose()
        gc = DesignSurface1.CreateGraphics()

        ' Cable entries, bounded by cable_count; same test and rectangle overlays.
        For i As Integer = 0 To (cable_count - 1) Step +1
            If cableObject(i).flag = True Then
                If cableObject(i).visibility = True Then
                    reg.Dispose()
                    pth.Reset()
                    pth.AddRectangle(rf)
                    ' Region rebuilt from rf for this cable candidate.
                    reg = New Region(pth)

                    'Find the region that crack r is on 
                    Dim region3 As Region = New Region()
                    'Reset region for every time select region change            
                    Dim path3 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

                    Dim rectf3 As RectangleF = New RectangleF(cableObject(i).cablegraphicobject.X, cableObject(i).cablegraphicobject.Y, cableObject(i).cablegraphicobject.Width, cableObject(i).cablegraphicobject.Height)
                    path3.Reset()
                    path3.AddRectangle(rectf3)
                    region3.Dispose()
                    region3 = New Region(path3)
                    reg.Intersect(region3)
                    region3.Dispose()
                    path3.Dispose()
                    Dim regionrect3 As RectangleF = New RectangleF
                    regionrect3 = reg.GetBounds(gc)

                    'check the reg is include the crack r
                    If Not (reg.IsEmpty(gc)) Then
                        ' The cable is taken only when the overlap spans its full width and
                        ' height, within one unit.
                        If Math.Abs(rectf3.Width - regionrect3.Width) < 1 And Math.Abs(rectf3.Height - regionrect3.Height) < 1 Then
                            'add the crackobject to mselectobject
                            mselectedobject.Add(cableObject(i).cablegraphicobject)
                            Dim outlineShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                            Dim filledShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)

                            outlineShape.LineColor = Color.Black

                            outlineShape.Rotation = 360
                            outlineShape.LineWidth = Me.line_width / 5

                            filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                            filledShape.Fill = True
                            filledShape.LineWidth = Me.line_width / 5
                            filledShape.LineColor = Color.Black
                            filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                            outlineShape.Name = cableObject(i).cablegraphicobject.Name
                            outlineShape.Type = cableObject(i).cablegraphicobject.Type

                            filledShape.Name = cableObject(i).cablegraphicobject.Name
                            filledShape.Type = cableObject(i).cablegraphicobject.Type

                            outlineShape.endY = -1000
                            filledShape.endY = -500

                            mselectobject2.Add(outlineShape)
                            mselectobject3.Add(filledShape)
                            DesignSurface1.drawingObjects.Add(outlineShape)
                            DesignSurface1.drawingObjects.Add(filledShape)
                        End If
                    End If
                End If
            End If
        Next

        gc.Dispose()
        gc = DesignSurface1.CreateGraphics()

        ' SupCool entries, bounded by SupCool_count; same test and overlays.
        For i As Integer = 0 To (SupCool_count - 1) Step +1
            If SupCoolobject(i).flag = True Then
                If SupCoolobject(i).visibility = True Then
                    reg.Dispose()
                    pth.Reset()
                    pth.AddRectangle(rf)
                    ' Fresh selection region for this candidate.
                    reg = New Region(pth)

                    'Find the region that crack r is on 
                    Dim region3 As Region = New Region()
                    'Reset region for every time select region change            
                    Dim path3 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

                    Dim rectf3 As RectangleF = New RectangleF(SupCoolobject(i).SupCoolGraphicobject.X, SupCoolobject(i).SupCoolGraphicobject.Y, SupCoolobject(i).SupCoolGraphicobject.Width, SupCoolobject(i).SupCoolGraphicobject.Height)
                    path3.Reset()
                    path3.AddRectangle(rectf3)
                    region3.Dispose()
                    region3 = New Region(path3)
                    reg.Intersect(region3)
                    region3.Dispose()
                    path3.Dispose()
                    Dim regionrect3 As RectangleF = New RectangleF
                    regionrect3 = reg.GetBounds(gc)

                    'check the reg is include the crack r
                    If Not (reg.IsEmpty(gc)) Then
                        ' Same size comparison as the loops above.
                        If Math.Abs(rectf3.Width - regionrect3.Width) < 1 And Math.Abs(rectf3.Height - regionrect3.Height) < 1 Then
                            'add the crackobject to mselectobject
                            mselectedobject.Add(SupCoolobject(i).SupCoolGraphicobject)

                            Dim outlineShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                            Dim filledShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                            outlineShape.LineColor = Color.Black

                            outlineShape.Rotation = 360
                            outlineShape.LineWidth = Me.line_width / 5

                            filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                            filledShape.Fill = True
                            filledShape.LineWidth = Me.line_width / 5
                            filledShape.LineColor = Color.Black
                            filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                            ' endY is set before Name and Type here; every property is still set
                            ' before the shapes are recorded and added.
                            outlineShape.endY = -1000
                            filledShape.endY = -500

                            outlineShape.Name = SupCoolobject(i).SupCoolGraphicobject.Name
                            outlineShape.Type = SupCoolobject(i).SupCoolGraphicobject.Type

                            filledShape.Name = SupCoolobject(i).SupCoolGraphicobject.Name
                            filledShape.Type = SupCoolobject(i).SupCoolGraphicobject.Type

                            mselectobject2.Add(outlineShape)
                            mselectobject3.Add(filledShape)
                            DesignSurface1.drawingObjects.Add(outlineShape)
                            DesignSurface1.drawingObjects.Add(filledShape)
                        End If
                    End If
                End If
            End If
        Next


        gc.Dispose()
        gc = DesignSurface1.CreateGraphics()
        ' Baffles are held in a list, and the loop runs to its actual Count instead of a separate
        ' counter.
        For i As Integer = 0 To (arlBaffleObject.Count - 1) Step +1
            If arlBaffleObject(i).flag Then
                If arlBaffleObject(i).visibility Then
                    reg.Dispose()
                    pth.Reset()
                    pth.AddRectangle(rf)
                    ' Region reset from rf for this baffle.
                    reg = New Region(pth)

                    'Find the region that crack r is on 
                    Dim region3 As Region = New Region()
                    'Reset region for every time select region change            
                    Dim path3 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

                    ' The baffle bounds come from bafflerecObject. The test below uses
                    ' rf.Contains(rectf3), which passes only when these bounds lie entirely within
                    ' the selection rectangle, instead of comparing overlap sizes. The region
                    ' built here therefore only guards against an empty overlap.
                    Dim rectf3 As RectangleF = New RectangleF(arlBaffleObject(i).bafflerecObject.X, arlBaffleObject(i).bafflerecObject.Y, arlBaffleObject(i).bafflerecObject.Width, arlBaffleObject(i).bafflerecObject.Height)
                    path3.Reset()
                    path3.AddRectangle(rectf3)
                    region3.Dispose()
                    region3 = New Region(path3)
                    reg.Intersect(region3)
                    region3.Dispose()
                    path3.Dispose()

                    'check the reg is include the crack r
                    If Not (reg.IsEmpty(gc)) AndAlso rf.Contains(rectf3) Then
                        'add the crackobject to mselectobject
                        mselectedobject.Add(CType(arlBaffleObject(i).bafflerecObject, GraphicObject))
                        ' The baffle's rectangle object was cast to GraphicObject when added to
                        ' mselectedobject; the overlays are built the same way as in the other
                        ' loops.
                        Dim outlineShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                        Dim filledShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                        outlineShape.LineColor = Color.Black

                        outlineShape.Rotation = 360
                        outlineShape.LineWidth = Me.line_width / 5

                        filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                        filledShape.Fill = True
                        filledShape.LineWidth = Me.line_width / 5
                        filledShape.LineColor = Color.Black
                        filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                        outlineShape.Name = arlBaffleObject(i).bafflerecObject.Name
                        outlineShape.Type = arlBaffleObject(i).bafflerecObject.Type

                        filledShape.Name = arlBaffleObject(i).bafflerecObject.Name
                        filledShape.Type = arlBaffleObject(i).bafflerecObject.Type

                        outlineShape.endY = -1000
                        filledShape.endY = -500

                        ' Recorded for removal on the next call, then drawn on the surface.
                        mselectobject2.Add(outlineShape)
                        mselectobject3.Add(filledShape)
                        DesignSurface1.drawingObjects.Add(outlineShape)
                        DesignSurface1.drawingObjects.Add(filledShape)
                    End If

                End If
            End If
        Next

        gc.Dispose()
        gc = DesignSurface1.CreateGraphics()
        'sua code doi voi truogn hop block theo nhung kieu khac nhau
        For i As Integer = 0 To (block_count - 1) Step +1
            ' Blocks have several shapes, so the region and bounds used in the test depend on the
            ' block's type.
            If blockObject(i).flag = True Then
                If blockObject(i).visibility = True Then
                    reg.Dispose()
                    pth.Reset()
                    pth.AddRectangle(rf)
                    ' Selection region rebuilt from rf for this block.
                    reg = New Region(pth)

                    'Find the region that crack r is on 
                    Dim region3 As Region = New Region()
                    'Reset region for every time select region change            
                    Dim path3 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
                    Dim rectf3 As RectangleF
                    Dim pts() As PointF
                    Dim rectf4 As RectangleF = New RectangleF()
                    ' Non-polygon blocks are tested by their axis-aligned bounds.
                    If Not (blockObject(i).type = [CType].poly) Then

                        rectf3 = New RectangleF(blockObject(i).blockgraphicobject.X, blockObject(i).blockgraphicobject.Y, blockObject(i).blockgraphicobject.Width, blockObject(i).blockgraphicobject.Height)
                        path3.Reset()
                        path3.AddRectangle(rectf3)
                        region3.Dispose()
                        region3 = New Region(path3)
                    Else
                        ' Polygon blocks use their vertex array, so the intersection follows the
                        ' polygon's real outline.
                        pts = blockObject(i).blockgraphicobject.pts
                        path3.Reset()
                        path3.AddPolygon(pts)
                        region3.Dispose()
                        region3 = New Region(path3)
                        ' For a polygon, rectf3 becomes the bounds of the polygon region and is
                        ' used both for the size comparison and for nothing else below. The
                        ' polygon overlays are built from the vertices instead.
                        rectf3 = region3.GetBounds(gc)
                    End If
                    reg.Intersect(region3)
                    region3.Dispose()
                    path3.Dispose()
                    ' Bounds of the overlap between the selection and the block's shape.
                    rectf4 = reg.GetBounds(gc)

                    'check the reg is include the crack r
                    If Not (reg.IsEmpty(gc)) Then
                        ' Example: a triangle with vertices (10,10), (30,10), (10,40) inside
                        ' selection (0,0,100,100) has bounds 20 by 30. The overlap has the same
                        ' bounds, so the block is taken. If the selection cut the triangle, the
                        ' overlap's bounds would shrink and the block would be rejected.
                        If Math.Abs(rectf3.Width - rectf4.Width) < 1 And Math.Abs(rectf3.Height - rectf4.Height) < 1 Then
                            'add the crackobject to mselectobject
                            mselectedobject.Add(blockObject(i).blockgraphicobject)

                            ' A block whose type is none of cub, cyl or poly is still added to
                            ' mselectedobject, but it gets no overlay.
                            If blockObject(i).type = [CType].cub Then
                                Dim outlineShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                                Dim filledShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                                outlineShape.LineColor = Color.Black

                                outlineShape.Rotation = 360
                                outlineShape.LineWidth = Me.line_width / 5

                                filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                filledShape.Fill = True
                                filledShape.LineWidth = Me.line_width / 5
                                filledShape.LineColor = Color.Black
                                filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                                outlineShape.Name = blockObject(i).blockgraphicobject.Name
                                outlineShape.Type = blockObject(i).blockgraphicobject.Type

                                filledShape.Name = blockObject(i).blockgraphicobject.Name
                                filledShape.Type = blockObject(i).blockgraphicobject.Type

                                outlineShape.endY = -1000
                                filledShape.endY = -500

                                mselectobject2.Add(outlineShape)
                                mselectobject3.Add(filledShape)
                                DesignSurface1.drawingObjects.Add(outlineShape)
                                DesignSurface1.drawingObjects.Add(filledShape)
                            End If

                            ' Cylinder overlays depend on orientation: vertical cylinders get
                            ' ellipses and the others get rectangles.
                            If blockObject(i).type = [CType].cyl Then

                                If blockObject(i).cyl.vert = True Then
                                    ' EllipseGraphic is given integer coordinates, so CInt rounds
                                    ' the float bounds and the ellipse may differ from the block
                                    ' by up to half a unit.
                                    Dim outlineShape As EllipseGraphic = New EllipseGraphic(CInt(rectf3.X), CInt(rectf3.Y), CInt(rectf3.Width), CInt(rectf3.Height))
                                    Dim filledShape As EllipseGraphic = New EllipseGraphic(CInt(rectf3.X), CInt(rectf3.Y), CInt(rectf3.Width), CInt(rectf3.Height))

                                    outlineShape.LineColor = Color.Black

                                    outlineShape.Rotation = 360
                                    outlineShape.LineWidth = Me.line_width / 5

                                    filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                    filledShape.Fill = True
                                    filledShape.LineWidth = Me.line_width / 5
                                    filledShape.LineColor = Color.Black
                                    filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                                    outlineShape.Name = blockObject(i).blockgraphicobject.Name
                                    outlineShape.Type = blockObject(i).blockgraphicobject.Type

                                    filledShape.Name = blockObject(i).blockgraphicobject.Name
                                    filledShape.Type = blockObject(i).blockgraphicobject.Type

                                    outlineShape.endY = -1000
                                    filledShape.endY = -500

                                    ' The ellipse overlays are recorded and drawn like the
                                    ' rectangle ones.
                                    mselectobject2.Add(outlineShape)
                                    mselectobject3.Add(filledShape)
                                    DesignSurface1.drawingObjects.Add(outlineShape)
                                    DesignSurface1.drawingObjects.Add(filledShape)

                                Else
                                    ' Non-vertical cylinders are marked with the same rectangle
                                    ' overlays as cuboids.
                                    Dim outlineShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                                    Dim filledShape As RectangleGraphic = New RectangleGraphic(rectf3.X, rectf3.Y, rectf3.Width, rectf3.Height)
                                    outlineShape.LineColor = Color.Black

                                    outlineShape.Rotation = 360
                                    outlineShape.LineWidth = Me.line_width / 5

                                    filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                    filledShape.Fill = True
                                    filledShape.LineWidth = Me.line_width / 5
                                    filledShape.LineColor = Color.Black
                                    filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                                    outlineShape.Name = blockObject(i).blockgraphicobject.Name
                                    outlineShape.Type = blockObject(i).blockgraphicobject.Type

                                    filledShape.Name = blockObject(i).blockgraphicobject.Name
                                    filledShape.Type = blockObject(i).blockgraphicobject.Type

                                    outlineShape.endY = -1000
                                    filledShape.endY = -500

                                    ' Recorded for removal on the next call.
                                    mselectobject2.Add(outlineShape)
                                    mselectobject3.Add(filledShape)
                                    DesignSurface1.drawingObjects.Add(outlineShape)
                                    DesignSurface1.drawingObjects.Add(filledShape)
                                End If
                            End If ' for type =1

                            ' The polygon overlays follow the block's vertices rather than its
                            ' bounding box.
                            If blockObject(i).type = [CType].poly Then
                                ' Two new arrays the size of the block's vertex array, so that
                                ' each overlay holds its own points, separate from each other and
                                ' from the block.
                                Dim pt1() As PointF = New PointF(blockObject(i).blockgraphicobject.pts.Length - 1) {}
                                Dim pt2() As PointF = New PointF(blockObject(i).blockgraphicobject.pts.Length - 1) {}
                                Dim j1 As Integer
                                ' PointF is a structure, so copying X and Y element by element
                                ' leaves the overlays' points independent of the block's own
                                ' array.
                                For j1 = 0 To pt1.Length - 1
                                    pt1(j1).X = blockObject(i).blockgraphicobject.pts(j1).X
                                    pt1(j1).Y = blockObject(i).blockgraphicobject.pts(j1).Y
                                    pt2(j1).X = blockObject(i).blockgraphicobject.pts(j1).X
                                    pt2(j1).Y = blockObject(i).blockgraphicobject.pts(j1).Y
                                Next

                                ' Both polygon overlays start with the stock black pen; the line
                                ' properties below are set on top of it.
                                Dim outlineShape As PolygonGraphic = New PolygonGraphic(System.Drawing.Pens.Black, pt1)
                                Dim filledShape As PolygonGraphic = New PolygonGraphic(System.Drawing.Pens.Black, pt2)

                                outlineShape.LineColor = Color.Black

                                outlineShape.Rotation = 360
                                outlineShape.LineWidth = Me.line_width / 5

                                filledShape.LineColor = Color.FromArgb(255, Color.Black.R, Color.Black.G, Color.Black.B)
                                filledShape.Fill = True
                                filledShape.LineWidth = Me.line_width / 5
                                filledShape.LineColor = Color.Black
                                filledShape.FillColor = Color.FromArgb(128, Color.LightSeaGreen.R, Color.LightGray.G, Color.LightGray.B)

                                ' The overlays are recorded before Name, Type and endY are set;
                                ' the lists hold the same objects, so they end up with those
                                ' values too.
                                mselectobject2.Add(outlineShape)
                                mselectobject3.Add(filledShape)

                                outlineShape.Name = blockObject(i).blockgraphicobject.Name
                                outlineShape.Type = blockObject(i).blockgraphicobject.Type

                                filledShape.Name = blockObject(i).blockgraphicobject.Name
                                filledShape.Type = blockObject(i).blockgraphicobject.Type

                                outlineShape.endY = -1000
                                filledShape.endY = -500
                                ' Added to the surface last, after all of their properties are
                                ' set.
                                DesignSurface1.drawingObjects.Add(outlineShape)
                                DesignSurface1.drawingObjects.Add(filledShape)
                            End If

                        End If
                    End If
                End If
            End If
        Next
        ' Releases the region, the path and the final Graphics. Each earlier Graphics was disposed
        ' before its replacement was created.
        reg.Dispose()
        pth.Dispose()
        gc.Dispose()
        ' The method returns True on every path that reaches the end, whether or not anything was
        ' selected.
        Return True
    End Function

End Class
