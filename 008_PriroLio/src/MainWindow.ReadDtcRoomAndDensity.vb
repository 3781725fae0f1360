' Loads a saved .dtc layout file. The user picks a file, and its text is split at fixed section
' tags (ROOM, CRAC, RACK, TILE, BLOCKS, BAFFLE, CABLE, GRILL, Supplemental Cooling, Density
' Specifications, Advanced Post processing Parameters). Each section's lines are copied into a
' scratch RichTextBox and handed to that section's reader. The general parameters are read first
' because the version number they return is passed to every later reader, which uses it to decide
' which lines its section contains. ReadRoom fills the room object, unit codes, tile settings and
' menu states, and ReadDesitySpeci fills the density settings; both reopen their buffer as a
' stream and must consume lines in exactly the stored order.
Imports System.Math, System.IO
Imports System.Text

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tile grid offsets restored by ReadRoom: read from the file when the version is 2.04 or
    ''' later, otherwise set to 0.
    ''' </summary>
    Dim OFF_X As Double, OFF_Z As Double

    ''' <summary>
    ''' Echo pane for the loaded file: it receives the header line, then every line read from the
    ''' first line after the ROOM tag through to the end of the file.
    ''' </summary>
    Dim rtbOutPut As RichTextBox

    ''' <summary>
    ''' Exactly one of ftTile and mmTile is checked after ReadRoom runs: mmTile when TILE_SIZE is
    ''' below 2, ftTile otherwise.
    ''' </summary>
    Friend WithEvents ftTile As System.Windows.Forms.MenuItem
    Friend WithEvents mmTile As System.Windows.Forms.MenuItem

