' Loads the later sections of a saved project from a RichTextBox's text into the form's shared
' state. ReadRemaning fills post-processing settings, rack-builder rows with their servers,
' per-tile rack values, main and sub ducts with their diffusers and inline cracks, turning-vane
' heights and trial simulations. ReadSupCool handles the supply-cooling blocks. Both methods
' encode the text as ASCII into a MemoryStream and walk it line by line with a StreamReader, so
' the line layout is the only schema. ReadRemaning indexes rackObject, tileobject, crackObject and
' objRoom, so those must be filled before it runs. ReadSupCool hands each gathered block to
' ValidateSupCool and SaveSupCool and then sets SupCool_count to the number of blocks saved.
Imports Welvoro.CoolSim
Imports System.IO
Imports System.Runtime.InteropServices
Imports Welvoro.CoolSim.LoadDistribution
Imports Welvoro.RSFLib
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text.ASCIIEncoding
Imports System.Math
Imports Microsoft.Win32
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.CompilerServices
Imports System.Data.sqlclient
Imports GraphicObjects
Imports System.AppDomain
Imports GraphicsSurface
Imports Microsoft.VisualBasic

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''Global Variables


    ''' <summary>
    ''' Reads the rest of a project file in a fixed order, one value per line, with no field names.
    ''' Every ReadLine must line up with the writer exactly, because one extra or missing read
    ''' shifts every later field. Each section has its own Try with an empty Catch. A failed
    ''' conversion therefore silently ends that section, and the next section continues from
    ''' wherever the reader stopped. The post-processing lines are all read before they are
    ''' converted, so a bad one there leaves the later sections in line.
    ''' </summary>
    Sub ReadRemaning(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)

        'Reading Advanced Post Processing
        Dim ascii As New System.Text.ASCIIEncoding()
        Dim by() As Byte
        ' ASCIIEncoding turns any character outside 7-bit ASCII into '?', so names holding such
        ' characters come back with '?' in their place.
        by = ascii.GetBytes(rtbTemp.Text)
        Dim M As New System.IO.MemoryStream(by)
        Dim r As New System.IO.StreamReader(M)

        ' The first line is the section heading and is discarded; exactly twelve post-processing
        ' lines follow it.
        r.ReadLine() ' Advanced Post Processing
        Dim PostLines(11) As String
        Dim PostIndex As Integer
        For PostIndex = 0 To 11
            PostLines(PostIndex) = r.ReadLine
        Next
        ' If, say, the sixth value fails CDbl, the first five globals are already assigned and the
        ' remaining seven keep whatever values they had before this call.
        Try
            DefaultTemprature = CInt(PostLines(0))
            ZDirection = CInt(PostLines(1))
            YDirection = CInt(PostLines(2))
            XDirection = CInt(PostLines(3))
            Temprature_Auto = CInt(PostLines(4))
            MaxTemprature = CDbl(PostLines(5))
            MinTemprature = CDbl(PostLines(6))
            Pressure_Auto = CInt(PostLines(7))
            MaxPressure = CDbl(PostLines(8))
            MinPressure = CDbl(PostLines(9))
            TempUnit = CInt(PostLines(10))
            PressureUnit = CInt(PostLines(11))
        Catch ex As Exception
        End Try


        'Reading Rack Info
        r.ReadLine() '-- Rack Information
        ' Layout of this section: heading, row count, one skipped line, then for each row its rack
        ' count followed by every rack's record and servers.
        Try
            ' Each rack row then supplies its own count of rack entries.
            Dim TotalRackRows As Integer = CInt(r.ReadLine)
            Dim j, i, k As Integer
            j = 0
            i = 0
            k = 0
            ' Skips the single line between the row count and the first row's rack count.
            r.ReadLine()

            ''------------------------ Rack Type Variables ------------------------
            Dim RowNumber As Integer
            Dim RowRackBuilderObject() As Object
            ''------------------------ Rack Type Variables ------------------------

            For j = 0 To TotalRackRows - 1
                RowNumber = CInt(r.ReadLine)
                ' ReDim without Preserve makes a fresh array for every row, so each array added to
                ' ArrAllRackInfo is distinct; a RowNumber of 0 gives an empty array and no racks
                ' are read for that row.
                ReDim RowRackBuilderObject(RowNumber - 1)
                ''------ Per Row Variables ------

                For i = 0 To RowNumber - 1
                    Dim Rowobj As New RackBuilderVO
                    Dim ArrInstaedServer As New ArrayList
                    ''------------------------ Rack Type Variables ------------------------
                    Dim Name As String = r.ReadLine
                    Dim Width, Height, Lengdth As Double
                    Dim SizeRack, NOrack As String
                    Dim Totserver, Totsize As Integer
                    Dim Heatload, HeatLoadunit, Flowrate As Double
                    Dim Flowrateunit, Tempriseunit As String
                    Dim Temprise, Individualflag, ThermalSpec As Integer
                    Dim cnt As Integer


                    ' Marks the first existing rack whose name equals this record's name; a name
                    ' with no match changes no rackObject.
                    For cnt = 0 To rack_count - 1
                        If rackObject(cnt).name = Name Then
                            rackObject(cnt).RackBuilderFlag = 1
                            Exit For
                        End If
                    Next
                    ' These three lines convert the text to Double implicitly, so a non-numeric
                    ' line throws here just as CDbl would.
                    Width = r.ReadLine
                    Height = r.ReadLine
                    Lengdth = r.ReadLine
                    SizeRack = r.ReadLine
                    NOrack = r.ReadLine
                    Totserver = CInt(r.ReadLine)
                    Totsize = CInt(r.ReadLine)
                    Heatload = CDbl(r.ReadLine)
                    HeatLoadunit = CDbl(r.ReadLine)

                    Flowrate = CDbl(r.ReadLine)
                    Flowrateunit = r.ReadLine
                    Tempriseunit = r.ReadLine
                    Temprise = CInt(r.ReadLine)
                    ' These four unit codes go straight onto Rowobj, while the other fields wait
                    ' in locals and are copied below.
                    Rowobj.RackHeatLoadUnit = CInt(r.ReadLine)
                    Rowobj.RackFlowRateUnit = CInt(r.ReadLine)
                    Rowobj.RackRowHeatLoadUnit = CInt(r.ReadLine)
                    Rowobj.RackRowFlowRateUnit = CInt(r.ReadLine)
                    Individualflag = CInt(r.ReadLine)
                    ThermalSpec = CInt(r.ReadLine)

                    Rowobj.RackUnitName = Name
                    Rowobj.RackWidth = Width
                    Rowobj.RackHeight = Height
                    Rowobj.RackLength = Lengdth
                    ' The fifth record line goes to NoOfRacks and the sixth to SizeOfRack; both
                    ' must be integer text or CInt throws and the rack section ends.
                    Rowobj.NoOfRacks = CInt(SizeRack)
                    Rowobj.SizeOfRack = CInt(NOrack)
                    Rowobj.TotServers = Totserver
                    Rowobj.TotSizeofRack = Totsize
                    Rowobj.HeatLoad = Heatload
                    Rowobj.HeatLoadUnit = HeatLoadunit
                    Rowobj.FlowRate = Flowrate
                    Rowobj.FlowRateUnit = CInt(Flowrateunit)
                    ' The thirteenth record line is stored as TempRise and the fourteenth as
                    ' TempRiseUnit.
                    Rowobj.TempRise = CDbl(Tempriseunit)
                    Rowobj.TempRiseUnit = (Temprise)
                    Rowobj.IndividualFlag = Individualflag
                    Rowobj.ThermalSpeciFlag = ThermalSpec
                    ''----- Individual Server Variables -----
                    Dim ServerCnt As Integer
                    ' The server count is the twenty-first line of the rack record; each server
                    ' then takes twenty lines.
                    ServerCnt = CInt(r.ReadLine)

                    Dim ser As Integer
                    For ser = 0 To ServerCnt - 1
                        Dim ServerInfo As New ServerVO
                        ''------- Individual Server Variables -------
                        Dim Make, Type, name_cr As String
                        Dim SizeRack1, id, ThermalSpec1, TempRiseUnit1 As Integer
                        Dim HeatLoad1, DeratedHeatLoad, DeratedPerc, TempRise1, FlowRate1 As Double
                        Dim FlowRateUnit1, StartLocation, EndLocation As Integer
                        Dim y1, y2 As Double
                        Make = r.ReadLine
                        ServerInfo.Make = Make
                        Type = r.ReadLine
                        ServerInfo.Model = Type
                        name_cr = r.ReadLine
                        ServerInfo.Name = name_cr
                        SizeRack1 = CInt(r.ReadLine)
                        ServerInfo.Size = SizeRack1
                        ThermalSpec1 = CInt(r.ReadLine)
                        ServerInfo.ThermalSpec = ThermalSpec1
                        HeatLoad1 = CDbl(r.ReadLine)
                        ServerInfo.HeatLoad = HeatLoad1
                        id = CInt((r.ReadLine))
                        ServerInfo.HeatLoadUnit = id
                        DeratedHeatLoad = CDbl((r.ReadLine))
                        ServerInfo.DeratedHeatLoad = DeratedHeatLoad
                        DeratedPerc = CDbl((r.ReadLine))
                        ServerInfo.DeratedPerc = DeratedPerc
                        TempRise1 = CDbl((r.ReadLine))
                        ServerInfo.TempRise = TempRise1
                        TempRiseUnit1 = CInt((r.ReadLine))
                        ServerInfo.TempRiseUnit = TempRiseUnit1
                        FlowRate1 = CDbl((r.ReadLine))
                        ServerInfo.FlowRate = FlowRate1
                        FlowRateUnit1 = CInt((r.ReadLine))
                        ServerInfo.FlowRateUnit = FlowRateUnit1
                        StartLocation = CInt((r.ReadLine))
                        ServerInfo.StartLocation = StartLocation
                        EndLocation = CInt((r.ReadLine))
                        ServerInfo.EndLocation = EndLocation
                        y1 = CDbl((r.ReadLine))
                        ServerInfo.y1 = y1
                        y2 = CDbl((r.ReadLine))
                        ServerInfo.y2 = y2
                        ServerInfo.Type = r.ReadLine
                        ServerInfo.LastBlockFlag = CInt(r.ReadLine)

                        ' The twentieth line of each server record is read into ServerName and not
                        ' stored, but it still has to be consumed to keep the later reads aligned.
                        Dim ServerName As Object = r.ReadLine
                        ArrInstaedServer.Add(ServerInfo)
                    Next
                    ' A rack with no servers still has one placeholder line after its count. For
                    ' example, a rack with two servers spans 21 + 2×20 = 61 lines, and a rack with
                    ' none spans 21 + 1 = 22.
                    If ServerCnt = 0 Then
                        r.ReadLine()
                    End If
                    Rowobj.ArrServerInfo = ArrInstaedServer
                    RowRackBuilderObject(i) = Rowobj
                Next
                ' ArrAllRackInfo is appended to and never cleared here, so anything it held before
                ' this call stays ahead of the new rows.
                ArrAllRackInfo.Add(RowRackBuilderObject)
            Next
        Catch ex As Exception
        End Try


        'Reading Rack Simulation
        Try

            Dim Cnt_A, Cnt_R As Integer
            ' No count is stored for this section. It spans 4 × the sum of num over tile_count
            ' tiles, so those counts must match the file. Each tile's arrays need at least num
            ' entries, or indexing throws and the section ends.
            For Cnt_A = 0 To tile_count - 1
                For Cnt_R = 0 To tileobject(Cnt_A).num - 1
                    tileobject(Cnt_A).AdaptiveTileFlag(Cnt_R) = CInt(r.ReadLine)
                    tileobject(Cnt_A).RackName(Cnt_R) = r.ReadLine
                    tileobject(Cnt_A).SensorHeight(Cnt_R) = CDbl(r.ReadLine)
                    tileobject(Cnt_A).SensorHghUnit(Cnt_R) = CInt(r.ReadLine)
                Next
            Next
        Catch ex As Exception
        End Try
        'Reading Main Duct Info
        Try
            ' Skips the main-duct heading before the main-duct count.
            r.ReadLine()
            Dim NoOfMainDucts As Integer = CInt(r.ReadLine)
            Dim i, j, k, n As Integer

            For j = 0 To NoOfMainDucts - 1
                Dim MainDuctObject As New MainDuctVO
                Dim ArrSubDuct As New ArrayList
                Dim ArrDiffusersOnMain As New ArrayList
                Dim ArrInlineCrackOnMain As New ArrayList

                ' Each main duct starts with fifteen field lines and a stored diffuser count. Then
                ' come its diffusers, inline cracks and sub-ducts, each list preceded by a skipped
                ' line and its own count.
                MainDuctObject.Name = r.ReadLine
                MainDuctObject.Direction = r.ReadLine
                MainDuctObject.StartY = CDbl(r.ReadLine)
                MainDuctObject.StartYUnit = CInt(r.ReadLine)

                MainDuctObject.MainDuctHgh = CDbl(r.ReadLine)
                MainDuctObject.HghUnit = CInt(r.ReadLine)
                MainDuctObject.MainDuctLen = CDbl(r.ReadLine)
                MainDuctObject.LenUnit = CInt(r.ReadLine)
                MainDuctObject.MainDuctWid = CDbl(r.ReadLine)
                MainDuctObject.WidUnit = CInt(r.ReadLine)
                MainDuctObject.StartX = CDbl(r.ReadLine)
                MainDuctObject.StartXUnit = CInt(r.ReadLine)
                MainDuctObject.Flowrate = CDbl(r.ReadLine)
                MainDuctObject.MassFlowrate = CDbl(r.ReadLine)
                MainDuctObject.Temperature = CDbl(r.ReadLine)

                ' DiffuserCountOnMain is stored as written, but the loop below is driven by the
                ' separate count that follows the skipped line; the two are not compared.
                MainDuctObject.DiffuserCountOnMain = CInt(r.ReadLine)
                r.ReadLine()

                Dim NoOfdiffusers As Integer = CInt(r.ReadLine)
                ' Each diffuser record is nine lines: name, then height, length, width and X
                ' start, each followed by its unit code.
                For k = 0 To NoOfdiffusers - 1
                    Dim DiffObject As New DiffuserVO
                    DiffObject.Name = r.ReadLine
                    DiffObject.Height = CDbl(r.ReadLine)
                    DiffObject.HghUnit = CInt(r.ReadLine)
                    DiffObject.Length = CDbl(r.ReadLine)
                    DiffObject.LenUnit = CInt(r.ReadLine)
                    DiffObject.Width = CDbl(r.ReadLine)
                    DiffObject.WidUnit = CInt(r.ReadLine)
                    DiffObject.StartX = CDbl(r.ReadLine)
                    DiffObject.XUnit = CInt(r.ReadLine)
                    ArrDiffusersOnMain.Add(DiffObject)
                Next
                MainDuctObject.ArrDiffOnMain = ArrDiffusersOnMain

                r.ReadLine()
                Dim NoOfCracksinDuct As Integer = CInt(r.ReadLine)
                ' Each inline crack record is twenty-one lines, ending with Frist, temperature and
                ' flow rate.
                For n = 0 To NoOfCracksinDuct - 1
                    Dim InlineCrackObject As New InlineCrackInfoVO

                    InlineCrackObject.CrackID = CInt(r.ReadLine)
                    InlineCrackObject.CrackName = r.ReadLine
                    InlineCrackObject.Height = CDbl(r.ReadLine)
                    InlineCrackObject.HUnit = CInt(r.ReadLine)
                    InlineCrackObject.Length = CDbl(r.ReadLine)
                    InlineCrackObject.LUnit = CInt(r.ReadLine)
                    InlineCrackObject.Width = CDbl(r.ReadLine)
                    InlineCrackObject.WUnit = CInt(r.ReadLine)
                    InlineCrackObject.StartX = CDbl(r.ReadLine)
                    InlineCrackObject.UnitX = CInt(r.ReadLine)
                    InlineCrackObject.StartZ = CDbl(r.ReadLine)
                    InlineCrackObject.UnitZ = CInt(r.ReadLine)
                    InlineCrackObject.RoomHgh = CDbl(r.ReadLine)
                    InlineCrackObject.RoomHghUnit = CInt(r.ReadLine)
                    InlineCrackObject.RoomLen = CDbl(r.ReadLine)
                    InlineCrackObject.RoomLenUnit = CInt(r.ReadLine)
                    InlineCrackObject.RoomWid = CDbl(r.ReadLine)
                    InlineCrackObject.RoomWidUnit = CInt(r.ReadLine)
                    InlineCrackObject.Frist = CInt(r.ReadLine)
                    InlineCrackObject.Temprature = CDbl(r.ReadLine)
                    InlineCrackObject.FlowRate = CDbl(r.ReadLine)
                    ' Frist decides whether this crack is also kept as the duct's FirstCRAC (value
                    ' 1) or LasttCRAC (value 9). If several cracks carry the same value, the one
                    ' read last wins; any other value only adds the crack to the list.
                    If InlineCrackObject.Frist = 1 Then
                        MainDuctObject.FirstCRAC = InlineCrackObject
                    End If
                    If InlineCrackObject.Frist = 9 Then
                        MainDuctObject.LasttCRAC = InlineCrackObject
                    End If

                    ArrInlineCrackOnMain.Add(InlineCrackObject)
                    ' Sets Ductflag on the first crackObject whose name matches this crack; later
                    ' objects with the same name are left as they were.
                    For i = 0 To crackObject.Count - 1
                        If crackObject(i).name = InlineCrackObject.CrackName Then
                            crackObject(i).Ductflag = 1
                            Exit For
                        End If
                    Next
                Next
                MainDuctObject.ArrInlineCrackInfo = ArrInlineCrackOnMain

                r.ReadLine()
                Dim NoOfSubDucts As Integer = CInt(r.ReadLine)
                For n = 0 To NoOfSubDucts - 1

                    Dim ArrDiffusersOnSub As New ArrayList
                    Dim SubDuctObject As New SubDuctVO
                    SubDuctObject.Name = r.ReadLine
                    SubDuctObject.Direction = r.ReadLine
                    SubDuctObject.Height = CDbl(r.ReadLine)
                    SubDuctObject.HghUnit = CInt(r.ReadLine)
                    SubDuctObject.Length = CDbl(r.ReadLine)
                    SubDuctObject.LenUnit = CInt(r.ReadLine)
                    SubDuctObject.Width = CDbl(r.ReadLine)
                    SubDuctObject.WidUnit = CInt(r.ReadLine)
                    SubDuctObject.StartX = CDbl(r.ReadLine)
                    SubDuctObject.StartXUnit = CInt(r.ReadLine)
                    SubDuctObject.StartY = CDbl(r.ReadLine)
                    SubDuctObject.StartYUnit = CInt(r.ReadLine)

                    ' As with main ducts, NoOfDiffusers is stored as written and the line after it
                    ' sets how many diffuser records are read; the NoOfdiffusers variable is
                    ' reused from the main-duct loop.
                    SubDuctObject.NoOfDiffusers = CInt(r.ReadLine)
                    NoOfdiffusers = CInt(r.ReadLine)

                    Dim DiffuserIndex As Integer
                    For DiffuserIndex = 0 To NoOfdiffusers - 1
                        Dim DiffObject As New DiffuserVO
                        DiffObject.Name = r.ReadLine
                        DiffObject.Height = CDbl(r.ReadLine)
                        DiffObject.HghUnit = CInt(r.ReadLine)
                        DiffObject.Length = CDbl(r.ReadLine)
                        DiffObject.LenUnit = CInt(r.ReadLine)
                        DiffObject.Width = CDbl(r.ReadLine)
                        DiffObject.WidUnit = CInt(r.ReadLine)
                        DiffObject.StartX = CDbl(r.ReadLine)
                        DiffObject.XUnit = CInt(r.ReadLine)
                        ArrDiffusersOnSub.Add(DiffObject)

                    Next

                    SubDuctObject.ArrDiffOnSub = ArrDiffusersOnSub

                    ArrSubDuct.Add(SubDuctObject)
                    ' ArrSubDuct is assigned only inside this loop, so a main duct with zero
                    ' sub-ducts never has ArrSubDuct set here.
                    MainDuctObject.ArrSubDuct = ArrSubDuct
                Next
                ' ArrAllDuctInfo is likewise appended to rather than reset.
                ArrAllDuctInfo.Add(MainDuctObject)

                ' One trailing line closes each main-duct record and is skipped before the next
                ' duct starts.
                r.ReadLine()
            Next
        Catch ex As Exception
        End Try
        Try
            Dim Cnt_F As Integer
            ' Two lines per CRAC, in crackObject order: the turning-vane height and its unit code.
            ' A crack_count that differs from the file misaligns every later read.
            For Cnt_F = 0 To crack_count - 1
                crackObject(Cnt_F).TurningVaneHgh = CDbl(r.ReadLine)
                crackObject(Cnt_F).TurninhVaneHghUnit = CInt(r.ReadLine)
            Next
        Catch ex As Exception
        End Try
        Try
            Dim Cnt_E As Integer

            For Cnt_E = 0 To crack_count - 1
                ' Runs as a separate pass after all heights are read. Any crack with turningVane
                ' set and a height of 0 takes the room's plenum height, converted by returnToFeet,
                ' and gets unit code 0.
                If ((crackObject(Cnt_E).TurningVaneHgh = 0) And (crackObject(Cnt_E).turningVane)) Then
                    crackObject(Cnt_E).TurningVaneHgh = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    crackObject(Cnt_E).TurninhVaneHghUnit = 0
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            ' After the flag and count lines, ArrAllParaSim is replaced by a new list. Unlike the
            ' rack and duct lists, trial simulations loaded before this call are dropped once both
            ' lines parse.
            ParaSimFlag = CInt(r.ReadLine)
            Dim NoOfTrialSims As Integer
            NoOfTrialSims = CInt(r.ReadLine)
            ArrAllParaSim = New ArrayList

            Dim TrialSimCount As Integer
            For TrialSimCount = 0 To NoOfTrialSims - 1
                Dim CntPara As Integer
                Dim ParaSimObj As New ParaSimVO
                ParaSimObj.TrialSimName = r.ReadLine
                ParaSimObj.ParentSimName = r.ReadLine
                Dim total As Integer
                total = CInt(r.ReadLine)
                Dim ArrCrack As New ArrayList

                ' Each trial simulation is a name, a parent name, a count, and then that many
                ' crack names, one per line.
                For CntPara = 0 To total - 1
                    ArrCrack.Add(r.ReadLine.ToString)
                Next
                ParaSimObj.ArrCracks = ArrCrack
                ArrAllParaSim.Add(ParaSimObj)
            Next

            ' The reader and stream are closed only here, at the end of the last section.
            r.Close()
            M.Close()
            M.Dispose()


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Splits the Supply Cooling section into blocks of lines and passes each block to
    ''' ValidateSupCool. Accepted blocks are saved through SaveSupCool under a running index count4,
    ''' which finally becomes SupCool_count. A blank line closes a block, the text Sup_Cool_
    ''' followed by count_ + 1 is taken as the next header, and "Density Specifications" ends the
    ''' section.
    ''' </summary>
    Sub ReadSupCool(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim Count As Integer
        Dim name As String = ""
        Dim NameCalc As Boolean = False
        Try
            'Reading Supply Cooling
            Dim ascii As New System.Text.ASCIIEncoding()
            Dim by() As Byte
            by = ascii.GetBytes(rtbTemp.Text)
            Dim M As New System.IO.MemoryStream(by)
            Dim r As New System.IO.StreamReader(M)
            Dim count_ As Integer = 0
            Dim count1 As Integer = 0
            Dim count2 As Integer = 0
            Dim count4 As Integer = 0
            Dim br As Integer = 0
            Dim rtbinvalid As New System.Windows.Forms.RichTextBox
            r.ReadLine() ' Supply Cooling

            ' Only these listed version numbers are parsed. For any other ver_num the loop is
            ' skipped, count4 stays 0, and SupCool_count becomes 0.
            If ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 _
            Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                ' The incoming SupCool_count only caps the number of outer passes; one pass can
                ' consume several blocks inside the While, and the loop also exits early at the
                ' end marker.
                For Count = 0 To SupCool_count - 1
                    NameCalc = False
                    name = r.ReadLine()
                    count1 = 0
                    If name <> "" Then
                        Dim invalid As Boolean = False

                        ' Example: if the first line is Sup_Cool_1 while count_ is 0, the While is
                        ' skipped and br is 0, so the still-empty buffer goes to ValidateSupCool.
                        ' The buffer then restarts with Sup_Cool_1 and count_ becomes 1. On the
                        ' next pass, lines are appended until a blank line, which saves the block
                        ' under count4 = 0 if it is accepted, reads the next line, and raises
                        ' count_ to 2.
                        While name <> "Sup_Cool_" & (count_ + 1).ToString
                            If name = "Density Specifications" Then
                                Exit While
                            ElseIf name <> "" Then

                                rtbinvalid.AppendText(name)
                                rtbinvalid.AppendText(Chr(13) & Chr(10))
                                name = r.ReadLine()

                            ElseIf name = "" Then
                                ' A blank line ends the buffered block. It is saved only when
                                ' ValidateSupCool returns True, and each save takes the next
                                ' count4 value.
                                invalid = ValidateSupCool(rtbinvalid, ver_num)
                                If invalid Then
                                    SaveSupCool(rtbinvalid, ver_num, count4)
                                    count4 += 1
                                End If
                                rtbinvalid = New System.Windows.Forms.RichTextBox
                                name = r.ReadLine()
                                br = 1
                                count_ += 1
                            End If
                        End While
                        ' br records whether this pass already validated a block at a blank line;
                        ' if not, the buffer gathered so far is validated here before a new one
                        ' starts.
                        If br = 0 Then
                            invalid = ValidateSupCool(rtbinvalid, ver_num)
                            If invalid Then
                                SaveSupCool(rtbinvalid, ver_num, count4)
                                count4 += 1
                            End If

                        Else
                            br = 0
                        End If
                        If name = "Density Specifications" Then
                            Exit For
                        Else

                            ' The header line that stopped the While becomes the first line of the
                            ' next block.
                            rtbinvalid = New System.Windows.Forms.RichTextBox
                            rtbinvalid.AppendText(name)
                            rtbinvalid.AppendText(Chr(13) & Chr(10))
                            count_ += 1
                        End If
                    Else
                        ' Branch for a pass whose first line is blank. Lines are gathered until
                        ' the next expected header or the end marker, and at a header this buffer
                        ' is replaced without being passed to ValidateSupCool.
                        rtbinvalid.AppendText(name)
                        rtbinvalid.AppendText(Chr(13) & Chr(10))
                        name = r.ReadLine()
                        While name <> "Density Specifications" AndAlso (name <> "Sup_Cool_" & (count_ + 1).ToString Or name = "")
                            rtbinvalid.AppendText(name)
                            rtbinvalid.AppendText(Chr(13) & Chr(10))

                            name = r.ReadLine
                        End While
                        If name = "Density Specifications" Then
                            Exit For
                        End If
                        rtbinvalid = New System.Windows.Forms.RichTextBox
                        rtbinvalid.AppendText(name)
                        rtbinvalid.AppendText(Chr(13) & Chr(10))

                        count_ += 1

                    End If

                Next

            End If
            ' Reached only when no exception occurred, so after an error SupCool_count keeps its
            ' earlier value.
            SupCool_count = (count4)
            r.Close()
            M.Close()
            M.Dispose()

        Catch ex As Exception
            ' Any failure in this method, including one raised inside ValidateSupCool or
            ' SaveSupCool, ends the section with only this message.
            MsgBox("Error is in ReadSupCool")
        End Try
    End Sub


End Class
