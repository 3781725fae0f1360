' Parses block and baffle records stored as newline-separated text in a RichTextBox, one field per
' line in a fixed order; the block layout changes with the file version number. The Validate
' functions append three marker lines to the text and run the same parse into throwaway objects.
' They succeed only if the markers come back intact right after the last field, which shows the
' record had exactly the expected number of lines. The Save functions repeat that parse into form
' state: SaveBlock fills an element of the class-level blockObject array, and SaveBaffle appends a
' new object to arlBaffleObject. Each function catches any read or conversion failure, shows a
' message box and returns False instead of throwing.
Imports GraphicObjects
Imports System.IO
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports WELVOROCoolSimLib
Imports System.Math

Imports GraphicsSurface
Imports Welvoro.Comm.GraphicElements
Imports Welvoro.Comm
Imports Welvoro.CoolSim
Imports Welvoro.Comm.Util
Imports GraphicsSurface.libNextStair._Scrollbar
Imports System.Globalization

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    'Function to return true if file read accurately
    Function ValidateBlock(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double) As Boolean
        ' Doubles are parsed with an explicit "." separator, so a line such as "12.5" reads as
        ' 12.5 whatever the machine's culture is. Integers go through CInt and booleans through
        ' CBool instead.
        Dim NumberFormatInfo As New NumberFormatInfo()
        NumberFormatInfo.NumberDecimalSeparator = "."
        Dim s As System.IO.MemoryStream

        Try
            ' Appends three marker lines ("Validate", the text of True, and 320) to the box
            ' itself, so the caller's RichTextBox still holds them after this call returns.
            rtbTemp.AppendText("Validate")
            rtbTemp.AppendText(vbCrLf)
            rtbTemp.AppendText(CStr(True))
            rtbTemp.AppendText(vbCrLf)
            rtbTemp.AppendText(CStr(5 * 64))
            rtbTemp.AppendText(vbCrLf)

            Dim Encoding As ASCIIEncoding = New ASCIIEncoding()
            Dim byteTemp() As Byte

            ' The whole text, markers included, becomes ASCII bytes and is read back line by line;
            ' each ReadLine below consumes exactly one field.
            byteTemp = Encoding.GetBytes(rtbTemp.Text)
            s = New System.IO.MemoryStream(byteTemp)

            Dim sr As New StreamReader(s)

            ' Local scratch array that shadows the class-level blockObject, so validation leaves
            ' form state alone; only element 0 is filled.
            Dim blockObject(1) As block
            ReDim blockObject(1)

            Dim i As Integer

            i = 0

            blockObject(i).name = sr.ReadLine
            blockObject(i).loc = CInt(sr.ReadLine())
            blockObject(i).textobject = Nothing
            ' Files older than 1.0052 number loc differently: 1 and 2 both become 1, then 3
            ' becomes 2. The order matters, because testing 3 first would turn it into 2 and the
            ' next test would then drop it to 1.
            If (ver_num < 1.0052) Then
                If (blockObject(i).loc = 1 Or blockObject(i).loc = 2) Then
                    blockObject(i).loc = 1
                End If
                If (blockObject(i).loc = 3) Then
                    blockObject(i).loc = 2
                End If
            End If
            ' new_loc has its own line only after 2.09; earlier records copy the possibly remapped
            ' loc and consume no line.
            If (ver_num > 2.09) Then
                blockObject(i).new_loc = CInt(sr.ReadLine())
            Else
                blockObject(i).new_loc = blockObject(i).loc
            End If
            blockObject(i).visibility = True
            blockObject(i).type = CInt(sr.ReadLine())
            blockObject(i).cub.lUnit = CInt(sr.ReadLine())
            blockObject(i).cub.wUnit = CInt(sr.ReadLine())
            blockObject(i).cub.hUnit = CInt(sr.ReadLine())
            blockObject(i).cub.xUnit = CInt(sr.ReadLine())
            blockObject(i).cub.yunit = CInt(sr.ReadLine())
            blockObject(i).cub.zUnit = CInt(sr.ReadLine())
            blockObject(i).cub.length = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).cub.width = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).cub.height = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).cub.Xdist = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).cub.Ydist = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).cub.Zdist = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            ' Exact Double comparisons against a fixed list of versions decide whether vert and
            ' plane occupy two lines. For example, 2.11 reads them, while 2.12 or 2.16 reads
            ' nothing here and takes the defaults below.
            If (ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15) Then
                'for beta 1.113 and 1.114
                blockObject(i).cyl.vert = CBool(sr.ReadLine())
                blockObject(i).cyl.plane = CInt(sr.ReadLine())
            Else
                blockObject(i).cyl.vert = True
                blockObject(i).cyl.plane = PLANEd.xy
            End If


            blockObject(i).cyl.rUnit = CInt(sr.ReadLine())
            blockObject(i).cyl.hUnit = CInt(sr.ReadLine())
            blockObject(i).cyl.xUnit = CInt(sr.ReadLine())
            blockObject(i).cyl.yUnit = CInt(sr.ReadLine())
            blockObject(i).cyl.zunit = CInt(sr.ReadLine())
            blockObject(i).cyl.Rad = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).cyl.height = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).cyl.Xcent = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).cyl.Ycent = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).cyl.zcent = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)

            'reg info
            blockObject(i).poly.reg.hUnit = CInt(sr.ReadLine())
            blockObject(i).poly.reg.lUnit = CInt(sr.ReadLine())
            blockObject(i).poly.reg.sXUnit = CInt(sr.ReadLine())
            blockObject(i).poly.reg.sYUnit = CInt(sr.ReadLine())
            blockObject(i).poly.reg.sZUnit = CInt(sr.ReadLine())
            blockObject(i).poly.reg.height = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).poly.reg.length = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).poly.reg.startX = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).poly.reg.StartY = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).poly.reg.startz = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).poly.reg.num = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)

            blockObject(i).poly.type = CInt(sr.ReadLine())
            blockObject(i).poly.irreg.num = CInt(sr.ReadLine())
            ' For cub-type blocks a vertex count of -1 becomes 0, so the ReDim below gets an upper
            ' bound of -1, which yields an empty array, and the loop reads no vertex lines.
            If (blockObject(i).poly.irreg.num = -1) Then
                If blockObject(i).type = [CType].cub Then
                    blockObject(i).poly.irreg.num = 0
                End If
            End If

            blockObject(i).poly.irreg.height = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(i).poly.irreg.hunit = CInt(sr.ReadLine())
            Dim j As Integer
            ReDim blockObject(i).poly.irreg.vert(blockObject(i).poly.irreg.num - 1)

            ' Each vertex takes six lines, the three coordinates and then their three units, so 4
            ' vertices consume 24 lines.
            For j = 0 To blockObject(i).poly.irreg.num - 1
                blockObject(i).poly.irreg.vert(j).x = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                blockObject(i).poly.irreg.vert(j).y = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                blockObject(i).poly.irreg.vert(j).z = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                blockObject(i).poly.irreg.vert(j).xunit = CInt(sr.ReadLine())
                blockObject(i).poly.irreg.vert(j).yunit = CInt(sr.ReadLine())
                blockObject(i).poly.irreg.vert(j).zunit = CInt(sr.ReadLine())
            Next

            'for build 2.08 block heat added
            blockObject(i).heat = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            If (ver_num < 2.08) Then
                blockObject(i).heat = 0.0
            End If
            blockObject(i).heatUnit = CInt(sr.ReadLine)
            ' flow and flowUnit occupy two lines only when ver_num is above 2.07; otherwise both
            ' default to zero and no line is read.
            If ver_num > 2.07 Then 'flow and flow unit added for build 2.08
                blockObject(i).flow = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                blockObject(i).flowUnit = CInt(sr.ReadLine)
            Else
                blockObject(i).flow = 0.0
                blockObject(i).flowUnit = 0
            End If

            ' Before 1.009, a record whose loc is 1 after the remap above carries a colour line
            ' that is skipped and replaced by Chocolate. Every other case decodes the line as a
            ' packed ARGB integer through Color.FromArgb.
            If (ver_num < 1.009) Then     'loading and saving diff color for grid and floor block for old versions
                If (blockObject(i).loc = 1) Then
                    sr.ReadLine() 	'the old value of the Floor color to bypass
                    blockObject(i).color = Color.Chocolate
                Else
                    blockObject(i).color = Color.FromArgb(CInt(sr.ReadLine()))
                End If
            Else
                blockObject(i).color = Color.FromArgb(CInt(sr.ReadLine()))
            End If
            blockObject(i).visible = CBool(sr.ReadLine())
            blockObject(i).fill = CBool(sr.ReadLine())
            blockObject(i).flag = CBool(sr.ReadLine())
            'cHANGE FOR VERSION
            If (blockObject(i).loc = 2) Then 'Then for Floor or Grid
                If blockObject(i).type = [CType].cub Then         'If type is irregular floor
                    blockObject(i).cub.Ydist = -(returnUsingUnit(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), blockObject(i).cub.yunit))
                End If

            End If

            ' These reads land on the appended markers only if the record had exactly the expected
            ' line count; for version 2.15 with no vertices that count is 51 field lines. A short
            ' record pushes the markers into field conversions, where reading "Validate" as a
            ' number throws. A long record leaves its own lines here instead.
            Dim strName As String = sr.ReadLine()
            Dim strTemp As String = sr.ReadLine()
            Dim myChar As Integer = CInt(sr.ReadLine())


            sr.Close()
            s.Close()
            s.Dispose()

            ' And does not short-circuit, so CBool(strTemp) runs even when strName differs; a
            ' non-boolean strTemp throws and ends in the catch rather than the Else.
            If (strName = "Validate" And CBool(strTemp) And myChar = 5 * 64) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Any failed read or conversion lands here: the user sees the message box and the
            ' caller gets False.
            MsgBox("Error is in ValidateBlock")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the same block layout as ValidateBlock, but into blockObject(CntBlock), the
    ''' class-level array. CntBlock must already be a valid index there, or the first assignment
    ''' throws and the catch returns False. No markers are read, so True only means every conversion
    ''' succeeded. Fields written before a failing line keep their new values.
    ''' </summary>
    Function SaveBlock(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double, ByVal CntBlock As Integer) As Boolean
        Dim NumberFormatInfo As New NumberFormatInfo()
        NumberFormatInfo.NumberDecimalSeparator = "."
        Dim s As System.IO.MemoryStream
        Try
            ' If ValidateBlock already appended its markers to this box, they sit after the last
            ' field read here and are never consumed.
            Dim Encoding As UTF8Encoding = New UTF8Encoding()
            Dim byteTemp() As Byte

            byteTemp = Encoding.GetBytes(rtbTemp.Text)
            s = New System.IO.MemoryStream(byteTemp)

            Dim sr As New StreamReader(s)
            Dim i As Integer

            blockObject(CntBlock).name = sr.ReadLine
            blockObject(CntBlock).loc = CInt(sr.ReadLine())
            blockObject(CntBlock).textobject = Nothing
            ' Same loc remap as in ValidateBlock, with the same order requirement: 1 and 2
            ' collapse to 1 before 3 moves to 2.
            If (ver_num < 1.0052) Then
                If (blockObject(CntBlock).loc = 1 Or blockObject(CntBlock).loc = 2) Then
                    blockObject(CntBlock).loc = 1
                End If
                If (blockObject(CntBlock).loc = 3) Then
                    blockObject(CntBlock).loc = 2
                End If
            End If
            ' Every version condition in this function must match the one in ValidateBlock line
            ' for line; any difference would let a record validate there and then shift all later
            ' fields here.
            If (ver_num > 2.09) Then
                blockObject(CntBlock).new_loc = CInt(sr.ReadLine())
            Else
                blockObject(CntBlock).new_loc = blockObject(CntBlock).loc
            End If
            blockObject(CntBlock).visibility = True
            blockObject(CntBlock).type = CInt(sr.ReadLine())
            blockObject(CntBlock).cub.lUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).cub.wUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).cub.hUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).cub.xUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).cub.yunit = CInt(sr.ReadLine())
            blockObject(CntBlock).cub.zUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).cub.length = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).cub.width = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).cub.height = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).cub.Xdist = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).cub.Ydist = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).cub.Zdist = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            ' Same exact-version list as in ValidateBlock; versions missing from it read no vert
            ' or plane lines and get the defaults below.
            If (ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15) Then
                'for beta 1.113 and 1.114
                blockObject(CntBlock).cyl.vert = CBool(sr.ReadLine())
                blockObject(CntBlock).cyl.plane = CInt(sr.ReadLine())
            Else
                blockObject(CntBlock).cyl.vert = True
                blockObject(CntBlock).cyl.plane = PLANEd.xy
            End If


            blockObject(CntBlock).cyl.rUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).cyl.hUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).cyl.xUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).cyl.yUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).cyl.zunit = CInt(sr.ReadLine())
            blockObject(CntBlock).cyl.Rad = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).cyl.height = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).cyl.Xcent = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).cyl.Ycent = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).cyl.zcent = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)

            'reg info
            blockObject(CntBlock).poly.reg.hUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).poly.reg.lUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).poly.reg.sXUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).poly.reg.sYUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).poly.reg.sZUnit = CInt(sr.ReadLine())
            blockObject(CntBlock).poly.reg.height = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)

            blockObject(CntBlock).poly.reg.length = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).poly.reg.startX = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).poly.reg.StartY = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).poly.reg.startz = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).poly.reg.num = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)

            blockObject(CntBlock).poly.type = CInt(sr.ReadLine())
            blockObject(CntBlock).poly.irreg.num = CInt(sr.ReadLine())
            ' A -1 count on a cub-type block becomes 0, giving an empty vertex array and a loop
            ' that runs zero times.
            If (blockObject(CntBlock).poly.irreg.num = -1) Then
                If blockObject(CntBlock).type = [CType].cub Then
                    blockObject(CntBlock).poly.irreg.num = 0
                End If
            End If

            blockObject(CntBlock).poly.irreg.height = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            blockObject(CntBlock).poly.irreg.hunit = CInt(sr.ReadLine())
            ReDim blockObject(CntBlock).poly.irreg.vert(blockObject(CntBlock).poly.irreg.num - 1)

            ' Six lines per vertex, in the same order as the validator reads them.
            For i = 0 To blockObject(CntBlock).poly.irreg.num - 1
                blockObject(CntBlock).poly.irreg.vert(i).x = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                blockObject(CntBlock).poly.irreg.vert(i).y = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                blockObject(CntBlock).poly.irreg.vert(i).z = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                blockObject(CntBlock).poly.irreg.vert(i).xunit = CInt(sr.ReadLine())
                blockObject(CntBlock).poly.irreg.vert(i).yunit = CInt(sr.ReadLine())
                blockObject(CntBlock).poly.irreg.vert(i).zunit = CInt(sr.ReadLine())
            Next

            'for build 2.08 block heat added
            blockObject(CntBlock).heat = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            If (ver_num < 2.08) Then
                blockObject(CntBlock).heat = 0.0
            End If
            blockObject(CntBlock).heatUnit = CInt(sr.ReadLine)
            If ver_num > 2.07 Then 'flow and flow unit added for build 2.08
                blockObject(CntBlock).flow = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                blockObject(CntBlock).flowUnit = CInt(sr.ReadLine)
            Else
                blockObject(CntBlock).flow = 0.0
                blockObject(CntBlock).flowUnit = 0
            End If

            ' Pre-1.009 records with loc 1 skip their stored colour and use Chocolate; all others
            ' decode packed ARGB.
            If (ver_num < 1.009) Then     'loading and saving diff color for grid and floor block for old versions
                If (blockObject(CntBlock).loc = 1) Then
                    sr.ReadLine()    'the old value of the Floor color to bypass
                    blockObject(CntBlock).color = Color.Chocolate
                Else
                    blockObject(CntBlock).color = Color.FromArgb(CInt(sr.ReadLine()))
                End If
            Else
                blockObject(CntBlock).color = Color.FromArgb(CInt(sr.ReadLine()))
            End If

            blockObject(CntBlock).visible = CBool(sr.ReadLine())
            blockObject(CntBlock).fill = CBool(sr.ReadLine())
            blockObject(CntBlock).flag = CBool(sr.ReadLine())
            'cHANGE FOR VERSION
            If (blockObject(CntBlock).loc = 2) Then 'Then for Floor or Grid
                If blockObject(CntBlock).type = [CType].cub Then    'If type is irregular floor
                    blockObject(CntBlock).cub.Ydist = -(returnUsingUnit(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), blockObject(CntBlock).cub.yunit))
                End If

            End If

            ' Closing the reader also closes s.
            sr.Close()
            s.Close()
            s.Dispose()

            ' True here only means every line converted; record length is checked only by
            ' ValidateBlock.
            Return True
        Catch ex As Exception
            MsgBox("Error is in SaveBlock")
            Return False
        End Try

    End Function



    ''' <summary>
    ''' Checks a baffle record with the same marker technique as ValidateBlock: it appends the
    ''' markers, parses 23 field lines into a throwaway BaffleVO, then compares the next three
    ''' lines. The baffle layout is the same for every ver_num.
    ''' </summary>
    Function ValidateBaffle(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double) As Boolean
        Dim NumberFormatInfo As New NumberFormatInfo()
        NumberFormatInfo.NumberDecimalSeparator = "."
        Dim s As System.IO.MemoryStream

        Try
            ' The marker lines stay appended to the caller's box after this returns.
            rtbTemp.AppendText("Validate")
            rtbTemp.AppendText(vbCrLf)
            rtbTemp.AppendText(CStr(True))
            rtbTemp.AppendText(vbCrLf)
            rtbTemp.AppendText(CStr(5 * 64))
            rtbTemp.AppendText(vbCrLf)

            Dim Encoding As ASCIIEncoding = New ASCIIEncoding()
            Dim byteTemp() As Byte

            byteTemp = Encoding.GetBytes(rtbTemp.Text)
            s = New System.IO.MemoryStream(byteTemp)

            Dim sr As New StreamReader(s)
            Dim BaffleObject As New BaffleVO
            ' The first line is read into name and overwritten at once by the second, so the
            ' record's leading line is skipped and the name comes from line two.
            BaffleObject.name = sr.ReadLine
            BaffleObject.name = sr.ReadLine
            BaffleObject.loc = CInt(sr.ReadLine())
            BaffleObject.plane = CInt(sr.ReadLine())
            BaffleObject.SxUnit = CInt(sr.ReadLine())
            BaffleObject.ExUnit = CInt(sr.ReadLine())
            BaffleObject.SyUnit = CInt(sr.ReadLine())

            BaffleObject.EyUnit = CInt(sr.ReadLine())
            BaffleObject.SzUnit = CInt(sr.ReadLine())
            BaffleObject.EzUnit = CInt(sr.ReadLine())
            ' Start and end coordinates per axis, in the same S/E order as the units above.
            BaffleObject.Sx = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.Ex = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.Sy = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.Ey = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.Sz = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.Ez = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.allowFlow = CBool(sr.ReadLine())
            BaffleObject.percentOpenArea = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.POAUnit = CInt(sr.ReadLine())
            BaffleObject.Fill = CBool(sr.ReadLine())
            ' Decodes a packed ARGB integer.
            BaffleObject.color = Color.FromArgb(CInt(sr.ReadLine()))
            BaffleObject.Visible = CBool(sr.ReadLine())
            BaffleObject.flag = CBool(sr.ReadLine())
            BaffleObject.visibility = True
            BaffleObject.bafflerecObject = Nothing


            ' With 23 field lines consumed, these three reads should return the appended markers;
            ' any other record length misaligns them and the check fails or a conversion throws.
            Dim strName As String = sr.ReadLine()
            Dim strTemp As String = sr.ReadLine()
            Dim myChar As Integer = CInt(sr.ReadLine())

            ' And evaluates every operand, so a non-boolean strTemp throws into the catch and does
            ' not reach the Else.
            If (strName = "Validate" And CBool(strTemp) And myChar = 5 * 64) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Any failed conversion shows this message and returns False.
            MsgBox("Error is in ValidateBaffle")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the same 23-line baffle layout as ValidateBaffle into a new BaffleVO. Because the
    ''' object is appended only after every field has converted, a failing record adds nothing to
    ''' arlBaffleObject.
    ''' </summary>
    Function SaveBaffle(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double, ByVal CntBaffle As Integer) As Boolean
        Try
            Dim s As System.IO.MemoryStream

            Dim Encoding As ASCIIEncoding = New ASCIIEncoding()
            Dim byteTemp() As Byte

            ' Reads the box text as ASCII; markers appended by ValidateBaffle lie after the last
            ' field and are never reached.
            byteTemp = Encoding.GetBytes(rtbTemp.Text)
            s = New System.IO.MemoryStream(byteTemp)

            Dim sr As New StreamReader(s)
            Dim NumberFormatInfo As New NumberFormatInfo()
            NumberFormatInfo.NumberDecimalSeparator = "."

            Dim BaffleObject As New BaffleVO
            ' Skips the leading line, as ValidateBaffle does, and keeps line two as the name.
            BaffleObject.name = sr.ReadLine
            BaffleObject.name = sr.ReadLine
            BaffleObject.loc = CInt(sr.ReadLine())
            BaffleObject.plane = CInt(sr.ReadLine())
            BaffleObject.SxUnit = CInt(sr.ReadLine())
            BaffleObject.ExUnit = CInt(sr.ReadLine())
            BaffleObject.SyUnit = CInt(sr.ReadLine())

            BaffleObject.EyUnit = CInt(sr.ReadLine())
            BaffleObject.SzUnit = CInt(sr.ReadLine())
            BaffleObject.EzUnit = CInt(sr.ReadLine())
            BaffleObject.Sx = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.Ex = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.Sy = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.Ey = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.Sz = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.Ez = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.allowFlow = CBool(sr.ReadLine())
            BaffleObject.percentOpenArea = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
            BaffleObject.POAUnit = CInt(sr.ReadLine())
            BaffleObject.Fill = CBool(sr.ReadLine())
            BaffleObject.color = Color.FromArgb(CInt(sr.ReadLine()))
            BaffleObject.Visible = CBool(sr.ReadLine())
            BaffleObject.flag = CBool(sr.ReadLine())
            BaffleObject.visibility = True
            BaffleObject.bafflerecObject = Nothing
            ' The append comes last, so the list grows by one on each successful call, and
            ' repeated calls on the same text add duplicate entries.
            arlBaffleObject.Add(BaffleObject)

            Return True
        Catch ex As Exception
            MsgBox("Error is in SaveBaffle")
            Return False
        End Try
    End Function


End Class
