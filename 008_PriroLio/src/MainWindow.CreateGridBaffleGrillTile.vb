' Adds the room's drawable objects to DesignSurface1: a labelled tile grid, baffles, grilles cut
' into one-foot cells, and rows of vent tiles cut into thirds. Each method scales lengths by
' convertGraphLength, builds rectangles, lines and text objects, tags each with a Type and Name,
' and adds it to DesignSurface1.drawingObjects. Grille and tile lines get the owner's count in
' Count and their index in num, and are kept in the grilobject and tileobject arrays so they can
' be found again. The parent rectangle of a grille or tile row is stored before its lines are
' drawn, because the lines take their length from its Width or Height. Each object method ends by
' making its rectangle the selected object.
Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Permissions
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.IO.IsolatedStorage

Imports Welvoro.CoolSim.CoolSimEntities
Imports Welvoro.CoolSim.ApplicationServices
Imports Welvoro.CoolSim.Contracts
Imports PriroLio.GraphicObjects
Imports PriroLio.GraphicsSurface

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Number of column and row cells that CreateGrid fitted into the room on its last call.
    ''' </summary>
    Private wire_xnum, wire_ynum As Integer

    'Wire x, y grid units
    Private del_x As Double
    Private del_y As Double
    ''' <summary>
    ''' Collects every grid line that CreateGrid draws. It is declared here without being created,
    ''' so it must hold a list before CreateGrid runs.
    ''' </summary>
    Private arlGridObject1 As ArrayList

    ''' <summary>
    ''' Works out how many whole tiles fit along each side, where the tile block starts, and then
    ''' draws x+1 vertical and y+1 horizontal lines, one tile apart, with letter labels for columns
    ''' and number labels for rows. The clr and add arguments are taken, but only clr is used.
    ''' </summary>
    Public Sub CreateGrid(ByVal len As Double, ByVal wid As Double, ByVal clr As System.Drawing.Color, ByVal add As Boolean)
        'add a grid to draw
        'INPUTS: len,wid = length and width of base in feet
        '	clr = color
        '	add = increment level needed?

        Dim x, y, z As Integer
        Dim tempx, tempy As Double
        Dim gObj1, gObj2, gObj3 As GraphicObjects.GraphicObject
        Dim txt As String


        ' The configured tile offsets, converted to feet by returntofeetindex and then to pixels.
        ' They are taken off the room size before tiles are counted, so fewer whole tiles fit when
        ' an offset is set.
        Dim Start_Offx As Double = returntofeetindex(objRoom.Tileoffsetx, objRoom.Tileoffsetxunit) * convertGraphLength
        Dim Start_Offz As Double = returntofeetindex(objRoom.Tileoffsetz, objRoom.Tileoffsetzunit) * convertGraphLength
        ' Room length and width in pixels, less the offset. In every layout, the tile counts below
        ' are whole multiples of TileLength and TileWidth inside these values.
        Dim RoomLen As Double = len * convertGraphLength - Start_Offx
        Dim RooWidth As Double = wid * convertGraphLength - Start_Offz
        Dim OrigWidth, OrigLength As Double
        OrigLength = len
        OrigWidth = wid 'in feet units
        len = len * convertGraphLength ' in pixels convert to graph pixels
        wid = wid * convertGraphLength
        Dim TileLength As Double = TILE_SIZE * convertGraphLength
        Dim TileWidth As Double = TILE_SIZE * convertGraphLength

        ' RoomLayout picks where the leftover strip goes: 0 keeps the configured offsets, 3 puts
        ' the whole block at the origin, 1 moves the leftover length before the block, 4 moves the
        ' leftover width before it, and 2 does both.
        If (TILE_SIZE < 2) Then
            Select Case objRoom.RoomLayout
                Case 0
                    ' The 0.000001 slack keeps a floating-point result such as 9.9999999 from
                    ' being floored to 9 when exactly 10 tiles fit.
                    x = CInt(Math.Floor((RoomLen + 0.000001) / TileLength))  'num of nodes Column#
                    y = CInt(Math.Floor((RooWidth + 0.000001) / TileWidth))  'num of nodes Row#
                    Start_Offx = returntofeetindex(objRoom.Tileoffsetx, objRoom.Tileoffsetxunit) * convertGraphLength
                    Start_Offz = returntofeetindex(objRoom.Tileoffsetz, objRoom.Tileoffsetzunit) * convertGraphLength
                Case Is = 4
                    x = CInt(Math.Floor((RoomLen + 0) / TileLength))
                    y = CInt(Math.Floor((RooWidth + 0) / TileWidth))
                    Start_Offx = 0
                    Start_Offz = (OrigWidth - y * TILE_SIZE) * convertGraphLength
                Case Is = 3
                    x = CInt(Math.Floor((RoomLen + 0) / TileLength))
                    y = CInt(Math.Floor((RooWidth + 0) / TileWidth))
                    Start_Offx = 0
                    Start_Offz = 0
                Case Is = 1
                    x = CInt(Math.Floor((RoomLen + 0) / TileLength))
                    y = CInt(Math.Floor((RooWidth + 0) / TileWidth))
                    ' Worked example, with TILE_SIZE 1, convertGraphLength 10, len 20.5 ft and no
                    ' offset: RoomLen is 205, x is 20, and Start_Offx is (20.5-20)*10 = 5 pixels,
                    ' so the half-foot strip sits before the first column.
                    Start_Offx = (OrigLength - x * TILE_SIZE) * convertGraphLength
                    Start_Offz = 0
                Case Is = 2
                    x = CInt(Math.Floor((RoomLen + 0) / TileLength))
                    y = CInt(Math.Floor((RooWidth + 0) / TileWidth))
                    Start_Offx = (OrigLength - x * TILE_SIZE) * convertGraphLength
                    Start_Offz = (OrigWidth - y * TILE_SIZE) * convertGraphLength
            End Select
        Else
            ' For tiles of 2 ft or more, the leftover strip is worked out from a fixed 2 ft per
            ' tile and not from TILE_SIZE.
            Select Case objRoom.RoomLayout
                Case 0
                    x = CInt(Math.Floor((RoomLen + 0.000001) / TileLength))  'num of nodes
                    y = CInt(Math.Floor((RooWidth + 0.000001) / TileWidth))
                    Start_Offx = returntofeetindex(objRoom.Tileoffsetx, objRoom.Tileoffsetxunit) * convertGraphLength
                    Start_Offz = returntofeetindex(objRoom.Tileoffsetz, objRoom.Tileoffsetzunit) * convertGraphLength
                Case Is = 4
                    x = CInt(Math.Floor((RoomLen + 0) / TileLength))
                    y = CInt(Math.Floor((RooWidth + 0) / TileWidth))
                    Start_Offx = 0
                    Start_Offz = (OrigWidth - y * 2) * convertGraphLength
                Case Is = 3
                    x = CInt(Math.Floor((RoomLen + 0) / TileLength))
                    y = CInt(Math.Floor((RooWidth + 0) / TileWidth))
                    Start_Offx = 0
                    Start_Offz = 0
                Case Is = 1
                    x = CInt(Math.Floor((RoomLen + 0) / TileLength))
                    y = CInt(Math.Floor((RooWidth + 0) / TileWidth))
                    Start_Offx = (OrigLength - x * 2) * convertGraphLength
                    Start_Offz = 0
                Case Is = 2
                    x = CInt(Math.Floor((RoomLen + 0) / TileLength))
                    y = CInt(Math.Floor((RooWidth + 0) / TileWidth))
                    Start_Offx = (OrigLength - x * 2) * convertGraphLength
                    Start_Offz = (OrigWidth - y * 2) * convertGraphLength
            End Select
        End If
        ' Kept in fields so grid-related code elsewhere can reuse the same start offsets.
        OFF_X = Start_Offx 'save for adding grid less than 2 feet
        OFF_Z = Start_Offz


        ' Stores the tile counts in fields. N_c and N_R below get the same values.
        wire_xnum = x
        wire_ynum = y

        'compute centerline nodes
        tempx = Origin_x + Start_Offx 'offset for room cracks
        tempy = Origin_y
        sdx = 0 'spacing
        sdz = 0

        Dim counting As Integer = 0

        txt = "1"
        ' This first size is always replaced just below. For rooms wider than 80 ft the label is
        ' half a tile high, otherwise 0.45 of a tile. Example: a TileLength of 20 gives 10 or 9
        ' pixels, and the result is capped at 12.
        Dim TextSize As Double = (11 * convertGraphLength / 12)
        If (roomGraphicobject.Width / convertGraphLength > 80) Then
            TextSize = (1 * (TileLength) / 2)
        Else
            TextSize = (0.9 * (TileLength) / 2)
        End If

        If (TextSize > 12) Then ' 12 seems a good compromise for font scaling
            TextSize = 12
        End If
        Dim fontText As New Font(FontFamily.GenericMonospace, TextSize, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim gObj4 As GraphicObjects.GraphicObject
        N_c = x
        Dim L1 As GraphicObjects.LineGraphic
        ' Column lines start at Origin_x plus the x offset. Each one runs the full room width wid,
        ' not RooWidth, and starts at Origin_y whatever the z offset is.
        For z = 0 To x
            L1 = New GraphicObjects.LineGraphic(tempx, tempy, tempx, tempy + wid, 1.0, clr)
            ' The label is drawn just below the line's lower end, a quarter tile to the right, so
            ' it sits inside its column. Both branches of the z > 25 test build the same object.
            txt = findtheAlphabet(z)
            If (z > 25) Then
                If (DesignSurface1.BackColor.ToArgb = Color.Black.ToArgb) Then
                    gObj4 = New GraphicObjects.TextGraphic((tempx + (TileLength / 4)), (tempy + wid), txt, fontText, Color.GreenYellow)  'col names
                Else
                    gObj4 = New GraphicObjects.TextGraphic((tempx + (TileLength / 4)), (tempy + wid), txt, fontText, Color.Blue)  'col names
                End If
            Else
                If (DesignSurface1.BackColor.ToArgb = Color.Black.ToArgb) Then
                    gObj4 = New GraphicObjects.TextGraphic((tempx + (TileLength / 4)), (tempy + wid), txt, fontText, Color.GreenYellow)  'col names
                Else
                    gObj4 = New GraphicObjects.TextGraphic((tempx + (TileLength / 4)), (tempy + wid), txt, fontText, Color.Blue)  'col names
                End If
            End If
            L1.LineWidth = line_width / 10
            gObj1 = L1
            gObj1.Type = "GRID"
            gObj1.Name = "rgrid"
            DesignSurface1.drawingObjects.Add(gObj1)
            gridObjectCount = gridObjectCount + 1
            ' Grid lines are kept in arlGridObject1 as well as being drawn, and gridObjectCount
            ' counts them across calls.
            arlGridObject1.Add(gObj1)

            Dim remainder As Integer
            ' Only even-numbered columns get a label, to keep them from crowding. The last line, z
            ' = x, has no column to its right, so it gets none.
            Dim result As Integer = Math.DivRem(z, 2, remainder)
            If (z < x) Then
                If (remainder = 0) Then
                    gObj2 = gObj4
                    gObj2.Type = "GRID"
                    ' Column labels are named "rowTex" and go in arlRowObject, and they are only
                    ' drawn when showcolumn is set. The list holds them either way, so the labels
                    ' can be shown later.
                    gObj2.Name = "rowTex"
                    arlRowObject.Add(gObj2)
                    If (showcolumn = True) Then
                        DesignSurface1.drawingObjects.Add(gObj2)
                    End If
                    rowObjectCount = rowObjectCount + 1
                Else
                    gObj2 = Nothing
                    ' The counter goes up for odd columns too, so rowObjectCount tracks columns
                    ' passed and not labels kept.
                    rowObjectCount = rowObjectCount + 1
                End If
            End If

            DesignSurface1.Invalidate()

            tempx = tempx + TileLength
            counting = counting + 1
        Next

        Dim gObj5 As GraphicObjects.GraphicObject

        ' Row lines start at Origin_x with no x offset and run the full pixel length len. Only
        ' their y start is moved by the z offset.
        tempx = Origin_x 'offset back to origin
        tempy = Origin_y + Start_Offz

        N_R = y
        For z = 0 To y
            ' Rows are numbered from 1, so z = 0 gets the label "1".
            txt = ((z) + 1).ToString()
            If (DesignSurface1.BackColor.ToArgb = Color.Black.ToArgb) Then
                gObj5 = New GraphicObjects.TextGraphic(tempx, tempy + (TileWidth / 4), txt, fontText, Color.GreenYellow)  'row names
            Else
                gObj5 = New GraphicObjects.TextGraphic(tempx, tempy + (TileWidth / 4), txt, fontText, Color.Blue)  'row names
            End If
            ' Moves the number left of the grid edge by twice the font size, so it does not
            ' overlap the line.
            gObj5.X = gObj5.X - 2 * (fontText.SizeInPoints)
            L1 = New GraphicObjects.LineGraphic(tempx, tempy, (tempx + len), tempy, 1.0, clr)
            L1.LineWidth = line_width / 10
            gObj1 = L1
            gObj1.Type = "GRID"
            gObj1.Name = "rgrid"
            DesignSurface1.drawingObjects.Add(gObj1)
            gridObjectCount = gridObjectCount + 1
            arlGridObject1.Add(gObj1)

            Dim remainder As Integer
            Dim result As Integer = Math.DivRem(z, 2, remainder)
            If (z < y) Then
                If (remainder = 0) Then
                    ' Row numbers are named "colTex" and go in arlColObject, and they are drawn
                    ' only when showRow is set. Only even rows below the last line get a label, as
                    ' for columns.
                    gObj3 = gObj5
                    gObj3.Type = "GRID"
                    gObj3.Name = "colTex"   'used to toggle of the labels, when the text comes across with selection dash sign
                    arlColObject.Add(gObj3)
                    If (showRow = True) Then
                        DesignSurface1.drawingObjects.Add(gObj3)
                    End If
                    colObjectCount = colObjectCount + 1
                Else
                    colObjectCount = colObjectCount + 1
                End If
            End If

            DesignSurface1.Invalidate()
            tempy = tempy + TileWidth
            counting = counting + 1

        Next
    End Sub

    ''' <summary>
    ''' Draws a baffle as a line with a rectangle under it. The rectangle is what gets selected and
    ''' carries Type "BAFFLE". The line is tagged "BGRID", has its line flag set, and has the same
    ''' name. Both share the name, so they can be matched later.
    ''' </summary>
    Public Sub createBaffleObject(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal clr As System.Drawing.Color, _
                               ByVal name As String)
        'x y in feet relative to tank origin

        If (editobjTypeInput.Items.Contains("BAFFLE") = False) Then
            editobjTypeInput.Items.Add("BAFFLE")
        End If

        ' In any plane other than X-Z, the baffle is a thin wall. The rectangle is a band one
        ' third of a foot thick, centred on the line.
        If editbafflePlane.SelectedItem <> "X-Z" Then
            Dim vS As GraphicObjects.LineGraphic
            Dim vRB As GraphicObjects.RectangleGraphic
            vS = New GraphicObjects.LineGraphic((x1 + Origin_x), (y1 + Origin_y), (x2 + Origin_x), (y2 + Origin_y), (1.5 * line_width / 5), clr)
            ' A line whose ends differ by less than 0.001 in x counts as vertical, and the band is
            ' placed across x. Any other line is treated as horizontal, and the band runs from x1
            ' to x2.
            If (Abs(x2 - x1) < 0.001) Then ' diff < 0.001 ft
                ' Example, with convertGraphLength 10 and a vertical baffle at x 50 from y 0 to
                ' 100: the band's left edge is Origin_x+50-1.67, it is 3.33 wide and 100 high.
                vRB = New GraphicObjects.RectangleGraphic((Origin_x + x1 - (1.0 / 6) * convertGraphLength), (y1 + Origin_y), (1.0 / 3) * convertGraphLength, (y2 - y1))
            Else
                vRB = New GraphicObjects.RectangleGraphic((Origin_x + x1), (y1 + Origin_y - (1.0 / 6) * convertGraphLength), (x2 - x1), (1.0 / 3) * convertGraphLength)
            End If
            vRB.Fill = True
            vRB.LineWidth = line_width / 10
            vRB.LineColor = Color.FromArgb(255, 128, 128, 0)
            ' An alpha of 0 makes the band's fill see-through, so only its olive outline shows
            ' around the line.
            vRB.FillColor = Color.FromArgb(0, Color.LightBlue.R, Color.LightBlue.G, Color.LightBlue.B)
            vRB.Rotation = 360.0F
            vS.LineColor = clr
            vS.LineWidth = 2 * line_width

            'The rectangle must be the first to be added because the line does NOT contain the true bounding rectangle
            sobject = vRB
            sobject.Type = "BAFFLE"
            sobject.Name = name
            DesignSurface1.drawingObjects.Add(sobject)
            gObject = vS
            DesignSurface1.drawingObjects.Add(gObject)
            gObject.Type = "BGRID"  'in the x-y projection the obstructing area is drwan as unfilled rectangle - the baffle is a thin line
            gObject.Name = name
            gObject.line = True
        Else
            Dim vS As GraphicObjects.LineGraphic
            Dim vRB As GraphicObjects.RectangleGraphic
            vS = New GraphicObjects.LineGraphic((x1 + Origin_x), (y1 + Origin_y), (x2 + Origin_x), (y2 + Origin_y), (1.5 * line_width / 5), clr)
            ' In the X-Z plane, the two points are opposite corners of the obstruction. The
            ' rectangle spans them and is filled with the baffle colour.
            vRB = New GraphicObjects.RectangleGraphic((Origin_x + x1), (y1 + Origin_y), (x2 - x1), (y2 - y1))
            vRB.Fill = True
            vRB.LineWidth = line_width / 5
            vRB.LineColor = Color.FromArgb(255, 128, 128, 0)
            vRB.FillColor = clr
            vRB.Rotation = 360.0F
            vS.LineColor = clr
            vS.LineWidth = 2 * line_width

            'The rectangle must be the first to be added because the line does NOT contain the true bounding rectangle
            sobject = vRB
            sobject.Type = "BAFFLE"
            sobject.Name = name
            DesignSurface1.drawingObjects.Add(sobject)
            gObject = vS
            DesignSurface1.drawingObjects.Add(gObject)
            gObject.Type = "BGRID"  'in the x-y projection the obstructing area is drwan as unfilled rectangle - the baffle is a thin line
            gObject.Name = name
            gObject.line = True
        End If

        ' Selects the rectangle, since its bounds, unlike the line's, cover the baffle.
        DesignSurface1.Invalidate()
        DesignSurface1.SelectedObject = sobject
    End Sub
    ''' <summary>
    ''' Draws a grille as a filled brown rectangle at pixel position x,y, with no origin added. It
    ''' then adds inner lines one foot apart in each direction, stored in grilobject(count). The
    ''' align and num arguments are not used.
    ''' </summary>
    Public Sub createGrilObject(ByVal x As Double, ByVal y As Double, ByVal len As Double,
                         ByVal wid As Double, ByVal name As String, ByVal clr As System.Drawing.Color, ByVal align As Integer, ByVal count As Integer, ByVal num As Integer)
        Dim Lenunscaled As Double = len
        Dim Widunscaled As Double = wid
        Dim vRB As GraphicObjects.RectangleGraphic
        Dim L1 As GraphicObjects.LineGraphic
        Dim gObj1 As GraphicObjects.GraphicObject
        Dim x1, y1 As Double
        If (editobjTypeInput.Items.Contains("GRILL") = False) Then
            editobjTypeInput.Items.Add("GRILL")
        End If

        x1 = x
        y1 = y

        vRB = New GraphicObjects.RectangleGraphic(x, y, len, wid)
        vRB.LineColor = Color.Brown
        vRB.LineWidth = line_width / 5
        vRB.Fill = True
        vRB.FillColor = clr
        gObject = vRB
        gObject.Type = "GRILL"
        gObject.Name = name
        gObject.Count = count
        DesignSurface1.drawingObjects.Add(gObject)
        DesignSurface1.Invalidate()
        ' Must be stored before the line loops, which read the line lengths from this rectangle's
        ' Height and Width.
        grilobject(count).grilGraphicobject = gObject
        ' One foot in pixels, used as the cell spacing in both directions.
        del_x = 1 * convertGraphLength
        Dim noofnodesx, noofnodesy As Integer

        ' Math.Round gives the number of one-foot cells. Taking 2 from it gives the upper bound
        ' for the inner lines, since the rectangle's own edges take the place of the outer lines.
        noofnodesx = Round(len / del_x)
        noofnodesy = Round(wid / del_x)
        noofnodesx = noofnodesx - 2
        noofnodesy = noofnodesy - 2

        ' Each array is sized with the same upper bound its loop runs to. A grille one foot long
        ' gives a bound of -1, so the array is empty and the loop draws nothing.
        ReDim grilobject(count).lineobject1(noofnodesx)
        ReDim grilobject(count).lineobject2(noofnodesy)

        x1 = x
        y1 = y
        ' The first inner line is one foot in from the left edge. Example: a len of 50 pixels with
        ' convertGraphLength 10 gives bound 3, and four lines at x+10 to x+40, which make five
        ' cells.
        x = x + del_x
        For i As Integer = 0 To noofnodesx
            L1 = New GraphicObjects.LineGraphic(x, y, x, (y + grilobject(count).grilGraphicobject.Height), line_width / 10, Color.Brown)
            L1.LineWidth = line_width / 10
            L1.LineColor = Color.Brown
            gObj1 = L1
            gObj1.Type = "GRID"
            gObj1.Name = "grilline1"
            gObj1.Count = count
            gObj1.num = i
            DesignSurface1.drawingObjects.Add(gObj1)
            DesignSurface1.Invalidate()
            x = x + del_x
            grilobject(count).lineobject1(i) = gObj1
        Next
        x = x1
        y = y1
        ' Horizontal lines use the same one-foot spacing, starting one foot below the top edge.
        del_y = convertGraphLength
        y = y + del_y
        '################################### lines in the y direction
        For j As Integer = 0 To noofnodesy
            L1 = New GraphicObjects.LineGraphic((x), (y), (x + grilobject(count).grilGraphicobject.Width), (y), line_width / 10, Color.Brown)
            L1.LineWidth = line_width / 10
            L1.LineColor = Color.Brown
            gObj1 = L1
            gObj1.Type = "GRID"
            gObj1.Name = "grilline2"
            gObj1.Count = count
            gObj1.num = j
            DesignSurface1.drawingObjects.Add(gObj1)
            DesignSurface1.Invalidate()
            grilobject(count).lineobject2(j) = gObj1
            y = y + del_y
        Next
        ' The rectangle is selected, not a line, so later edits act on the grille as a whole.
        DesignSurface1.SelectedObject = grilobject(count).grilGraphicobject
    End Sub
    ''' <summary>
    ''' Draws num vent tiles of actlen by actwid in a row along x when align is 0, or in a column
    ''' along y otherwise. The outer rectangle covers them all, thicker lines mark the tile borders,
    ''' and thinner lines cut each tile into thirds both ways.
    ''' </summary>
    Public Sub createTileObject(ByVal x As Double, ByVal y As Double, ByVal len As Double, _
                           ByVal wid As Double, ByVal name As String, ByVal clr As System.Drawing.Color, ByVal align As Integer, ByVal count As Integer, ByVal num As Integer)


        Dim actlen As Double = len
        Dim actwid As Double = wid
        Dim actx As Double = x
        Dim acty As Double = y
        Dim i As Integer
        ' Upper bound 3*num+1. The thirds loops below fill indices 0 to 3*num: two lines across
        ' the short side, plus 3*num-1 along the row.
        ReDim tileobject(count).lineobject(3 * num + 3 - 2)
        ' Holds the num-1 borders between tiles. For num = 1 there is one unused slot, and the
        ' loop draws nothing.
        ReDim tileobject(count).lineobject2(num - 1)

        Dim vRB As GraphicObjects.RectangleGraphic
        Dim L1 As GraphicObjects.LineGraphic
        Dim gObj1 As GraphicObjects.GraphicObject
        Dim x1, y1 As Double
        Dim m As Object = 0
        If (editobjTypeInput.Items.Contains("VENT TILES") = False) Then
            editobjTypeInput.Items.Add("VENT TILES")
        End If
        x1 = x
        y1 = y

        ' The outer rectangle's size is multiplied by num along the row only.
        If (align = 0) Then
            len = len * num
        Else
            wid = num * wid
        End If

        vRB = New GraphicObjects.RectangleGraphic(x, y, len, wid)
        vRB.LineColor = Color.Blue
        vRB.LineWidth = line_width / 5
        vRB.Fill = True
        vRB.FillColor = clr
        gObject = vRB
        gObject.Type = "TILE"
        gObject.Name = name
        gObject.Count = count

        DesignSurface1.drawingObjects.Add(gObject)

        DesignSurface1.Invalidate()
        ' Stored before the loops, which take line lengths from this rectangle's Height or Width.
        tileobject(count).tileGraphicobject = gObject
        ' movements of x and y
        If (align = 0) Then
            ' The first border is one tile in from the start. Each later border is another tile
            ' on.
            x = x + actlen
        Else
            y = y + actwid
        End If

        'For the internal square of the tiles.
        For i = 0 To num - 2
            'for the row fo tiles
            If (align = 0) Then
                ' Borders cross the whole rectangle and use the thicker line_width/5 so they stand
                ' out from the thirds lines.
                L1 = New GraphicObjects.LineGraphic(x, y, x, (y + tileobject(count).tileGraphicobject.Height), line_width / 5, Color.Blue)
            Else
                L1 = New GraphicObjects.LineGraphic(x, y, (x + tileobject(count).tileGraphicobject.Width), y, line_width / 5, Color.Blue)
            End If

            L1.LineColor = Color.Blue
            L1.LineWidth = line_width / 5
            gObject = L1
            gObject.Type = "GRID"
            gObject.Name = "tileline2"
            gObject.Count = count
            gObject.num = i

            DesignSurface1.drawingObjects.Add(gObject)
            DesignSurface1.Invalidate()

            'changing the direction to create the next row
            If (align = 0) Then
                x = x + actlen
            Else
                y = y + actwid
            End If
            ' Borders are numbered 0 to num-2 in both num and the array index.
            tileobject(count).lineobject2(i) = gObject
        Next

        'movements of x and y
        x = x1
        y = y1
        ' Spacings are a third of the tile width along y and a third of the tile length along x,
        ' so the thirds match the tile edges.
        Dim dely = actwid / 3
        ' m is one counter for both thirds loops, so the numbers go on from the horizontal lines
        ' into the vertical ones.
        Dim delx = actlen / 3
        y = y + dely
        ' Drawing  horizontal line only in the direction of the movements
        If (align = 0) Then
            ' In a row along x, the horizontal direction spans only the tile width, so two lines
            ' at one third and two thirds are enough.
            For i = 0 To 1
                L1 = New GraphicObjects.LineGraphic(x, y, (x + tileobject(count).tileGraphicobject.Width), y, line_width / 10, Color.Blue)
                L1.LineWidth = line_width / 10
                L1.LineColor = Color.Blue
                gObj1 = L1
                gObj1.Type = "GRID"
                gObj1.Name = "tileline"
                gObj1.Count = count
                gObj1.num = m

                DesignSurface1.drawingObjects.Add(gObj1)
                DesignSurface1.Invalidate()
                tileobject(count).lineobject(m) = gObj1
                y = y + dely
                m = m + 1
            Next
        Else
            ' In a column, the horizontal lines fall every third of actwid over the whole height.
            ' Example: num 3 gives 8 lines, and the ones at 3 and 6 thirds lie on the tile
            ' borders.
            For i = 0 To num * 3 - 2

                L1 = New GraphicObjects.LineGraphic(x, y, (x + tileobject(count).tileGraphicobject.Width), y, line_width / 10, Color.Blue)

                L1.LineWidth = line_width / 10
                L1.LineColor = Color.Blue
                gObj1 = L1
                gObj1.Type = "GRID"
                gObj1.Name = "tileline"
                gObj1.Count = count
                gObj1.num = m

                DesignSurface1.drawingObjects.Add(gObj1)
                DesignSurface1.Invalidate()
                tileobject(count).lineobject(m) = gObj1
                y = y + dely
                m = m + 1
            Next
        End If
        'movements of x and y
        x = x1
        y = y1
        x = x + delx
        'vertical lines in the direction of the movement
        If (align = 0) Then
            ' In a row, vertical lines fall every third of actlen over the whole length. Example:
            ' num 3 and actlen 20 give 8 lines, from x+6.67 to x+53.33.
            For j = 0 To num * 3 - 2
                L1 = New GraphicObjects.LineGraphic(x, y, x, (y + tileobject(count).tileGraphicobject.Height), line_width / 10, Color.Blue)
                L1.LineWidth = line_width / 10
                L1.LineColor = Color.Blue
                gObj1 = L1
                gObj1.Type = "GRID"
                gObj1.Name = "tileline"
                gObj1.Count = count
                gObj1.num = m

                DesignSurface1.drawingObjects.Add(gObj1)
                DesignSurface1.Invalidate()
                x = x + delx
                tileobject(count).lineobject(m) = gObj1
                m = m + 1
            Next
        Else
            ' In a column, the vertical direction spans only one tile length, so two lines split
            ' it into thirds.
            For j = 0 To 1

                L1 = New GraphicObjects.LineGraphic(x, y, x, (y + tileobject(count).tileGraphicobject.Height), line_width / 10, Color.Blue)
                L1.LineWidth = line_width / 10
                L1.LineColor = Color.Blue
                gObj1 = L1
                gObj1.Type = "GRID"
                gObj1.Name = "tileline"
                gObj1.Count = count
                gObj1.num = m

                DesignSurface1.drawingObjects.Add(gObj1)
                DesignSurface1.Invalidate()
                x = x + delx
                tileobject(count).lineobject(m) = gObj1
                m = m + 1
            Next

        End If
        ' Selects the outer rectangle, so the whole row of tiles is the active object.
        DesignSurface1.SelectedObject = tileobject(count).tileGraphicobject
    End Sub


End Class
