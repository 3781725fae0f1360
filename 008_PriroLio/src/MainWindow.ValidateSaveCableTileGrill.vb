Imports System.IO
Imports System
Imports System.Math
Imports System.Drawing
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Form that owns navBox; it has to be assigned before GetGraphicsObject runs, because that
    ''' method reads nfrm.navBox straight away.
    ''' </summary>
    Private nfrm As CoolSimNavForm

    ''' <summary>
    ''' Checks that rtbTemp holds a well-formed cable record. It appends three known lines, parses
    ''' the cable fields into a scratch array and then tests that exactly those three lines come
    ''' back. Any conversion error, or any extra or missing line, makes it return False.
    ''' </summary>
    Public Function ValidateCable(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double) As Boolean
        Dim nfi As New System.Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."


        Try

            ' These sentinel lines stay in rtbTemp after the call, so the caller's text box is
            ' changed. The Save methods stop reading after the flag line, so the extra lines do
            ' not disturb them.
            rtbTemp.AppendText("Validate")
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(CStr(True))
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(CStr(320))
            rtbTemp.AppendText(vbNewLine)
            ' ASCIIEncoding turns each non-ASCII character into '?'. That leaves the line count
            ' unchanged, and the line count is all this check depends on.
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim b As Byte() = encoding.GetBytes(rtbTemp.Text)
            Dim ms As New System.IO.MemoryStream(b)
            Dim sr As New System.IO.StreamReader(ms)

            ' Scratch array: the parsed cable is thrown away, so validation never writes to
            ' cableObject.
            Dim arrCable(1) As Cable
            ReDim arrCable(1)
            arrCable(0).visibility = True
            ' Thirteen lines are read in fixed order, from name to flag. A missing or non-numeric
            ' line makes a conversion throw, and the Catch then returns False.
            arrCable(0).name = sr.ReadLine()
            arrCable(0).xunit = CInt(sr.ReadLine())
            arrCable(0).zunit = CInt(sr.ReadLine())
            arrCable(0).lenunit = CInt(sr.ReadLine())
            arrCable(0).widunit = CInt(sr.ReadLine())
            arrCable(0).x = Convert.ToDouble(sr.ReadLine(), nfi)
            arrCable(0).z = Convert.ToDouble(sr.ReadLine(), nfi)
            arrCable(0).len = Convert.ToDouble(sr.ReadLine(), nfi)
            arrCable(0).wid = Convert.ToDouble(sr.ReadLine(), nfi)
            arrCable(0).open = Convert.ToDouble(sr.ReadLine(), nfi)
            arrCable(0).openunit = CDbl(sr.ReadLine())
            arrCable(0).clr = Color.FromArgb(CInt(sr.ReadLine()))
            arrCable(0).flag = CBool(sr.ReadLine())
            ' The sentinel reads back as Validate/True/320 only when exactly 13 lines came before
            ' it. With one extra line, flag gets the stray line and the comparison fails. With one
            ' line too few, the sentinel text lands in the flag field and CBool throws.
            Dim flag = sr.ReadLine()
            Dim version_flag = sr.ReadLine()
            Dim version_num = CInt(sr.ReadLine())

            sr.Close()
            ms.Close()
            ms.Dispose()
            ' And does not short-circuit, so CBool(version_flag) is evaluated even when flag does
            ' not match. A non-Boolean value there throws and ends in the Catch.
            If flag = "Validate" And CBool(version_flag) And version_num = 320 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("Error is in ValidateCable")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Parses the same 13-line cable layout as ValidateCable, but directly into
    ''' cableObject(CntCable); that index must already exist in the array. The text is decoded as
    ''' UTF-8 here, so non-ASCII characters in the name are kept.
    ''' </summary>
    Public Function SaveCable(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double, ByVal CntCable As Integer) As Boolean
        Dim nfi As New System.Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."


        Try

            Dim encoding As New System.Text.UTF8Encoding()
            Dim b As Byte() = encoding.GetBytes(rtbTemp.Text)
            Dim ms As New System.IO.MemoryStream(b)
            Dim sr As New System.IO.StreamReader(ms)


            ' Fields are assigned one at a time. If a later line fails to convert, the fields
            ' already written keep their new values while the method returns False.
            cableObject(CntCable).visibility = True
            cableObject(CntCable).name = sr.ReadLine()
            cableObject(CntCable).xunit = CInt(sr.ReadLine())
            cableObject(CntCable).zunit = CInt(sr.ReadLine())
            cableObject(CntCable).lenunit = CInt(sr.ReadLine())
            cableObject(CntCable).widunit = CInt(sr.ReadLine())
            cableObject(CntCable).x = Convert.ToDouble(sr.ReadLine(), nfi)
            cableObject(CntCable).z = Convert.ToDouble(sr.ReadLine(), nfi)
            cableObject(CntCable).len = Convert.ToDouble(sr.ReadLine(), nfi)
            cableObject(CntCable).wid = Convert.ToDouble(sr.ReadLine(), nfi)
            cableObject(CntCable).open = Convert.ToDouble(sr.ReadLine(), nfi)
            ' openunit goes through CDbl, which uses the current culture rather than nfi.
            cableObject(CntCable).openunit = CDbl(sr.ReadLine())
            ' The line holds a packed 32-bit ARGB integer; for example, -16777216 is 0xFF000000,
            ' which is opaque black.
            cableObject(CntCable).clr = Color.FromArgb(CInt(sr.ReadLine()))
            cableObject(CntCable).flag = CBool(sr.ReadLine())

            sr.Close()
            ms.Close()
            ms.Dispose()
            Return True
        Catch ex As Exception
            MsgBox("Error is in SaveCable")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Tile version of the sentinel check. The record length is not fixed: it depends on the tile
    ''' count read from the text and on ver_num, so the same text can pass for one version and fail
    ''' for another.
    ''' </summary>
    Public Function ValidateTile(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double) As Boolean
        Dim nfi As New System.Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."
        Dim itemobj(1) As Tile
        Dim index As Integer
        ReDim itemobj(1)
        Try
            rtbTemp.AppendText("Validate")
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(CStr(True))
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(CStr(320))
            rtbTemp.AppendText(vbNewLine)
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim b As Byte() = encoding.GetBytes(rtbTemp.Text)
            Dim ms As New System.IO.MemoryStream(b)
            Dim sr As New System.IO.StreamReader(ms)

            itemobj(0).visibility = True
            itemobj(0).name = sr.ReadLine()
            itemobj(0).xunit = CInt(sr.ReadLine())
            itemobj(0).zunit = CInt(sr.ReadLine())
            itemobj(0).xdist = Convert.ToDouble(sr.ReadLine(), nfi)
            itemobj(0).zdist = Convert.ToDouble(sr.ReadLine(), nfi)
            itemobj(0).color = Color.FromArgb(CInt(sr.ReadLine()))
            itemobj(0).align = CInt(sr.ReadLine())
            itemobj(0).num = CInt(sr.ReadLine())
            itemobj(0).inds = CBool(sr.ReadLine())
            ' An upper bound of num gives num+1 slots, although the loop fills only 0..num-1.
            ' lineobject gets upper bound 3*num+1 and lineobject2 gets num-1, so num = 4 gives
            ' 0..13 and 0..3. With num = 0, lineobject2 becomes an empty array and the loop body
            ' never runs.
            ReDim itemobj(0).perOpenArea(itemobj(0).num)
            ReDim itemobj(0).perOpenAreaUnit(itemobj(0).num)
            ReDim itemobj(0).tileMake(itemobj(0).num)
            ReDim itemobj(0).tileModel(itemobj(0).num)
            ReDim itemobj(0).lineobject(3 * itemobj(0).num + 3 - 2)
            ReDim itemobj(0).lineobject2(0 + itemobj(0).num - 1)
            ReDim itemobj(0).AdaptiveTileFlag(itemobj(0).num)
            ReDim itemobj(0).RackName(itemobj(0).num)
            ReDim itemobj(0).SensorHeight(itemobj(0).num)
            ReDim itemobj(0).SensorHghUnit(itemobj(0).num)
            ' Each tile takes two lines, or four for the listed versions. For example, num = 3
            ' needs 9 + 12 + 1 = 22 lines before the sentinel at version 2.15, but only 9 + 6 + 1
            ' = 16 at version 1.009.
            For index = 0 To 0 + itemobj(0).num - 1

                itemobj(0).perOpenArea(index) = Convert.ToDouble(sr.ReadLine(), nfi)
                itemobj(0).perOpenAreaUnit(index) = CInt(sr.ReadLine())
                ' Versions are matched by exact Double equality against these literals. Any other
                ' value reads no make or model lines and fills in the defaults below instead.
                If ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                    itemobj(0).tileMake(index) = sr.ReadLine()
                    itemobj(0).tileModel(index) = sr.ReadLine()
                Else
                    itemobj(0).tileMake(index) = "User Defined"
                    itemobj(0).tileModel(index) = "New"
                End If
            Next
            itemobj(0).flag = CBool(sr.ReadLine())
            ' As in ValidateCable, these reads only return the sentinel if the tile loop consumed
            ' exactly the right number of lines.
            Dim flag = sr.ReadLine()
            Dim version_flag = sr.ReadLine()
            Dim version_num = CInt(sr.ReadLine())

            sr.Close()
            ms.Close()
            ms.Dispose()
            If flag = "Validate" And CBool(version_flag) And version_num = 320 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("Error is in ValidateTile")
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Uses the same layout and version rule as ValidateTile, but writes into tileobject(CntTile).
    ''' Passing a different ver_num than the one that validated the text shifts every field after
    ''' the first tile.
    ''' </summary>
    Public Function SaveTile(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double, ByVal CntTile As Integer) As Boolean
        Dim nfi As New System.Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."
        Dim index As Integer

        Try
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim b As Byte() = encoding.GetBytes(rtbTemp.Text)
            Dim ms As New System.IO.MemoryStream(b)
            Dim sr As New System.IO.StreamReader(ms)

            tileobject(CntTile).visibility = True
            tileobject(CntTile).name = sr.ReadLine()
            tileobject(CntTile).xunit = CInt(sr.ReadLine())
            tileobject(CntTile).zunit = CInt(sr.ReadLine())
            tileobject(CntTile).xdist = Convert.ToDouble(sr.ReadLine(), nfi)
            tileobject(CntTile).zdist = Convert.ToDouble(sr.ReadLine(), nfi)
            tileobject(CntTile).color = Color.FromArgb(CInt(sr.ReadLine()))
            tileobject(CntTile).align = CInt(sr.ReadLine())
            tileobject(CntTile).num = CInt(sr.ReadLine())
            tileobject(CntTile).inds = CBool(sr.ReadLine())
            ' ReDim without Preserve replaces the arrays the entry already held. AdaptiveTileFlag,
            ' RackName, SensorHeight, SensorHghUnit and both line arrays come back holding default
            ' values and are not read from the text.
            ReDim tileobject(CntTile).perOpenArea(tileobject(CntTile).num)
            ReDim tileobject(CntTile).perOpenAreaUnit(tileobject(CntTile).num)
            ReDim tileobject(CntTile).tileMake(tileobject(CntTile).num)
            ReDim tileobject(CntTile).tileModel(tileobject(CntTile).num)
            ReDim tileobject(CntTile).lineobject(3 * tileobject(CntTile).num + 3 - 2)
            ReDim tileobject(CntTile).lineobject2(0 + tileobject(CntTile).num - 1)
            ReDim tileobject(CntTile).AdaptiveTileFlag(tileobject(CntTile).num)
            ReDim tileobject(CntTile).RackName(tileobject(CntTile).num)
            ReDim tileobject(CntTile).SensorHeight(tileobject(CntTile).num)
            ReDim tileobject(CntTile).SensorHghUnit(tileobject(CntTile).num)
            For index = 0 To 0 + tileobject(CntTile).num - 1

                tileobject(CntTile).perOpenArea(index) = Convert.ToDouble(sr.ReadLine(), nfi)
                tileobject(CntTile).perOpenAreaUnit(index) = CInt(sr.ReadLine())

                If ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                    tileobject(CntTile).tileMake(index) = sr.ReadLine()
                    tileobject(CntTile).tileModel(index) = sr.ReadLine()
                Else
                    tileobject(CntTile).tileMake(index) = "User Defined"
                    tileobject(CntTile).tileModel(index) = "New"
                End If
            Next
            tileobject(CntTile).flag = CBool(sr.ReadLine())

            sr.Close()
            ms.Close()
            ms.Dispose()
            Return True
        Catch ex As Exception
            MsgBox("Error is in SaveTile")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' The grill layout is 13 lines: name, four unit codes, xdist, zdist, len, wid, perOpenArea,
    ''' color, flag and flag2. Here they are followed by the sentinel check used for cables and
    ''' tiles.
    ''' </summary>
    Public Function ValidateGrill(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double) As Boolean
        Dim nfi As New System.Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."

        Try
            rtbTemp.AppendText("Validate")
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(CStr(True))
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(CStr(320))
            rtbTemp.AppendText(vbNewLine)
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim b As Byte() = encoding.GetBytes(rtbTemp.Text)
            Dim ms As New System.IO.MemoryStream(b)
            Dim sr As New System.IO.StreamReader(ms)

            Dim arrgril(1) As Gril
            ReDim arrgril(1)
            ' Only the listed versions are parsed. For any other ver_num nothing is read and the
            ' function ends without a Return, which yields the Boolean default False with no
            ' message.
            If ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                arrgril(0).visibility = True
                arrgril(0).name = sr.ReadLine()
                arrgril(0).xunit = CInt(sr.ReadLine())
                arrgril(0).zunit = CInt(sr.ReadLine())
                arrgril(0).lunit = CInt(sr.ReadLine())
                arrgril(0).wunit = CInt(sr.ReadLine())
                arrgril(0).xdist = Convert.ToDouble(sr.ReadLine(), nfi)
                arrgril(0).zdist = Convert.ToDouble(sr.ReadLine(), nfi)
                arrgril(0).len = Convert.ToDouble(sr.ReadLine(), nfi)
                arrgril(0).wid = Convert.ToDouble(sr.ReadLine(), nfi)
                arrgril(0).perOpenArea = Convert.ToDouble(sr.ReadLine(), nfi)
                arrgril(0).color = Color.FromArgb(CInt(sr.ReadLine()))
                arrgril(0).flag = CBool(sr.ReadLine())
                arrgril(0).flag2 = CBool(sr.ReadLine())
                Dim blen As Integer
                Dim bwid As Integer
                ' returntofeetindex turns a length and its unit code into an index, and
                ' subtracting 2 gives the upper bound of the line arrays. For example, a result of
                ' 5 gives lineobject1(3), which holds four elements.
                blen = returntofeetindex(arrgril(0).len, arrgril(0).lunit) - 2
                bwid = returntofeetindex(arrgril(0).wid, arrgril(0).wunit) - 2


                ReDim arrgril(0).lineobject1(blen)
                ReDim arrgril(0).lineobject2(bwid)

                Dim flag = sr.ReadLine()
                Dim version_flag = sr.ReadLine()
                Dim version_num = CInt(sr.ReadLine())

                sr.Close()
                ms.Close()
                ms.Dispose()
                If flag = "Validate" And CBool(version_flag) And version_num = 320 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            MsgBox("Error is in ValidateGrill")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Parses the grill layout into grilobject(CntGrill) after ValidateGrill's version rule. Once
    ''' parsing starts, a failure part-way leaves the fields already assigned in place.
    ''' </summary>
    Public Function SaveGrill(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double, ByVal CntGrill As Integer) As Boolean
        Dim nfi As New System.Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."

        Try
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim b As Byte() = encoding.GetBytes(rtbTemp.Text)
            Dim ms As New System.IO.MemoryStream(b)
            Dim sr As New System.IO.StreamReader(ms)
            ' For unlisted versions the whole block is skipped, leaving grilobject(CntGrill)
            ' untouched, and the function returns the default False without a message.
            If ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                grilobject(CntGrill).visibility = True
                grilobject(CntGrill).name = sr.ReadLine()
                grilobject(CntGrill).xunit = CInt(sr.ReadLine())
                grilobject(CntGrill).zunit = CInt(sr.ReadLine())
                grilobject(CntGrill).lunit = CInt(sr.ReadLine())
                grilobject(CntGrill).wunit = CInt(sr.ReadLine())
                grilobject(CntGrill).xdist = Convert.ToDouble(sr.ReadLine(), nfi)
                grilobject(CntGrill).zdist = Convert.ToDouble(sr.ReadLine(), nfi)
                grilobject(CntGrill).len = Convert.ToDouble(sr.ReadLine(), nfi)
                grilobject(CntGrill).wid = Convert.ToDouble(sr.ReadLine(), nfi)
                grilobject(CntGrill).perOpenArea = Convert.ToDouble(sr.ReadLine(), nfi)
                grilobject(CntGrill).color = Color.FromArgb(CInt(sr.ReadLine()))
                grilobject(CntGrill).flag = CBool(sr.ReadLine())
                grilobject(CntGrill).flag2 = CBool(sr.ReadLine())
                Dim blen As Integer
                Dim bwid As Integer
                blen = returntofeetindex(grilobject(CntGrill).len, grilobject(CntGrill).lunit) - 2
                bwid = returntofeetindex(grilobject(CntGrill).wid, grilobject(CntGrill).wunit) - 2

                ' Like the tile arrays, these are recreated empty on every save, so any earlier
                ' line objects of this grill are dropped.
                ReDim grilobject(CntGrill).lineobject1(blen)
                ReDim grilobject(CntGrill).lineobject2(bwid)

                sr.Close()
                ms.Close()
                ms.Dispose()
                Return True
            End If
        Catch ex As Exception
            MsgBox("Error is in SaveGrill")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Converts crackObject to and from SOAP XML text. Get serializes the array, and Set replaces
    ''' the whole array with one deserialized from the given string.
    ''' </summary>
    Private Property Serialization() As String
        Get
            Dim soapBF As New System.Runtime.Serialization.Formatters.Soap.SoapFormatter
            Dim memStream As New MemoryStream

            ' With no cracks, nothing is written, so the stream stays empty and the getter returns
            ' an empty string.
            If crack_count > 0 Then
                soapBF.Serialize(memStream, crackObject)
            End If

            ' Serialize leaves the position at the end of the stream, so it must be rewound before
            ' reading or ReadToEnd would find nothing.
            memStream.Seek(0, SeekOrigin.Begin)
            Dim reader As New StreamReader(memStream)
            Return reader.ReadToEnd
        End Get
        Set(ByVal Value As String)
            Dim reader As Object
            reader = New StringReader(Value)
            Dim soapBF2 As New System.Runtime.Serialization.Formatters.Soap.SoapFormatter
            Dim memStream As New MemoryStream
            Dim writer As StreamWriter
            ' StreamWriter encodes as UTF-8, which is also the default the getter's StreamReader
            ' decodes with, so text produced by the getter keeps its characters on the way back
            ' in.
            writer = New StreamWriter(memStream)
            writer.Write(Value)
            writer.Flush()

            ' Deserialize reads from the current position, so rewinding after Flush is required.
            ' The result must be a crack array, or DirectCast throws InvalidCastException.
            memStream.Seek(0, SeekOrigin.Begin)
            ' Assign it to an object type

            crackObject = DirectCast(soapBF2.Deserialize(memStream), crack())
        End Set
    End Property


    Private m_ParaCnt As Integer
    Property ParaCnt() As Integer
        Get
            Return m_ParaCnt
        End Get
        Set(ByVal value As Integer)
            m_ParaCnt = value
        End Set
    End Property

    ''' <summary>
    ''' The getter creates the list on first use, and again after the setter stores Nothing, so
    ''' callers never receive Nothing. The same pattern is used for ArrAllParaSim and
    ''' ArrAllDuctInfo.
    ''' </summary>
    Private m_ArrAllRackInfo As ArrayList
    Property ArrAllRackInfo() As ArrayList
        Get
            If m_ArrAllRackInfo Is Nothing Then
                m_ArrAllRackInfo = New ArrayList
            End If
            Return m_ArrAllRackInfo
        End Get
        Set(ByVal value As ArrayList)
            m_ArrAllRackInfo = value
        End Set
    End Property

    Private m_ArrAllParaSim As ArrayList
    Public Property ArrAllParaSim() As ArrayList
        Get
            If m_ArrAllParaSim Is Nothing Then
                m_ArrAllParaSim = New ArrayList
            End If
            Return m_ArrAllParaSim
        End Get
        Set(ByVal value As ArrayList)
            m_ArrAllParaSim = value
        End Set
    End Property

    Private m_ArrAllDuctInfo As ArrayList
    Public Property ArrAllDuctInfo() As ArrayList
        Get
            If m_ArrAllDuctInfo Is Nothing Then
                m_ArrAllDuctInfo = New ArrayList
            End If
            Return m_ArrAllDuctInfo
        End Get
        Set(ByVal value As ArrayList)
            m_ArrAllDuctInfo = value
        End Set
    End Property

    Private m_ParaSimFlag As Integer

    Public Property ParaSimFlag() As Integer
        Get
            Return m_ParaSimFlag
        End Get
        Set(ByVal value As Integer)
            m_ParaSimFlag = value
        End Set
    End Property


    ''' <summary>
    ''' The override does not call MyBase.OnMouseWheel, so the form's MouseWheel event is not raised
    ''' through this override.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub


    ''' <summary>
    ''' Blocks the calling thread, checking every two seconds until proc exits. The result is True
    ''' only if out.txt then exists in the folder given by path.
    ''' </summary>
    Public Function waitForFile(ByVal proc As Process, ByVal path As String, ByVal id As Integer) As Boolean
        Dim filepath As String
        filepath = path & "\out.txt"
        Do While proc.HasExited = False
            System.Threading.Thread.Sleep(2000)
        Loop
        ' Only the file's existence is checked, so an empty out.txt still counts as success.
        If File.Exists(filepath) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the factor that converts a length in the given unit code to feet; for example, 2 m ×
    ''' 3.2808… gives about 6.56 ft.
    ''' </summary>
    Function convertlenUnit(ByVal id As Integer) As Double
        Dim temp As Double
        ' An unknown id matches no Case and returns 0, so any length multiplied by the result
        ' becomes 0.
        Select Case id
            Case 0 'feet
                temp = 1.0
            Case 1 'In
                temp = 0.08333333333333333
            Case 2 'm
                temp = 3.280839895013123
            Case 3 'cm
                temp = 0.03280839895013123
        End Select
        Return temp
    End Function

    ''' <summary>
    ''' Maps a zero-based index to a spreadsheet-style column label: 0 → A, 25 → Z, 26 → AA, 52 →
    ''' BA, 207 → GZ. A negative value goes to the first branch.
    ''' </summary>
    Function findtheAlphabet(ByVal num As Integer) As String
        Dim temp As String
        If num <= 25 Then
            temp = Chr(65 + num).ToString
        ElseIf num > 25 And num <= 51 Then
            temp = "A" & Chr(65 + (num - 26)).ToString
        ElseIf num > 51 And num <= 77 Then
            temp = "B" & Chr(65 + (num - 52)).ToString
        ElseIf num > 77 And num <= 103 Then
            temp = "C" & Chr(65 + (num - 78)).ToString
        ElseIf num > 103 And num <= 129 Then
            ' The offsets 78+26, 78+52 and so on equal 104, 130, 156 and 182, so each block of 26
            ' continues exactly where the previous block ended.
            temp = "D" & Chr(65 + (num - 78 - 26)).ToString
        ElseIf num > 129 And num <= 155 Then
            temp = "E" & Chr(65 + (num - 78 - 26 - 26)).ToString
        ElseIf num > 155 And num <= 181 Then
            temp = "F" & Chr(65 + (num - 78 - 26 - 26 - 26)).ToString
        ElseIf num > 181 And num <= 207 Then
            temp = "G" & Chr(65 + (num - 78 - 26 - 26 - 26 - 26)).ToString
        End If
        ' Numbers above 207 match no branch and return Nothing.
        Return temp
    End Function

    ''' <summary>
    ''' Turns a horizontal coordinate into a column letter, with two units per column. The z
    ''' parameter and both room sizes are computed or passed but do not affect the result.
    ''' </summary>
    Function findtheColumn(ByVal x As Double, ByVal z As Double) As String
        Dim temp As String
        Dim room_length As Double = returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit)
        Dim room_width As Double = returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit)
        Dim count As Integer
        ' Division binds tighter than subtraction, so this is x minus (sdx / convertGraphLength),
        ' floored. For example, x = 10 with an offset of 3 gives 7, which is halved and floored to
        ' 3, and findtheAlphabet maps 3 to D.
        Dim tempz As Integer = Math.Floor(x - sdx / convertGraphLength)
        Dim tempcount As Integer = room_length
        ' Points before the offset produce "-" instead of a letter.
        If tempz < 0 Then
            temp = "-"
        Else
            count = Math.Floor(tempz / 2)

            temp = findtheAlphabet(count)
        End If
        Return temp
    End Function

    ''' <summary>
    ''' Row counterpart of findtheColumn, but it takes the coordinate from its second parameter, x,
    ''' and measures it against the sdz offset.
    ''' </summary>
    Function findtheRow(ByVal z As Double, ByVal x As Double) As String
        Dim temp As String
        Dim room_length As Double = returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit)
        Dim room_width As Double = returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit)
        Dim count As Integer
        ' For example, x = 10 with sdz / convertGraphLength = 3 gives 7, then count 3, so the
        ' label is "4".
        Dim tempz As Integer = Math.Floor(x - sdz / convertGraphLength)
        Dim tempcount As Integer = room_length
        If tempz < 0 Then
            temp = "-"
        Else
            count = Math.Floor(tempz / 2)

            ' Row labels are 1-based, so count 0 prints as 1.
            temp = (count + 1).ToString
        End If
        Return temp
    End Function
    ''' <summary>
    ''' Gives callers a Graphics that draws into a fresh bitmap shown by nfrm.navBox, sized to the
    ''' box's current width and height.
    ''' </summary>
    Public Function GetGraphicsObject() As Graphics
        Dim Bmp As New System.Drawing.Bitmap(nfrm.navBox.Width, nfrm.navBox.Height)


        ' Disposing the old image before replacing it releases its GDI+ resources, and anything
        ' drawn on it earlier is lost.
        If nfrm.navBox.Image IsNot Nothing Then nfrm.navBox.Image.Dispose()
        nfrm.navBox.Image = Bmp

        Dim g As Graphics
        g = Graphics.FromImage(Bmp)

        ' The caller owns g and should dispose it. Drawing lands on Bmp, which navBox already
        ' holds, though the box may need a refresh before changes appear.
        Return g
    End Function


End Class