#Region " Load and save Menu Handlers "

    '******************************************************************************************************
    'Section to deal with Reading and Writing into the dtc file 
    '******************************************************************************************************
    Private Sub ReadDTCFile()
        'this line is to read dtc file
        Dim dtcheadtag As String = ""
        ' Scratch buffer holding one section's text; it is replaced with a new RichTextBox before
        ' each section is collected.
        Dim rtbTemp As RichTextBox
        Dim errmsgs As String
        ' Format version returned by ReadGeneralpara; every later reader takes it to decide which
        ' optional lines are present.
        Dim ver_num As Double
        ' Declared outside the Try so the Catch block can close whichever streams were opened
        ' before a failure.
        Dim FS As FileStream = Nothing
        Dim SR As StreamReader = Nothing
        Try

            ' The form's shared dialog is reset first so settings from an earlier use do not carry
            ' over, and it is then configured for .dtc files only.
            Dim OpenFileDialog1 As OpenFileDialog
            OpenFileDialog1 = Me.OpenFilename
            OpenFilename.Reset()
            OpenFileDialog1.AddExtension = True
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.Filter = "dtc Files(*.dtc)|*.dtc"
            OpenFileDialog1.DefaultExt = "dtc"
            OpenFileDialog1.InitialDirectory = Directory.GetCurrentDirectory()
            OpenFileDialog1.Title = "Load dtc file"
            OpenFileDialog1.RestoreDirectory = True
            Dim filename As String
            rtbTemp = New RichTextBox
            ' The wait cursor is set before the dialog opens and restored both after the Try body
            ' and in the Catch, so a cancel or an error leaves the normal cursor.
            Cursor = Cursors.WaitCursor
            If OpenFileDialog1.ShowDialog = DialogResult.OK Then
                filename = OpenFileDialog1.FileName()
                ' FileMode.Open throws if the file no longer exists; that exception reaches the
                ' Catch, which shows its message.
                FS = New FileStream(filename, FileMode.Open)

                SR = New StreamReader(FS)
                errmsgs = ""
                ' The first line is the header, which decides whether the global variables block
                ' is collected at all.
                dtcheadtag = SR.ReadLine

                ' Only this exact header starts collection. With any other first line, dtcheadtag
                ' never equals a section tag, so none of the section blocks below collects lines.
                If dtcheadtag = "Global Variables,2.15" Then
                    rtbOutPut.AppendText(dtcheadtag)
                    rtbOutPut.AppendText(vbCr & vbLf)
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)

                    ' Collects the global lines, including the ROOM line that stops the loop, so
                    ' the buffer runs from the header to the next section's tag.
                    Do While dtcheadtag <> "ROOM"
                        dtcheadtag = SR.ReadLine
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ' Must run before any other reader, because the version it returns is passed to
                ' all of them.
                ver_num = ReadGeneralpara(rtbTemp)
                errmsgs = ""

                ' Each section block follows one pattern. It starts a fresh buffer with the tag
                ' that stopped the previous loop, then reads lines up to and including the next
                ' section's tag. The reader skips that first tag line. Example: the ROOM buffer
                ' holds "ROOM", the room lines, then "CRAC".
                If dtcheadtag = "ROOM" Then
                    rtbTemp = New RichTextBox
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    Do While dtcheadtag <> "CRAC"
                        dtcheadtag = SR.ReadLine
                        rtbOutPut.AppendText(dtcheadtag)
                        rtbOutPut.AppendText(vbCr & vbLf)
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ' ReadRoom also sets the tile size, offsets and unit codes, besides the room
                ' fields.
                ReadRoom(rtbTemp, ver_num)
                errmsgs = ""

                If dtcheadtag = "CRAC" Then
                    rtbTemp = New RichTextBox
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    Do While dtcheadtag <> "RACK"
                        dtcheadtag = SR.ReadLine
                        rtbOutPut.AppendText(dtcheadtag)
                        rtbOutPut.AppendText(vbCr & vbLf)
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ' Sections are handed over in file order; the CRAC buffer ends with the RACK tag
                ' that stopped its loop.
                ReadCRACByPrefix(rtbTemp, ver_num)
                errmsgs = ""

                If dtcheadtag = "RACK" Then
                    rtbTemp = New RichTextBox
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    Do While dtcheadtag <> "TILE"
                        dtcheadtag = SR.ReadLine
                        rtbOutPut.AppendText(dtcheadtag)
                        rtbOutPut.AppendText(vbCr & vbLf)
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ReadRackByPrefix(rtbTemp, ver_num)
                errmsgs = ""

                If dtcheadtag = "TILE" Then
                    rtbTemp = New RichTextBox
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    Do While dtcheadtag <> "BLOCKS"
                        dtcheadtag = SR.ReadLine
                        rtbOutPut.AppendText(dtcheadtag)
                        rtbOutPut.AppendText(vbCr & vbLf)
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ' The TILE buffer runs from its tag to the BLOCKS tag.
                ReadTileByPrefix(rtbTemp, ver_num)

                errmsgs = ""

                If dtcheadtag = "BLOCKS" Then
                    rtbTemp = New RichTextBox
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    Do While dtcheadtag <> "BAFFLE"
                        dtcheadtag = SR.ReadLine
                        rtbOutPut.AppendText(dtcheadtag)
                        rtbOutPut.AppendText(vbCr & vbLf)
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ReadBlockByPrefix(rtbTemp, ver_num)
                errmsgs = ""

                If dtcheadtag = "BAFFLE" Then
                    rtbTemp = New RichTextBox
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    Do While dtcheadtag <> "CABLE"
                        dtcheadtag = SR.ReadLine
                        rtbOutPut.AppendText(dtcheadtag)
                        rtbOutPut.AppendText(vbCr & vbLf)
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ReadBaffleByPrefix(rtbTemp, ver_num)
                errmsgs = ""

                If dtcheadtag = "CABLE" Then
                    rtbTemp = New RichTextBox
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    Do While dtcheadtag <> "GRILL"
                        dtcheadtag = SR.ReadLine
                        rtbOutPut.AppendText(dtcheadtag)
                        rtbOutPut.AppendText(vbCr & vbLf)
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ReadCableByPrefix(rtbTemp, ver_num)
                errmsgs = ""

                If dtcheadtag = "GRILL" Then
                    rtbTemp = New RichTextBox
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    Do While dtcheadtag <> "Supplemental Cooling"
                        dtcheadtag = SR.ReadLine
                        rtbOutPut.AppendText(dtcheadtag)
                        rtbOutPut.AppendText(vbCr & vbLf)
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ReadGrillByPrefix(rtbTemp, ver_num)
                errmsgs = ""

                If dtcheadtag = "Supplemental Cooling" Then
                    rtbTemp = New RichTextBox
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    Do While dtcheadtag <> "Density Specifications"
                        dtcheadtag = SR.ReadLine
                        rtbOutPut.AppendText(dtcheadtag)
                        rtbOutPut.AppendText(vbCr & vbLf)
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ' The Supplemental Cooling buffer ends with the Density Specifications tag.
                ReadSupCoolByPrefix(rtbTemp, ver_num)
                errmsgs = ""

                If dtcheadtag = "Density Specifications" Then
                    rtbTemp = New RichTextBox
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    Do While dtcheadtag <> "Advanced Post processing Parameters"
                        dtcheadtag = SR.ReadLine

                        rtbOutPut.AppendText(dtcheadtag)
                        rtbOutPut.AppendText(vbCr & vbLf)
                        rtbTemp.AppendText(dtcheadtag)
                        rtbTemp.AppendText(vbCr & vbLf)
                        errmsgs = errmsgs & " | " & dtcheadtag
                    Loop
                End If
                ' After this call dtcheadtag holds the tag that stopped the density loop, which
                ' becomes the first line of the final buffer.
                ReadDesitySpeci(rtbTemp, ver_num)
                errmsgs = ""

                ' The last buffer has no closing tag. It takes every remaining line until Peek
                ' returns -1 at end of stream, so ReadRemaning sees the rest of the file.
                rtbTemp = New RichTextBox

                rtbTemp.AppendText(dtcheadtag)
                rtbTemp.AppendText(vbCr & vbLf)
                Do While Not SR.Peek = -1
                    dtcheadtag = SR.ReadLine
                    rtbOutPut.AppendText(dtcheadtag)
                    rtbOutPut.AppendText(vbCr & vbLf)
                    rtbTemp.AppendText(dtcheadtag)
                    rtbTemp.AppendText(vbCr & vbLf)
                    errmsgs = errmsgs & " | " & dtcheadtag
                Loop
                ReadRemaning(rtbTemp, ver_num)

                ' Streams are closed here only on the success path; the Catch closes them when
                ' reading fails.
                SR.Close()
                FS.Close()
                FS.Dispose()
            End If

            ' Clears only the local reference; the form's OpenFilename still holds the dialog for
            ' the next load.
            OpenFileDialog1 = Nothing
            Cursor = Cursors.Default
        Catch ex As Exception
            ' Because each section reader catches its own errors, this handler mainly sees
            ' failures from opening the file or from this method's own reading.
            If SR IsNot Nothing Then SR.Close()
            If FS IsNot Nothing Then FS.Close()
            Cursor = Cursors.Default
            ' Shows the error and the last line read, which indicates how far parsing got before the failure.
            MsgBox(ex.Message & vbCrLf & dtcheadtag, MsgBoxStyle.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the room and the global tile, unit and mesh settings from the ROOM section. Fields
    ''' appear in a fixed order, and which optional groups are present depends on ver_num. After all
    ''' values are set, the UI refresh routines run.
    ''' </summary>
    Sub ReadRoom(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double)
        ' The file's numbers are written with "." as the decimal separator, under any regional
        ' setting, and are read back the same way.
        Dim nfi As New System.Globalization.NumberFormatInfo
        ' Number lines are parsed with "." as the decimal separator, whatever the regional
        ' settings.
        nfi.NumberDecimalSeparator = "."
        Try
            Dim bytes() As Byte
            Dim asciiEncoder As New ASCIIEncoding
            Dim value As String
            ' The buffer text is turned back into a stream so it can be read line by line.
            ' ReadLine splits on CR, LF or CRLF, so each appended line comes back as one line.
            ' Characters outside ASCII become "?".
            bytes = asciiEncoder.GetBytes(rtbTemp.Text)
            Dim mStream As New MemoryStream(bytes)
            Dim SReader As New StreamReader(mStream)
            ' Skips the ROOM tag that opens the buffer.
            SReader.ReadLine()
            objRoom.RoomName = SReader.ReadLine
            objRoom.RoomLength = Convert.ToDouble(SReader.ReadLine, nfi)
            objRoom.RoomWidth = Convert.ToDouble(SReader.ReadLine, nfi)
            objRoom.RoomHeight = Convert.ToDouble(SReader.ReadLine, nfi)
            objRoom.PlenumHeight = Convert.ToDouble(SReader.ReadLine, nfi)
            ' Only these exact version numbers store the raised-floor and return-plenum lines. For
            ' any other number, none of these four lines is read and defaults apply, so the
            ' following fields come from the next lines. Example: a 2.15 file reads all four; a
            ' 1.0 file gets a raised floor and no return plenum.
            If (ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15) Then
                ' Text lines such as "True" are converted implicitly to the Boolean property.
                objRoom.RaisedFloor = SReader.ReadLine
                objRoom.Retplenum = SReader.ReadLine
                objRoom.RetPlenumhtinput = Convert.ToDouble(SReader.ReadLine, nfi)
                objRoom.RetPlenumhtunit = SReader.ReadLine


            Else
                objRoom.RaisedFloor = True
                objRoom.Retplenum = False
                objRoom.RetPlenumhtinput = 0.0
                objRoom.RetPlenumhtunit = 0
            End If
            If objRoom.RaisedFloor Then
                raisedFloor.Checked = True
            Else
                nonRaisedFloor.Checked = True
            End If
            objRoom.RoomLUnit = SReader.ReadLine
            objRoom.RoomWUnit = SReader.ReadLine
            objRoom.RoomHUnit = SReader.ReadLine
            objRoom.RoomPUnit = SReader.ReadLine
            value = SReader.ReadLine
            ' The colour is stored as one packed ARGB integer; the string is converted implicitly
            ' before FromArgb.
            objRoom.Roomcolor = Color.FromArgb(value)
            objRoom.IsroomFill = SReader.ReadLine
            objRoom.IsroomVisibility = SReader.ReadLine

            ' Only files of these versions store a layout line; others take layout 0.
            If (ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15) Then
                objRoom.RoomLayout = SReader.ReadLine

            Else
                objRoom.RoomLayout = 0
            End If
            ' Each layout value checks one menu item: 0 checks MenuItem27, 1 MenuItem31, 2
            ' MenuItem30, 3 MenuItem28, 4 MenuItem29. Any other value leaves the menu checks
            ' unchanged.
            Select Case objRoom.RoomLayout
                Case 0
                    MenuItem27.Checked = True
                    MenuItem28.Checked = False
                    MenuItem29.Checked = False
                    MenuItem30.Checked = False
                    MenuItem31.Checked = False
                Case 1
                    MenuItem27.Checked = False
                    MenuItem28.Checked = False
                    MenuItem29.Checked = False
                    MenuItem30.Checked = False
                    MenuItem31.Checked = True
                Case 2
                    MenuItem27.Checked = False
                    MenuItem28.Checked = False
                    MenuItem29.Checked = False
                    MenuItem30.Checked = True
                    MenuItem31.Checked = False
                Case 3
                    MenuItem27.Checked = False
                    MenuItem28.Checked = True
                    MenuItem29.Checked = False
                    MenuItem30.Checked = False
                    MenuItem31.Checked = False
                Case 4
                    MenuItem27.Checked = False
                    MenuItem28.Checked = False
                    MenuItem29.Checked = True
                    MenuItem30.Checked = False
                    MenuItem31.Checked = False
            End Select
            ' Tile offsets with their unit codes exist only from 2.15. Older files get offsets
            ' computed below instead.
            If (ver_num >= 2.15) Then
                objRoom.Tileoffsetx = Convert.ToDouble(SReader.ReadLine, nfi)
                objRoom.Tileoffsetxunit = SReader.ReadLine
                objRoom.Tileoffsetz = Convert.ToDouble(SReader.ReadLine, nfi)
                objRoom.Tileoffsetzunit = SReader.ReadLine
            End If

            ' From 2.04, the file stores the display unit codes, tile size code and value, snap
            ' flag, grid offsets and mesh choice, in this order. Older files get fixed defaults:
            ' cpUnit 6, other units 0, a 2 tile size, snapping off, zero offsets and the fine
            ' mesh.
            If (ver_num >= 2.04) Then
                cpUnit = SReader.ReadLine

                frUnit = SReader.ReadLine

                ldUnit = SReader.ReadLine

                presUnit = SReader.ReadLine

                pwUnit = SReader.ReadLine

                tmUnit = SReader.ReadLine

                velUnit = SReader.ReadLine

                tileszId = SReader.ReadLine
                TILE_SIZE = Convert.ToDouble(SReader.ReadLine, nfi)
                DO_TILE_SNAP = SReader.ReadLine
                OFF_X = Convert.ToDouble(SReader.ReadLine, nfi)
                OFF_Z = Convert.ToDouble(SReader.ReadLine, nfi)
                ' The mesh checkboxes take the stored Boolean text directly, so the file decides
                ' which one is checked.
                coarseMesh.Checked = SReader.ReadLine
                medMesh.Checked = SReader.ReadLine
                fineMesh.Checked = SReader.ReadLine

            Else
                cpUnit = 6

                frUnit = 0

                ldUnit = 0

                presUnit = 0

                pwUnit = 0

                tmUnit = 0

                velUnit = 0
                tileszId = 0
                TILE_SIZE = 2
                DO_TILE_SNAP = False
                OFF_X = 0
                OFF_Z = 0

                coarseMesh.Checked = False
                medMesh.Checked = False
                fineMesh.Checked = True

            End If

            If (ver_num < 2.15) Then
                ' TILE_SIZE here holds the file's tile size, read or defaulted just above. Files
                ' older than 2.15 stored no offsets, so each layout is rebuilt as layout 0 with
                ' explicit offsets. TILE_SIZE below 2 selects the 1.96848 ft pitch. Example: a 20
                ' ft length fits 10 tiles (19.6848 ft), leaving 0.3152 ft, so layout 0 offsets by
                ' 0.1576 ft.
                If (TILE_SIZE < 2) Then 'metric tile size
                    ' Remainders are taken in feet via returnToFeet, and the results are stored
                    ' with unit code 0. Each layout then becomes 0 with explicit offsets: layout 0
                    ' centres the grid, 3 uses no offset, 4 offsets z only, 1 offsets x only, and
                    ' 2 offsets both axes by the full remainder.
                    Select Case objRoom.RoomLayout
                        Case 0
                            objRoom.Tileoffsetx = 0.5 * (returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) / 1.96848)) * 1.96848)
                            objRoom.Tileoffsetxunit = 0
                            objRoom.Tileoffsetz = 0.5 * (returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) / 1.96848)) * 1.96848)
                            objRoom.Tileoffsetzunit = 0
                            objRoom.RoomLayout = 0
                        Case 3
                            objRoom.Tileoffsetx = 0
                            objRoom.Tileoffsetxunit = 0
                            objRoom.Tileoffsetz = 0
                            objRoom.Tileoffsetzunit = 0
                            objRoom.RoomLayout = 0
                        Case 4
                            objRoom.Tileoffsetx = 0
                            objRoom.Tileoffsetxunit = 0
                            objRoom.Tileoffsetz = returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) / 1.96848)) * 1.96848
                            objRoom.Tileoffsetzunit = 0
                            objRoom.RoomLayout = 0
                        Case 2
                            objRoom.Tileoffsetx = returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) / 1.96848)) * 1.96848
                            objRoom.Tileoffsetxunit = 0
                            objRoom.Tileoffsetz = returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) / 1.96848)) * 1.96848
                            objRoom.Tileoffsetzunit = 0
                            objRoom.RoomLayout = 0
                        Case 1
                            objRoom.Tileoffsetx = returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) / 1.96848)) * 1.96848
                            objRoom.Tileoffsetxunit = 0
                            objRoom.Tileoffsetz = 0
                            objRoom.Tileoffsetzunit = 0
                            objRoom.RoomLayout = 0
                    End Select
                Else 'english tilesize
                    ' Same mapping with a 2 ft pitch. Example: a 21 by 15 ft room leaves 1 ft on
                    ' each axis. Layout 0 then gets 0.5 ft on both axes, layout 2 gets 1 ft on
                    ' both, layout 1 gets 1 ft on x only, layout 4 gets 1 ft on z only, and layout
                    ' 3 gets none.
                    Select Case objRoom.RoomLayout
                        Case 0
                            objRoom.Tileoffsetx = 0.5 * (returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) / 2)) * 2)
                            objRoom.Tileoffsetxunit = 0
                            objRoom.Tileoffsetz = 0.5 * (returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) / 2)) * 2)
                            objRoom.Tileoffsetzunit = 0
                            objRoom.RoomLayout = 0
                        Case 3
                            objRoom.Tileoffsetx = 0
                            objRoom.Tileoffsetxunit = 0
                            objRoom.Tileoffsetz = 0
                            objRoom.Tileoffsetzunit = 0
                            objRoom.RoomLayout = 0
                        Case 4
                            objRoom.Tileoffsetx = 0
                            objRoom.Tileoffsetxunit = 0
                            objRoom.Tileoffsetz = returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) / 2)) * 2
                            objRoom.Tileoffsetzunit = 0
                            objRoom.RoomLayout = 0
                        Case 2
                            objRoom.Tileoffsetx = returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) / 2)) * 2
                            objRoom.Tileoffsetxunit = 0
                            objRoom.Tileoffsetz = returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit) / 2)) * 2
                            objRoom.Tileoffsetzunit = 0
                            objRoom.RoomLayout = 0
                        Case 1
                            objRoom.Tileoffsetx = returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) - CDbl(Math.Floor(returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) / 2)) * 2
                            objRoom.Tileoffsetxunit = 0
                            objRoom.Tileoffsetz = 0
                            objRoom.Tileoffsetzunit = 0
                            objRoom.RoomLayout = 0
                    End Select
                End If
            End If

            ' The temperature and pressure unit codes are mirrored into TempUnit and PressureUnit,
            ' whether read or defaulted above.
            TempUnit = tmUnit
            PressureUnit = presUnit

            ' The two snap menu items are set as opposites, so exactly one is checked.
            offTileSnap.Checked = Not DO_TILE_SNAP
            onTileSnap.Checked = DO_TILE_SNAP
            ' The same threshold of 2 as the layout conversion decides which tile size menu item
            ' is checked.
            If (TILE_SIZE < 2) Then
                ftTile.Checked = False
                mmTile.Checked = True
            Else
                ftTile.Checked = True
                mmTile.Checked = False
            End If

            ' Closes this method's own reader and memory stream; the caller's file stream is
            ' unaffected.
            SReader.Close()
            mStream.Close()
            mStream.Dispose()

            ' The refresh steps run only after every room field, unit code and menu state is set,
            ' so they work from the loaded values. PerformClick raises the update button's Click
            ' handler as if it had been clicked.
            DesignSurface1.SelectedObject = roomGraphicobject
            editroomupdate()
            roomUpdate()
            updateBttn.PerformClick()
        Catch ex As Exception
            ' Any parse failure ends up here. Fields assigned before the failing line keep their
            ' new values, and the caller still goes on to the CRAC section because the exception
            ' stops here.
            MsgBox("Error is in ReadRoom", MsgBoxStyle.OkOnly)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the density method, value, value unit, height and height unit, in that order, after
    ''' skipping the tag line. It copies them into DensityModule only after all five lines have
    ''' parsed.
    ''' </summary>
    Sub ReadDesitySpeci(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double)
        Dim nfi As New System.Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."
        Try
            Dim bytes() As Byte
            Dim asciiEncoder As New ASCIIEncoding
            bytes = asciiEncoder.GetBytes(rtbTemp.Text)
            Dim mStream As New MemoryStream(bytes)
            Dim SReader As New StreamReader(mStream)
            SReader.ReadLine()
            density.method = SReader.ReadLine
            density.density = Convert.ToDouble(SReader.ReadLine, nfi)
            density.denunit = SReader.ReadLine
            density.height = Convert.ToDouble(SReader.ReadLine, nfi)
            density.hghunit = SReader.ReadLine
            ' Because the copy comes after all reads, a parse failure above leaves DensityModule
            ' unchanged, although density may already hold some new values.
            DensityModule.method = density.method
            DensityModule.density = density.density
            DensityModule.denunit = density.denunit
            DensityModule.height = density.height
            DensityModule.hghunit = density.hghunit

            SReader.Close()
            mStream.Close()
            mStream.Dispose()

        Catch ex As Exception
            ' Errors are caught here, so ReadDTCFile continues to the remaining lines even when
            ' the density section cannot be parsed.
            MsgBox("Error is in ReadDensity para", MsgBoxStyle.OkOnly)
        End Try
    End Sub

#End Region

End Class
