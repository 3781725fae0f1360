' Parses sections of a plain-text model description, held in a RichTextBox, into supply coolers,
' rack rows, CRAC units, blocks and baffles. Each reader turns the box's text into a line stream
' and skips the first line. It then makes at most as many passes as the shared count field gives,
' gathering one item's lines into a scratch RichTextBox until the next item header, a blank line
' or the keyword that opens the following section. Each gathered item goes to the matching
' Validate routine and, if accepted, to the matching Save routine with a running zero-based index.
' The count field is then overwritten with the number saved. Exact readers expect consecutively
' numbered headers, ByPrefix readers accept any header with the right prefix, and exceptions end
' up in a message box.
Imports System.Text
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Guid

Imports Welvoro.RSFLib.utils
Imports GraphicObjects
Imports GraphicObjects.ID
Imports GraphicObjects.Dictioneries
Imports GraphicObjects.Dictioneries.ID
Imports DTCCalculator
Imports PriroLio.ModelSimulationObjects
Imports PriroLio.ModelSimulationObjects.Base
Imports PriroLio.ModelSimulationObjects.Buildings
Imports PriroLio.ModelSimulationObjects.Racks
Imports PriroLio.ModelSimulationObjects.CRACs
Imports PriroLio.ModelSimulationObjects.Material
Imports PriroLio.ModelSimulationObjects.Places
Imports PriroLio.ModelSimulationObjects.Boards

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
#Region "Ver 1.10 READ FILE"
    ''' <summary>
    ''' Splits a supply-cooler section into one block per "Sup_Cool..." header and saves each block
    ''' that ValidateSupCool accepts. SupCool_count is read as the most blocks to try and is
    ''' rewritten with the number saved, also from the Catch, so blocks saved before a failure stay
    ''' counted. counter serves as both the Save index and the final count.
    ''' </summary>
    Public Sub ReadSupCoolByPrefix(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim iCount As Integer
        Dim sLine As String = ""
        Dim isSupcoolValid As Boolean = False
        Dim counter As Integer = 0
        Try
            Dim encoding As New System.Text.ASCIIEncoding()
            ' ASCIIEncoding replaces any non-ASCII character with "?" before the text is split
            ' into lines; ReadBlockByPrefix uses UTF-8 instead.
            Dim byteArray() As Byte = encoding.GetBytes(rtbTemp.Text)
            Dim stream As New System.IO.MemoryStream(byteArray)
            Dim reader As New System.IO.StreamReader(stream)
            Dim breakcheck As Integer = 0
            Dim flag As Integer = 0

            Dim total_count As Integer = 0
            Dim check As Integer = 0
            Dim tempRTB As New RichTextBox
            Dim str As String = ""
            ' Skips the section's first line, so the first ReadLine in the loop returns the first
            ' item line.
            reader.ReadLine()
            ' Exact Double comparisons: only these listed version numbers parse the section at
            ' all. For any other ver_num the loop is skipped and SupCool_count ends at 0.
            If ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                ' Each pass handles at most one block, so no more than SupCool_count blocks are
                ' read even if more headers follow; the loop may also end early at "Density
                ' Specifications".
                For iCount = 0 To SupCool_count - 1
                    isSupcoolValid = False
                    sLine = reader.ReadLine
                    check = 0

                    ' A non-empty line here is either the first block's header or, after a pass
                    ' that ended at a header, the first body line after the header already placed
                    ' in tempRTB. At the end of the text ReadLine returns Nothing, which VB's =
                    ' and <> treat as "", so it takes the Else branch.
                    If sLine <> "" Then
                        tempRTB.AppendText(sLine)
                        tempRTB.AppendText(vbNewLine)
                        sLine = reader.ReadLine
                        ' str keeps the header test result between iterations; the loop ends once
                        ' the current line is recognised as the next Sup_Cool header, leaving that
                        ' line in sLine without appending it.
                        While str <> "Sup_Cool"

                            ' "Density Specifications" opens the following section, so it ends the
                            ' last cooler block.
                            If sLine <> "Density Specifications" Then

                                If sLine <> "" Then
                                    str = ""
                                    ' Header test: a line longer than 9 characters is split on "_"
                                    ' and its first two parts are rejoined, e.g. "Sup_Cool_3"
                                    ' gives "Sup", "Cool", "3" and then "Sup_Cool". Shorter lines
                                    ' leave str empty, so "Sup_Cool_" (9 characters) counts as
                                    ' body text.
                                    If sLine.Length > 9 Then
                                        Dim strArray(3) As String
                                        strArray = sLine.Split("_")
                                        str = String.Join("_", strArray, 0, Math.Min(2, strArray.Length))
                                    End If

                                    If str <> "Sup_Cool" Then
                                        tempRTB.AppendText(sLine)
                                        tempRTB.AppendText(vbNewLine)
                                        sLine = reader.ReadLine
                                    End If
                                ElseIf sLine = "" Then


                                    ' A blank line ends the block with no following header. flag =
                                    ' 1 tells the code after the loop that this block was already
                                    ' validated, and the fresh empty buffer waits for the next
                                    ' header.
                                    isSupcoolValid = ValidateSupCool(tempRTB, ver_num)
                                    If isSupcoolValid Then
                                        SaveSupCool(tempRTB, ver_num, counter)
                                        counter += 1
                                        total_count += 1
                                    End If
                                    str = ""
                                    flag = 1
                                    tempRTB = New RichTextBox
                                    Exit While
                                End If
                            Else
                                Exit While
                            End If
                        End While

                        ' Reached when the loop stopped at the next header or at "Density
                        ' Specifications". The gathered block is validated, then the next buffer
                        ' is seeded with the header line in sLine, so the next pass only adds the
                        ' body lines read at its top.
                        If flag = 0 Then
                            isSupcoolValid = ValidateSupCool(tempRTB, ver_num)
                            If isSupcoolValid Then
                                SaveSupCool(tempRTB, ver_num, counter)
                                counter += 1
                                str = ""
                            End If
                            str = ""
                            tempRTB = New RichTextBox
                            tempRTB.AppendText(sLine)
                            tempRTB.AppendText(vbNewLine)
                        Else
                            ' Clears the blank-line marker so the next pass starts in the normal
                            ' state.
                            flag = 0
                        End If

                        If sLine = "Density Specifications" Then
                            Exit For
                        End If
                    Else
                        ' The first line of this pass is blank, i.e. a second blank line after a
                        ' block. Lines are gathered up to the next Sup_Cool header and then
                        ' discarded instead of validated, and the buffer restarts from that
                        ' header; this pass uses up one of the SupCool_count passes without saving
                        ' anything.
                        tempRTB.AppendText(sLine)
                        tempRTB.AppendText(vbNewLine)
                        sLine = reader.ReadLine
                        While str <> "Sup_Cool"
                            ' If the text runs out before another header, ReadLine returns
                            ' Nothing, sLine.Length throws and control goes to the Catch.
                            If sLine.Length > 9 Then
                                Dim strArray(3) As String
                                strArray = sLine.Split("_")
                                str = String.Join("_", strArray, 0, Math.Min(2, strArray.Length))
                            End If
                            If str <> "Sup_Cool" Then
                                tempRTB.AppendText(sLine)
                                tempRTB.AppendText(vbNewLine)
                                sLine = reader.ReadLine
                            ElseIf str = "Sup_Cool" Then
                                str = ""
                                Exit While
                            End If
                        End While
                        tempRTB = New RichTextBox
                        tempRTB.AppendText(sLine)
                        tempRTB.AppendText(vbNewLine)
                    End If
                Next
            End If

            ' The count now covers only validated blocks, matching the indices 0 to counter - 1
            ' passed to SaveSupCool.
            SupCool_count = counter
            reader.Close()
            stream.Close()
            stream.Dispose()
        Catch ex As Exception
            SupCool_count = counter
            MsgBox("Error is in ReadSupCool")
        End Try

    End Sub

#End Region
#Region "Ver 1.10 READ FILE RACK"
    ''' <summary>
    ''' Splits a rack section into blocks bounded by exact, consecutively numbered headers
    ''' "RackRow_1", "RackRow_2" and so on, ending at "TILE". Each block that ValidateRack accepts
    ''' is saved at the next free index. rack_count sets the number of passes and is replaced by the
    ''' number saved; if an exception occurs it keeps its old value.
    ''' </summary>
    Public Sub ReadRack(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim iCount As Integer
        Dim sLine As String = ""
        Dim isRackValid As Boolean = False
        Try
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim byteArray() As Byte = encoding.GetBytes(rtbTemp.Text)
            Dim stream As New System.IO.MemoryStream(byteArray)
            Dim reader As New System.IO.StreamReader(stream)
            Dim breakcheck As Integer = 0
            Dim flag As Integer = 0

            Dim counter As Integer = 0
            Dim total_count As Integer = 0
            Dim check As Integer = 0
            Dim tempRTB As New RichTextBox
            reader.ReadLine() 'First Line
            ' counter holds the number of the last header passed, so the loop looks for "RackRow_"
            ' followed by counter + 1. With counter = 2, "RackRow_3" ends the block but an
            ' out-of-order "RackRow_4" is appended as body text.
            For iCount = 0 To rack_count - 1
                isRackValid = False
                sLine = reader.ReadLine
                If sLine <> "" Then
                    ' If the line just read already equals the expected header, the loop body does
                    ' not run. For example, with counter = 0 and a "RackRow_1" line, the
                    ' still-empty buffer goes to ValidateRack and the pass only seeds the next
                    ' buffer with that header.
                    While sLine <> "RackRow_" + (counter + 1).ToString
                        If sLine <> "TILE" Then
                            If sLine <> "" Then
                                tempRTB.AppendText(sLine)
                                tempRTB.AppendText(vbNewLine)
                                sLine = reader.ReadLine
                            ElseIf sLine = "" Then
                                ' Blank line: the block so far is validated and saved, the buffer
                                ' restarts empty and counter moves on to the next number while the
                                ' loop keeps reading. Because flag = 1 then suppresses the
                                ' validation after the loop, lines gathered after the blank are
                                ' replaced when the buffer is reseeded at the header.
                                isRackValid = ValidateRack(tempRTB, ver_num)
                                If isRackValid Then
                                    ' Indices passed to SaveRack count only accepted blocks. If
                                    ' the second of three blocks fails validation, the first and
                                    ' third are saved at 0 and 1 and rack_count becomes 2.
                                    SaveRack(tempRTB, ver_num, total_count)
                                    total_count += 1
                                End If
                                tempRTB = New RichTextBox
                                sLine = reader.ReadLine
                                flag = 1
                                counter = counter + 1
                            End If
                        Else
                            Exit While
                        End If
                    End While
                    ' flag = 0 means the loop ended at the expected header or at "TILE", so the
                    ' gathered block has not been validated yet.
                    If flag = 0 Then
                        isRackValid = ValidateRack(tempRTB, ver_num)
                        If isRackValid Then
                            SaveRack(tempRTB, ver_num, total_count)
                            total_count += 1
                        End If
                    Else
                        flag = 0
                    End If
                    ' "TILE" opens the next section; the pending block was already handled above,
                    ' so the remaining passes are skipped.
                    If sLine = "TILE" Then
                        Exit For
                    End If
                    ' Starts the next block with its header line and advances the expected header
                    ' number by one.
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    counter = counter + 1
                Else
                    ' The line read is blank: every line up to the next expected header is
                    ' appended to a buffer that is then thrown away, and counter moves past that
                    ' header without saving a rack in this pass.
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    sLine = reader.ReadLine
                    While sLine <> "RackRow_" + (counter + 1).ToString Or sLine = ""
                        tempRTB.AppendText(sLine)
                        tempRTB.AppendText(vbNewLine)
                        sLine = reader.ReadLine
                    End While
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    counter = counter + 1
                End If

            Next
            ' rack_count now equals the number of racks saved, i.e. the indices 0 to total_count -
            ' 1 given to SaveRack.
            rack_count = total_count
            reader.Close()
            stream.Close()
            stream.Dispose()
        Catch ex As Exception
            MsgBox("Error is in ReadRACK")
        End Try
    End Sub
#End Region
#Region "Ver 1.10 READ FILE RACK BY PREFIX"
    ''' <summary>
    ''' Same block splitting as ReadRack, except that any line longer than 8 characters whose text
    ''' before the first "_" is "RackRow" starts a new block, so header numbers need not run in
    ''' order. A blank line ends both the current block and the pass.
    ''' </summary>
    Public Sub ReadRackByPrefix(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim iCount As Integer
        Dim sLine As String = ""
        Dim isRackValid As Boolean = False
        Try
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim byteArray() As Byte = encoding.GetBytes(rtbTemp.Text)
            Dim stream As New System.IO.MemoryStream(byteArray)
            Dim reader As New System.IO.StreamReader(stream)
            Dim breakcheck As Integer = 0
            Dim flag As Integer = 0

            Dim counter As Integer = 0
            Dim total_count As Integer = 0
            Dim check As Integer = 0
            Dim tempRTB As New RichTextBox
            Dim str As String = ""
            reader.ReadLine() 'First Line
            For iCount = 0 To rack_count - 1
                isRackValid = False
                sLine = reader.ReadLine
                If sLine <> "" Then


                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    sLine = reader.ReadLine
                    While str <> "RackRow"
                        If sLine <> "TILE" Then
                            If sLine <> "" Then
                                str = ""
                                ' e.g. "RackRow_12" splits into "RackRow" and "12" and matches;
                                ' "RackRow_1" has 9 characters and also matches, while "RackRow"
                                ' (7) or "RackRow_" (8) remain body text.
                                If sLine.Length > 8 Then
                                    Dim strArray(3) As String
                                    strArray = sLine.Split("_")
                                    str = strArray(0)
                                End If

                                If str <> "RackRow" Then
                                    tempRTB.AppendText(sLine)
                                    tempRTB.AppendText(vbNewLine)
                                    sLine = reader.ReadLine
                                End If
                            ElseIf sLine = "" Then
                                ' Unlike ReadRack, a blank line ends the pass right after
                                ' validation. flag = 1 skips the second validation below, and the
                                ' next pass starts with the line after the blank.
                                isRackValid = ValidateRack(tempRTB, ver_num)
                                If isRackValid Then
                                    SaveRack(tempRTB, ver_num, total_count)
                                    total_count += 1
                                    counter += 1
                                End If
                                str = ""
                                flag = 1
                                tempRTB = New RichTextBox
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    ' Reached when the loop stopped at a RackRow header or at "TILE". The block is
                    ' validated, and the buffer is reseeded with the header in sLine; the next
                    ' pass adds the body lines it reads at its top.
                    If flag = 0 Then
                        isRackValid = ValidateRack(tempRTB, ver_num)
                        If isRackValid Then
                            SaveRack(tempRTB, ver_num, total_count)
                            total_count += 1
                            counter += 1
                            str = ""
                        End If
                        str = ""
                        tempRTB = New RichTextBox
                        tempRTB.AppendText(sLine)
                        tempRTB.AppendText(vbNewLine)
                    Else
                        flag = 0
                    End If

                    If sLine = "TILE" Then
                        Exit For
                    End If
                Else
                    ' Second blank line in a row: text up to the next RackRow header is gathered
                    ' and discarded, then the buffer restarts from that header, so no rack is
                    ' saved in this pass.
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    sLine = reader.ReadLine
                    str = ""
                    While str <> "RackRow"
                        ' If the text ends first, ReadLine returns Nothing and sLine.Length
                        ' throws; the Catch shows its message and rack_count keeps its previous
                        ' value.
                        If sLine.Length > 8 Then
                            Dim strArray(3) As String
                            strArray = sLine.Split("_")
                            str = strArray(0)
                        End If
                        If str <> "RackRow" Then
                            tempRTB.AppendText(sLine)
                            tempRTB.AppendText(vbNewLine)
                            sLine = reader.ReadLine
                        ElseIf str = "RackRow" Then
                            str = ""
                            Exit While
                        End If
                    End While
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    counter = counter + 1
                End If

            Next
            rack_count = total_count
            reader.Close()
            stream.Close()
            stream.Dispose()
        Catch ex As Exception
            MsgBox("Error is in ReadRACK")
        End Try
    End Sub
#End Region
#Region "Ver 1.10 READ FILE CRAC"
    ''' <summary>
    ''' Reads CRAC units with the same rules as ReadRack: exact consecutive headers "CRAC_1",
    ''' "CRAC_2" and so on, ending at "RACK", with crack_count as the pass limit that is afterwards
    ''' set to the number saved.
    ''' </summary>
    Public Sub ReadCRAC(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim iCount As Integer
        Dim sLine As String = ""
        Dim isCRACValid As Boolean = False
        Try
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim byteArray() As Byte = encoding.GetBytes(rtbTemp.Text)
            Dim stream As New System.IO.MemoryStream(byteArray)
            Dim reader As New System.IO.StreamReader(stream)
            Dim breakcheck As Integer = 0
            Dim flag As Integer = 0

            Dim counter As Integer = 0
            Dim total_count As Integer = 0
            Dim check As Integer = 0
            Dim tempRTB As New RichTextBox
            reader.ReadLine() 'First Line
            For iCount = 0 To crack_count - 1
                isCRACValid = False
                sLine = reader.ReadLine
                If sLine <> "" Then
                    ' With counter = 0 the block runs until the line "CRAC_1"; at that point lines
                    ' such as "CRAC_2" or "CRAC_10" are appended as body text.
                    While sLine <> "CRAC_" + (counter + 1).ToString
                        If sLine <> "RACK" Then
                            If sLine <> "" Then
                                tempRTB.AppendText(sLine)
                                tempRTB.AppendText(vbNewLine)
                                sLine = reader.ReadLine
                            ElseIf sLine = "" Then
                                ' Blank line: the block is validated and saved if accepted, the
                                ' buffer restarts, the expected number advances and reading
                                ' continues; flag = 1 keeps the code after the loop from
                                ' validating again.
                                isCRACValid = ValidateCRAC(tempRTB, ver_num)
                                If isCRACValid Then
                                    SaveCRAC(tempRTB, ver_num, total_count)
                                    total_count += 1
                                End If
                                tempRTB = New RichTextBox
                                sLine = reader.ReadLine
                                flag = 1
                                counter = counter + 1
                            End If
                        Else
                            Exit While
                        End If
                    End While
                    If flag = 0 Then
                        ' The loop stopped at the expected header or at "RACK" without a blank
                        ' line, so the block gathered so far is validated here.
                        isCRACValid = ValidateCRAC(tempRTB, ver_num)
                        If isCRACValid Then
                            SaveCRAC(tempRTB, ver_num, total_count)
                            total_count += 1
                        End If
                    Else
                        flag = 0
                    End If
                    ' "RACK" opens the next section, so no CRAC blocks follow.
                    If sLine = "RACK" Then
                        Exit For
                    End If
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    counter = counter + 1
                Else
                    ' A blank first line: lines up to the next expected CRAC header are collected
                    ' into a buffer that is then replaced by that header, so nothing is saved in
                    ' this pass.
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    sLine = reader.ReadLine
                    While sLine <> "CRAC_" + (counter + 1).ToString Or sLine = ""
                        tempRTB.AppendText(sLine)
                        tempRTB.AppendText(vbNewLine)
                        sLine = reader.ReadLine
                    End While
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    counter = counter + 1
                End If

            Next
            ' crack_count is left holding the number of saved units; when the Catch runs it keeps
            ' the value it had before the call.
            crack_count = total_count
            reader.Close()
            stream.Close()
            stream.Dispose()
        Catch ex As Exception
            MsgBox("Error is in ReadCRAC")
        End Try
    End Sub
#End Region
#Region "Ver 1.10 READ FILE CRAC BY PREFIX"
    ''' <summary>
    ''' Reads CRAC units like ReadRackByPrefix: a header is any line longer than 5 characters whose
    ''' text before the first "_" is "CRAC", the section ends at "RACK", and a blank line ends both
    ''' the block and the pass.
    ''' </summary>
    Public Sub ReadCRACByPrefix(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim iCount As Integer
        Dim sLine As String = ""
        Dim isCRACValid As Boolean = False
        Try
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim byteArray() As Byte = encoding.GetBytes(rtbTemp.Text)
            Dim stream As New System.IO.MemoryStream(byteArray)
            Dim reader As New System.IO.StreamReader(stream)
            Dim breakcheck As Integer = 0
            Dim flag As Integer = 0

            Dim counter As Integer = 0
            Dim total_count As Integer = 0
            Dim check As Integer = 0
            Dim tempRTB As New RichTextBox
            Dim str As String = ""
            reader.ReadLine() 'First Line
            For iCount = 0 To crack_count - 1
                isCRACValid = False
                sLine = reader.ReadLine


                If sLine <> "" Then


                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    sLine = reader.ReadLine
                    While str <> "CRAC"
                        If sLine <> "RACK" Then
                            If sLine <> "" Then
                                str = ""
                                ' e.g. "CRAC_7" (6 characters) splits to "CRAC" and matches, while
                                ' "CRACK_1" gives "CRACK" and is kept as body text.
                                If sLine.Length > 5 Then
                                    Dim strArray(3) As String
                                    strArray = sLine.Split("_")
                                    str = strArray(0)
                                End If

                                If str <> "CRAC" Then
                                    tempRTB.AppendText(sLine)
                                    tempRTB.AppendText(vbNewLine)
                                    sLine = reader.ReadLine
                                End If
                            ElseIf sLine = "" Then
                                isCRACValid = ValidateCRAC(tempRTB, ver_num)
                                If isCRACValid Then
                                    SaveCRAC(tempRTB, ver_num, total_count)
                                    total_count += 1
                                    counter += 1
                                End If
                                str = ""
                                flag = 1
                                tempRTB = New RichTextBox
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    ' The loop stopped at a CRAC header or at "RACK": the block is validated, then
                    ' the buffer is reseeded with the header line still held in sLine.
                    If flag = 0 Then
                        isCRACValid = ValidateCRAC(tempRTB, ver_num)
                        If isCRACValid Then
                            SaveCRAC(tempRTB, ver_num, total_count)
                            total_count += 1
                            counter += 1
                            str = ""
                        End If
                        str = ""
                        tempRTB = New RichTextBox
                        tempRTB.AppendText(sLine)
                        tempRTB.AppendText(vbNewLine)
                    Else
                        flag = 0
                    End If

                    If sLine = "RACK" Then
                        Exit For
                    End If
                Else
                    ' Blank first line: the following lines up to the next CRAC header are
                    ' gathered and discarded, and the buffer restarts from that header.
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    sLine = reader.ReadLine
                    While str <> "CRAC"
                        If sLine.Length > 5 Then
                            Dim strArray(3) As String
                            strArray = sLine.Split("_")
                            str = strArray(0)
                        End If
                        If str <> "CRAC" Then
                            tempRTB.AppendText(sLine)
                            tempRTB.AppendText(vbNewLine)
                            sLine = reader.ReadLine
                        ElseIf str = "CRAC" Then
                            str = ""
                            Exit While
                        End If
                    End While
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                End If

            Next
            ' crack_count becomes the number of units passed to SaveCRAC, i.e. indices 0 to
            ' total_count - 1.
            crack_count = total_count
            reader.Close()
            stream.Close()
            stream.Dispose()
        Catch ex As Exception
            MsgBox("Error is in ReadCRAC")
        End Try
    End Sub
#End Region
#Region "Ver 1.14 READ FILE BLOCK"
    ''' <summary>
    ''' Reads blocks with the same rules as ReadRack: exact consecutive headers "Block_1", "Block_2"
    ''' and so on, ending at "BAFFLE", with block_count as the pass limit that is then replaced by
    ''' the number saved.
    ''' </summary>
    Public Sub ReadBlock(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim iCount As Integer
        Dim sLine As String = ""
        Dim isBlockValid As Boolean = False
        Try
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim byteArray() As Byte = encoding.GetBytes(rtbTemp.Text)
            Dim stream As New System.IO.MemoryStream(byteArray)
            Dim reader As New System.IO.StreamReader(stream)
            Dim breakcheck As Integer = 0
            Dim flag As Integer = 0

            Dim counter As Integer = 0
            Dim total_count As Integer = 0
            Dim check As Integer = 0
            Dim tempRTB As New RichTextBox
            reader.ReadLine() 'First Line
            For iCount = 0 To block_count - 1
                isBlockValid = False
                sLine = reader.ReadLine
                If sLine <> "" Then
                    While sLine <> "Block_" + (counter + 1).ToString
                        If sLine <> "BAFFLE" Then
                            If sLine <> "" Then
                                tempRTB.AppendText(sLine)
                                tempRTB.AppendText(vbNewLine)
                                sLine = reader.ReadLine
                            ElseIf sLine = "" Then
                                ' Blank line: the block is validated and saved if accepted, the
                                ' buffer restarts and reading continues toward the next numbered
                                ' header; flag = 1 keeps the code after the loop from validating a
                                ' second time.
                                isBlockValid = ValidateBlock(tempRTB, ver_num)
                                If isBlockValid Then
                                    SaveBlock(tempRTB, ver_num, total_count)
                                    total_count += 1
                                End If
                                ' counter moves on whether or not the block was saved, so the
                                ' expected header number follows the text while total_count
                                ' follows the saved blocks.
                                counter += 1
                                tempRTB = New RichTextBox
                                sLine = reader.ReadLine
                                flag = 1
                            End If
                        Else
                            Exit While
                        End If
                    End While
                    ' No blank line was met, so the block that ended at the expected header or at
                    ' "BAFFLE" is validated here.
                    If flag = 0 Then
                        isBlockValid = ValidateBlock(tempRTB, ver_num)
                        If isBlockValid Then
                            SaveBlock(tempRTB, ver_num, total_count)
                            total_count += 1
                        End If
                    Else
                        flag = 0
                    End If
                    ' "BAFFLE" opens the baffle section, which ReadBaffle handles.
                    If sLine = "BAFFLE" Then
                        Exit For
                    End If
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    counter = counter + 1
                Else
                    ' Blank first line: everything up to the next expected Block header goes into
                    ' a buffer that is then discarded, and counter moves past that header.
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    sLine = reader.ReadLine
                    While sLine <> "Block_" + (counter + 1).ToString Or sLine = ""
                        tempRTB.AppendText(sLine)
                        tempRTB.AppendText(vbNewLine)
                        sLine = reader.ReadLine
                    End While
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    counter = counter + 1
                End If

            Next
            block_count = total_count
            reader.Close()
            stream.Close()
            stream.Dispose()
        Catch ex As Exception
            MsgBox("Error is in ReadBlock")
        End Try
    End Sub
#End Region
#Region "Ver 1.14 READ FILE BLOCK BY PREFIX"
    ''' <summary>
    ''' Reads blocks like ReadRackByPrefix: a header is any line longer than 6 characters whose text
    ''' before the first "_" is "Block", the section ends at "BAFFLE", and a blank line ends the
    ''' block and the pass.
    ''' </summary>
    Public Sub ReadBlockByPrefix(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim iCount As Integer
        Dim sLine As String = ""
        Dim isBlockValid As Boolean = False
        Try
            ' UTF-8 keeps non-ASCII characters intact, and the StreamReader decodes UTF-8 by
            ' default, unlike the ASCII conversion in the other readers.
            Dim encoding As New System.Text.UTF8Encoding()
            Dim byteArray() As Byte = encoding.GetBytes(rtbTemp.Text)
            Dim stream As New System.IO.MemoryStream(byteArray)
            Dim reader As New System.IO.StreamReader(stream)
            Dim breakcheck As Integer = 0
            Dim flag As Integer = 0

            Dim counter As Integer = 0
            Dim total_count As Integer = 0
            Dim check As Integer = 0
            Dim tempRTB As New RichTextBox
            Dim str As String = ""
            reader.ReadLine() 'First Line
            For iCount = 0 To block_count - 1
                isBlockValid = False
                sLine = reader.ReadLine


                If sLine <> "" Then


                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    sLine = reader.ReadLine
                    While str <> "Block"
                        If sLine <> "BAFFLE" Then
                            If sLine <> "" Then
                                str = ""
                                ' e.g. "Block_1" has 7 characters and splits to "Block"; "Block_"
                                ' (6) is treated as body text.
                                If sLine.Length > 6 Then
                                    Dim strArray(3) As String
                                    strArray = sLine.Split("_")
                                    str = strArray(0)
                                End If

                                If str <> "Block" Then
                                    tempRTB.AppendText(sLine)
                                    tempRTB.AppendText(vbNewLine)
                                    sLine = reader.ReadLine
                                End If
                            ElseIf sLine = "" Then
                                isBlockValid = ValidateBlock(tempRTB, ver_num)
                                If isBlockValid Then
                                    SaveBlock(tempRTB, ver_num, total_count)
                                    total_count += 1
                                    counter += 1
                                End If
                                str = ""
                                flag = 1
                                tempRTB = New RichTextBox
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    ' The loop stopped at a Block header or at "BAFFLE": the block is validated,
                    ' then the buffer is reseeded with that header line.
                    If flag = 0 Then
                        isBlockValid = ValidateBlock(tempRTB, ver_num)
                        If isBlockValid Then
                            SaveBlock(tempRTB, ver_num, total_count)
                            total_count += 1
                            counter += 1
                            str = ""
                        End If
                        str = ""
                        tempRTB = New RichTextBox
                        tempRTB.AppendText(sLine)
                        tempRTB.AppendText(vbNewLine)
                    Else
                        flag = 0
                    End If

                    If sLine = "BAFFLE" Then
                        Exit For
                    End If
                Else
                    ' A second blank line in a row: lines up to the next Block header are gathered
                    ' and thrown away, and the buffer restarts from that header without saving
                    ' anything in this pass.
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    sLine = reader.ReadLine
                    str = ""
                    While str <> "Block"
                        If sLine.Length > 6 Then
                            Dim strArray(3) As String
                            strArray = sLine.Split("_")
                            str = strArray(0)
                        End If
                        If str <> "Block" Then
                            tempRTB.AppendText(sLine)
                            tempRTB.AppendText(vbNewLine)
                            sLine = reader.ReadLine
                        ElseIf str = "Block" Then
                            str = ""
                            Exit While
                        End If
                    End While
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                End If

            Next
            ' block_count now equals the number of blocks given to SaveBlock.
            block_count = total_count
            reader.Close()
            stream.Close()
            stream.Dispose()
        Catch ex As Exception
            MsgBox("Error is in ReadBlock")
        End Try
    End Sub
#End Region
#Region "Ver 1.15 READ FILE BAFFLE"
    ''' <summary>
    ''' Reads baffles with exact consecutive headers "Baffle_1", "Baffle_2" and so on, ending at
    ''' "CABLE", using baffle_count as the pass limit and then setting it to the number saved. After
    ''' a blank line, the next line seeds the new buffer and the loop keeps collecting instead of
    ''' ending the pass.
    ''' </summary>
    Public Sub ReadBaffle(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim iCount As Integer
        Dim sLine As String = ""
        Dim isBaffleValid As Boolean = False
        Try
            Dim encoding As New System.Text.ASCIIEncoding()
            Dim byteArray() As Byte = encoding.GetBytes(rtbTemp.Text)
            Dim stream As New System.IO.MemoryStream(byteArray)
            Dim reader As New System.IO.StreamReader(stream)
            Dim breakcheck As Integer = 0
            Dim flag As Integer = 0

            Dim counter As Integer = 0
            Dim total_count As Integer = 0
            Dim check As Integer = 0
            Dim tempRTB As New RichTextBox
            Dim str As String = ""
            reader.ReadLine() 'First Line
            For iCount = 0 To baffle_count - 1
                Dim baffle As New BaffleVO
                isBaffleValid = False
                sLine = reader.ReadLine
                If sLine <> "" Then
                    While sLine <> "Baffle_" + (counter + 1).ToString
                        If sLine <> "CABLE" Then
                            If sLine <> "" Then
                                tempRTB.AppendText(sLine)
                                tempRTB.AppendText(vbNewLine)
                                sLine = reader.ReadLine
                            ElseIf sLine = "" Then
                                ' Blank line: the block is validated and saved if accepted, then
                                ' the line after the blank is read. "CABLE" there ends the
                                ' section; otherwise that line becomes the first line of the new
                                ' buffer and the expected header number advances.
                                isBaffleValid = ValidateBaffle(tempRTB, ver_num)
                                If isBaffleValid Then
                                    SaveBaffle(tempRTB, ver_num, total_count)
                                    total_count += 1
                                End If
                                tempRTB = New RichTextBox
                                sLine = reader.ReadLine
                                ' Leaving with flag = 1 skips the validation after the loop, and
                                ' the "CABLE" check below then ends the passes.
                                If sLine = "CABLE" Then
                                    flag = 1
                                    Exit While
                                End If
                                tempRTB.AppendText(sLine)
                                tempRTB.AppendText(vbNewLine)
                                sLine = reader.ReadLine
                                flag = 1
                                counter = counter + 1
                            End If
                        Else
                            Exit While
                        End If
                    End While
                    ' flag = 0 means the loop ended at the expected header or at "CABLE" with no
                    ' blank line in this pass, so the gathered block is validated here.
                    If flag = 0 Then
                        isBaffleValid = ValidateBaffle(tempRTB, ver_num)
                        If isBaffleValid Then
                            SaveBaffle(tempRTB, ver_num, total_count)
                            total_count += 1
                        End If
                    Else
                        flag = 0
                    End If
                    ' "CABLE" opens the next section, so no more baffle blocks are read.
                    If sLine = "CABLE" Then
                        Exit For
                    End If
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    counter = counter + 1
                Else
                    ' Blank first line: lines up to the next expected Baffle header are collected
                    ' into a buffer that is then replaced by that header, and counter advances
                    ' past it.
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    sLine = reader.ReadLine
                    While sLine <> "Baffle_" + (counter + 1).ToString Or sLine = ""
                        tempRTB.AppendText(sLine)
                        tempRTB.AppendText(vbNewLine)
                        sLine = reader.ReadLine
                    End While
                    tempRTB = New RichTextBox
                    tempRTB.AppendText(sLine)
                    tempRTB.AppendText(vbNewLine)
                    counter = counter + 1
                End If

            Next
            ' baffle_count now counts only the baffles that passed ValidateBaffle and were saved
            ' at indices 0 to total_count - 1.
            baffle_count = total_count
            reader.Close()
            stream.Close()
            stream.Dispose()
        Catch ex As Exception
            MsgBox("Error is in ReadBaffle")
        End Try
    End Sub
#End Region
End Class
