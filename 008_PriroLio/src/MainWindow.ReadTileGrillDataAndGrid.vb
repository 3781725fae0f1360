' Loads simulated airflow results for floor tiles and grills from text journal files into each
' object's flowdata, and draws or removes rectangles and a labelled tile grid on DesignSurface2.
' Each file path is built from SimUserModule.SimLoc and SimName, with a per-case subfolder when
' parametric mode is on and a case is picked in cmbParaSimForCV. Values are read line by line in
' the same order as the tile and grill arrays, so the journal line order must match the object
' order. Each drawn shape is also kept in a form-level ArrayList so the matching delete method can
' later remove it from the surface.
Imports System.IO
Imports Welvoro.CoolSim
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Drawing.Drawing2D
Imports System
Imports System.Drawing
Imports PriroLio.GraphicObjects
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Text
Imports System.Security
Imports Microsoft.Win32

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rectangles added by either drawRec overload, kept so delRec can remove them. It must hold an
    ''' ArrayList before drawRec runs, since drawRec calls Add on it.
    ''' </summary>
    Dim arlDataGraphicObject As ArrayList

    ''' <summary>
    ''' Each vertical and horizontal grid line made by CreateGrid_new; delGrid_new deletes these
    ''' from the surface.
    ''' </summary>
    Dim arlGridObject2 As ArrayList       'to store data as graphicobject
    ''' <summary>
    ''' Incremented once per grid line in CreateGrid_new and not reset there, so it keeps growing
    ''' across repeated grid builds.
    ''' </summary>
    Dim gridObjectCount1 As Integer


    ''' <summary>
    ''' Fills flowdata for every flagged tile from two files read in step: tiles whose
    ''' AdaptiveTileFlag entry is 0 take the next line of pp-tilerow.jou, the others take the next
    ''' line of pp-adaptivetile.jou. In parametric mode the case suffix drops the first five
    ''' characters of the selected item, so an item reading "Case 7" gives "7" and the path
    ''' ...\SimName\SimName7\pp-tilerow.jou. If parametric mode is on but nothing is selected the
    ''' path stays Nothing, File.Exists returns False and the method stops after the message.
    ''' </summary>
    Public Sub readTileData()
        Dim i, count As Integer
        Dim tilefilename As String = Nothing
        Dim tileadaptivefilename As String = Nothing
        Dim objStreamReader As StreamReader
        Dim objStreamReader2 As StreamReader
        Dim RegexToDoLineFeed As New Regex(" = ") 'used for string split function
        Dim theArrayOfTempLines() As String 'used for string split function
        Dim theArrayOfTempLines1() As String 'used for string split function
        Dim theTempLine As String  'used for string split function
        Dim theTempLine1 As String  'used for string split function
        Dim RegexToDoLineFeed1 As New Regex(" = ") 'used for string split function
        Dim j As Integer
        If (ArrAllParaSim.Count > 0) And (ParaSimFlag = 1) Then
            If (cmbParaSimForCV.SelectedIndex <> -1) Then
                Dim caseSelected As String = cmbParaSimForCV.SelectedItem.ToString().Substring(5, cmbParaSimForCV.SelectedItem.ToString().Length - 5)
                tilefilename = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & caseSelected.ToString() & "\pp-tilerow.jou"

            End If
        Else
            tilefilename = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\pp-tilerow.jou"

        End If
        If (Not System.IO.File.Exists(tilefilename)) Then
            MsgBox("File does not exist at the specified path: " & tilefilename, MsgBoxStyle.Critical, "CoolSim")
            Exit Sub
        End If

        If (ArrAllParaSim.Count > 0) And (ParaSimFlag = 1) Then
            If (cmbParaSimForCV.SelectedIndex <> -1) Then
                Dim caseSelected As String = cmbParaSimForCV.SelectedItem.ToString().Substring(5, cmbParaSimForCV.SelectedItem.ToString().Length - 5)
                tileadaptivefilename = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & caseSelected.ToString() & "\pp-adaptivetile.jou"

            End If
        Else
            tileadaptivefilename = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\pp-adaptivetile.jou"

        End If
        If (Not System.IO.File.Exists(tileadaptivefilename)) Then
            MsgBox("File does not exist at the specified path: " & tileadaptivefilename, MsgBoxStyle.Critical, "CoolSim")
            Exit Sub
        End If


        ' Both readers stay open for the whole loop because each file is consumed sequentially
        ' across all tiles rather than per tile.
        objStreamReader = New StreamReader(tilefilename)
        objStreamReader2 = New StreamReader(tileadaptivefilename)
        Try
        RegexToDoLineFeed = New Regex(" = ")
        RegexToDoLineFeed1 = New Regex(" = ")
        count = 0

        For i = 0 To tile_count - 1 Step 1
            If tileobject(i).flag Then
                ' ReDim without Preserve zeroes the array and gives indexes 0 to num, while the
                ' loop below writes only 0 to num-1, so index num stays 0.
                ReDim tileobject(i).flowdata(tileobject(i).num)
                For j = 0 To tileobject(i).num - 1 Step 1
                    ' Lines are consumed only by tiles of the matching kind, so the third standard
                    ' tile overall reads the third line of the standard file no matter how many
                    ' adaptive tiles sit between them.
                    If (tileobject(i).AdaptiveTileFlag(j) = 0) Then
                        theTempLine = objStreamReader.ReadLine()
                        ' When the standard file runs out ReadLine returns Nothing and the tile
                        ' keeps the zero set by ReDim instead of failing.
                        If theTempLine IsNot Nothing Then
                            ' Each line is expected as "label = value"; a line without " = "
                            ' splits into one element and index 1 throws, which the Finally still
                            ' handles by closing both readers.
                            theArrayOfTempLines = System.Text.RegularExpressions.Regex.Split(theTempLine, " = ")
                            tileobject(i).flowdata(j) = CDbl(theArrayOfTempLines(1))
                            ' The sign is flipped before unit conversion, so a stored -0.5 becomes
                            ' 0.5; Math.Round with 0 digits then rounds halves to even, so 2.5
                            ' becomes 2 and 3.5 becomes 4.
                            tileobject(i).flowdata(j) = -1 * tileobject(i).flowdata(j)
                            tileobject(i).flowdata(j) = convertTOcfm(tileobject(i).flowdata(j))
                            tileobject(i).flowdata(j) = Math.Round(tileobject(i).flowdata(j), 0)
                        End If
                    Else
                        ' Same parsing as the standard branch, but from the adaptive file, which
                        ' has its own independent read position.
                        theTempLine1 = objStreamReader2.ReadLine()
                        If theTempLine1 IsNot Nothing Then
                            theArrayOfTempLines1 = System.Text.RegularExpressions.Regex.Split(theTempLine1, " = ")
                            tileobject(i).flowdata(j) = CDbl(theArrayOfTempLines1(1))
                            tileobject(i).flowdata(j) = -1 * tileobject(i).flowdata(j)
                            tileobject(i).flowdata(j) = convertTOcfm(tileobject(i).flowdata(j))
                            tileobject(i).flowdata(j) = Math.Round(tileobject(i).flowdata(j), 0)
                        End If
                    End If
                Next
            End If
        Next
        Finally
            ' Runs even when a parse or conversion throws, so neither journal file is left locked.
            objStreamReader.Close()
            objStreamReader2.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Reads one flow value per flagged grill from pp-grill-data.jou, choosing the path the same
    ''' way as readTileData. Each grill uses two lines: the value is on the first, and the second is
    ''' read and discarded at the end of the iteration.
    ''' </summary>
    Public Sub readGrillData()
        Dim i, count As Integer
        Dim grillfilename As String = Nothing

        Dim objStreamReader As StreamReader
        Dim RegexToDoLineFeed As New Regex(" = ") 'used for string split function
        Dim theArrayOfTempLines() As String 'used for string split function
        If (ArrAllParaSim.Count > 0) And (ParaSimFlag = 1) Then
            If (cmbParaSimForCV.SelectedIndex <> -1) Then
                Dim caseSelected As String = cmbParaSimForCV.SelectedItem.ToString().Substring(5, cmbParaSimForCV.SelectedItem.ToString().Length - 5)
                grillfilename = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & caseSelected.ToString() & "\pp-grill-data.jou"

            End If
        Else
            grillfilename = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\pp-grill-data.jou"

        End If
        If (Not System.IO.File.Exists(grillfilename)) Then
            ' This message omits the path, unlike the tile messages.
            MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
            Exit Sub
        End If

        objStreamReader = New StreamReader(grillfilename)
        Try
        RegexToDoLineFeed = New Regex(" = ")
        count = 0
        For i = 0 To gril_count - 1 Step 1

            If grilobject(i).flag Then
                ' There is no end-of-file check here: if the file has fewer lines than flagged
                ' grills, ReadLine returns Nothing and Regex.Split throws ArgumentNullException.
                theArrayOfTempLines = System.Text.RegularExpressions.Regex.Split(objStreamReader.ReadLine(), " = ")
                grilobject(i).flowdata = CDbl(theArrayOfTempLines(1))
                ' Same sign flip, conversion and half-to-even rounding as the tile values.
                grilobject(i).flowdata = -1 * grilobject(i).flowdata
                grilobject(i).flowdata = convertTOcfm(grilobject(i).flowdata)
                grilobject(i).flowdata = Math.Round(grilobject(i).flowdata, 0)
                ' Skips the second line of the pair so the next flagged grill reads its own value
                ' line.
                objStreamReader.ReadLine()
            End If
        Next
        Finally
            objStreamReader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Adds a filled or outlined rectangle with the given type and name to the design surface and
    ''' records it in arlDataGraphicObject for delRec. The outline width comes from the form's
    ''' line_width divided by five, not from lthick.
    ''' </summary>
    Public Sub drawRec(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, ByVal clr As Color, ByVal cnt As Integer, ByVal fil As Boolean, ByVal lcolor As Color, ByVal lthick As Double, ByVal [type] As String, ByVal name As String)
        Dim recObject As GraphicObject
        Dim rectGraphic As New RectangleGraphic(x, y, len, wid)
        rectGraphic.Fill = fil
        rectGraphic.FillColor = clr
        rectGraphic.LineWidth = line_width / 5
        rectGraphic.LineColor = lcolor
        recObject = rectGraphic
        recObject.Type = [type]
        recObject.Name = name
        Me.DesignSurface2.drawingObjects.Add(recObject)
        arlDataGraphicObject.Add(recObject)
        ' Invalidate queues a repaint so the new rectangle appears without waiting for another
        ' redraw.
        Me.DesignSurface2.Invalidate()
    End Sub

    ''' <summary>
    ''' Same as the named overload but always tags the rectangle "GRID" and leaves its Name unset.
    ''' </summary>
    Public Sub drawRec(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, ByVal clr As Color, ByVal cnt As Integer, ByVal fil As Boolean, ByVal lcolor As Color, ByVal lthick As Double)
        Dim recObject As GraphicObject
        Dim rectGraphic As New RectangleGraphic(x, y, len, wid)
        rectGraphic.Fill = fil
        rectGraphic.FillColor = clr
        rectGraphic.LineWidth = line_width / 5
        rectGraphic.LineColor = lcolor
        recObject = rectGraphic
        recObject.Type = "GRID"
        Me.DesignSurface2.drawingObjects.Add(recObject)
        arlDataGraphicObject.Add(recObject)
        Me.DesignSurface2.Invalidate()
    End Sub

    ''' <summary>
    ''' Removes each recorded rectangle from the surface. Setting gobj to Nothing only clears the
    ''' local variable, so the entries stay in arlDataGraphicObject after the call.
    ''' </summary>
    Public Sub delRec()
        Dim gobj As GraphicObject
        Dim i As Integer
        For i = 0 To arlDataGraphicObject.Count - 1 Step 1
            gobj = CType(arlDataGraphicObject(i), GraphicObject)
            If Not (gobj Is Nothing) Then
                Me.DesignSurface2.DeleteObject(gobj)
                gobj = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the same temperature unit letter on both the min and max CRAC labels; an index outside
    ''' 0 to 3 leaves both labels as they were.
    ''' </summary>
    Public Sub disCRACTempunit(ByVal tid As Integer)
        Select Case tid
            Case 0
                minCracUnit.Text = "F"
                maxCracUnit.Text = "F"
            Case 1
                minCracUnit.Text = "K"
                maxCracUnit.Text = "K"
            Case 2
                minCracUnit.Text = "C"
                maxCracUnit.Text = "C"
            Case 3
                minCracUnit.Text = "R"
                maxCracUnit.Text = "R"
        End Select
    End Sub

    ''' <summary>
    ''' Capacity counterpart of disCRACTempunit with indexes 0 to 6; any other index changes
    ''' nothing.
    ''' </summary>
    Public Sub disCRACCCapunit(ByVal tid As Integer)
        Select Case tid
            Case 0
                minCracUnit.Text = "kW"
                maxCracUnit.Text = "kW"
            Case 1
                minCracUnit.Text = "W"
                maxCracUnit.Text = "W"
            Case 2
                minCracUnit.Text = "lbf-ft/sec"
                maxCracUnit.Text = "lbf-ft/sec"
            Case 3
                minCracUnit.Text = "hp"
                maxCracUnit.Text = "hp"
            Case 4
                minCracUnit.Text = "Btu/h"
                maxCracUnit.Text = "Btu/h"
            Case 5
                minCracUnit.Text = "erg/sec"
                maxCracUnit.Text = "erg/sec"
            Case 6
                minCracUnit.Text = "Ton"
                maxCracUnit.Text = "Ton"


        End Select
    End Sub

    ''' <summary>
    ''' Deletes the grid lines, the letter labels kept in arlRowObject1 and the number labels kept
    ''' in arlColObject1 from the surface; none of the three lists is emptied.
    ''' </summary>
    Public Sub delGrid_new()
        Dim gobj As GraphicObject
        Dim i As Integer

        For i = 0 To arlGridObject2.Count - 1 Step 1
            gobj = CType(arlGridObject2(i), GraphicObject)
            If Not (gobj Is Nothing) Then
                Me.DesignSurface2.DeleteObject(gobj)
                gobj = Nothing
            End If
        Next
        Dim gobj3 As GraphicObject
        For i = 0 To arlRowObject1.Count - 1 Step 1
            gobj3 = CType(arlRowObject1(i), GraphicObject)
            If Not (gobj3 Is Nothing) Then
                Me.DesignSurface2.DeleteObject(gobj3)
                gobj3 = Nothing
            End If
        Next
        Dim gobj2 As GraphicObject
        For i = 0 To arlColObject1.Count - 1 Step 1
            gobj2 = CType(arlColObject1(i), GraphicObject)
            If Not (gobj2 Is Nothing) Then
                Me.DesignSurface2.DeleteObject(gobj2)
                gobj2 = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws a tile grid over the room: i+1 vertical lines with letter labels under them and j+1
    ''' horizontal lines with number labels beside them, all scaled by convertGraphLength. i and j
    ''' are the whole tile counts along the length and width, and the first-row and first-column
    ''' offsets place the leftover partial tile according to objRoom.RoomLayout.
    ''' </summary>
    Public Sub CreateGrid_new(ByVal len As Double, ByVal wid As Double, ByVal clr As Color, ByVal add As Boolean)
        Dim gridObject, colObject, rowObject As GraphicObject
        Dim Linegridobject As LineGraphic        'to store vertical and Horizontal lines
        Dim textrowgridobject As TextGraphic     'to store row name
        Dim textcolgridobject As TextGraphic     'to store Column name
        Dim k As Integer
        Dim Newx, NewY As Double
        Dim i, j As Integer
        Dim gridtext1 As String
        Dim CSize, Xincrement, Yincrement As Double
        Dim TextSize As Double
        Dim PixelSize As Double
        Dim MainLabelX As Double
        Dim LineIncrement As Double
        Dim offsetX As Double
        Dim offsetY As Double
        Dim firstRowOffset As Double
        Dim firstColOffset As Double
        Dim offsetlenX As Double
        Dim offsetlenY As Double
        Dim a, b As Double
        firstRowOffset = returntofeetindex(objRoom.Tileoffsetx, objRoom.Tileoffsetxunit) * convertGraphLength
        firstColOffset = returntofeetindex(objRoom.Tileoffsetz, objRoom.Tileoffsetzunit) * convertGraphLength

        ' For layout 0 the tile offsets from objRoom are taken off the room size before counting
        ' tiles, so only the area after the offset is tiled.
        Dim Roomdimension_X As Double = len * convertGraphLength - firstRowOffset
        Dim Roomdimension_Y As Double = wid * convertGraphLength - firstColOffset

        a = len
        b = wid
        len = len * convertGraphLength
        wid = wid * convertGraphLength

        Xincrement = TILE_SIZE * convertGraphLength
        Yincrement = TILE_SIZE * convertGraphLength

        ' In the branch below, a layout value other than 0 to 4 leaves i and j at 0, so only one
        ' line is drawn each way and the offsets from the top of the method remain.
        If (TILE_SIZE < 2) Then

            Select Case objRoom.RoomLayout
                Case 0
                    ' The 0.000001 keeps an exact fit from losing a tile to rounding: a length of
                    ' 10 with tiles of 2 computes as 5.0000005 and floors to 5, not 4.
                    i = Math.Floor((Roomdimension_X + 0.000001) / Xincrement)
                    j = Math.Floor((Roomdimension_Y + 0.000001) / Yincrement)
                    firstRowOffset = returntofeetindex(objRoom.Tileoffsetx, objRoom.Tileoffsetxunit) * convertGraphLength
                    firstColOffset = returntofeetindex(objRoom.Tileoffsetz, objRoom.Tileoffsetzunit) * convertGraphLength
                Case 4
                    i = Math.Floor(len / Xincrement)
                    j = Math.Floor(wid / Yincrement)
                    firstRowOffset = 0
                    firstColOffset = (b - j * TILE_SIZE) * convertGraphLength
                Case 3
                    i = Math.Floor(len / Xincrement)
                    j = Math.Floor(wid / Yincrement)
                    firstRowOffset = 0
                    firstColOffset = 0
                Case 1
                    i = Math.Floor(len / Xincrement)
                    j = Math.Floor(wid / Yincrement)
                    ' The partial tile goes at the start: a length of 21 with tiles of 2 gives i =
                    ' 10 and a first-row offset of 1, scaled. Layouts 4 and 2 do the same along
                    ' the width, layout 3 puts no offset on either axis.
                    firstRowOffset = (a - i * TILE_SIZE) * convertGraphLength
                    firstColOffset = 0
                Case 2
                    i = Math.Floor(len / Xincrement)
                    j = Math.Floor(wid / Yincrement)
                    firstRowOffset = (a - i * TILE_SIZE) * convertGraphLength
                    firstColOffset = (b - j * TILE_SIZE) * convertGraphLength
            End Select
        Else
            ' Repeats the layouts above, but the leftover is computed with a fixed tile length of
            ' 2 instead of TILE_SIZE.
            Select Case objRoom.RoomLayout
                Case 0
                    i = Math.Floor((Roomdimension_X + 0.000001) / Xincrement)
                    j = Math.Floor((Roomdimension_Y + 0.000001) / Yincrement)
                    firstRowOffset = returntofeetindex(objRoom.Tileoffsetx, objRoom.Tileoffsetxunit) * convertGraphLength
                    firstColOffset = returntofeetindex(objRoom.Tileoffsetz, objRoom.Tileoffsetzunit) * convertGraphLength
                Case 4
                    i = Math.Floor(len / Xincrement)
                    j = Math.Floor(wid / Yincrement)
                    firstRowOffset = 0
                    firstColOffset = (b - j * 2) * convertGraphLength
                Case 3
                    i = Math.Floor(len / Xincrement)
                    j = Math.Floor(wid / Yincrement)
                    firstRowOffset = 0
                    firstColOffset = 0
                Case 1
                    i = Math.Floor(len / Xincrement)
                    j = Math.Floor(wid / Yincrement)
                    firstRowOffset = (a - i * 2) * convertGraphLength
                    firstColOffset = 0
                Case 2
                    i = Math.Floor(len / Xincrement)
                    j = Math.Floor(wid / Yincrement)
                    firstRowOffset = (a - i * 2) * convertGraphLength
                    firstColOffset = (b - j * 2) * convertGraphLength
            End Select
        End If

        ' Vertical lines start at the first-row offset and run the full scaled width from
        ' Origin_y, and the column offset is applied only to the horizontal lines later.
        MainLabelX = Origin_x + firstRowOffset
        LineIncrement = Origin_y
        NewY = Origin_y
        sdx = 0
        sdz = 0


        Dim count As Integer
        count = 0
        TextSize = (11 * convertGraphLength) / 12
        ' Labels are half a tile high for rooms wider than 80 units and 0.9 of half a tile
        ' otherwise, capped at 12 pixels; a 30-pixel tile gives 15 or 13.5, both cut to 12.
        If (roomGraphicobject.Width / convertGraphLength) > 80 Then
            TextSize = (1 * Xincrement) / 2
        Else
            TextSize = (0.9 * Xincrement) / 2

        End If
        If (TextSize) > 12 Then
            TextSize = 12
        End If
        Dim gridfont As New Font(FontFamily.GenericMonospace, CSng(TextSize), FontStyle.Bold, GraphicsUnit.Pixel)
        ' The loop runs to i inclusive because i columns need i+1 boundary lines.
        For k = 0 To i Step 1
            Linegridobject = New LineGraphic(MainLabelX, LineIncrement, MainLabelX, LineIncrement + wid, 1, clr)
            gridtext1 = findtheAlphabet(k)
            If (k > 25) Then
                If (DesignSurface2.BackColor.ToArgb = Color.Black.ToArgb) Then
                    ' Letter labels sit a quarter tile right of their line at the bottom edge of
                    ' the grid, in GreenYellow on a black surface and Blue otherwise.
                    textrowgridobject = New TextGraphic(CType(MainLabelX + (Xincrement / 4), Integer), CType(LineIncrement + wid, Integer), gridtext1, gridfont, Color.GreenYellow)
                Else
                    textrowgridobject = New TextGraphic(CType(MainLabelX + (Xincrement / 4), Integer), CType(LineIncrement + wid, Integer), gridtext1, gridfont, Color.Blue)
                End If

            Else
                If (DesignSurface2.BackColor.ToArgb = Color.Black.ToArgb) Then
                    textrowgridobject = New TextGraphic(CType(MainLabelX + (Xincrement / 4), Integer), CType(LineIncrement + wid, Integer), gridtext1, gridfont, Color.GreenYellow)
                Else
                    textrowgridobject = New TextGraphic(CType(MainLabelX + (Xincrement / 4), Integer), CType(LineIncrement + wid, Integer), gridtext1, gridfont, Color.Blue)
                End If
            End If
            Linegridobject.LineWidth = line_width / 10
            gridObject = Linegridobject
            gridObject.Type = "GRID"
            gridObject.Name = "rgrid"
            Me.DesignSurface2.drawingObjects.Add(gridObject)
            gridObjectCount1 = gridObjectCount1 + 1
            arlGridObject2.Add(gridObject)
            Dim remainder As Integer
            Math.DivRem(k, 2, remainder)

            ' Only lines before the last one start a column, and only even k gets a label, so
            ' columns 0, 2, 4 and so on are lettered; the counter still counts the skipped odd
            ' columns.
            If (k < i) Then
                If (remainder = 0) Then
                    rowObject = textrowgridobject
                    rowObject.Type = "GRID"
                    rowObject.Name = "rowTex"
                    arlRowObject1.Add(rowObject)
                    ' Letter labels are always kept in arlRowObject1 but are put on the surface
                    ' only while showcolumn is set.
                    If showcolumn Then
                        Me.DesignSurface2.drawingObjects.Add(rowObject)
                    End If

                    rowObjectCount1 = rowObjectCount1 + 1
                Else
                    rowObject = Nothing
                    rowObjectCount1 = rowObjectCount1 + 1
                End If
            End If
            Me.DesignSurface2.Invalidate()
            MainLabelX = MainLabelX + Xincrement
            count = count + 1
        Next k
        ' Horizontal lines start at Origin_x and move down from the column offset by one tile each
        ' step, spanning the full scaled length.
        MainLabelX = Origin_x
        LineIncrement = Origin_y + firstColOffset
        For k = 0 To j Step 1
            ' Numbers start at 1, so with the even-only rule below rows are labelled 1, 3, 5 and
            ' so on.
            gridtext1 = (k + 1).ToString()
            If (DesignSurface2.BackColor.ToArgb = Color.Black.ToArgb) Then
                textrowgridobject = New TextGraphic(CType(MainLabelX, Integer), CType(LineIncrement + Yincrement / 4, Integer), gridtext1, gridfont, Color.GreenYellow)
            Else
                textrowgridobject = New TextGraphic(CType(MainLabelX, Integer), CType(LineIncrement + Yincrement / 4, Integer), gridtext1, gridfont, Color.Blue)
            End If
            Dim m As TextGraphic = textrowgridobject
            ' Moves the label left by twice the font size in points so it sits outside the grid's
            ' left edge.
            m.X = m.X - 2 * gridfont.SizeInPoints

            Linegridobject = New LineGraphic(MainLabelX, LineIncrement, MainLabelX + len, LineIncrement, 1, clr)
            Linegridobject.LineWidth = line_width / 10
            gridObject = Linegridobject
            gridObject.Type = "GRID"
            gridObject.Name = "rgrid"
            Me.DesignSurface2.drawingObjects.Add(gridObject)
            gridObjectCount1 = gridObjectCount1 + 1
            arlGridObject2.Add(gridObject)
            Dim remainder As Integer
            Math.DivRem(k, 2, remainder)

            If (k < j) Then
                If (remainder = 0) Then
                    colObject = textrowgridobject
                    colObject.Type = "GRID"
                    colObject.Name = "colTex"
                    arlColObject1.Add(colObject)
                    ' Number labels are always kept in arlColObject1 but reach the surface only
                    ' while showRow is set.
                    If showRow Then
                        Me.DesignSurface2.drawingObjects.Add(colObject)
                    End If

                    colObjectCount1 = colObjectCount1 + 1
                Else
                    colObject = Nothing
                    colObjectCount1 = colObjectCount1 + 1
                End If

            End If
            Me.DesignSurface2.Invalidate()
            LineIncrement = LineIncrement + Yincrement
            count = count + 1
        Next k
    End Sub

End Class
