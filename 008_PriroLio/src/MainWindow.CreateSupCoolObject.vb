Option Strict Off
Option Explicit On
Imports PriroLio.GraphicObjects
Imports PriroLio.GlobalDeclarations

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one supplemental cooling unit made of num equal sub-units, each len by wid, starting
    ''' at (x, y). Every part is added to DesignSurface1 and recorded in SupCoolobject(count), so
    ''' that entry must exist. Its fan, status and coil slot arrays need at least num entries, since
    ''' they are indexed but not resized here.
    ''' </summary>
    Public Sub createSupCoolObject(x As Double, y As Double, len As Double, wid As Double, num As Integer, clr As Color, name As String, count As Integer, align As Integer, flowdir As Integer, make As Integer, model As Integer, status() As Boolean, stacked As Boolean, fan() As Integer, inds As Boolean, coil() As Boolean)
        ' RectangleObject holds the whole footprint, and arrowobj receives the direction arrow
        ' from addArrow1. Xax and Yax are the arrow anchor, which the arrow branches shift away
        ' from the origin. CenterX and CenterY are a second copy of the origin, used only to put x
        ' and y back after the divider loop has stepped them across the units.
        Dim RectangleObject As RectangleGraphic
        Dim Xax, Yax As Double
        Dim CenterX, CenterY As Double
        Dim arrowobj As GraphicObject

        ' Dim a, b As Double gives every listed variable the type Double, so each cursor holds 0
        ' until the assignments below give it the origin or the single-unit size.
        Dim tmpX1, tmpY1, tmpX2, tmpY2 As Double
        Dim tmpX3, tmpY3, tmpX4, tmpY4 As Double
        Dim tmpX5, tmpY5, tmpX6, tmpY6 As Double

        ' oldx and oldy keep the untouched origin for the guide lines and the stack mark, which
        ' are built after x and y have been stepped and then reset.
        Dim oldx, oldy As Double

        ' Three separate cursors walk the units. tmpX3/tmpY3 place fan and coil indicators,
        ' tmpX1/tmpY1 place failure markers, and tmpX5/tmpY5 place coil-fault markers. Their
        ' partners (tmpX2/tmpY2, tmpX4/tmpY4, tmpX6/tmpY6) keep the single-unit size, because len
        ' and wid get scaled further down.
        tmpX1 = x
        tmpY1 = y
        tmpX2 = len
        tmpY2 = wid

        tmpX3 = x
        tmpY3 = y
        tmpX4 = len
        tmpY4 = wid

        tmpX5 = x
        tmpY5 = y
        tmpX6 = len
        tmpY6 = wid

        ' The original origin and single-unit size are saved here because x, y, len and wid are
        ' all overwritten below. len or wid become the whole footprint, and x or y step across the
        ' dividers.
        oldx = x
        oldy = y
        ' oldLen and oldWid are the size of one unit. They set the step between dividers and, for
        ' align 0, the arrow length, because len or wid is multiplied by num a few statements
        ' further on.
        Dim oldLen As Double
        Dim oldWid As Double
        oldLen = len
        oldWid = wid

        ' ReDim without Preserve replaces the earlier array, so a redraw for the same count starts
        ' with empty divider slots. The array gets num slots, but only num - 1 dividers fill
        ' indices 0 to num - 2, and the last slot stays Nothing. With num = 1 no divider is stored
        ' at all.
        ReDim SupCoolobject(count).lineobject(num - 1)

        ' The type goes into the editor list only once. The Contains check stops repeated calls
        ' from adding duplicates.
        If Not editobjTypeInput.Items.Contains("Supplemental Cooling") Then editobjTypeInput.Items.Add("Supplemental Cooling")

        ' Xax and Yax start at the origin and change only when an arrow branch adds its offset.
        Xax = x
        Yax = y
        CenterX = x
        CenterY = y

        ' The footprint grows along one axis only. align 0 lines the units up along x; any other
        ' value lines them up along y. For len 2, wid 5, num 3 and align 0 the rectangle is 6 by
        ' 5.
        If align = 0 Then
            ' From here on len (align 0) or wid (other aligns) is the whole footprint along the
            ' stacking axis, and every later use of that variable means the full size, not one
            ' unit. The other side keeps its single-unit value.
            len = num * len
        Else
            wid = num * wid
        End If

        ' The rectangle gets the scaled sizes, so one outline covers all num units, and the
        ' dividers drawn later split it into equal parts.
        RectangleObject = New RectangleGraphic(x, y, len, wid)

        ' Fill is switched on so that the translucent FillColor set just below is painted inside
        ' the outline.
        RectangleObject.Fill = True
        ' Only the alpha changes. 156 of 255 makes the fill about 61% opaque, so whatever lies
        ' under the unit shows through.
        clr = Color.FromArgb(156, clr.R, clr.G, clr.B)
        ' Color is a structure and clr is passed ByVal, so the new alpha changes only the local
        ' copy, never the caller's colour.
        RectangleObject.FillColor = clr
        RectangleObject.LineColor = Color.Blue
        ' Every blue and red line here uses a fifth of the global line_width. A line_width of 5
        ' gives 1.
        RectangleObject.LineWidth = line_width / 5

        ' The rectangle is the unit's main record and the only part typed "supcool". Every other
        ' part is typed "GRID" and is tied back to this entry by Count = count and, for per-unit
        ' parts, by num = i.
        gObject = RectangleObject
        ' gObject is declared outside this method. The method reuses it for the rectangle, each
        ' divider and the guide lines, reassigning it before each part is tagged, stored and
        ' added.
        gObject.Type = "supcool"
        gObject.Name = name
        gObject.Count = count
        ' The rectangle is the first part added for this entry; dividers, indicators, guide lines,
        ' arrow, stack mark and the F and C markers follow in that order.
        DesignSurface1.drawingObjects.Add(gObject)
        ' Invalidate only marks the surface for repainting. Windows Forms merges repeated calls,
        ' so the parts appear together on the next paint.
        DesignSurface1.Invalidate()
        ' The stored reference is the same rectangle that the final statement of the method makes
        ' the surface's selected object.
        SupCoolobject(count).SupCoolGraphicobject = gObject

        ' The first divider sits one unit in from the origin. For x 10, len 2 and num 3, the
        ' dividers fall at 12 and 14.
        If align = 0 Then
            ' The step uses oldLen or oldWid, the single-unit size, because len or wid now holds
            ' the full footprint, and stepping by that would jump past the rectangle's far edge.
            x = x + oldLen
        Else
            y = y + oldWid
        End If

        ' i is declared once for the whole method, so after each For loop it keeps its exit value,
        ' and the guide lines further down read that value.
        Dim i As Integer

        ' num units need num - 1 dividers, so num = 1 draws none. Each divider spans the unscaled
        ' side (wid for align 0, len otherwise), which is the full cross dimension of the
        ' footprint.
        For i = 0 To num - 2
            ' Declaring linecomponent inside the loop body gives each divider its own local
            ' reference for that pass.
            Dim linecomponent As LineGraphic
            If align = 0 Then
                ' For align 0 the divider is vertical: it keeps x and runs from y to y + wid, with
                ' wid unscaled. With x 12, y 0 and wid 5, the first divider goes from (12, 0) to
                ' (12, 5).
                linecomponent = New LineGraphic(x, y, x, y + wid, line_width / 5, Color.Blue)
            Else
                ' For other aligns the divider is horizontal: it keeps y and runs from x to x +
                ' len, with len unscaled here. With origin (0, 0), wid 2 and len 5, the first
                ' divider goes from (0, 2) to (5, 2).
                linecomponent = New LineGraphic(x, y, x + len, y, line_width / 5, Color.Blue)
            End If

            ' These repeat the colour and width passed to the constructor, so the divider matches
            ' the blue outline of the rectangle.
            linecomponent.LineColor = Color.Blue
            linecomponent.LineWidth = line_width / 5
            gObject = linecomponent
            gObject.Type = "GRID"
            gObject.Name = "supcoolline"
            gObject.Count = count
            ' num = i is the divider's index, the same index as its slot in
            ' SupCoolobject(count).lineobject, so each drawn divider can be matched to its slot.
            gObject.num = i
            DesignSurface1.drawingObjects.Add(gObject)
            DesignSurface1.Invalidate()
            If align = 0 Then
                x = x + oldLen
            Else
                y = y + oldWid
            End If
            ' The divider is stored after x or y has moved on, but it was already built from the
            ' earlier position.
            SupCoolobject(count).lineobject(i) = gObject
        Next

        ' Back to the origin. From here on x equals oldx and y equals oldy, so the guide line
        ' endpoints below can mix the two.
        x = CenterX
        y = CenterY
        'Flow Fans
        For i = 0 To num - 1

            ' Per unit, make 0 draws fan discs, make 1 draws one coil disc and make 2 draws none.
            ' Only models 0 and 1 draw; other model values leave the fan and coil slots as they
            ' were. With inds True, status, fan and coil are read at index i and need at least num
            ' entries. With inds False only index 0 is read, and the first unit's values apply to
            ' all units.
            If make = SupCoolList.XDV Then
                If model = 0 Or model = 1 Then
                    If inds = True Then
                        If status(i) = True Then
                            ' fan(i) = 0 draws one orange disc and fan(i) = 1 draws two side by
                            ' side. Each drawing branch moves the cursor one unit along, so the
                            ' disc for unit i lands inside unit i.
                            If fan(i) = 0 Then

                                If align = 0 Then

                                    ' flowdir 0 puts the discs near the y + wid edge; any other
                                    ' value puts them near the y edge. Example for a 2 by 5 unit
                                    ' at (0, 0): the diameter is 2 / 4 = 0.5 and the left side is
                                    ' at 2 / 9 ≈ 0.22. The top is at 5 - 2 / 2.5 = 4.2 for flowdir
                                    ' 0, otherwise at 2 / 8 = 0.25.
                                    If (flowdir = 0) Then
                                        ' For flowdir 0 the top edge is measured up from the far
                                        ' side y + wid, so the disc stays near that side however
                                        ' tall the unit is, while the disc's size depends only on
                                        ' the unit width tmpX4.
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 9, tmpY3 + tmpY4 - tmpX4 / 2.5, tmpX4 / 4, tmpX4 / 4)

                                        ' The cursor moves after the ellipse is built, so this
                                        ' disc uses unit i's left edge and the next unit's disc
                                        ' starts one unit width further along.
                                        tmpX3 = tmpX3 + tmpX4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        ' Each disc is tagged GRID with the name status_fan1, this
                                        ' entry's count and the unit index i, the same keys
                                        ' carried by the other per-unit parts.
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        ' The single-disc layout stores Nothing in fan2object(i),
                                        ' so a second-disc reference left in that slot by an
                                        ' earlier call with this count does not remain.
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        SupCoolobject(count).fan2object(i) = Nothing

                                    Else
                                        ' With flowdir other than 0 the disc is measured down from
                                        ' the near edge y. For a 2 by 5 unit at (0, 0) its top is
                                        ' 2 / 8 = 0.25 and it spans 0.25 to 0.75 vertically.
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 9, tmpY3 + tmpX4 / 8, tmpX4 / 4, tmpX4 / 4)

                                        tmpX3 = tmpX3 + tmpX4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        SupCoolobject(count).fan2object(i) = Nothing
                                    End If

                                Else
                                    ' This is the same layout turned for units stacked along y,
                                    ' with sizes taken from the unit height tmpY4. flowdir 0 puts
                                    ' the disc near the x + len edge, any other value near the x
                                    ' edge.
                                    If (flowdir = 0) Then
                                        ' For a unit with len 5 and wid 2 at (0, 0), the diameter
                                        ' is 2 / 4 = 0.5, the left edge is 5 - 2 / 2.5 = 4.2 and
                                        ' the top is 2 / 9 ≈ 0.22, so the disc sits near the x +
                                        ' len side.
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 - tmpY4 / 2.5, tmpY3 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)

                                        ' Here the cursor steps in y by the unit height, because
                                        ' the units are stacked along y.
                                        tmpY3 = tmpY3 + tmpY4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        SupCoolobject(count).fan2object(i) = Nothing
                                    Else
                                        ' The flowdir other than 0 disc starts tmpY4 / 8 in from
                                        ' x; for a 2-high unit that is 0.25, mirroring the align 0
                                        ' layout turned on its side.
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpY4 / 8, tmpY3 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)

                                        tmpY3 = tmpY3 + tmpY4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        SupCoolobject(count).fan2object(i) = Nothing
                                    End If

                                End If
                            End If

                            ' This is a separate If, not an ElseIf; since fan(i) cannot be 0 and 1
                            ' at once, at most one of the two blocks draws. A fan(i) of any other
                            ' value matches neither, so no disc is drawn, the cursor does not move
                            ' and both fan slots keep their earlier contents.
                            If fan(i) = 1 Then

                                If align = 0 Then

                                    If (flowdir = 0) Then
                                        ' The first disc of the pair uses the same position as the
                                        ' single-disc layout, so switching fan(i) from 0 to 1 only
                                        ' adds the second disc beside it.
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 9, tmpY3 + tmpY4 - tmpX4 / 2.5, tmpX4 / 4, tmpX4 / 4)
                                        ' The second disc is offset by half a unit. For a 2-wide
                                        ' unit the discs start at about 0.22 and 1.22, each 0.5
                                        ' across, so both fit inside the unit.
                                        Dim LineComponent2 As New EllipseGraphic(tmpX3 + tmpX4 / 2 + tmpX4 / 9, tmpY3 + tmpY4 - tmpX4 / 2.5, tmpX4 / 4, tmpX4 / 4)
                                        ' The cursor moves once for both discs, because the pair
                                        ' shares one unit.
                                        tmpX3 = tmpX3 + tmpX4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent2.LineColor = Color.Orange

                                        LineComponent2.Fill = True
                                        LineComponent2.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        LineComponent2.Type = "GRID"
                                        LineComponent2.Name = "status_fan2"
                                        LineComponent2.Count = count
                                        LineComponent2.num = i
                                        ' Each disc is added and stored separately: fan1object(i)
                                        ' holds the first and fan2object(i) the second, matching
                                        ' their status_fan1 and status_fan2 names.
                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        DesignSurface1.drawingObjects.Add(LineComponent2)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan2object(i) = LineComponent2
                                    Else
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 9, tmpY3 + tmpX4 / 8, tmpX4 / 4, tmpX4 / 4)
                                        ' With flowdir other than 0 both discs sit tmpX4 / 8 below
                                        ' y; for a 2-wide unit at (0, 0) they are at about (0.22,
                                        ' 0.25) and (1.22, 0.25).
                                        Dim LineComponent2 As New EllipseGraphic(tmpX3 + tmpX4 / 2 + tmpX4 / 9, tmpY3 + tmpX4 / 8, tmpX4 / 4, tmpX4 / 4)
                                        tmpX3 = tmpX3 + tmpX4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent2.LineColor = Color.Orange

                                        LineComponent2.Fill = True
                                        LineComponent2.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        LineComponent2.Type = "GRID"
                                        LineComponent2.Name = "status_fan2"
                                        LineComponent2.Count = count
                                        LineComponent2.num = i
                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        DesignSurface1.drawingObjects.Add(LineComponent2)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan2object(i) = LineComponent2
                                    End If

                                Else
                                    If (flowdir = 0) Then
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 - tmpY4 / 2.5, tmpY3 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)
                                        ' Stacked along y, the second disc moves down by half the
                                        ' unit height instead of across. For len 5 and wid 2 at
                                        ' (0, 0), both discs have their left edge at 4.2, with
                                        ' tops at about 0.22 and 1.22.
                                        Dim LineComponent2 As New EllipseGraphic(tmpX3 + tmpX4 - tmpY4 / 2.5, tmpY3 + tmpY4 / 2 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)
                                        tmpY3 = tmpY3 + tmpY4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange

                                        LineComponent2.LineColor = Color.Orange

                                        LineComponent2.Fill = True
                                        LineComponent2.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        LineComponent2.Type = "GRID"
                                        LineComponent2.Name = "status_fan2"
                                        LineComponent2.Count = count
                                        LineComponent2.num = i
                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        DesignSurface1.drawingObjects.Add(LineComponent2)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan2object(i) = LineComponent2
                                    Else
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpY4 / 8, tmpY3 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)
                                        ' Here both discs sit tmpY4 / 8 in from x, 0.25 for a
                                        ' 2-high unit, with the same vertical spacing as the
                                        ' flowdir 0 pair.
                                        Dim LineComponent2 As New EllipseGraphic(tmpX3 + tmpY4 / 8, tmpY3 + tmpY4 / 2 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)
                                        tmpY3 = tmpY3 + tmpY4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange

                                        LineComponent2.LineColor = Color.Orange

                                        LineComponent2.Fill = True
                                        LineComponent2.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        LineComponent2.Type = "GRID"
                                        LineComponent2.Name = "status_fan2"
                                        LineComponent2.Count = count
                                        LineComponent2.num = i
                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        DesignSurface1.drawingObjects.Add(LineComponent2)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan2object(i) = LineComponent2
                                    End If
                                End If

                            End If
                        Else
                            ' Failed unit: no disc is drawn, but the cursor still moves one unit
                            ' so the discs of later units keep their places.
                            If align = 0 Then
                                tmpX3 = tmpX3 + tmpX4
                            Else
                                tmpY3 = tmpY3 + tmpY4
                            End If
                            ' Clearing both fan slots for an out-of-service unit means neither
                            ' slot points at a disc for this unit.
                            SupCoolobject(count).fan1object(i) = Nothing
                            SupCoolobject(count).fan2object(i) = Nothing

                        End If

                    Else

                        ' Only status(0) and fan(0) are read in this branch, and the later marker
                        ' loops also read only index 0 when inds is False, so status, fan and coil
                        ' may hold a single element in that case.
                        If status(0) = True Then

                            If fan(0) = 0 Then

                                If align = 0 Then

                                    If (flowdir = 0) Then
                                        ' The layout matches the per-unit flowdir 0 disc; only the
                                        ' source of the status and fan values differs, and the
                                        ' cursor still steps per unit so the disc repeats across
                                        ' the footprint.
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 9, tmpY3 + tmpY4 - tmpX4 / 2.5, tmpX4 / 4, tmpX4 / 4)

                                        tmpX3 = tmpX3 + tmpX4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        ' Slots are still filled per unit at index i, so one
                                        ' shared setting produces num separate disc objects, one
                                        ' per unit.
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        SupCoolobject(count).fan2object(i) = Nothing
                                    Else
                                        ' For flowdir other than 0 the shared-status single disc
                                        ' uses the per-unit offsets as well, tmpX4 / 9 across and
                                        ' tmpX4 / 8 down.
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 9, tmpY3 + tmpX4 / 8, tmpX4 / 4, tmpX4 / 4)

                                        tmpX3 = tmpX3 + tmpX4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        SupCoolobject(count).fan2object(i) = Nothing
                                    End If

                                Else
                                    If (flowdir = 0) Then
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 - tmpY4 / 2.5, tmpY3 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)

                                        tmpY3 = tmpY3 + tmpY4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        SupCoolobject(count).fan2object(i) = Nothing
                                    Else
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpY4 / 8, tmpY3 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)

                                        tmpY3 = tmpY3 + tmpY4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        SupCoolobject(count).fan2object(i) = Nothing
                                    End If

                                End If
                            End If

                            ' As in the per-unit branch, a fan(0) value other than 0 or 1 draws
                            ' nothing and leaves the cursor where it is.
                            If fan(0) = 1 Then

                                If align = 0 Then

                                    If (flowdir = 0) Then
                                        ' In the shared-status layout the discs are offset by len
                                        ' / 8, not the len / 9 used per unit. For a 2-wide unit
                                        ' they start at 0.25 and 1.25.
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 8, tmpY3 + tmpY4 - tmpX4 / 2.5, tmpX4 / 4, tmpX4 / 4)
                                        ' The second disc starts half a unit after the first, so
                                        ' the gap between the pair is tmpX4 / 2 - tmpX4 / 4 =
                                        ' tmpX4 / 4; for a 2-wide unit the first disc ends at 0.75
                                        ' and the second starts at 1.25, a gap of 0.5.
                                        Dim LineComponent2 As New EllipseGraphic(tmpX3 + tmpX4 / 2 + tmpX4 / 8, tmpY3 + tmpY4 - tmpX4 / 2.5, tmpX4 / 4, tmpX4 / 4)
                                        tmpX3 = tmpX3 + tmpX4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent2.LineColor = Color.Orange

                                        LineComponent2.Fill = True
                                        LineComponent2.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        LineComponent2.Type = "GRID"
                                        LineComponent2.Name = "status_fan2"
                                        LineComponent2.Count = count
                                        LineComponent2.num = i
                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        DesignSurface1.drawingObjects.Add(LineComponent2)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan2object(i) = LineComponent2
                                    Else
                                        ' With flowdir other than 0 both discs sit tmpX4 / 8 below
                                        ' y and tmpX4 / 8 in from the start of each half; for a
                                        ' 2-wide unit at (0, 0) they are at (0.25, 0.25) and
                                        ' (1.25, 0.25).
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 8, tmpY3 + tmpX4 / 8, tmpX4 / 4, tmpX4 / 4)
                                        Dim LineComponent2 As New EllipseGraphic(tmpX3 + tmpX4 / 2 + tmpX4 / 8, tmpY3 + tmpX4 / 8, tmpX4 / 4, tmpX4 / 4)
                                        tmpX3 = tmpX3 + tmpX4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange
                                        LineComponent2.LineColor = Color.Orange

                                        LineComponent2.Fill = True
                                        LineComponent2.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        LineComponent2.Type = "GRID"
                                        LineComponent2.Name = "status_fan2"
                                        LineComponent2.Count = count
                                        LineComponent2.num = i
                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        DesignSurface1.drawingObjects.Add(LineComponent2)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan2object(i) = LineComponent2
                                    End If

                                Else
                                    If (flowdir = 0) Then
                                        ' The y-stacked shared-status pair keeps the tmpY4 / 9
                                        ' offset used per unit; only the align 0 shared-status
                                        ' pairs switch to the / 8 offset.
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 - tmpY4 / 2.5, tmpY3 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)
                                        Dim LineComponent2 As New EllipseGraphic(tmpX3 + tmpX4 - tmpY4 / 2.5, tmpY3 + tmpY4 / 2 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)
                                        tmpY3 = tmpY3 + tmpY4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange

                                        LineComponent2.LineColor = Color.Orange

                                        LineComponent2.Fill = True
                                        LineComponent2.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        LineComponent2.Type = "GRID"
                                        LineComponent2.Name = "status_fan2"
                                        LineComponent2.Count = count
                                        LineComponent2.num = i
                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        DesignSurface1.drawingObjects.Add(LineComponent2)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan2object(i) = LineComponent2
                                    Else
                                        Dim LineComponent As New EllipseGraphic(tmpX3 + tmpY4 / 8, tmpY3 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)
                                        Dim LineComponent2 As New EllipseGraphic(tmpX3 + tmpY4 / 8, tmpY3 + tmpY4 / 2 + tmpY4 / 9, tmpY4 / 4, tmpY4 / 4)
                                        tmpY3 = tmpY3 + tmpY4

                                        LineComponent.LineColor = Color.Orange

                                        LineComponent.Fill = True
                                        LineComponent.FillColor = Color.Orange

                                        LineComponent2.LineColor = Color.Orange

                                        LineComponent2.Fill = True
                                        LineComponent2.FillColor = Color.Orange
                                        LineComponent.Type = "GRID"
                                        LineComponent.Name = "status_fan1"
                                        LineComponent.Count = count
                                        LineComponent.num = i

                                        LineComponent2.Type = "GRID"
                                        LineComponent2.Name = "status_fan2"
                                        LineComponent2.Count = count
                                        LineComponent2.num = i
                                        DesignSurface1.drawingObjects.Add(LineComponent)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan1object(i) = LineComponent
                                        DesignSurface1.drawingObjects.Add(LineComponent2)
                                        DesignSurface1.Invalidate()
                                        SupCoolobject(count).fan2object(i) = LineComponent2
                                    End If
                                End If

                            End If
                        Else
                            ' Nothing is drawn here, so the cursor stays put. No later unit draws
                            ' either, because status(0) is the same for every iteration.
                            SupCoolobject(count).fan1object(i) = Nothing
                            SupCoolobject(count).fan2object(i) = Nothing

                        End If
                    End If
                    ' make 0 has no coil disc, so that slot is cleared for every model 0 or 1
                    ' unit.
                    SupCoolobject(count).fan3object(i) = Nothing
                End If
            End If

            'cooling

            If make = SupCoolList.XDO Then
                ' This block draws at most one centred disc per unit and stores it in
                ' fan3object(i), the slot the SupCoolList.XDV block clears.
                If model = 0 Or model = 1 Then
                    If inds = True Then
                        If status(i) = True Then
                            If align = 0 Then
                                ' The coil disc is centred in the unit: the offset is half the
                                ' unit minus half the diameter. For a 2 by 5 unit the diameter is
                                ' 0.5, the top-left corner is (0.75, 2.25) and the centre is (1,
                                ' 2.5).
                                Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 2 - tmpX4 / 8, tmpY3 + tmpY4 / 2 - tmpX4 / 8, tmpX4 / 4, tmpX4 / 4)

                                ' Like the fan discs, the coil disc steps tmpX3 by one unit width
                                ' once it has been built from the current position.
                                tmpX3 = tmpX3 + tmpX4

                                LineComponent.LineColor = Color.Orange

                                LineComponent.Fill = True
                                LineComponent.FillColor = Color.Orange
                                LineComponent.Type = "GRID"
                                LineComponent.Name = "status_fan3"
                                LineComponent.Count = count
                                LineComponent.num = i

                                DesignSurface1.drawingObjects.Add(LineComponent)
                                DesignSurface1.Invalidate()
                                SupCoolobject(count).fan3object(i) = LineComponent
                            Else
                                ' For units stacked along y the diameter comes from the unit
                                ' height tmpY4, and the same offset rule keeps the disc centred.
                                Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 2 - tmpY4 / 8, tmpY3 + tmpY4 / 2 - tmpY4 / 8, tmpY4 / 4, tmpY4 / 4)

                                tmpY3 = tmpY3 + tmpY4

                                LineComponent.LineColor = Color.Orange

                                LineComponent.Fill = True
                                LineComponent.FillColor = Color.Orange
                                LineComponent.Type = "GRID"
                                LineComponent.Name = "status_fan3"
                                LineComponent.Count = count
                                LineComponent.num = i

                                DesignSurface1.drawingObjects.Add(LineComponent)
                                DesignSurface1.Invalidate()
                                SupCoolobject(count).fan3object(i) = LineComponent
                            End If
                        Else
                            If align = 0 Then
                                tmpX3 = tmpX3 + tmpX4
                            Else
                                tmpY3 = tmpY3 + tmpY4
                            End If
                            SupCoolobject(count).fan3object(i) = Nothing

                        End If
                    Else

                        If status(0) = True Then
                            If align = 0 Then
                                ' The shared-status coil disc uses the same centring formula as
                                ' the per-unit one, so a 2 by 5 unit again gets its disc centred
                                ' at (1, 2.5) relative to the unit's corner.
                                Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 2 - tmpX4 / 8, tmpY3 + tmpY4 / 2 - tmpX4 / 8, tmpX4 / 4, tmpX4 / 4)

                                tmpX3 = tmpX3 + tmpX4

                                LineComponent.LineColor = Color.Orange

                                LineComponent.Fill = True
                                LineComponent.FillColor = Color.Orange
                                LineComponent.Type = "GRID"
                                LineComponent.Name = "status_fan3"
                                LineComponent.Count = count
                                LineComponent.num = i

                                DesignSurface1.drawingObjects.Add(LineComponent)
                                DesignSurface1.Invalidate()
                                SupCoolobject(count).fan3object(i) = LineComponent
                            Else
                                Dim LineComponent As New EllipseGraphic(tmpX3 + tmpX4 / 2 - tmpY4 / 8, tmpY3 + tmpY4 / 2 - tmpY4 / 8, tmpY4 / 4, tmpY4 / 4)

                                tmpY3 = tmpY3 + tmpY4

                                LineComponent.LineColor = Color.Orange

                                LineComponent.Fill = True
                                LineComponent.FillColor = Color.Orange
                                LineComponent.Type = "GRID"
                                LineComponent.Name = "status_fan3"
                                LineComponent.Count = count
                                LineComponent.num = i

                                DesignSurface1.drawingObjects.Add(LineComponent)
                                DesignSurface1.Invalidate()
                                SupCoolobject(count).fan3object(i) = LineComponent
                            End If
                        Else
                            SupCoolobject(count).fan3object(i) = Nothing

                        End If
                    End If
                    ' make 1 has no fan discs, so both fan slots are cleared.
                    SupCoolobject(count).fan1object(i) = Nothing
                    SupCoolobject(count).fan2object(i) = Nothing
                End If

            End If

            ' make 2 draws no indicators, so all three slots are cleared for every unit, whatever
            ' the model.
            If make = 2 Then
                ' make is compared with the literal 2 here rather than with a SupCoolList member,
                ' so this block runs for that numeric value whatever the SupCoolList members hold.
                SupCoolobject(count).fan1object(i) = Nothing
                SupCoolobject(count).fan2object(i) = Nothing
                SupCoolobject(count).fan3object(i) = Nothing

            End If

        Next

        ' The make 0 guide line runs the length of the footprint along the stacking axis. It sits
        ' 2.25 times convertGraphLength from the origin edge for flowdir 0, otherwise 1 times.
        If make = SupCoolList.XDV Then
            ' This block runs once, after all units are done, and draws parts that belong to the
            ' whole footprint: one guide line, the arrow and, when stacked is True, a stack mark.
            If model = 0 Or model = 1 Then
                Dim linecomponent1 As LineGraphic
                If align = 0 Then
                    If (flowdir = 0) Then
                        ' len is the scaled footprint here, so the line spans the full width. If
                        ' convertGraphLength were 1, with origin (10, 0) and a 6-wide footprint,
                        ' the line would run from (10, 2.25) to (16, 2.25).
                        linecomponent1 = New LineGraphic(oldx, oldy + 2.25 * convertGraphLength, oldx + len, y + 2.25 * convertGraphLength, line_width / 5, Color.Blue)
                    Else
                        linecomponent1 = New LineGraphic(oldx, oldy + 1 * convertGraphLength, oldx + len, y + 1 * convertGraphLength, line_width / 5, Color.Blue)
                    End If
                Else
                    If (flowdir = 0) Then
                        ' For other aligns the line is vertical and wid is the scaled footprint
                        ' height, so it spans all stacked units from oldy to oldy + wid.
                        linecomponent1 = New LineGraphic(oldx + 2.25 * convertGraphLength, oldy, x + 2.25 * convertGraphLength, y + wid, line_width / 5, Color.Blue)
                    Else
                        linecomponent1 = New LineGraphic(oldx + 1 * convertGraphLength, oldy, x + 1 * convertGraphLength, y + wid, line_width / 5, Color.Blue)
                    End If
                End If

                linecomponent1.LineColor = Color.Blue
                linecomponent1.LineWidth = line_width / 5

                ' 2 * 180 is 360, a full turn, so the line keeps the orientation it was drawn
                ' with.
                linecomponent1.Rotation = 2 * 180
                gObject = linecomponent1
                gObject.Type = "GRID"
                gObject.Name = "supcoolline2"
                gObject.Count = count
                ' After the unit loops end, i holds num, because a VB For counter stops one past
                ' its limit. So this guide line is tagged with num rather than with a unit index.
                ' For num = 3 the tag is 3.
                gObject.num = i
                ' lnobject holds the single guide line for this count; the SupCoolList.XDO and
                ' make 2 blocks store Nothing there because they draw no such line.
                SupCoolobject(count).lnobject = gObject
                DesignSurface1.drawingObjects.Add(gObject)
                DesignSurface1.Invalidate()

                ' The arrow's length argument is the cross side of one unit: oldWid for align 0,
                ' where wid is not scaled, and len for the other aligns, where len is not scaled.
                ' For each align, the two flowdir values anchor the arrow at opposite edges, and
                ' their rotations differ by 180.
                If align = 0 Then
                    If (flowdir = 0) Then
                        ' len is the scaled footprint, so Xax lands at the footprint's horizontal
                        ' middle. With origin (10, 0), len 2 and num 3, Xax = 10 + 6 / 2 = 13 and
                        ' Yax stays 0.
                        Xax = Xax + len / 2
                        Yax = Yax
                        ' addArrow1 returns the arrow object, and its Rotation is assigned after
                        ' the call returns, so the value written next is the one the arrow keeps.
                        arrowobj = addArrow1(Xax, Yax, oldWid, Color.Red, -1)
                        arrowobj.Rotation = 0 + 90
                    Else
                        Xax = Xax + len / 2
                        ' The opposite-flow arrow is anchored 4 units in from the far edge and
                        ' rotated -90, the reverse of the +90 used for flowdir 0.
                        Yax = Yax + oldWid - 4
                        ' With origin y 0 and wid 5 this gives Yax = 0 + 5 - 4 = 1, with Xax at
                        ' the footprint's middle as for flowdir 0.
                        arrowobj = addArrow1(Xax, Yax, oldWid, Color.Red, -1)
                        arrowobj.Rotation = 0 - 90
                    End If
                Else
                    If (flowdir = 0) Then
                        ' This branch sets no Rotation, so the arrow keeps whatever rotation
                        ' addArrow1 gave it.
                        Xax = Xax
                        ' The anchor sits 0.04 * len above mid-height. For len 2 that is 0.08.
                        Yax = Yax + wid / 2 - 0.04 * len
                        arrowobj = addArrow1(Xax, Yax, len, Color.Red, -1)

                    Else
                        Xax = Xax + len
                        ' Example: origin (0, 0), len 5, wid 2, num 3. wid is now 6, so Xax = 5
                        ' and Yax = 3, the middle of the far x edge, and the arrow is then turned
                        ' 180.
                        Yax = Yax + wid / 2
                        arrowobj = addArrow1(Xax, Yax, len, Color.Red, -1)
                        arrowobj.Rotation = 180
                    End If
                End If

                ' arrowobject is stored before Type, Name and Count are assigned; those are
                ' written through arrowobj afterwards.
                SupCoolobject(count).arrowobject = arrowobj
                arrowobj.Type = "GRID"
                arrowobj.Name = "supcooldir"
                arrowobj.Count = count

                DesignSurface1.drawingObjects.Add(arrowobj)
                DesignSurface1.Invalidate()
                ' The stack mark's font size is a quarter of the smaller footprint side, in
                ' pixels. A 6 by 5 footprint gives 1.25. Both align branches anchor the letter at
                ' the same point, the footprint's midpoint.
                If stacked = True Then
                    ' stackobject starts as an empty TextGraphic and is replaced by a new one in
                    ' either align branch below.
                    Dim stackobject As New TextGraphic
                    Dim stackf As Font
                    ' len < wid picks the smaller side; when the two are equal the Else branch
                    ' uses wid, which is the same value.
                    If len < wid Then
                        ' The Font constructor throws an ArgumentException when the size is 0 or
                        ' less, so a footprint side of 0 would end the method here.
                        stackf = New Font(FontFamily.GenericMonospace, CSng(len / 4), FontStyle.Bold, GraphicsUnit.Pixel)
                    Else
                        stackf = New Font(FontFamily.GenericMonospace, CSng(wid / 4), FontStyle.Bold, GraphicsUnit.Pixel)
                    End If
                    If align = 0 Then
                        stackobject = New TextGraphic(oldx + 0.5 * len, oldy + 0.5 * wid, "S", stackf, Color.Red)
                    Else
                        stackobject = New TextGraphic(oldx + 0.5 * len, oldy + 0.5 * wid, "S", stackf, Color.Red)
                    End If
                    Dim tobjx As GraphicObject = stackobject
                    tobjx.Type = "GRID"
                    tobjx.Name = "stacked_supcool"
                    tobjx.Count = count

                    DesignSurface1.drawingObjects.Add(tobjx)
                    DesignSurface1.Invalidate()
                    ' The stack mark lives in XDV. make 1 and make 2 clear this slot, because
                    ' neither draws a stack mark.
                    SupCoolobject(count).XDV.stackobject = tobjx
                Else
                    SupCoolobject(count).XDV.stackobject = Nothing

                End If

            End If
        End If

        ' make 1 draws four fixed guide lines at 1.25, 2, 4 and 4.75 times convertGraphLength from
        ' the origin edge, each spanning the whole footprint. This make has no arrow or single
        ' guide line, so those slots are cleared at the end.
        If make = SupCoolList.XDO Then
            If model = 0 Or model = 1 Then
                ' The stack slot is cleared before the guide lines are built, because this make
                ' never draws a stack mark.
                SupCoolobject(count).XDV.stackobject = Nothing
                ' ReDim (3) gives four slots, 0 to 3, one for each guide line.
                ReDim SupCoolobject(count).XDO.lineobject(3)
                ' The local array has four elements, 0 to 3, and both align branches fill all
                ' four, so none is Nothing when the properties below are set.
                Dim linecomponent(3) As LineGraphic
                If align = 0 Then
                    linecomponent(0) = New LineGraphic(oldx, oldy + 1.25 * convertGraphLength, oldx + len, oldy + 1.25 * convertGraphLength, line_width / 5, Color.Blue)
                    linecomponent(1) = New LineGraphic(oldx, oldy + 2 * convertGraphLength, oldx + len, oldy + 2 * convertGraphLength, line_width / 5, Color.Blue)
                    linecomponent(2) = New LineGraphic(oldx, oldy + 4 * convertGraphLength, oldx + len, oldy + 4 * convertGraphLength, line_width / 5, Color.Blue)
                    linecomponent(3) = New LineGraphic(oldx, oldy + 4.75 * convertGraphLength, oldx + len, oldy + 4.75 * convertGraphLength, line_width / 5, Color.Blue)
                Else
                    ' For other aligns the lines are vertical, at the same four multiples of
                    ' convertGraphLength measured along x, each spanning the scaled height wid.
                    linecomponent(0) = New LineGraphic(oldx + 1.25 * convertGraphLength, oldy, oldx + 1.25 * convertGraphLength, oldy + wid, line_width / 5, Color.Blue)
                    linecomponent(1) = New LineGraphic(oldx + 2 * convertGraphLength, oldy, oldx + 2 * convertGraphLength, oldy + wid, line_width / 5, Color.Blue)
                    linecomponent(2) = New LineGraphic(oldx + 4 * convertGraphLength, oldy, oldx + 4 * convertGraphLength, oldy + wid, line_width / 5, Color.Blue)
                    linecomponent(3) = New LineGraphic(oldx + 4.75 * convertGraphLength, oldy, oldx + 4.75 * convertGraphLength, oldy + wid, line_width / 5, Color.Blue)
                End If

                ' Each line gets the same blue colour, width and full-turn Rotation as the
                ' SupCoolList.XDV guide line.
                linecomponent(0).LineColor = Color.Blue
                linecomponent(0).LineWidth = line_width / 5
                linecomponent(0).Rotation = 2 * 180

                linecomponent(1).LineColor = Color.Blue
                linecomponent(1).LineWidth = line_width / 5
                linecomponent(1).Rotation = 2 * 180
                linecomponent(2).LineColor = Color.Blue
                linecomponent(2).LineWidth = line_width / 5
                linecomponent(2).Rotation = 2 * 180
                linecomponent(3).LineColor = Color.Blue
                linecomponent(3).LineWidth = line_width / 5
                linecomponent(3).Rotation = 2 * 180
                ' gObject is reused four times; each line is tagged, stored in its XDO.lineobject
                ' slot and added to the surface before the next one is assigned, and the names
                ' xdoline0 to xdoline3 match the slot index.
                gObject = linecomponent(0)
                gObject.Type = "GRID"
                gObject.Name = "xdoline0"
                gObject.Count = count
                ' As with the make 0 guide line, i equals num here, so all four lines carry num as
                ' their tag.
                gObject.num = i
                SupCoolobject(count).XDO.lineobject(0) = gObject
                DesignSurface1.drawingObjects.Add(gObject)
                DesignSurface1.Invalidate()
                gObject = linecomponent(1)
                gObject.Type = "GRID"
                gObject.Name = "xdoline1"
                gObject.Count = count
                gObject.num = i
                SupCoolobject(count).XDO.lineobject(1) = gObject
                DesignSurface1.drawingObjects.Add(gObject)
                DesignSurface1.Invalidate()
                gObject = linecomponent(2)
                gObject.Type = "GRID"
                gObject.Name = "xdoline2"
                gObject.Count = count
                gObject.num = i
                SupCoolobject(count).XDO.lineobject(2) = gObject
                DesignSurface1.drawingObjects.Add(gObject)
                DesignSurface1.Invalidate()
                gObject = linecomponent(3)
                gObject.Type = "GRID"
                gObject.Name = "xdoline3"
                gObject.Count = count
                gObject.num = i
                SupCoolobject(count).XDO.lineobject(3) = gObject
                DesignSurface1.drawingObjects.Add(gObject)
                DesignSurface1.Invalidate()
                SupCoolobject(count).arrowobject = Nothing
                SupCoolobject(count).lnobject = Nothing
            End If
        End If

        ' make 2 draws only the arrow, placed exactly as for make 0. There is no stack mark, guide
        ' line or indicator.
        If make = 2 Then
            SupCoolobject(count).XDV.stackobject = Nothing

            If align = 0 Then
                If (flowdir = 0) Then
                    Xax = Xax + len / 2
                    Yax = Yax
                    arrowobj = addArrow1(Xax, Yax, oldWid, Color.Red, -1)
                    arrowobj.Rotation = 0 + 90
                Else
                    Xax = Xax + len / 2
                    Yax = Yax + oldWid - 4
                    arrowobj = addArrow1(Xax, Yax, oldWid, Color.Red, -1)
                    arrowobj.Rotation = 0 - 90
                End If
            Else
                If (flowdir = 0) Then
                    Xax = Xax
                    Yax = Yax + wid / 2 - 0.04 * len
                    arrowobj = addArrow1(Xax, Yax, len, Color.Red, -1)

                Else
                    Xax = Xax + len
                    Yax = Yax + wid / 2
                    arrowobj = addArrow1(Xax, Yax, len, Color.Red, -1)
                    arrowobj.Rotation = 180
                End If
            End If

            ' The arrow reference goes into arrowobject, the same slot the SupCoolList.XDO block
            ' sets to Nothing.
            SupCoolobject(count).arrowobject = arrowobj
            arrowobj.Type = "GRID"
            arrowobj.Name = "supcooldir"

            DesignSurface1.drawingObjects.Add(arrowobj)
            DesignSurface1.Invalidate()
            SupCoolobject(count).lnobject = Nothing

        End If

        ' Failure markers. Each unit whose status is False gets a red "F" and a red diagonal
        ' across its box when its make and model draw them. Other units only have their slots
        ' cleared. statObject and cross_statobject are indexed up to num - 1 without being
        ' resized here.
        For i = 0 To num - 1
            ' This loop uses the tmpX1/tmpY1 cursor, which still sits at the origin, so the F
            ' markers line up with the units however far tmpX3/tmpY3 moved in the indicator loop.
            If inds = True Then
                ' A unit is skipped when it is in service, when make is neither 0 nor 1, or, for
                ' align 0 only, when model is neither 0 nor 1. For other aligns the model is not
                ' tested, so with status(i) False, make 1 and model 5, align 0 skips the unit
                ' while align 1 draws its F.
                If status(i) = True Or (make <> 0 And make <> 1) Or (align = 0 And model <> 0 And model <> 1) Then
                    SupCoolobject(count).statObject(i) = Nothing
                    SupCoolobject(count).cross_statobject(i) = Nothing
                    If align = 0 Then
                        ' The skip still advances the cursor by one unit, so the next unit's
                        ' marker lands in its own box.
                        tmpX1 = tmpX1 + tmpX2
                    Else
                        tmpY1 = tmpY1 + tmpY2
                    End If
                Else
                    ' statusobject starts as an empty TextGraphic and is replaced by whichever
                    ' make branch matches below.
                    Dim statusobject As New TextGraphic
                    Dim linecomponent As LineGraphic

                    If align = 0 Then
                        If make = SupCoolList.XDV Then
                            If model = 0 Or model = 1 Then
                                ' The letter's size is half the unit's cross side for make 0 and a
                                ' third for make 1. With wid 5 that is 2.5 or about 1.67 pixels.
                                Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpY2 / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                                ' For a 2 by 5 unit at (10, 0) the letter is anchored at (10 +
                                ' 0.2, 0 + 1) = (10.2, 1) with size 5 / 2 = 2.5.
                                statusobject = New TextGraphic(tmpX1 + 0.1 * tmpX2, tmpY1 + 0.2 * tmpY2, "F", f, Color.Red)
                                ' The cross runs corner to corner across one unit. For a 2 by 5
                                ' unit at (10, 0) it goes from (10, 0) to (12, 5).
                                linecomponent = New LineGraphic(tmpX1, tmpY1, tmpX1 + tmpX2, tmpY1 + tmpY2, line_width / 5, Color.Red)
                                ' tmpX1 moves only after the letter and the cross have both been
                                ' built from the current position.
                                tmpX1 = tmpX1 + tmpX2
                            End If
                        End If
                        If make = SupCoolList.XDO Then
                            If model = 0 Or model = 1 Then
                                Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpY2 / 3), FontStyle.Bold, GraphicsUnit.Pixel)
                                ' The smaller letter is anchored lower, at 0.3 of the unit height:
                                ' for a 2 by 5 unit at (10, 0) that is (10.2, 1.5), with size
                                ' about 1.67.
                                statusobject = New TextGraphic(tmpX1 + 0.1 * tmpX2, tmpY1 + 0.3 * tmpY2, "F", f, Color.Red)
                                linecomponent = New LineGraphic(tmpX1, tmpY1, tmpX1 + tmpX2, tmpY1 + tmpY2, line_width / 5, Color.Red)
                                tmpX1 = tmpX1 + tmpX2
                            End If
                        End If
                    Else
                        ' For units stacked along y, the letter is sized by the unit width tmpX2
                        ' instead.
                        If make = SupCoolList.XDV Then
                            Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpX2 / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                            ' Example: unit len 5, wid 2 at (0, 0). The letter has size 5 / 2 =
                            ' 2.5 and is anchored at (1.25, 0.2), and the cross runs from (0, 0)
                            ' to (5, 2).
                            statusobject = New TextGraphic(tmpX1 + 0.25 * tmpX2, tmpY1 + 0.1 * tmpY2, "F", f, Color.Red)
                            linecomponent = New LineGraphic(tmpX1, tmpY1, tmpX1 + tmpX2, tmpY1 + tmpY2, line_width / 5, Color.Red)
                            tmpY1 = tmpY1 + tmpY2
                        End If
                        If make = SupCoolList.XDO Then
                            Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpX2 / 3), FontStyle.Bold, GraphicsUnit.Pixel)
                            ' This letter has size tmpX2 / 3 and is anchored 0.35 of the unit
                            ' width in from x, on the unit's top edge with no vertical offset.
                            statusobject = New TextGraphic(tmpX1 + 0.35 * tmpX2, tmpY1, "F", f, Color.Red)
                            linecomponent = New LineGraphic(tmpX1, tmpY1, tmpX1 + tmpX2, tmpY1 + tmpY2, line_width / 5, Color.Red)
                            tmpY1 = tmpY1 + tmpY2
                        End If
                    End If
                    ' Both markers are tagged GRID with Count = count and num = i, so each is tied
                    ' to this entry and to its unit.
                    Dim gobjx0 As GraphicObject
                    gobjx0 = statusobject
                    gobjx0.Type = "GRID"
                    gobjx0.Name = "status_supcool"
                    gobjx0.Count = count
                    gobjx0.num = i

                    DesignSurface1.drawingObjects.Add(gobjx0)
                    DesignSurface1.Invalidate()
                    ' statObject(i) holds the letter and cross_statobject(i) the diagonal; the
                    ' skip branch clears both together, so the pair is always set or cleared as
                    ' one.
                    SupCoolobject(count).statObject(i) = gobjx0
                    ' Colour and width are set again after the constructor, with the same red and
                    ' line_width / 5 passed to it.
                    linecomponent.LineColor = Color.Red
                    linecomponent.LineWidth = line_width / 5
                    Dim gobjx1 As GraphicObject
                    gobjx1 = linecomponent
                    gobjx1.Type = "GRID"
                    gobjx1.Name = "status_cross_supcool"
                    gobjx1.Count = count
                    gobjx1.num = i

                    DesignSurface1.drawingObjects.Add(gobjx1)
                    DesignSurface1.Invalidate()

                    SupCoolobject(count).cross_statobject(i) = gobjx1
                End If

            Else

                ' With inds False, status(0) decides for every unit, so either all units carry F
                ' markers or none do.
                If status(0) = True Or (make <> 0 And make <> 1) Then
                    SupCoolobject(count).statObject(i) = Nothing
                    SupCoolobject(count).cross_statobject(i) = Nothing
                    If align = 0 Then
                        tmpX1 = tmpX1 + tmpX2
                    Else
                        tmpY1 = tmpY1 + tmpY2
                    End If
                Else
                    Dim statusobject As New TextGraphic
                    Dim linecomponent As LineGraphic

                    ' With inds False the drawing branches check only make, not model, so when
                    ' status(0) is False every unit of either make gets its F, whatever the model.
                    If align = 0 Then
                        If make = SupCoolList.XDV Then
                            Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpY2 / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                            statusobject = New TextGraphic(tmpX1 + 0.1 * tmpX2, tmpY1 + 0.2 * tmpY2, "F", f, Color.Red)
                            linecomponent = New LineGraphic(tmpX1, tmpY1, tmpX1 + tmpX2, tmpY1 + tmpY2, line_width / 5, Color.Red)
                            tmpX1 = tmpX1 + tmpX2
                        End If
                        If make = SupCoolList.XDO Then
                            Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpY2 / 3), FontStyle.Bold, GraphicsUnit.Pixel)
                            statusobject = New TextGraphic(tmpX1 + 0.1 * tmpX2, tmpY1 + 0.3 * tmpY2, "F", f, Color.Red)
                            linecomponent = New LineGraphic(tmpX1, tmpY1, tmpX1 + tmpX2, tmpY1 + tmpY2, line_width / 5, Color.Red)
                            tmpX1 = tmpX1 + tmpX2
                        End If
                    Else
                        If make = SupCoolList.XDV Then
                            Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpX2 / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                            statusobject = New TextGraphic(tmpX1 + 0.25 * tmpX2, tmpY1 + 0.1 * tmpY2, "F", f, Color.Red)
                            linecomponent = New LineGraphic(tmpX1, tmpY1, tmpX1 + tmpX2, tmpY1 + tmpY2, line_width / 5, Color.Red)
                            tmpY1 = tmpY1 + tmpY2
                        End If
                        If make = SupCoolList.XDO Then
                            Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpX2 / 3), FontStyle.Bold, GraphicsUnit.Pixel)
                            statusobject = New TextGraphic(tmpX1 + 0.35 * tmpX2, tmpY1, "F", f, Color.Red)
                            linecomponent = New LineGraphic(tmpX1, tmpY1, tmpX1 + tmpX2, tmpY1 + tmpY2, line_width / 5, Color.Red)
                            tmpY1 = tmpY1 + tmpY2
                        End If
                    End If
                    Dim gobjx0 As GraphicObject
                    gobjx0 = statusobject
                    gobjx0.Type = "GRID"
                    gobjx0.Name = "status_supcool"
                    gobjx0.Count = count
                    gobjx0.num = i

                    DesignSurface1.drawingObjects.Add(gobjx0)
                    DesignSurface1.Invalidate()
                    SupCoolobject(count).statObject(i) = gobjx0
                    linecomponent.LineColor = Color.Red
                    linecomponent.LineWidth = line_width / 5
                    Dim gobjx1 As GraphicObject
                    gobjx1 = linecomponent
                    gobjx1.Type = "GRID"
                    gobjx1.Name = "status_cross_supcool"
                    gobjx1.Count = count
                    gobjx1.num = i

                    DesignSurface1.drawingObjects.Add(gobjx1)
                    DesignSurface1.Invalidate()

                    SupCoolobject(count).cross_statobject(i) = gobjx1
                End If

            End If
        Next

        ' Coil-fault markers. A red "C" and a diagonal appear only on a unit that is in service
        ' but whose coil flag is False. A unit out of service gets no C because it already carries
        ' the F marker. The skip branches still advance the cursor, so later markers stay on their
        ' own units.
        For i = 0 To num - 1

            ' This loop uses the third cursor, tmpX5/tmpY5, which still sits at the origin, so the
            ' C markers are placed on their own units regardless of where the other cursors ended.
            If inds = True Then
                If status(i) = True Then
                    ' An in-service unit gets no C when its coil flag is True or when make is
                    ' neither 0 nor 1. Model is not checked here, so any model can get a C marker.
                    If coil(i) = True Or (make <> 0 And make <> 1) Then
                        SupCoolobject(count).coilObject(i) = Nothing
                        SupCoolobject(count).cross_coilobject(i) = Nothing
                        If align = 0 Then
                            tmpX5 = tmpX5 + tmpX6
                        Else
                            tmpY5 = tmpY5 + tmpY6
                        End If
                    Else
                        Dim coilobject1 As New TextGraphic
                        Dim linecomponent As LineGraphic

                        If align = 0 Then
                            If make = SupCoolList.XDV Then
                                ' Example: with inds True, a 2 by 5 unit at (12, 0) that is in
                                ' service with coil(i) False gets a C of size 2.5 anchored at
                                ' (12.2, 1) and a diagonal from (12, 0) to (14, 5).
                                Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpY6 / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                                ' The C uses the same size and anchor as the F for this make and
                                ' align; both never appear on one unit, since the C needs status
                                ' True and the F needs status False.
                                coilobject1 = New TextGraphic(tmpX5 + 0.1 * tmpX6, tmpY5 + 0.2 * tmpY6, "C", f, Color.Red)
                                linecomponent = New LineGraphic(tmpX5, tmpY5, tmpX5 + tmpX6, tmpY5 + tmpY6, line_width / 5, Color.Red)
                                tmpX5 = tmpX5 + tmpX6
                            End If
                            If make = SupCoolList.XDO Then
                                Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpY6 / 3), FontStyle.Bold, GraphicsUnit.Pixel)
                                coilobject1 = New TextGraphic(tmpX5 + 0.1 * tmpX6, tmpY5 + 0.3 * tmpY6, "C", f, Color.Red)
                                linecomponent = New LineGraphic(tmpX5, tmpY5, tmpX5 + tmpX6, tmpY5 + tmpY6, line_width / 5, Color.Red)
                                tmpX5 = tmpX5 + tmpX6
                            End If
                        Else
                            If make = SupCoolList.XDV Then
                                Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpX6 / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                                coilobject1 = New TextGraphic(tmpX5 + 0.25 * tmpX6, tmpY5 + 0.1 * tmpY6, "C", f, Color.Red)
                                linecomponent = New LineGraphic(tmpX5, tmpY5, tmpX5 + tmpX6, tmpY5 + tmpY6, line_width / 5, Color.Red)
                                tmpY5 = tmpY5 + tmpY6
                            End If
                            If make = SupCoolList.XDO Then
                                Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpX6 / 3), FontStyle.Bold, GraphicsUnit.Pixel)
                                coilobject1 = New TextGraphic(tmpX5 + 0.35 * tmpX6, tmpY5, "C", f, Color.Red)
                                linecomponent = New LineGraphic(tmpX5, tmpY5, tmpX5 + tmpX6, tmpY5 + tmpY6, line_width / 5, Color.Red)
                                tmpY5 = tmpY5 + tmpY6
                            End If
                        End If
                        ' The letter goes into coilObject(i) and the diagonal into
                        ' cross_coilobject(i); every skip branch clears both slots together.
                        Dim gobjx0 As GraphicObject
                        gobjx0 = coilobject1
                        gobjx0.Type = "GRID"
                        gobjx0.Name = "coil_supcool"
                        gobjx0.Count = count
                        gobjx0.num = i

                        DesignSurface1.drawingObjects.Add(gobjx0)
                        DesignSurface1.Invalidate()
                        SupCoolobject(count).coilObject(i) = gobjx0
                        linecomponent.LineColor = Color.Red
                        linecomponent.LineWidth = line_width / 5
                        Dim gobjx1 As GraphicObject
                        gobjx1 = linecomponent
                        gobjx1.Type = "GRID"
                        gobjx1.Name = "coil_cross_supcool"
                        gobjx1.Count = count
                        gobjx1.num = i

                        DesignSurface1.drawingObjects.Add(gobjx1)
                        DesignSurface1.Invalidate()

                        SupCoolobject(count).cross_coilobject(i) = gobjx1

                    End If
                Else
                    ' An out-of-service unit clears its C slots and still steps the cursor, so
                    ' unit i + 1 keeps its own marker position.
                    SupCoolobject(count).coilObject(i) = Nothing
                    SupCoolobject(count).cross_coilobject(i) = Nothing
                    If align = 0 Then
                        tmpX5 = tmpX5 + tmpX6
                    Else
                        tmpY5 = tmpY5 + tmpY6
                    End If
                End If
            Else
                ' With inds False, status(0) and coil(0) decide the C marker for every unit at
                ' once.
                If status(0) = True Then
                    ' Here coil(0) decides for every unit, so either all units in service get a C
                    ' marker or none do.
                    If coil(0) = True Or (make <> 0 And make <> 1) Then
                        SupCoolobject(count).coilObject(i) = Nothing
                        SupCoolobject(count).cross_coilobject(i) = Nothing
                        If align = 0 Then
                            tmpX5 = tmpX5 + tmpX6
                        Else
                            tmpY5 = tmpY5 + tmpY6
                        End If
                    Else
                        Dim coilobject1 As New TextGraphic
                        Dim linecomponent As LineGraphic

                        If align = 0 Then
                            If make = SupCoolList.XDV Then
                                Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpY6 / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                                coilobject1 = New TextGraphic(tmpX5 + 0.1 * tmpX6, tmpY5 + 0.2 * tmpY6, "C", f, Color.Red)
                                linecomponent = New LineGraphic(tmpX5, tmpY5, tmpX5 + tmpX6, tmpY5 + tmpY6, line_width / 5, Color.Red)
                                tmpX5 = tmpX5 + tmpX6
                            End If
                            If make = SupCoolList.XDO Then
                                Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpY6 / 3), FontStyle.Bold, GraphicsUnit.Pixel)
                                coilobject1 = New TextGraphic(tmpX5 + 0.1 * tmpX6, tmpY5 + 0.3 * tmpY6, "C", f, Color.Red)
                                linecomponent = New LineGraphic(tmpX5, tmpY5, tmpX5 + tmpX6, tmpY5 + tmpY6, line_width / 5, Color.Red)
                                tmpX5 = tmpX5 + tmpX6
                            End If
                        Else
                            If make = SupCoolList.XDV Then
                                Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpX6 / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                                coilobject1 = New TextGraphic(tmpX5 + 0.25 * tmpX6, tmpY5 + 0.1 * tmpY6, "C", f, Color.Red)
                                linecomponent = New LineGraphic(tmpX5, tmpY5, tmpX5 + tmpX6, tmpY5 + tmpY6, line_width / 5, Color.Red)
                                tmpY5 = tmpY5 + tmpY6
                            End If
                            If make = SupCoolList.XDO Then
                                Dim f As New Font(FontFamily.GenericMonospace, CSng(tmpX6 / 3), FontStyle.Bold, GraphicsUnit.Pixel)
                                coilobject1 = New TextGraphic(tmpX5 + 0.35 * tmpX6, tmpY5, "C", f, Color.Red)
                                linecomponent = New LineGraphic(tmpX5, tmpY5, tmpX5 + tmpX6, tmpY5 + tmpY6, line_width / 5, Color.Red)
                                tmpY5 = tmpY5 + tmpY6
                            End If
                        End If
                        Dim gobjx0 As GraphicObject
                        gobjx0 = coilobject1
                        gobjx0.Type = "GRID"
                        gobjx0.Name = "coil_supcool"
                        gobjx0.Count = count
                        gobjx0.num = i

                        DesignSurface1.drawingObjects.Add(gobjx0)
                        DesignSurface1.Invalidate()
                        SupCoolobject(count).coilObject(i) = gobjx0
                        linecomponent.LineColor = Color.Red
                        linecomponent.LineWidth = line_width / 5
                        Dim gobjx1 As GraphicObject
                        gobjx1 = linecomponent
                        gobjx1.Type = "GRID"
                        gobjx1.Name = "coil_cross_supcool"
                        gobjx1.Count = count
                        gobjx1.num = i

                        DesignSurface1.drawingObjects.Add(gobjx1)
                        DesignSurface1.Invalidate()

                        SupCoolobject(count).cross_coilobject(i) = gobjx1
                    End If

                Else
                    ' With status(0) False every unit counts as out of service, so every C slot is
                    ' cleared while the cursor still steps on each pass.
                    SupCoolobject(count).coilObject(i) = Nothing
                    SupCoolobject(count).cross_coilobject(i) = Nothing
                    If align = 0 Then
                        tmpX5 = tmpX5 + tmpX6
                    Else
                        tmpY5 = tmpY5 + tmpY6
                    End If
                End If
            End If
        Next
        ' The new unit's main rectangle becomes the surface's selected object.
        DesignSurface1.SelectedObject = SupCoolobject(count).SupCoolGraphicobject

    End Sub

End Class
