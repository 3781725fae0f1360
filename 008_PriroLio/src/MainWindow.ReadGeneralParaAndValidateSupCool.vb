' Supplies helper routines for the main form: a recursive directory copy, checks for reserved file
' names, reading per-run status from a simulation log, ordering the sub-ducts on one side of a
' main duct, and parsing a general-parameters block and a supplemental-cooling record out of
' RichTextBox text. ReadGeneralpara and ValidateSupCool both turn the box text into ASCII bytes
' and read it one line at a time, so the order of reads must match the order of lines exactly.
' ReadGeneralpara returns the file version, and ValidateSupCool takes that same value as ver_num
' to decide which optional lines exist. ReadGeneralpara also sets the shared SimLoc and SimName,
' which CheckParaSimStatus later uses to find its log.
Imports System.Drawing.Color
Imports System.Math
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions


Imports PriroLio.CoolSim
Imports System.String
Imports System.Char
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Fileds"

    ''' <summary>
    ''' Text form of the version number parsed by ReadGeneralpara; it is written there and nowhere
    ''' else in this class.
    ''' </summary>
    Private identifier As String

    ''' <summary>
    ''' Room count, read in ReadGeneralpara as the first line after the optional ambient and wall
    ''' values.
    ''' </summary>
    Private room_count As Integer

    ''' <summary>
    ''' Grid object count, read after the grille and supplemental-cooling lines in ReadGeneralpara.
    ''' </summary>
    Private gridObjectCount As Integer


#End Region

    ''' <summary>
    ''' Copies every file and subfolder of Src into Dest and overwrites files with the same name.
    ''' Returns True when the copy completes. Returns the default False if the user cancels the
    ''' overwrite prompt. Recursive calls pass bQuiet as True, so only the top-level call can show
    ''' the prompt.
    ''' </summary>
    Public Function CopyDirectory(ByVal Src As String, ByVal Dest As String, Optional ByVal bQuiet As Boolean = False) As Boolean

        ' A missing source is reported by an exception rather than by a False result.
        If Directory.Exists(Src) = False Then Throw New DirectoryNotFoundException("The directory " & Src & " does not exists")

        ' And evaluates both operands, so Directory.Exists runs even when bQuiet is True; the
        ' prompt shows only when both are true.
        If Directory.Exists(Dest) = True And bQuiet = False Then
            If MessageBox.Show("directory " & Dest & " already exists." & vbCrLf & "If you continue, any files with the same name will be overwritten", "Continue?", _
                        MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then Exit Function
        End If

        ' Dest must be non-empty, or Substring(-1, 1) throws. The trailing separator lets plain
        ' concatenation with file names form valid paths, for example "C:\out" becomes "C:\out\"
        ' and then "C:\out\a.txt".
        If Dest.Substring(Dest.Length - 1, 1) <> Path.DirectorySeparatorChar Then Dest += Path.DirectorySeparatorChar
        If Directory.Exists(Dest) = False Then Directory.CreateDirectory(Dest)

        ' GetFileSystemEntries returns full paths of both files and subdirectories, which the loop
        ' tells apart with Directory.Exists.
        Dim sFiles() As String = Directory.GetFileSystemEntries(Src)

        For Each sFile As String In sFiles

            ' now check if this item is a folder
            If Directory.Exists(sFile) Then

                ' if it's a folder, do a recursive copy, passing in
                ' an updated source and destination
                CopyDirectory(sFile, Dest & Path.GetFileName(sFile), True)
            Else
                ' The overwrite argument True replaces any existing target file instead of
                ' throwing.
                File.Copy(sFile, Dest & Path.GetFileName(sFile), True)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns 1 when the name is "parametric.out" in any letter case, otherwise 0.
    ''' </summary>
    Function checkNameParametricOut(ByVal name As String) As Integer
        If name.ToLower = "parametric.out" Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns 1 for any of three names, compared case-insensitively: "parametric.out",
    ''' "coolsimpara.log" or "list_of_files.txt". Returns 0 for anything else, so "Parametric.OUT"
    ''' also gives 1.
    ''' </summary>
    Function checkName(ByVal name As String) As Integer
        If name.ToLower = "parametric.out" Then
            Return 1
        ElseIf name.ToLower = "coolsimpara.log" Then
            Return 1
        ElseIf name.ToLower = "list_of_files.txt" Then
            Return 1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Builds a 101-slot array (indices 0 to 100) of run statuses from CoolSimpara.log in
    ''' SimLoc\SimName\. Slots with no matching line stay Nothing. If the log is absent, every slot
    ''' is Nothing. Any exception, such as a non-numeric suffix or an index above 100, makes the
    ''' function return Nothing.
    ''' </summary>
    Function CheckParaSimStatus() As String()
        Try
            Dim sline As String
            Dim sstring3 As String
            Dim sstring1() As String
            Dim nLocation As Integer

            Dim RunCount As Integer
            RunCount = 0

            Dim parastatus(100) As String

            Dim simFolder As String

            SimName = SimName
            ' SimLoc and SimName must already be set, normally by ReadGeneralpara, before this
            ' path is usable.
            simFolder = SimLoc + "\" + SimName + "\"
            If System.IO.File.Exists(simFolder + "CoolSimpara.log") = True Then

                Dim file1 As System.IO.StreamReader = New System.IO.StreamReader(simFolder + "CoolSimpara.log")
                sline = file1.ReadLine

                ' In VB a Nothing string compares equal to "", so the loop stops at end of file
                ' and also at the first blank line.
                While sline <> ""
                    sstring1 = New String(3) {}
                    sstring1 = sline.Split(" "c)
                    sstring3 = sstring1(0)
                    ' Each line's first space-separated token is expected to start with SimName
                    ' followed by the run number. With SimName "Room" and token "Room12", the
                    ' remainder "12" sends the third token to parastatus(12).
                    sstring3 = sstring3.Substring(SimName.Length)
                    nLocation = CInt(sstring3)
                    ' The third token (index 2) is stored; a line with fewer than three tokens
                    ' throws and ends the whole call through the Catch.
                    parastatus(nLocation) = sstring1(2)
                    sline = file1.ReadLine
                End While

                file1.Close()

            End If

            Return parastatus

        Catch ex As Exception
            Exit Try

        End Try
    End Function




    ''' <summary>
    ''' Returns the sub-ducts on one side of the main duct, ordered by the ReturntoFeetIndex value
    ''' of their start and start unit. For an "X" main duct, Flag 1 keeps "+Z" branches and Flag 0
    ''' keeps "-Z". For a "Z" main duct, Flag 1 keeps "+X" and Flag 0 keeps "-X". Other Flag values
    ''' return an empty list. Any other main-duct direction returns objDuct.ArrSubDuct itself,
    ''' unfiltered and unsorted.
    ''' </summary>
    Function ArrangeSubDucts(ByVal objDuct As MainDuctVO, ByVal Flag As Integer) As ArrayList


        Dim intI, intJ As Integer
        Dim SubDuct1, SubDuct2 As New SubDuctVO
        Dim dblStartX1, dblStartX2 As Double
        Dim SubDuctDetail As New SubDuctVO
        Dim arrSubDuct As New ArrayList

        Dim temp As New ArrayList
        ' This is the duct's own list; the filter steps below replace it with the new temp list,
        ' so sorting never reorders objDuct.ArrSubDuct.
        arrSubDuct = objDuct.ArrSubDuct
        If objDuct.Direction = "X" Then
            For intI = 0 To arrSubDuct.Count - 1
                SubDuctDetail = CType(arrSubDuct.Item(intI), SubDuctVO)
                If SubDuctDetail.Direction = "+Z" And Flag = 1 Then
                    temp.Add(SubDuctDetail)
                End If

                If SubDuctDetail.Direction = "-Z" And Flag = 0 Then
                    temp.Add(SubDuctDetail)
                End If
            Next

            arrSubDuct = temp
            ' Bubble sort: after pass intI the largest remaining start sits at the end. With Flag
            ' 1, starts 3, 1, 2 become 1, 2, 3.
            For intI = 0 To arrSubDuct.Count - 1
                For intJ = 0 To arrSubDuct.Count - 2 - intI
                    SubDuct1 = CType(arrSubDuct.Item(intJ), SubDuctVO)
                    SubDuct2 = CType(arrSubDuct.Item(intJ + 1), SubDuctVO)

                    dblStartX1 = ReturntoFeetIndex(SubDuct1.StartX, SubDuct1.StartXUnit)
                    dblStartX2 = ReturntoFeetIndex(SubDuct2.StartX, SubDuct2.StartXUnit)
                    If dblStartX1 > dblStartX2 Then
                        ' Only Flag 1 swaps. With Flag 0 each pair is written back in place, so
                        ' the "-" side keeps its input order.
                        If Flag = 1 Then
                            arrSubDuct.Item(intJ) = SubDuct2
                            arrSubDuct.Item(intJ + 1) = SubDuct1
                        Else
                            arrSubDuct.Item(intJ) = SubDuct1
                            arrSubDuct.Item(intJ + 1) = SubDuct2
                        End If

                    End If

                Next
            Next
        End If

        If objDuct.Direction = "Z" Then

            ' temp is still empty here because the X branch did not run, so only the Z-side filter
            ' adds entries.
            For intI = 0 To arrSubDuct.Count - 1
                SubDuctDetail = CType(arrSubDuct.Item(intI), SubDuctVO)
                If SubDuctDetail.Direction = "+X" And Flag = 1 Then
                    temp.Add(SubDuctDetail)
                End If
                If SubDuctDetail.Direction = "-X" And Flag = 0 Then
                    temp.Add(SubDuctDetail)
                End If
            Next

            arrSubDuct = temp
            For intI = 0 To arrSubDuct.Count - 1
                For intJ = 0 To arrSubDuct.Count - 2 - intI
                    SubDuct1 = CType(arrSubDuct.Item(intJ), SubDuctVO)
                    SubDuct2 = CType(arrSubDuct.Item(intJ + 1), SubDuctVO)

                    ' Sub-ducts off a Z main duct are also ordered by StartX and StartXUnit.
                    dblStartX1 = ReturntoFeetIndex(SubDuct1.StartX, SubDuct1.StartXUnit)
                    dblStartX2 = ReturntoFeetIndex(SubDuct2.StartX, SubDuct2.StartXUnit)
                    If dblStartX1 > dblStartX2 Then
                        If Flag = 1 Then
                            arrSubDuct.Item(intJ) = SubDuct2
                            arrSubDuct.Item(intJ + 1) = SubDuct1

                        Else
                            arrSubDuct.Item(intJ) = SubDuct1
                            arrSubDuct.Item(intJ + 1) = SubDuct2
                        End If
                    End If

                Next
            Next
        End If

        Return arrSubDuct

    End Function


    ''' <summary>
    ''' Parses the general-parameters block at the top of the box text and returns its version
    ''' number. On any exception it shows a message box and returns 0. The text is re-encoded as
    ''' ASCII, so non-ASCII characters become "?" before parsing. Besides the return value, it sets
    ''' the shared counts, scale, origin, simulation name and location, the default name text boxes,
    ''' and the intersect flags.
    ''' </summary>
    Function ReadGeneralpara(ByVal rtbTemp As System.Windows.Forms.RichTextBox) As Double
        Dim nfi As New System.Globalization.NumberFormatInfo
        ' A fixed "." separator makes number parsing independent of the machine's regional
        ' settings.
        nfi.NumberDecimalSeparator = "."
        Dim ver_num As Double
        Try
            Dim firstline As String
            Dim nu As Integer
            Dim ent As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
            Dim barraybuffer As Byte() = ent.GetBytes(rtbTemp.Text)
            Dim mstr As New System.IO.MemoryStream(barraybuffer)
            Dim readerp As New System.IO.StreamReader(mstr)
            firstline = readerp.ReadLine()
            Dim start As Regex = New Regex(",")
            ' A first line of 16 characters or fewer skips version parsing. ver_num then stays 0,
            ' the ambient and wall values are left unchanged, and no grille or
            ' supplemental-cooling lines are read below.
            If firstline.Length > 16 Then

                Dim strArr() As String
                strArr = System.Text.RegularExpressions.Regex.Split(firstline, ",")
                ' The version is the second comma-separated field, so a first line without a comma
                ' throws and ends in the Catch.
                ver_num = Convert.ToDouble(strArr(1), nfi)
                identifier = CStr(ver_num)
                ' Exact Double equality works because the text parses to the same value as the
                ' literal; for example, "2.050" parses equal to 2.05. Listed versions carry four
                ' extra lines; all others get the defaults 72, 0, 2 and 0.
                If ver_num = 0.1 Or ver_num = 1.02 Or ver_num = 1.001 Or ver_num = 1.002 Or ver_num = 1.003 Or ver_num = 1.004 Or _
                   ver_num = 1.005 Or ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or _
                   ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or _
                   ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then


                    AdroomTemp = Convert.ToDouble(readerp.ReadLine(), nfi)
                    AdroomTempUnit = CInt(readerp.ReadLine())
                    WallRes = Convert.ToDouble(readerp.ReadLine(), nfi)
                    wallResUnit = CInt(readerp.ReadLine())

                Else

                    AdroomTemp = 72
                    AdroomTempUnit = 0
                    WallRes = 2
                    wallResUnit = 0

                End If
            End If

            ' After the optional lines, seven counts follow in this fixed order.
            room_count = CInt(readerp.ReadLine())
            crack_count = CInt(readerp.ReadLine())
            rack_count = CInt(readerp.ReadLine())
            block_count = CInt(readerp.ReadLine())
            tile_count = CInt(readerp.ReadLine())
            baffle_count = CInt(readerp.ReadLine())
            cable_count = CInt(readerp.ReadLine())
            ' The grille count line exists only from 1.009 onward in the listed versions;
            ' otherwise it is 0 and no line is consumed.
            If ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or _
            ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                gril_count = CInt(readerp.ReadLine())
            Else
                gril_count = 0
            End If

            If ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or _
            ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                ' CBool accepts the text "True" or "False" as well as numeric text. The flag
                ' drives the Supplemental Cooling menu check state.
                supcoolOn = CBool(readerp.ReadLine())

                SupCool_count = CInt(readerp.ReadLine())
                If supcoolOn = True Then
                    editRoomSupplementalCooling.Checked = True
                Else
                    editRoomSupplementalCooling.Checked = False
                End If

            End If

            gridObjectCount = CInt(readerp.ReadLine())
            convertGraphLength = Convert.ToDouble(readerp.ReadLine(), nfi)
            Origin_x = Convert.ToDouble(readerp.ReadLine(), nfi)
            Origin_y = Convert.ToDouble(readerp.ReadLine(), nfi)

            ' SimName and SimLoc are read last and are later combined as SimLoc\SimName\ by
            ' CheckParaSimStatus.
            SimName = readerp.ReadLine()
            SimLoc = readerp.ReadLine()

            ' The existence of either journal file switches ModeModule.dis_mode2 to 1. It is never
            ' reset to another value here.
            If (System.IO.File.Exists(SimLoc + "\" + SimName + "\" + "rack-flux.jou") = True) Or _
          (System.IO.File.Exists(SimLoc + "\" + SimName + "\" + "mesh_count.jou") = True) Then

                ModeModule.dis_mode2 = 1
            End If


            ' Default names combine a prefix with the loaded count; crack_count 3 gives "CRAC_3".
            crackName.Text = "CRAC_" & (crack_count).ToString
            rackname.Text = "RackRow_" & (rack_count).ToString
            blockName.Text = "Block_" & (block_count).ToString
            tileName.Text = "TileRow_" & (tile_count).ToString
            baffleName.Text = "Baffle_" & (baffle_count).ToString
            createCableName.Text = "Cable_" & (cable_count).ToString
            createSupName.Text = "Sup_Cool_" & (SupCool_count).ToString

            ' Loading clears all three intersect flags and unchecks the matching menu item.
            create_intersect = False
            copy_intersect = False
            move_intersect = False
            menuIntersect.Checked = False
            readerp.Close()
            mstr.Close()
            mstr.Dispose()

            Return ver_num


        Catch ex As System.Exception
            MsgBox("Error is in ReadGeneralpara")
            Exit Try


        End Try
    End Function

    ''' <summary>
    ''' Checks that the box text holds exactly one well-formed supplemental-cooling record for
    ''' version ver_num. It appends three sentinel lines, parses the record from the start of the
    ''' text into a local array that is then discarded, and returns True only if the next three
    ''' lines are that sentinel. Versions outside the listed set return the default False. Any parse
    ''' exception shows a message box and returns False.
    ''' </summary>
    Function ValidateSupCool(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double) As Boolean
        Dim nfi As New System.Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."

        Try
            ' The sentinel ("Validate", "True", "320") stays appended to the box after the call. A
            ' record that is too short makes a field read hit "Validate" and throw; one that is
            ' too long leaves extra lines before the sentinel, so the check fails.
            rtbTemp.AppendText("Validate")
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(CStr(True))
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(CStr(320))
            rtbTemp.AppendText(vbNewLine)

            Dim ent As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
            Dim barraybuffer As Byte() = ent.GetBytes(rtbTemp.Text)
            Dim mstr As New System.IO.MemoryStream(barraybuffer)
            Dim readerp As New System.IO.StreamReader(mstr)

            Dim SupCoolobject(1) As SupCool
            Dim i As Integer
            Dim j As Integer
            Dim z As Integer

            ReDim SupCoolobject(1)

            z = 0

            If ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or _
                ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                SupCoolobject(z).arrowobject = Nothing
                SupCoolobject(z).lnobject = Nothing
                SupCoolobject(z).name = readerp.ReadLine()
                SupCoolobject(z).num = CInt(readerp.ReadLine())
                SupCoolobject(z).make = CInt(readerp.ReadLine())
                SupCoolobject(z).model = CInt(readerp.ReadLine())
                ' Up to 2.02, make XDV with model 1 is remapped to XDO model 0 before the geometry
                ' lines, so the XDO line layout is used for it.
                If ver_num <= 2.02 Then
                    If SupCoolobject(z).make = SupCoolList.XDV Then
                        If SupCoolobject(z).model = 1 Then
                            SupCoolobject(z).make = SupCoolList.XDO
                            SupCoolobject(z).model = 0
                        End If
                    End If
                End If

                ' flowdir is read here and again after the color; the later value is the one kept.
                SupCoolobject(z).align = CInt(readerp.ReadLine())
                SupCoolobject(z).flowdir = CInt(readerp.ReadLine())

                ' lineobject gets num entries (0 to num-1), while the per-unit arrays below get
                ' num+1.
                ReDim SupCoolobject(z).lineobject(SupCoolobject(z).num - 1)
                ' Geometry layout depends on make. XDV has 7 lines in x, y, z order plus stacked.
                ' XDO has 7 lines in x, z, y order plus freq. Any other make has 12 lines of
                ' position, size and units.
                If SupCoolobject(z).make = SupCoolList.XDV Then
                    SupCoolobject(z).XDV.sx = Convert.ToDouble(readerp.ReadLine(), nfi)
                    SupCoolobject(z).XDV.sy = Convert.ToDouble(readerp.ReadLine(), nfi)
                    SupCoolobject(z).XDV.sz = Convert.ToDouble(readerp.ReadLine(), nfi)
                    SupCoolobject(z).XDV.sxunit = CInt(readerp.ReadLine())
                    SupCoolobject(z).XDV.syunit = CInt(readerp.ReadLine())
                    SupCoolobject(z).XDV.szunit = CInt(readerp.ReadLine())
                    SupCoolobject(z).XDV.stacked = CBool(readerp.ReadLine())

                Else
                    If SupCoolobject(z).make = SupCoolList.XDO Then
                        ReDim SupCoolobject(z).XDO.lineobject(3)
                        SupCoolobject(z).XDO.sx = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).XDO.sz = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).XDO.sy = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).XDO.sxunit = CInt(readerp.ReadLine())
                        SupCoolobject(z).XDO.szunit = CInt(readerp.ReadLine())
                        SupCoolobject(z).XDO.syunit = CInt(readerp.ReadLine())
                        SupCoolobject(z).XDO.freq = CInt(readerp.ReadLine())
                    Else
                        SupCoolobject(z).Diff.sx = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).Diff.sz = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).Diff.sy = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).Diff.sxunit = CInt(readerp.ReadLine())
                        SupCoolobject(z).Diff.szunit = CInt(readerp.ReadLine())
                        SupCoolobject(z).Diff.syunit = CInt(readerp.ReadLine())
                        SupCoolobject(z).Diff.len = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).Diff.wid = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).Diff.hgh = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).Diff.lenunit = CInt(readerp.ReadLine())
                        SupCoolobject(z).Diff.widunit = CInt(readerp.ReadLine())
                        SupCoolobject(z).Diff.hghunit = CInt(readerp.ReadLine())
                    End If
                End If

                ' The color line is a single ARGB integer.
                SupCoolobject(z).color = FromArgb(CInt(readerp.ReadLine()))

                SupCoolobject(z).flowdir = CInt(readerp.ReadLine())

                SupCoolobject(z).inds = CBool(readerp.ReadLine())
                SupCoolobject(z).coolSpec = CInt(readerp.ReadLine())
                ReDim SupCoolobject(z).flowRate(SupCoolobject(z).num)
                ReDim SupCoolobject(z).flowRateUnit(SupCoolobject(z).num)
                ReDim SupCoolobject(z).coolCap(SupCoolobject(z).num)
                ReDim SupCoolobject(z).coolCapUnit(SupCoolobject(z).num)
                ReDim SupCoolobject(z).tempDrop(SupCoolobject(z).num)
                ReDim SupCoolobject(z).tempDropUnit(SupCoolobject(z).num)
                ReDim SupCoolobject(z).supTemp(SupCoolobject(z).num)
                ReDim SupCoolobject(z).supTempUnit(SupCoolobject(z).num)
                ReDim SupCoolobject(z).status(SupCoolobject(z).num)
                ReDim SupCoolobject(z).coilstatus(SupCoolobject(z).num)
                ReDim SupCoolobject(z).fanstatus(SupCoolobject(z).num)
                ReDim SupCoolobject(z).statObject(SupCoolobject(z).num)
                ReDim SupCoolobject(z).cross_statobject(SupCoolobject(z).num)
                ReDim SupCoolobject(z).cross_coilobject(SupCoolobject(z).num)
                ReDim SupCoolobject(z).coilObject(SupCoolobject(z).num)
                ReDim SupCoolobject(z).fan1object(SupCoolobject(z).num)
                ReDim SupCoolobject(z).fan2object(SupCoolobject(z).num)
                ReDim SupCoolobject(z).fan3object(SupCoolobject(z).num)
                ReDim SupCoolobject(z).fan(SupCoolobject(z).num)
                ReDim SupCoolobject(z).freq(SupCoolobject(z).num)
                ' Each of the num units reads its status lines, flow rate, flow unit, fan and
                ' freq, then a block chosen by coolSpec. coolSpec 0 reads capacity, 1 reads
                ' temperature drop, 2 reads a curve, 3 reads supply temperature. Any other
                ' coolSpec reads no extra lines.
                For i = 0 To SupCoolobject(z).num - 1
                    SupCoolobject(z).status(i) = CBool(readerp.ReadLine())
                    ' From 1.114 onward, fan and coil status have their own lines. Older records
                    ' copy status into fanstatus and set coilstatus to True without reading
                    ' anything.
                    If ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or _
                    ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                        SupCoolobject(z).fanstatus(i) = CBool(readerp.ReadLine())
                        SupCoolobject(z).coilstatus(i) = CBool(readerp.ReadLine())
                    Else
                        SupCoolobject(z).fanstatus(i) = SupCoolobject(z).status(i)
                        SupCoolobject(z).coilstatus(i) = True
                    End If

                    SupCoolobject(z).flowRate(i) = Convert.ToDouble(readerp.ReadLine(), nfi)
                    SupCoolobject(z).flowRateUnit(i) = CInt(readerp.ReadLine())
                    SupCoolobject(z).fan(i) = CInt(readerp.ReadLine())
                    SupCoolobject(z).freq(i) = CInt(readerp.ReadLine())
                    SupCoolobject(z).statObject(i) = Nothing
                    SupCoolobject(z).cross_coilobject(i) = Nothing
                    SupCoolobject(z).cross_statobject(i) = Nothing
                    SupCoolobject(z).coilObject(i) = Nothing

                    SupCoolobject(z).fan1object(i) = Nothing
                    SupCoolobject(z).fan2object(i) = Nothing
                    SupCoolobject(z).fan3object(i) = Nothing
                    If (SupCoolobject(z).coolSpec = 0) Then
                        SupCoolobject(z).coolCap(i) = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).coolCapUnit(i) = CInt(readerp.ReadLine())
                    End If

                    If (SupCoolobject(z).coolSpec = 1) Then
                        SupCoolobject(z).tempDrop(i) = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).tempDropUnit(i) = CInt(readerp.ReadLine())
                    End If

                    ' pcurve is a single structure per record, so with coolSpec 2 a curve block is
                    ' read for every unit and only the last unit's curve is kept.
                    If (SupCoolobject(z).coolSpec = 2) Then
                        SupCoolobject(z).pcurve.flowRate = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).pcurve.flowRateUnit = CInt(readerp.ReadLine())
                        SupCoolobject(z).pcurve.method = CInt(readerp.ReadLine())
                        SupCoolobject(z).pcurve.num = CInt(readerp.ReadLine())
                        SupCoolobject(z).pcurve.tstat = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).pcurve.tstatu = CInt(readerp.ReadLine())
                        SupCoolobject(z).pcurve.retu = CInt(readerp.ReadLine())
                        SupCoolobject(z).pcurve.tempu = CInt(readerp.ReadLine())
                        SupCoolobject(z).pcurve.dropu = CInt(readerp.ReadLine())
                        SupCoolobject(z).pcurve.heatu = CInt(readerp.ReadLine())

                        ReDim SupCoolobject(z).pcurve.data1(SupCoolobject(z).pcurve.num)
                        ReDim SupCoolobject(z).pcurve.data2(SupCoolobject(z).pcurve.num)
                        ReDim SupCoolobject(z).pcurve.data3(SupCoolobject(z).pcurve.num)
                        ReDim SupCoolobject(z).pcurve.data4(SupCoolobject(z).pcurve.num)
                        ReDim SupCoolobject(z).pcurve.data5(SupCoolobject(z).pcurve.num)
                        ReDim SupCoolobject(z).pcurve.atu(SupCoolobject(z).pcurve.num)
                        ReDim SupCoolobject(z).pcurve.hru(SupCoolobject(z).pcurve.num)
                        ReDim SupCoolobject(z).pcurve.stu(SupCoolobject(z).pcurve.num)
                        ReDim SupCoolobject(z).pcurve.tdu(SupCoolobject(z).pcurve.num)

                        ' Each curve point reads six lines plus one unit line when method is 0, 1
                        ' or 2. With method 0 and num 3, that is 21 lines.
                        For j = 0 To SupCoolobject(z).pcurve.num - 1
                            SupCoolobject(z).pcurve.data1(j) = Convert.ToDouble(readerp.ReadLine(), nfi)
                            SupCoolobject(z).pcurve.data2(j) = Convert.ToDouble(readerp.ReadLine(), nfi)

                            SupCoolobject(z).pcurve.data3(j) = Convert.ToDouble(readerp.ReadLine(), nfi)
                            SupCoolobject(z).pcurve.data4(j) = Convert.ToDouble(readerp.ReadLine(), nfi)

                            SupCoolobject(z).pcurve.data5(j) = Convert.ToDouble(readerp.ReadLine(), nfi)

                            SupCoolobject(z).pcurve.atu(j) = CInt(readerp.ReadLine())
                            If (SupCoolobject(z).pcurve.method = 0) Then
                                SupCoolobject(z).pcurve.hru(j) = CInt(readerp.ReadLine())

                            End If

                            If (SupCoolobject(z).pcurve.method = 1) Then
                                SupCoolobject(z).pcurve.stu(j) = CInt(readerp.ReadLine())
                            End If

                            If (SupCoolobject(z).pcurve.method = 2) Then
                                SupCoolobject(z).pcurve.tdu(j) = CInt(readerp.ReadLine())

                            End If
                        Next
                    End If


                    If (SupCoolobject(z).coolSpec = 3) Then
                        SupCoolobject(z).supTemp(i) = Convert.ToDouble(readerp.ReadLine(), nfi)
                        SupCoolobject(z).supTempUnit(i) = CInt(readerp.ReadLine())
                    End If
                Next

                SupCoolobject(z).flag = CBool(readerp.ReadLine())
                SupCoolobject(z).visibility = CBool(readerp.ReadLine())

                ' The three lines after the visibility flag must be the sentinel appended above
                ' for the record to count as valid.
                Dim a8 As String = readerp.ReadLine()
                Dim a9 As String = readerp.ReadLine()
                Dim a10 As Integer = CInt(readerp.ReadLine())
                readerp.Close()
                mstr.Close()
                mstr.Dispose()
                If a8 = "Validate" And CBool(a9) = True And a10 = 320 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As System.Exception
            MsgBox("Error is in ValidateSupCool")
            ValidateSupCool = False
            Exit Try
        End Try


    End Function


End Class
