' Builds the drawing objects for racks, floor tiles and baffles, adds them to
' DesignSurface2.drawingObjects and invalidates the surface after adding them. The same file sets
' the unit captions for the rack, tile, grill and cable range labels, mirrors the inlet and outlet
' offsets of the current CRAC, and enables or disables the CRAC edit controls. Each drawn object
' gets Type, Name, Count and sometimes num values that tie it to the rack, tile or baffle that
' produced it. createRackgraphics adds its arrows to arlRackArrow and its labels to arlRackText,
' so both lists must already exist before it is called.
Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Caption for the grill range; disGrillFlowunit sets it together with minGrillunit.
    ''' </summary>
    Friend WithEvents MaxGrillunit As System.Windows.Forms.Label



    ''' <summary>
    ''' Receives the direction arrow from every createRackgraphics call; nothing here clears it.
    ''' </summary>
    Private arlRackArrow As ArrayList
    ''' <summary>
    ''' Receives a rack label only for rack types 1 and 2, because the other types leave dg as
    ''' Nothing.
    ''' </summary>
    Private arlRackText As ArrayList


    ''' <summary>
    ''' Draws a rack of num equal cells from (x, y), each len by wid; rackalign 0 lines cells along
    ''' x and any other value along y. Duct outlines are drawn only when isDuct is set and racktype
    ''' is 1, then one red arrow shows flowdir and a label may follow.
    ''' rackObject(count).ductGraphicObject must have at least num slots.
    ''' </summary>
    Sub createRackgraphics(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, ByVal num As Integer, _
                     ByVal clr As Color, ByVal name As String, count As Integer, rackalign As Integer, racktype As Integer, flowdir As Integer, ByVal isDuct As Boolean)

        Dim lenbackup, widbackup As Double
        Dim gobject1 As RectangleGraphic
        Dim textObj As TextGraphic
        Dim pg As GraphicObject
        Dim dg As GraphicObject
        Dim row As Integer

        ' Keep the single-cell size, because len or wid is multiplied by num below and the label
        ' fonts and offsets are sized from one cell.
        lenbackup = len
        widbackup = wid

        Dim xinit, yinit As Double
        Dim Artilelen, Artilewid As Double

        ' xinit and yinit step from cell to cell in the duct loop, while x and y stay at the rack
        ' origin for the arrow placement.
        xinit = x
        yinit = y

        Artilelen = len
        Artilewid = wid


        ' Turn the cell size into the whole rack size: with len 10, wid 6 and num 4, rackalign 0
        ' gives 40 by 6 and any other value gives 10 by 24.
        If rackalign = 0 Then
            len = num * len
        Else
            wid = num * wid
        End If

        For row = 0 To num - 1
            ' Every slot is cleared first, so racks without ducts, or of another type, end with
            ' all num slots set to Nothing.
            rackObject(count).ductGraphicObject(row) = Nothing
            If isDuct = True Then


                If racktype = 1 Then
                    Dim rectangle As RectangleGraphic
                    If rackalign = 0 Then
                        If flowdir = 0 Then
                            ' The duct is 60% of the cell in each direction and flowdir picks the
                            ' offset across the row. For a 10 by 6 cell at (0, 0), flowdir 0 gives
                            ' origin (2, 1.8) and size 6 by 3.6, and flowdir 1 moves it up to y
                            ' 0.6.
                            rectangle = New RectangleGraphic(xinit + 0.2 * Artilelen, yinit + 0.3 * Artilewid, 0.6 * Artilelen, 0.6 * Artilewid)
                        Else
                            rectangle = New RectangleGraphic(xinit + 0.2 * Artilelen, yinit + 0.1 * Artilewid, 0.6 * Artilelen, 0.6 * Artilewid)
                        End If

                    Else
                        If flowdir = 0 Then
                            ' For racks along y the offset switches to x: 0.3 of the cell length
                            ' for flowdir 0 and 0.1 otherwise, with y at 0.2 of the width.
                            rectangle = New RectangleGraphic(xinit + 0.3 * Artilelen, yinit + 0.2 * Artilewid, 0.6 * Artilelen, 0.6 * Artilewid)

                        Else
                            rectangle = New RectangleGraphic(xinit + 0.1 * Artilelen, yinit + 0.2 * Artilewid, 0.6 * Artilelen, 0.6 * Artilewid)

                        End If

                    End If

                    ' Drawn as an outline only, with a line a fifth of line_width.
                    rectangle.Fill = False
                    rectangle.FillColor = Color.SkyBlue
                    rectangle.LineColor = Color.Blue
                    rectangle.LineWidth = line_width / 5
                    Dim mygraphicobject2 As GraphicObject = rectangle
                    ' Count is the rack index and num is the cell index. The same object is stored
                    ' in the rack's slot so each cell's duct can be found again.
                    mygraphicobject2.Type = "GRID"
                    mygraphicobject2.Count = count
                    mygraphicobject2.Name = "VED"
                    mygraphicobject2.num = row

                    Me.DesignSurface2.drawingObjects.Add(mygraphicobject2)
                    rackObject(count).ductGraphicObject(row) = mygraphicobject2
                    Me.DesignSurface2.Invalidate()


                    ' Move to the next cell: with a cell length of 10, the second duct starts 10
                    ' further along x.
                    If rackalign = 0 Then
                        xinit = xinit + Artilelen
                    Else
                        yinit = yinit + Artilewid
                    End If

                End If
            End If


        Next row

        ' The arrow position depends on rackalign and flowdir. Along x it sits at mid-length with
        ' length wid, either at the top edge rotated 90 or near the bottom edge rotated -90. Along
        ' y its length is len: flowdir 0 starts at the left edge with no rotation set, and flowdir
        ' 1 starts at the right edge rotated 180. Example: x 0, len 40 and flowdir 0 put the arrow
        ' at (20, y).
        If rackalign = 0 Then
            If flowdir = 0 Then

                x = x + len / 2.0
                y = y

                pg = addArrow1(x, y, wid, Color.Red)

                pg.Rotation = 90.0


                ' Racktype 0 builds a TextGraphic but leaves dg as Nothing, so only the arrow
                ' reaches the surface.
                If racktype = 0 Then
                    Dim sFont12 As New Font(FontFamily.GenericMonospace, lenbackup / 3, FontStyle.Bold, GraphicsUnit.Pixel)
                    x = x - lenbackup / 3
                    y = y + widbackup / 2
                    textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R", sFont12, System.Drawing.Color.Black)
                    dg = Nothing
                End If

                If racktype = 1 Then
                    ' The font is half of the smaller cell side, and the text moves left by that
                    ' size plus 1. For a 10 by 6 cell the font is 3 pixels and x moves back 4.
                    ' When both sides are equal, either branch gives the same value.
                    If lenbackup < widbackup Then
                        Dim sFont12 As New Font(FontFamily.GenericMonospace, lenbackup / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - lenbackup / 2.0 - 1
                        y = y
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-T", sFont12, System.Drawing.Color.Brown)
                        dg = textObj
                    Else
                        Dim sFont12 As New Font(FontFamily.GenericMonospace, widbackup / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - widbackup / 2.0 - 1
                        y = y
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-T", sFont12, System.Drawing.Color.Brown)
                        dg = textObj
                    End If

                End If

                ' The longer "F-R-T" text divides the smaller side by 3.2 instead of 2, so a
                ' 6-unit side gives a font of 1.875 pixels.
                If racktype = 2 Then
                    If lenbackup < widbackup Then
                        Dim sFont12 As New Font(FontFamily.GenericMonospace, lenbackup / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - lenbackup / 2.0 - 1
                        y = y
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R-T", sFont12, System.Drawing.Color.Brown)
                        dg = textObj
                    Else
                        Dim sFont12 As New Font(FontFamily.GenericMonospace, widbackup / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - widbackup / 2.0 - 1
                        y = y
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R-T", sFont12, System.Drawing.Color.Brown)
                        dg = textObj
                    End If


                End If

            Else

                x = x + len / 2.0

                ' Anchor the arrow 10% of the width above the bottom edge: with y 0 and wid 6 it
                ' starts at 5.4, and the -90 rotation points it the opposite way to flowdir 0.
                y = y + wid - 0.1 * wid
                pg = addArrow1(x, y, wid, System.Drawing.Color.Red)
                pg.Rotation = -90.0


                If racktype = 0 Then
                    Dim sFont16 As New Font(FontFamily.GenericMonospace, lenbackup / 3, FontStyle.Bold, GraphicsUnit.Pixel)
                    x = x - lenbackup / 3
                    y = y - widbackup / 2
                    textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R", sFont16, System.Drawing.Color.Brown)
                    dg = Nothing
                End If

                If racktype = 1 Then
                    ' Here the test is reversed (greater than), but each branch still uses the
                    ' smaller side. The label also moves up by half a font size so it stays inside
                    ' the rack above the arrow base.
                    If lenbackup > widbackup Then
                        Dim sFont16 As New Font(FontFamily.GenericMonospace, widbackup / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - widbackup / 2 - 1
                        y = y - widbackup / 2
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-T", sFont16, System.Drawing.Color.Brown)
                        dg = textObj
                    Else
                        Dim sFont16 As New Font(FontFamily.GenericMonospace, lenbackup / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - lenbackup / 2 - 1
                        y = y - lenbackup / 2
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-T", sFont16, System.Drawing.Color.Brown)
                        dg = textObj
                    End If

                End If

                If racktype = 2 Then
                    If lenbackup < widbackup Then
                        Dim sFont16 As New Font(FontFamily.GenericMonospace, lenbackup / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - lenbackup / 2 - 1
                        ' Shift up by a third of the smaller side instead of a half, matching the
                        ' smaller 3.2 divisor of this label.
                        y = y - lenbackup / 3.0
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R-T", sFont16, System.Drawing.Color.Brown)
                        dg = textObj
                    Else
                        Dim sFont16 As New Font(FontFamily.GenericMonospace, widbackup / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - widbackup / 2 - 1
                        y = y - widbackup / 3.0
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R-T", sFont16, System.Drawing.Color.Brown)
                        dg = textObj
                    End If


                End If


            End If

        Else

            If flowdir = 0 Then


                x = x
                ' Centre the arrow on the rack height, less 4% of the cell length. With y 0, wid
                ' 24 and len 10 this gives 11.6.
                y = y + wid / 2.0 - 0.04 * len
                pg = addArrow1(x, y, len, System.Drawing.Color.Red)

                If racktype = 0 Then
                    Dim sFont As New Font(FontFamily.GenericMonospace, widbackup / 3, FontStyle.Bold, GraphicsUnit.Pixel)
                    x = x + lenbackup / 2.0
                    y = y - widbackup / 2.0
                    textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R", sFont, System.Drawing.Color.Black)
                    dg = Nothing
                End If

                If racktype = 1 Then
                    If lenbackup < widbackup Then
                        Dim sFont As New Font(FontFamily.GenericMonospace, lenbackup / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x + lenbackup / 2 - 2
                        y = y - lenbackup / 2 - 2
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-T", sFont, System.Drawing.Color.Brown)
                        dg = textObj
                        ' Labels on racks along y are turned 90 degrees so they run along the
                        ' rack.
                        dg.Rotation = 90.0
                    Else
                        Dim sFont As New Font(FontFamily.GenericMonospace, widbackup / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x + widbackup / 2 - 2
                        y = y - widbackup / 2
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-T", sFont, System.Drawing.Color.Brown)
                        dg = textObj
                        dg.Rotation = 90.0
                    End If

                End If

                If racktype = 2 Then
                    If lenbackup < widbackup Then
                        Dim sFont As New Font(FontFamily.GenericMonospace, lenbackup / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x + lenbackup / 2.5 - 2
                        y = y - lenbackup / 2
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R-T", sFont, System.Drawing.Color.Brown)
                        dg = textObj
                        dg.Rotation = 90.0
                    Else
                        Dim sFont As New Font(FontFamily.GenericMonospace, widbackup / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x + widbackup / 2.5 - 2
                        y = y - widbackup / 2
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R-T", sFont, System.Drawing.Color.Brown)
                        dg = textObj
                        dg.Rotation = 90.0
                    End If
                End If


            Else

                ' Anchor at the right edge (x + len) and at mid-height, so the 180 rotation makes
                ' the arrow point back toward the left edge.
                x = x + len
                y = y + wid / 2.0
                pg = addArrow1(x, y, len, System.Drawing.Color.Red)

                pg.Rotation = 180.0


                If racktype = 0 Then
                    Dim sFont12 As New Font(FontFamily.GenericMonospace, widbackup / 3, FontStyle.Bold, GraphicsUnit.Pixel)
                    x = x - lenbackup
                    y = y + widbackup / 2.0
                    textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R", sFont12, System.Drawing.Color.Black)
                    dg = Nothing
                End If

                If racktype = 1 Then
                    If lenbackup < widbackup Then
                        Dim sFont12 As New Font(FontFamily.GenericMonospace, lenbackup / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - lenbackup / 2.0
                        y = y + lenbackup / 2.0
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-T", sFont12, System.Drawing.Color.Brown)
                        dg = textObj
                        ' Turned 270 degrees, the reverse of the 90 used for flowdir 0, so the
                        ' text reads the other way along the rack.
                        dg.Rotation = 270.0
                    Else
                        Dim sFont12 As New Font(FontFamily.GenericMonospace, widbackup / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - widbackup / 2.0
                        y = y + widbackup / 2.0
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-T", sFont12, System.Drawing.Color.Brown)
                        dg = textObj
                        dg.Rotation = 270.0
                    End If

                End If

                If racktype = 2 Then
                    If lenbackup < widbackup Then
                        Dim sFont12 As New Font(FontFamily.GenericMonospace, lenbackup / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - lenbackup / 3.0
                        y = y + lenbackup / 2
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R-T", sFont12, System.Drawing.Color.Brown)
                        dg = textObj
                        dg.Rotation = 270.0
                    Else
                        Dim sFont12 As New Font(FontFamily.GenericMonospace, widbackup / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        x = x - widbackup / 3.0
                        y = y + widbackup / 2
                        textObj = New TextGraphic(New System.Drawing.Point(x, y), "F-R-T", sFont12, System.Drawing.Color.Brown)
                        dg = textObj
                        dg.Rotation = 270.0
                    End If
                End If

            End If

        End If


        ' One of the four placement branches always assigns pg, so this tagging runs on every
        ' call; the arrow joins arlRackArrow before it is added to the surface.
        pg.Type = "GRID"

        arlRackArrow.Add(pg)

        ' next code will be executed for racktext
        If Not dg Is Nothing Then

            ' The label carries the same Count as its arrow, so the two can be matched by rack
            ' index.
            dg.Type = "GRID"
            dg.Count = count
            dg.Name = "racktext"
            arlRackText.Add(dg)

        End If

        ' Count and Name are set after the list Add, on the same object, so the entry in
        ' arlRackArrow also carries them.
        pg.Count = count
        pg.Name = "rackdir"
        ' The arrow goes onto the surface before the label; the final Invalidate runs whether or
        ' not a label was added.
        Me.DesignSurface2.drawingObjects.Add(pg)
        If Not dg Is Nothing Then

            Me.DesignSurface2.drawingObjects.Add(dg)
            Me.DesignSurface2.Invalidate()
        End If
        Me.DesignSurface2.Invalidate()

    End Sub


    ''' <summary>
    ''' Draws num tiles as one filled rectangle covering the whole strip, blue separator lines at
    ''' the inner tile boundaries, then thicker lines cutting each tile into thirds both ways. align
    ''' 0 lines tiles along x and any other value along y. The form-level gobject is reused as
    ''' scratch for every object added.
    ''' </summary>
    Sub createTilegraphics(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, _
                        ByVal name As String, ByVal clr As Color, ByVal align As Integer, count As Integer, ByVal num As Integer)

        Dim rectangle As RectangleGraphic

        Dim pg As GraphicObject
        Dim xinit, yinit, lentile, widtile As Double
        Dim Artilelen, Artilewid As Double
        Dim i1 As Object
        Dim j As System.Int32

        ' i1 numbers every "tileline" object in one sequence: the horizontal ones first, then the
        ' vertical ones carried on from there.
        i1 = 0 ' Mode
        Artilelen = len
        Artilewid = wid
        xinit = x
        yinit = y
        ' Same scaling as the rack: tiles 2 by 2 with num 3 and align 0 give a 6 by 2 strip.
        If align = 0 Then
            len = num * len
        Else
            wid = num * wid
        End If

        rectangle = New RectangleGraphic(x, y, len, wid)

        rectangle.LineColor = System.Drawing.Color.Blue
        rectangle.LineWidth = line_width / 5.0
        rectangle.Fill = True
        rectangle.FillColor = clr
        gobject = rectangle
        gobject.Type = "TILE"
        gobject.Name = name
        gobject.Count = count
        Me.DesignSurface2.drawingObjects.Add(gobject)
        Me.DesignSurface2.Invalidate()


        ' pg keeps the outer rectangle, whose Width and Height give the span of the subdivision
        ' lines drawn later.
        pg = gobject

        If align = 0 Then
            x = x + Artilelen
        Else
            y = y + Artilewid
        End If

        Dim gobject1 As GraphicObject
        Dim i As System.Int32
        ' Draws num - 1 separators, so a single tile gets none (0 To -1 runs zero times). With
        ' 2-unit tiles from x 0 and num 3, lines fall at x 2 and x 4.
        For i = 0 To num - 2
            Dim rectangle1 As LineGraphic
            If align = 0 Then
                rectangle1 = New LineGraphic(x, y, x, y + Artilewid, line_width / 5.0, System.Drawing.Color.Blue)


            Else
                rectangle1 = New LineGraphic(x, y, x + Artilelen, y, line_width / 5.0, System.Drawing.Color.Blue)
            End If

            rectangle1.LineColor = System.Drawing.Color.Blue
            rectangle1.LineWidth = line_width / 5.0
            gobject = rectangle1
            ' Separators are tagged "tileline2", with num set to the separator index i.
            gobject.Type = "GRID"

            gobject.Name = "tileline2"
            gobject.Count = count
            gobject.num = i
            Me.DesignSurface2.drawingObjects.Add(gobject)
            Me.DesignSurface2.Invalidate()
            If align = 0 Then
                x = x + Artilelen
            Else
                y = y + Artilewid
            End If
        Next i

        Dim rectangle2 As LineGraphic
        x = xinit
        y = yinit
        ' A third of each tile side is the spacing of the subdivision grid; these lines use
        ' line_width/2 against the line_width/5 of the tile outlines.
        widtile = Artilewid / 3.0
        lentile = Artilelen / 3.0
        y = y + widtile

        ' A strip along x is one tile high, so two horizontal lines at 1/3 and 2/3 of the width
        ' span its full length. A strip along y gets num*3 - 1 lines: num 3 with wid 2 puts them
        ' every 2/3 from 2/3 to 16/3, including the tile boundaries at 2 and 4.
        If align = 0 Then
            For i = 0 To 1
                rectangle2 = New LineGraphic(x, y, x + pg.Width, y, line_width / 2.0, System.Drawing.Color.Blue)
                rectangle2.LineWidth = line_width / 2.0
                rectangle2.LineColor = System.Drawing.Color.Blue
                gobject1 = rectangle2
                gobject1.Type = "GRID"
                gobject1.Name = "tileline"
                gobject1.Count = count
                gobject1.num = i1
                Me.DesignSurface2.drawingObjects.Add(gobject1)
                Me.DesignSurface2.Invalidate()
                y = y + widtile
                i1 = i1 + 1
            Next i
        Else
            For i = 0 To num * 3 - 2
                rectangle2 = New LineGraphic(x, y, x + pg.Width, y, line_width / 2.0, System.Drawing.Color.Blue)
                rectangle2.LineWidth = line_width / 2.0
                rectangle2.LineColor = System.Drawing.Color.Blue
                gobject1 = rectangle2
                gobject1.Type = "GRID"
                gobject1.Name = "tileline"
                gobject1.Count = count
                gobject1.num = i1
                Me.DesignSurface2.drawingObjects.Add(gobject1)
                Me.DesignSurface2.Invalidate()
                y = y + widtile
                i1 = i1 + 1
            Next i
        End If


        ' Vertical lines start one third of a tile in from the left edge. Along x there are num*3
        ' - 1 of them spanning the full height; along y there are two, at 1/3 and 2/3 of the tile
        ' length.
        Dim rectangle3 As LineGraphic
        x = xinit
        y = yinit
        x = x + lentile
        If align = 0 Then
            For j = 0 To num * 3 - 2
                rectangle3 = New LineGraphic(x, y, x, y + pg.Height, line_width / 2.0, System.Drawing.Color.Blue)
                rectangle3.LineWidth = line_width / 2.0
                rectangle3.LineColor = System.Drawing.Color.Blue
                gobject1 = rectangle3
                gobject1.Type = "GRID"
                gobject1.Name = "tileline"
                gobject1.Count = count
                ' i1 continues from the horizontal pass: with align 0 and num 3, the horizontal
                ' lines are 0 and 1 and the vertical lines are 2 to 9.
                gobject1.num = i1
                Me.DesignSurface2.drawingObjects.Add(gobject1)
                Me.DesignSurface2.Invalidate()
                x = x + lentile
                i1 = i1 + 1
            Next j
        Else
            For j = 0 To 1
                rectangle3 = New LineGraphic(x, y, x, y + pg.Height, line_width / 2.0, System.Drawing.Color.Blue)
                rectangle3.LineWidth = line_width / 2.0
                rectangle3.LineColor = System.Drawing.Color.Blue
                gobject1 = rectangle3
                gobject1.Type = "GRID"
                gobject1.Name = "tileline"
                gobject1.Count = count
                gobject1.num = i1
                Me.DesignSurface2.drawingObjects.Add(gobject1)
                Me.DesignSurface2.Invalidate()
                x = x + lentile
                i1 = i1 + 1
            Next j
        End If

    End Sub

    ''' <summary>
    ''' Draws a baffle from (x1, y1) to (x2, y2), shifted by Origin_x and Origin_y. It adds a band
    ''' one third of convertGraphLength wide, centred on the line, and then the line itself.
    ''' </summary>
    Sub createBafflegraphics(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, _
                       ByVal clr As Color, ByVal name As String)

        Dim baffleLine As LineGraphic = New LineGraphic(x1 + Origin_x, y1 + Origin_y, x2 + Origin_x, y2 + Origin_y, 1.5 * line_width / 5, clr)
        Dim rectangle As RectangleGraphic
        ' A baffle counts as vertical when its x values differ by less than 0.001. Any other
        ' baffle gets a horizontal band placed from y1 only. Example: with convertGraphLength 30
        ' the band is 10 wide and starts 5 to one side of the line.
        If Math.Abs(x2 - x1) < 0.001 Then
            rectangle = New RectangleGraphic(Origin_x + x1 - 1 / 6 * convertGraphLength, y1 + Origin_y, 1 / 3 * convertGraphLength, (y2 - y1))
        Else
            rectangle = New RectangleGraphic(Origin_x + x1, y1 + Origin_y - 1 / 6 * convertGraphLength, (x2 - x1), 1 / 3 * convertGraphLength)
        End If


        rectangle.Fill = True
        rectangle.LineWidth = line_width / 10.0
        ' Opaque outline with RGB values 128, 128, 0.
        rectangle.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), System.Int32), CType(CType(128, Byte), System.Int32), CType(CType(128, Byte), System.Int32), CType(CType(0, Byte), System.Int32))

        ' Alpha 0 makes the light-blue fill fully transparent, so only the band outline shows.
        rectangle.FillColor = Color.FromArgb(0, Color.LightBlue.R, Color.LightBlue.G, Color.LightBlue.B)
        ' A rotation of 360 degrees is a full turn and leaves the same orientation as 0.
        rectangle.Rotation = 360

        baffleLine.LineColor = clr
        ' Replaces the 1.5*line_width/5 given in the constructor, so the line is drawn at twice
        ' line_width.
        baffleLine.LineWidth = 2 * line_width

        ' The band is tagged "BAFFLE" and the line "BGRID", both with the same name, which links
        ' the two objects of one baffle.
        sobject = rectangle

        sobject.Type = "BAFFLE"
        sobject.Name = name
        Me.DesignSurface2.drawingObjects.Add(sobject)

        ' The line is added before its tags are set; it is the same object, so the list entry gets
        ' them as well.
        gobject = baffleLine
        Me.DesignSurface2.drawingObjects.Add(gobject)
        gobject.Type = "BGRID"
        gobject.Name = name
        gobject.line = True
        Me.DesignSurface2.Invalidate()
    End Sub


    ''' <summary>
    ''' Sets both rack range captions to a temperature unit letter for index 0 to 3; any other index
    ''' leaves the text unchanged.
    ''' </summary>
    Sub disRackTempUnit(ByVal ids As Integer)
        Select Case ids
            Case 0
                Me.minRackUnit.Text = "F"   '' fahrenheit
                Me.maxRackUnit.Text = "F"

            Case 1
                Me.minRackUnit.Text = "K"
                Me.maxRackUnit.Text = "K"

            Case 2
                Me.minRackUnit.Text = "C"
                Me.maxRackUnit.Text = "C"

            Case 3
                Me.minRackUnit.Text = "R"
                Me.maxRackUnit.Text = "R"

        End Select
    End Sub

    ''' <summary>
    ''' Writes the same two captions as disRackPowerUnit's temperature counterpart, so whichever
    ''' runs last decides what they show; indices outside 0 to 5 change nothing.
    ''' </summary>
    Sub disRackPowerUnit(ByVal tid As Integer)
        Select Case tid
            Case 0
                Me.minRackUnit.Text = "kW"
                Me.maxRackUnit.Text = "kW"

            Case 1
                Me.minRackUnit.Text = "W"
                Me.maxRackUnit.Text = "W"
            Case 2
                Me.minRackUnit.Text = "lbf-ft/sec"
                Me.maxRackUnit.Text = "lbf-ft/sec"
            Case 3
                Me.minRackUnit.Text = "hp"
                Me.maxRackUnit.Text = "hp"

            Case 4
                Me.minRackUnit.Text = "Btu/h"
                Me.maxRackUnit.Text = "Btu/h"

            Case 5
                Me.minRackUnit.Text = "erg/sec"
                Me.maxRackUnit.Text = "erg/sec"
        End Select
    End Sub

    ''' <summary>
    ''' Index 0 gives CFM and 1 gives m3/sec for both tile captions; other values change nothing.
    ''' </summary>
    Sub disTileFlowunit(ByVal ids As Integer)
        Select Case ids
            Case 0
                Me.minTileunit.Text = "CFM"  '' CFM
                Me.maxTileunit.Text = "CFM"
            Case 1
                Me.minTileunit.Text = "m3/sec"  '' meters cube per sec
                Me.maxTileunit.Text = "m3/sec"

        End Select

    End Sub

    ''' <summary>
    ''' Same mapping as for the tiles, applied to the grill captions.
    ''' </summary>
    Sub disGrillFlowunit(ByVal ids As Integer)
        Select Case ids
            Case 0
                Me.minGrillunit.Text = "CFM"  '' CFM
                Me.MaxGrillunit.Text = "CFM"
            Case 1
                Me.minGrillunit.Text = "m3/sec"  '' meters cube per sec
                Me.MaxGrillunit.Text = "m3/sec"

        End Select

    End Sub

    ''' <summary>
    ''' Same mapping again, applied to the cable captions.
    ''' </summary>
    Sub discableFlowunit(ByVal ids As Integer)
        Select Case ids
            Case 0
                Me.mincableunit.Text = "CFM"  '' CFM
                Me.maxcableunit.Text = "CFM"
            Case 1
                Me.mincableunit.Text = "m3/sec"  '' meters cube per sec
                Me.maxcableunit.Text = "m3/sec"

        End Select

    End Sub

    ''' <summary>
    ''' update the Return -supply dim
    ''' </summary>
    Public Sub updateRetSupDim()
        ' For the CRAC at Crac_id, each offset becomes total size minus vent size minus the old
        ' offset, all converted to that offset's own unit. With a CRAC 6 long, a vent 2 long and
        ' offset 1, the new offset is 3, and a second call gives 1 again if the sizes are
        ' unchanged. offx is changed when Len <= Wid; otherwise offz is changed.
        Dim t, i As Integer
        ' The CRAC length is divided by convertGraphLength, while the vent length goes through
        ' returntofeetindex with its own unit; both then pass through returnUsingUnit with the
        ' offset's unit, so the subtraction uses one unit.
        t = crackObject(Crac_id).inl.num
        For i = 0 To t - 1
            ' input ret or sup
            If crackObject(Crac_id).FlowType <> 2 Then

                If (crackObject(Crac_id).Len <= crackObject(Crac_id).Wid) Then

                    crackObject(Crac_id).inl.offx(i) = returnUsingUnit(crackObject(Crac_id).Len / convertGraphLength, crackObject(Crac_id).inl.offxu(i)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).inl.len, crackObject(Crac_id).inl.lunit), crackObject(Crac_id).inl.offxu(i)) - crackObject(Crac_id).inl.offx(i)
                Else
                    crackObject(Crac_id).inl.offz(i) = returnUsingUnit(crackObject(Crac_id).Wid / convertGraphLength, crackObject(Crac_id).inl.offzu(i)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).inl.wid, crackObject(Crac_id).inl.wunit), crackObject(Crac_id).inl.offzu(i)) - crackObject(Crac_id).inl.offz(i)
                End If

            End If

        Next i

        ' Outlets follow the same rule as inlets, but with no FlowType check, so they are mirrored
        ' for every flow type.
        t = crackObject(Crac_id).out.num
        For i = 0 To t - 1
            If (crackObject(Crac_id).Len <= crackObject(Crac_id).Wid) Then
                crackObject(Crac_id).out.offx(i) = returnUsingUnit(crackObject(Crac_id).Len / convertGraphLength, crackObject(Crac_id).out.offxu(i)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).out.len, crackObject(Crac_id).out.lunit), crackObject(Crac_id).out.offxu(i)) - crackObject(Crac_id).out.offx(i)
            Else
                crackObject(Crac_id).out.offz(i) = returnUsingUnit(crackObject(Crac_id).Wid / convertGraphLength, crackObject(Crac_id).out.offzu(i)) - returnUsingUnit(returntofeetindex(crackObject(Crac_id).out.wid, crackObject(Crac_id).out.wunit), crackObject(Crac_id).out.offzu(i)) - crackObject(Crac_id).out.offz(i)
            End If


        Next i

    End Sub
    ''' <summary>
    ''' add enables false or true for crac module
    ''' </summary>
    Public Sub enableInputsforCRAC(state As Boolean)

        ' These inputs always follow state; the inputs below depend on the selected specification
        ' and on the CRAC's library flags.
        Me.editCrackLenInput.Enabled = state
        Me.editCrackWidInput.Enabled = state
        Me.editCrackHghInput.Enabled = state
        Me.editvanecurveflowlabel.Enabled = state
        Me.editVaneCurveFlow.Enabled = state
        Me.editCrackairflowInput.Enabled = state
        ' For spec 0, 1 or 3 the matching input follows state only when its library flag is set;
        ' otherwise it is forced on. Spec 2 and any other index leave those inputs as they were.
        Select Case Me.editCrackCCspec.SelectedIndex
            Case 0

                If crackObject(Crac_id).libcool = True Then
                    Me.editCrackHeatRejecInput.Enabled = state
                    Me.editthermotemp.Enabled = state
                Else
                    Me.editCrackHeatRejecInput.Enabled = True
                    Me.editthermotemp.Enabled = True
                End If
            Case 1
                If crackObject(Crac_id).libtempdrop = True Then
                    Me.editCrackTempDropInput.Enabled = state
                    Me.editthermotemp.Enabled = state
                Else
                    Me.editCrackTempDropInput.Enabled = True
                    Me.editthermotemp.Enabled = True

                End If
            Case 2
            Case 3
                If crackObject(Crac_id).libsuptemp Then
                    Me.editCrackSupTempPanel.Enabled = state
                Else
                    Me.editCrackSupTempPanel.Enabled = True

                End If

        End Select
        Me.editCrackColor.Enabled = state
        Me.cracAddtoLib.Enabled = state
        ' The delete button is switched off first, so with state True it always stays disabled.
        Me.cracDeletefromLib.Enabled = False
        If state = False Then
            ' this part works for delete operation
            If checkfromUserLib(CStr(Me.cracType.SelectedItem)) = True Then
                Me.cracDeletefromLib.Enabled = True

            Else
                Me.cracDeletefromLib.Enabled = False
            End If


        End If

    End Sub


End Class
