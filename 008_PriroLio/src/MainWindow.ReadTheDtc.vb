Imports PriroLio.GraphicObjects

Imports System.Data.OleDb
Imports System.IO

Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Math
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Loading"

    ''' <summary>
    ''' The fixed file name is appended directly to path with no separator, so path must already end
    ''' with one; "C:\work\" gives "C:\work\dtcscr.dtc". crackObject, rackObject, tileobject,
    ''' blockObject, cableObject, grilobject and SupCoolobject are indexed from 0 up to counts read
    ''' from the file but are not resized at the top level here, so they must already hold at least
    ''' that many entries.
    ''' </summary>
    Public Sub readTheDtc(ByVal path As String)

        ' Numeric fields parsed through nfi always take a period as the decimal separator,
        ' whatever the machine's culture, so "1.5" reads as 1.5 even where a comma is the local
        ' separator. Fields assigned by implicit conversion or CDbl instead follow the current
        ' culture.
        Dim nfi As New System.Globalization.NumberFormatInfo()
        nfi.NumberDecimalSeparator = "."
        Dim i, k As Integer

        Dim text As String
        Dim work_dir As String
        work_dir = Directory.GetCurrentDirectory & "\GDS_Scratch"
        work_dir = scratch_dir

        Const openText As String = "dtcscr.dtc"

        Dim openp As String

        openp = path + openText
        ' The Using block owns the reader and disposes it even when a read outside the Try
        ' sections throws. Every section below takes lines from this single forward-only stream,
        ' so no value can be read twice and each discarded ReadLine counts toward alignment.
        Using myfile As New StreamReader(openp)

        ' The dummy block, tile, rack and supplemental-cooling references are cleared before
        ' loading, so none from the previous model outlives the new one.
        dummyblock = Nothing
        dummytile1 = Nothing
        dummytile2 = Nothing
        dummyrack1 = Nothing
        dummyrack2 = Nothing
        dummysupcool1 = Nothing

        Dim line As String
        Dim dbstr As String
        Dim dbver As Double
        ' The first line is a header. If the file is empty, ReadLine returns Nothing and the
        ' Length check throws, so the file must hold at least this line. A header of 16 characters
        ' or fewer is not split, which leaves dbver at 0 and the room-temperature settings
        ' untouched.
        line = myfile.ReadLine()
        Dim pattern As New System.Text.RegularExpressions.Regex(",")

        If line.Length > 16 Then

            ' The header is split on commas, and the second field is parsed with nfi as the format
            ' version; a header whose second field is 1.005 gives dbver = 1.005. A header longer
            ' than 16 characters must contain at least one comma, or indexing the second field
            ' throws.
            Dim substrings() As String = System.Text.RegularExpressions.Regex.Split(line, ",")

            dbstr = substrings(1)
            dbver = Convert.ToDouble(dbstr, nfi)
            ' True Or anything evaluates to True, so the room-temperature and wall-resistance
            ' lines are read whenever the header was split; the version list does not choose the
            ' branch. Many checks below start the same way, and the fields they guard are likewise
            ' always read.
            If True Or dbver = 0.1 Or dbver = 1.02 Or dbver = 1.001 Or dbver = 1.002 Or dbver = 1.003 Or dbver = 1.004 Or dbver = 1.005 Or dbver = 1.0052 Or dbver = 1.006 Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
                RoomTempModule.AdroomTemp = Convert.ToDouble(myfile.ReadLine(), nfi)
                RoomTempModule.AdroomTempUnit = myfile.ReadLine()
                RoomTempModule.WallRes = Convert.ToDouble(myfile.ReadLine(), nfi)
                RoomTempModule.wallResUnit = myfile.ReadLine()
            Else
                RoomTempModule.AdroomTemp = 72
                RoomTempModule.AdroomTempUnit = 0
                RoomTempModule.WallRes = 2
                RoomTempModule.wallResUnit = 0
            End If

        End If


        ' The object counts come next in a fixed order and bound the record loops that follow.
        ' These lines are read outside any Try, so a value that cannot convert stops the whole
        ' load. The same counts also seed the default names placed in the create boxes further
        ' down.
        room_count = myfile.ReadLine()
        crack_count = myfile.ReadLine()
        rack_count = myfile.ReadLine()
        block_count = myfile.ReadLine()
        tile_count = myfile.ReadLine()
        baffle_count = myfile.ReadLine()
        cable_count = myfile.ReadLine()
        ' The grille count is always read because of the leading True, like the
        ' supplemental-cooling flag and count below.
        If True Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
            gril_count = myfile.ReadLine()
        Else
            gril_count = 0
        End If
        If True Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
            supcoolOn = myfile.ReadLine()
            SupCool_count = myfile.ReadLine()
            ' The supplemental-cooling on/off flag is mirrored into the room menu's check mark, so
            ' the menu matches the loaded model.
            If supcoolOn = True Then
                editRoomSupplementalCooling.Checked = True
            Else
                editRoomSupplementalCooling.Checked = False
            End If
        End If
        gridObjectCount = myfile.ReadLine()
        ' The scale factor and drawing origin are parsed with nfi; the simulation name and folder
        ' that follow are combined just below to look for earlier results.
        convertGraphLength = Convert.ToDouble(myfile.ReadLine(), nfi)
        Origin_x = Convert.ToDouble(myfile.ReadLine(), nfi)
        Origin_y = Convert.ToDouble(myfile.ReadLine(), nfi)
        SimUserModule.SimName = myfile.ReadLine()
        SimUserModule.SimLoc = myfile.ReadLine()

        ' If either journal file exists in SimLoc\SimName, dis_mode2 is set to 1. When neither
        ' exists, nothing here resets the variable, so it keeps its previous value.
        If File.Exists(SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\rack-flux.jou") Or File.Exists(SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\mesh_count.jou") Then
            dis_mode2 = 1
        End If
        ' Each create box is seeded with the next default name built from the current count. With
        ' crack_count = 3, existing CRACs occupy indices 0 to 2 and the box shows "CRAC_3".
        crackName.Text = "CRAC_" & crack_count.ToString
        rackname.Text = "RackRow_" & rack_count.ToString
        blockName.Text = "Block_" & block_count.ToString
        tileName.Text = "TileRow_" & tile_count.ToString
        baffleName.Text = "Baffle_" & baffle_count.ToString
        createCableName.Text = "Cable_" & cable_count.ToString
        createSupName.Text = "Sup_Cool_" & SupCool_count.ToString
        ' The intersect options for create, copy and move are switched off together with their
        ' menu check, so the loaded layout starts with none of them active.
        create_intersect = False
        copy_intersect = False
        move_intersect = False
        menuIntersect.Checked = False

        ' Separator lines carry no data and are discarded. Each of these ReadLine calls keeps the
        ' following fields aligned, and removing one would shift every later value by one line.
        myfile.ReadLine()
        objRoom.RoomName = myfile.ReadLine()
        ' The room length, width, height and plenum height are parsed with nfi before the
        ' raised-floor and return-plenum fields.
        objRoom.RoomLength = Convert.ToDouble(myfile.ReadLine(), nfi)
        objRoom.RoomWidth = Convert.ToDouble(myfile.ReadLine(), nfi)
        objRoom.RoomHeight = Convert.ToDouble(myfile.ReadLine(), nfi)
        objRoom.PlenumHeight = Convert.ToDouble(myfile.ReadLine(), nfi)
        If True Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
            ' RaisedFloor is needed later by the CRAC library lookup to choose a folder, so the
            ' room section must be parsed before the CRAC records.
            objRoom.RaisedFloor = myfile.ReadLine()
            objRoom.Retplenum = myfile.ReadLine()
            objRoom.RetPlenumhtinput = Convert.ToDouble(myfile.ReadLine(), nfi)
            objRoom.RetPlenumhtunit = Convert.ToDouble(myfile.ReadLine(), nfi)
        Else
            objRoom.RaisedFloor = True
            objRoom.Retplenum = False
            objRoom.RetPlenumhtinput = 0
            objRoom.RetPlenumhtunit = 0
        End If
        ' Four per-dimension unit codes follow the values they describe. The colour line holds a
        ' packed ARGB integer that Color.FromArgb turns into a Color after the string is converted
        ' to Integer.
        objRoom.RoomLUnit = myfile.ReadLine()
        objRoom.RoomWUnit = myfile.ReadLine()
        objRoom.RoomHUnit = myfile.ReadLine()
        objRoom.RoomPUnit = myfile.ReadLine()
        text = myfile.ReadLine()
        objRoom.Roomcolor = Color.FromArgb(text)
        objRoom.IsroomFill = myfile.ReadLine()
        objRoom.IsroomVisibility = myfile.ReadLine()
        ' RoomLayout is always read because of the leading True, so the file must carry this line.
        If True Or dbver = 2.02 Or dbver = 2.03 Then
            objRoom.RoomLayout = myfile.ReadLine()
        End If
        ' The tile offsets along x and z, each with its unit, come next, followed by seven global
        ' unit codes stored exactly as read.
        objRoom.Tileoffsetx = Convert.ToDouble(myfile.ReadLine(), nfi)
        objRoom.Tileoffsetxunit = myfile.ReadLine()
        objRoom.Tileoffsetz = Convert.ToDouble(myfile.ReadLine(), nfi)
        objRoom.Tileoffsetzunit = myfile.ReadLine()
        cpUnit = myfile.ReadLine()
        frUnit = myfile.ReadLine()
        ldUnit = myfile.ReadLine()
        presUnit = myfile.ReadLine()
        pwUnit = myfile.ReadLine()
        tmUnit = myfile.ReadLine()
        velUnit = myfile.ReadLine()
        ' tileszId, TILE_SIZE and DO_TILE_SNAP are stored as read, followed by the two offsets
        ' OFF_X and OFF_Z parsed with nfi.
        tileszId = myfile.ReadLine()
        TILE_SIZE = myfile.ReadLine()
        DO_TILE_SNAP = myfile.ReadLine()
        OFF_X = Convert.ToDouble(myfile.ReadLine(), nfi)
        OFF_Z = Convert.ToDouble(myfile.ReadLine(), nfi)

        myfile.ReadLine()

        ' Each CRAC record is made visible and filled field by field. Its length varies: the flow
        ' type, the performance-curve method and point count, the library lookup and the inlet and
        ' outlet counts all decide how many lines exist. Any change here must mirror the writer
        ' exactly.
        For i = 0 To crack_count - 1

            crackObject(i).visiblility = True
            crackObject(i).name = myfile.ReadLine()
            crackObject(i).remove_ext = myfile.ReadLine()
            crackObject(i).Xunit = myfile.ReadLine()
            crackObject(i).Yunit = myfile.ReadLine()
            crackObject(i).lenUnit = myfile.ReadLine()
            crackObject(i).widUnit = myfile.ReadLine()
            crackObject(i).hghUnit = myfile.ReadLine()
            crackObject(i).XPos = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).YPos = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).Len = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).Wid = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).Hgh = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).CrackStatus = myfile.ReadLine()
            ' coilstat is always read because of the leading True, like the thermostat and
            ' curve-unit fields further down.
            If True Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
                crackObject(i).coilstat = myfile.ReadLine()
            Else
                crackObject(i).coilstat = True
            End If
            crackObject(i).turningVane = myfile.ReadLine()
            crackObject(i).FlowDirection = myfile.ReadLine()
            crackObject(i).FlowType = myfile.ReadLine()
            ' Frontflowdir is present only when FlowType is 1 or 2. For any other flow type no
            ' line is consumed, and Frontflowdir keeps whatever value the entry already had.
            If crackObject(i).FlowType = 1 Or crackObject(i).FlowType = 2 Then
                crackObject(i).Frontflowdir = myfile.ReadLine()
            End If
            ' The airflow, heat rejection, temperature drop and supply temperature values are each
            ' followed by a unit line; ccSpec sits between the airflow unit and the heat-rejection
            ' value.
            crackObject(i).airFlow = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).airFlowUnit = myfile.ReadLine()
            crackObject(i).ccSpec = myfile.ReadLine()
            crackObject(i).heatRejec = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).heatRejecUnit = myfile.ReadLine()
            crackObject(i).tempDrop = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).tempDropUnit = myfile.ReadLine()
            crackObject(i).supTemp = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).supTempUnit = myfile.ReadLine()
            If True Or dbver = 1.003 Or dbver = 1.004 Or dbver = 1.005 Or dbver = 1.0052 Or dbver = 1.006 Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
                crackObject(i).thermoStat = Convert.ToDouble(myfile.ReadLine(), nfi)
                crackObject(i).thermoStatUnit = myfile.ReadLine()
            End If
            ' The performance-curve header holds the flow rate, its unit, the method code and the
            ' point count num that sizes the curve arrays below.
            crackObject(i).pCurve.flowRate = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).pCurve.flowRateUnit = myfile.ReadLine()
            crackObject(i).pCurve.method = myfile.ReadLine()
            crackObject(i).pCurve.num = myfile.ReadLine()
            If True Or dbver = 1.003 Or dbver = 1.004 Or dbver = 1.005 Or dbver = 1.0052 Or dbver = 1.006 Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
                crackObject(i).pCurve.tstat = Convert.ToDouble(myfile.ReadLine(), nfi)
                crackObject(i).pCurve.tstatu = myfile.ReadLine()
                crackObject(i).pCurve.retu = myfile.ReadLine()
                crackObject(i).pCurve.tempu = myfile.ReadLine()
                crackObject(i).pCurve.dropu = myfile.ReadLine()
                crackObject(i).pCurve.heatu = myfile.ReadLine()
            Else
                crackObject(i).pCurve.tstat = 75
                crackObject(i).pCurve.tstatu = 0
                crackObject(i).pCurve.retu = 0
                crackObject(i).pCurve.tempu = 0
                crackObject(i).pCurve.dropu = 0
                crackObject(i).pCurve.heatu = 6
            End If
            ' Each curve array is redimensioned with upper bound num, which gives num + 1
            ' elements. The loop fills indices 0 to num - 1, so with num = 4, slots 0 to 3 are
            ' read and slot 4 keeps the element default. A num of 0 gives one-element arrays and
            ' no point lines.
            ReDim crackObject(i).pCurve.data1(crackObject(i).pCurve.num)
            ReDim crackObject(i).pCurve.data2(crackObject(i).pCurve.num)
            ReDim crackObject(i).pCurve.data3(crackObject(i).pCurve.num)
            ReDim crackObject(i).pCurve.data4(crackObject(i).pCurve.num)
            ReDim crackObject(i).pCurve.data5(crackObject(i).pCurve.num)
            ReDim crackObject(i).pCurve.atu(crackObject(i).pCurve.num)
            ReDim crackObject(i).pCurve.hru(crackObject(i).pCurve.num)
            ReDim crackObject(i).pCurve.stu(crackObject(i).pCurve.num)
            ReDim crackObject(i).pCurve.tdu(crackObject(i).pCurve.num)
            ' Each point reads five numbers with nfi and one atu line, then one more unit line
            ' chosen by method: 0 fills hru, 1 fills stu, 2 fills tdu. With any other method value
            ' no extra line is read, so the point is six lines long instead of seven.
            For k = 0 To crackObject(i).pCurve.num - 1
                crackObject(i).pCurve.data1(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                crackObject(i).pCurve.data2(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                If True Or dbver = 1.0052 Or dbver = 1.006 Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
                    crackObject(i).pCurve.data3(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                    crackObject(i).pCurve.data4(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                    crackObject(i).pCurve.data5(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                End If
                crackObject(i).pCurve.atu(k) = myfile.ReadLine()

                If crackObject(i).pCurve.method = 0 Then

                    crackObject(i).pCurve.hru(k) = myfile.ReadLine()

                End If

                If crackObject(i).pCurve.method = 1 Then
                    crackObject(i).pCurve.stu(k) = myfile.ReadLine()
                End If

                If crackObject(i).pCurve.method = 2 Then
                    crackObject(i).pCurve.tdu(k) = myfile.ReadLine()

                End If
            Next
            ' loc is always read from the file because of the leading True.
            If True Or dbver = 1.004 Or dbver = 1.005 Or dbver = 1.0052 Or dbver = 1.006 Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
                crackObject(i).loc = myfile.ReadLine()
            Else
                If dbver < 1.004 Then
                    If crackObject(i).turningVane Then
                        If crackObject(i).FlowDirection = "+x" Or crackObject(i).FlowDirection = "+z" Then
                            crackObject(i).loc = 1
                        Else
                            crackObject(i).loc = -1
                        End If
                    Else
                        crackObject(i).loc = 1
                    End If
                End If
                crackObject(i).recObject = Nothing
            End If

            ' The library type and model name are read, then the model name is searched for among
            ' the file names in the folder that matches the type. For the first type, the room's
            ' RaisedFloor value chooses between two folders under the directory returned by
            ' findDir.
            If True Or dbver = 1.005 Or dbver = 1.0052 Or dbver = 1.006 Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
                Dim cracklib As String
                Dim cracktype As String
                cracktype = myfile.ReadLine()
                cracklib = myfile.ReadLine()
                Dim tlibexist As Boolean = False
                Dim dbdirec1 As String = findDir()
                Dim t_dir As String
                If objRoom.RaisedFloor Then
                    t_dir = dbdirec1 & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\Liebert\"
                Else
                    t_dir = dbdirec1 & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\TopFlow_Liebert\"
                End If
                ' The listing of the RaisedFloor-dependent folder is taken before the type is
                ' checked. The later type branches replace it with their own folder's listing.
                Dim fileEntries() As String = Directory.GetFiles(t_dir)

                If cracktype = "Liebert" Then
                    ' Each entry is reduced to its bare name without folder or extension, so
                    ' "...\Unit7.dat" becomes "Unit7", and is compared with cracklib; a match sets
                    ' tlibexist and stops the loop. When cracklib is "New", the loop stops at once
                    ' with tlibexist False, which routes the record to the user-defined handling.
                    For ij As Integer = 0 To fileEntries.Length - 1
                        fileEntries(ij) = fileEntries(ij).Remove(0, fileEntries(ij).LastIndexOf("\") + 1)
                        fileEntries(ij) = System.IO.Path.GetFileNameWithoutExtension(fileEntries(ij))
                        If cracklib <> "New" Then
                            If fileEntries(ij) = cracklib Then
                                tlibexist = True
                                Exit For
                            Else
                                tlibexist = False
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If


                ' The other two fixed library types use the same matching rule against their own
                ' folders under findDir.
                If cracktype = "APC" Then
                    t_dir = dbdirec1 & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\APC\"
                    fileEntries = Directory.GetFiles(t_dir)

                    For ij As Integer = 0 To fileEntries.Length - 1
                        fileEntries(ij) = fileEntries(ij).Remove(0, fileEntries(ij).LastIndexOf("\") + 1)
                        fileEntries(ij) = System.IO.Path.GetFileNameWithoutExtension(fileEntries(ij))
                        If cracklib <> "New" Then
                            If fileEntries(ij) = cracklib Then
                                tlibexist = True
                                Exit For
                            Else
                                tlibexist = False
                            End If
                        Else
                            Exit For
                        End If
                    Next

                End If
                If cracktype = "DataAire" Then
                    t_dir = dbdirec1 & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\DataAire\"
                    fileEntries = Directory.GetFiles(t_dir)
                    For ij As Integer = 0 To fileEntries.Length - 1
                        fileEntries(ij) = fileEntries(ij).Remove(0, fileEntries(ij).LastIndexOf("\") + 1)
                        fileEntries(ij) = System.IO.Path.GetFileNameWithoutExtension(fileEntries(ij))
                        If cracklib <> "New" Then
                            If fileEntries(ij) = cracklib Then
                                tlibexist = True
                                Exit For
                            Else
                                tlibexist = False
                            End If
                        Else


                            Exit For
                        End If
                    Next
                End If
                ' User-defined models are searched under getUserWorkingDir instead of findDir, and
                ' only when that folder exists. For a missing folder or a "New" name, tlibexist
                ' stays False; here "New" does not end the loop early.
                If cracktype = "User Defined" Then
                    t_dir = getUserWorkingDir() & "\CoolSim_Files\User_Lib\CRAC_Lib\"
                    If Directory.Exists(t_dir) Then
                        fileEntries = Directory.GetFiles(t_dir)

                        For ij As Integer = 0 To fileEntries.Length - 1
                            fileEntries(ij) = fileEntries(ij).Remove(0, fileEntries(ij).LastIndexOf("\") + 1)
                            fileEntries(ij) = System.IO.Path.GetFileNameWithoutExtension(fileEntries(ij))
                            If cracklib <> "New" Then
                                If fileEntries(ij) = cracklib Then
                                    tlibexist = True
                                    Exit For
                                Else
                                    tlibexist = False
                                End If
                            End If
                        Next
                    End If
                End If
                ' When no library file matched, a named model is reported to the user and the CRAC
                ' becomes a user-defined "New" component. The udef line is still read and
                ' discarded so the following fields stay aligned.
                If tlibexist = False Then

                    If cracklib <> "New" Then
                        MsgBox("""" & cracklib & """ does not exist in the database, " & "the CRAC Component will be modified as a New Component.", MsgBoxStyle.Information, "CoolSim - Database")
                        cracklib = "New"

                    End If
                    myfile.ReadLine()
                    crackObject(i).cracLibType = "User Defined"
                    crackObject(i).cracLib = "New"
                    crackObject(i).udef = True
                Else
                    ' On a match, the type and model name are kept and udef is taken from the
                    ' file.
                    crackObject(i).cracLib = cracklib
                    crackObject(i).cracLibType = cracktype
                    crackObject(i).udef = myfile.ReadLine()
                End If

            Else
                crackObject(i).cracLibType = "User Defined"
                crackObject(i).cracLib = "New"
                crackObject(i).udef = True
            End If

            ' The colour, fill, visibility and edit flag close the common part of the record. For
            ' a CrackStatus of 0, the two cross-line references and the status text are cleared,
            ' though the drawing-surface walk at the end can attach them again by index.
            crackObject(i).color = Color.FromArgb(myfile.ReadLine())
            crackObject(i).Fill = myfile.ReadLine()
            crackObject(i).Visible = myfile.ReadLine()
            crackObject(i).flag = myfile.ReadLine()
            If crackObject(i).CrackStatus = 0 Then
                crackObject(i).ln1 = Nothing
                crackObject(i).ln2 = Nothing
                crackObject(i).text = Nothing
            End If
            ' The inlet section holds the opening count num, the length and width with units, then
            ' four lines per opening: the x offset and z offset, each with its unit. The offset
            ' arrays get upper bound num, one slot more than the loop fills.
            crackObject(i).inl.num = myfile.ReadLine()
            crackObject(i).inl.len = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).inl.lunit = myfile.ReadLine()
            crackObject(i).inl.wid = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).inl.wunit = myfile.ReadLine()
            ' The status and direction graphic references are cleared here; only the surface walk
            ' after parsing links them again.
            crackObject(i).statObject = Nothing
            crackObject(i).dirObject = Nothing
            ReDim crackObject(i).inl.offx(crackObject(i).inl.num)
            ReDim crackObject(i).inl.offxu(crackObject(i).inl.num)
            ReDim crackObject(i).inl.offz(crackObject(i).inl.num)
            ReDim crackObject(i).inl.offzu(crackObject(i).inl.num)

            For k = 0 To crackObject(i).inl.num - 1

                crackObject(i).inl.offx(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                crackObject(i).inl.offxu(k) = myfile.ReadLine()
                crackObject(i).inl.offz(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                crackObject(i).inl.offzu(k) = myfile.ReadLine()

            Next
            ' The outlet openings follow exactly the same layout as the inlets.
            crackObject(i).out.num = myfile.ReadLine()
            crackObject(i).out.len = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).out.lunit = myfile.ReadLine()
            crackObject(i).out.wid = Convert.ToDouble(myfile.ReadLine(), nfi)
            crackObject(i).out.wunit = myfile.ReadLine()
            ReDim crackObject(i).out.offx(crackObject(i).out.num)
            ReDim crackObject(i).out.offxu(crackObject(i).out.num)
            ReDim crackObject(i).out.offz(crackObject(i).out.num)
            ReDim crackObject(i).out.offzu(crackObject(i).out.num)
            For k = 0 To crackObject(i).out.num - 1
                crackObject(i).out.offx(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                crackObject(i).out.offxu(k) = myfile.ReadLine()
                crackObject(i).out.offz(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                crackObject(i).out.offzu(k) = myfile.ReadLine()
            Next
            ' The library value fields for the CRAC and for its curve are always read and stored
            ' as read.
            If True Or dbver = 1.0052 Or dbver = 1.006 Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
                crackObject(i).libcool = myfile.ReadLine()
                crackObject(i).libtempdrop = myfile.ReadLine()
                crackObject(i).libperform = myfile.ReadLine()
                crackObject(i).libsuptemp = myfile.ReadLine()
                crackObject(i).pCurve.libcool = myfile.ReadLine()
                crackObject(i).pCurve.libtempdrop = myfile.ReadLine()
                crackObject(i).pCurve.libsuptemp = myfile.ReadLine()
            End If
        Next

        myfile.ReadLine()
        ' In each rack-row record, the cable list comes before position and size, so the cable
        ' count decides how many lines precede the geometry.
        For i = 0 To rack_count - 1

            rackObject(i).name = myfile.ReadLine()
            rackObject(i).cable.num = myfile.ReadLine()
            rackObject(i).cable.indCable = myfile.ReadLine()
            rackObject(i).cable.lcu = myfile.ReadLine()
            rackObject(i).cable.wcu = myfile.ReadLine()
            ' The cable arrays get upper bound num. Each cable reads one line into cable(k) and
            ' three numbers parsed with nfi, and its graphic slot starts as Nothing until a
            ' CABLERACK object is attached later.
            ReDim rackObject(i).cable.cable(rackObject(i).cable.num)
            ReDim rackObject(i).cable.perflow(rackObject(i).cable.num)
            ReDim rackObject(i).cable.lofcab(rackObject(i).cable.num)
            ReDim rackObject(i).cable.wofcab(rackObject(i).cable.num)
            ReDim rackObject(i).cableGraphicObject(rackObject(i).cable.num)
            For k = 0 To rackObject(i).cable.num - 1
                rackObject(i).cable.cable(k) = myfile.ReadLine()
                rackObject(i).cable.perflow(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                rackObject(i).cable.lofcab(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                rackObject(i).cable.wofcab(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                rackObject(i).cableGraphicObject(k) = Nothing
            Next

            rackObject(i).visibility = True
            rackObject(i).xunit = myfile.ReadLine()
            rackObject(i).zunit = myfile.ReadLine()
            rackObject(i).lunit = myfile.ReadLine()
            rackObject(i).wunit = myfile.ReadLine()
            rackObject(i).hunit = myfile.ReadLine()
            ' The position and size are parsed with nfi after five unit lines, and the colour is a
            ' packed ARGB integer.
            rackObject(i).xPos = Convert.ToDouble(myfile.ReadLine(), nfi)
            rackObject(i).zPos = Convert.ToDouble(myfile.ReadLine(), nfi)
            rackObject(i).length = Convert.ToDouble(myfile.ReadLine(), nfi)
            rackObject(i).width = Convert.ToDouble(myfile.ReadLine(), nfi)
            rackObject(i).height = Convert.ToDouble(myfile.ReadLine(), nfi)
            rackObject(i).color = Color.FromArgb(myfile.ReadLine())
            rackObject(i).rackAlign = myfile.ReadLine()
            ' num is the number of racks in the row. lineObject gets exactly num entries (upper
            ' bound num - 1), while the per-rack arrays below get upper bound num and one spare
            ' slot. A num of 0 gives lineObject an upper bound of -1, which is an empty array.
            rackObject(i).num = myfile.ReadLine()
            ReDim rackObject(i).lineObject(rackObject(i).num - 1)
            rackObject(i).type = myfile.ReadLine()
            rackObject(i).flowDir = myfile.ReadLine()
            rackObject(i).inds = myfile.ReadLine()
            rackObject(i).make = myfile.ReadLine()
            rackObject(i).model = myfile.ReadLine()
            rackObject(i).VED = myfile.ReadLine()
            ' The VED length and the three numbers hid, wid and lid are parsed with nfi, each
            ' followed by its unit line.
            rackObject(i).VEDLength = Convert.ToDouble(myfile.ReadLine(), nfi)
            rackObject(i).VEDLengthunit = myfile.ReadLine()
            rackObject(i).hid = Convert.ToDouble(myfile.ReadLine(), nfi)
            rackObject(i).hidU = myfile.ReadLine()
            rackObject(i).wid = Convert.ToDouble(myfile.ReadLine(), nfi)
            rackObject(i).widU = myfile.ReadLine()
            rackObject(i).lid = Convert.ToDouble(myfile.ReadLine(), nfi)
            rackObject(i).lidU = myfile.ReadLine()
            ReDim rackObject(i).flowRate(rackObject(i).num)
            ReDim rackObject(i).flowRateUnit(rackObject(i).num)
            ReDim rackObject(i).heatload(rackObject(i).num)
            ReDim rackObject(i).heatloadunit(rackObject(i).num)
            ReDim rackObject(i).tempRise(rackObject(i).num)
            ReDim rackObject(i).tempRiseunit(rackObject(i).num)
            ReDim rackObject(i).expectrise(rackObject(i).num)
            ReDim rackObject(i).expectriseunit(rackObject(i).num)
            ReDim rackObject(i).ductGraphicObject(rackObject(i).num)
            ' thermalCond decides what follows each rack's flow rate: 0 reads the heat load and
            ' expected rise with units, 1 reads the temperature rise with its unit, and any other
            ' value reads only the flow rate and its unit.
            rackObject(i).thermalCond = myfile.ReadLine()
            For k = 0 To rackObject(i).num - 1
                rackObject(i).flowRate(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                rackObject(i).flowRateUnit(k) = myfile.ReadLine()
                rackObject(i).ductGraphicObject(k) = Nothing
                If rackObject(i).thermalCond = 0 Then
                    rackObject(i).heatload(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                    rackObject(i).heatloadunit(k) = myfile.ReadLine()
                    rackObject(i).expectrise(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                    rackObject(i).expectriseunit(k) = myfile.ReadLine()
                End If
                If rackObject(i).thermalCond = 1 Then
                    rackObject(i).tempRise(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                    rackObject(i).tempRiseunit(k) = myfile.ReadLine()
                End If
            Next
            rackObject(i).flag = myfile.ReadLine()
        Next

        myfile.ReadLine()
        ' Each vent-tile row holds num tiles. The adaptive-tile, rack-name and sensor arrays are
        ' sized here but filled only in a later optional section that comes after the rack-builder
        ' data.
        For i = 0 To tile_count - 1
            tileobject(i).visibility = True
            tileobject(i).name = myfile.ReadLine()
            tileobject(i).xunit = myfile.ReadLine()
            tileobject(i).zunit = myfile.ReadLine()
            tileobject(i).xdist = Convert.ToDouble(myfile.ReadLine(), nfi)
            tileobject(i).zdist = Convert.ToDouble(myfile.ReadLine(), nfi)
            tileobject(i).color = Color.FromArgb(myfile.ReadLine())
            tileobject(i).align = myfile.ReadLine()
            tileobject(i).num = myfile.ReadLine()
            tileobject(i).inds = myfile.ReadLine()

            ReDim tileobject(i).perOpenArea(tileobject(i).num)
            ReDim tileobject(i).perOpenAreaUnit(tileobject(i).num)
            ReDim tileobject(i).tileMake(tileobject(i).num)
            ReDim tileobject(i).tileModel(tileobject(i).num)
            ReDim tileobject(i).AdaptiveTileFlag(tileobject(i).num)
            ReDim tileobject(i).RackName(tileobject(i).num)
            ReDim tileobject(i).SensorHeight(tileobject(i).num)
            ReDim tileobject(i).SensorHghUnit(tileobject(i).num)
            ' lineobject gets upper bound 3 * num + 1, so with num = 2 it has upper bound 7 and 8
            ' entries; lineobject2 holds exactly num entries. These are the slots that tileline
            ' and tileline2 objects are later written into by their num value.
            ReDim tileobject(i).lineobject(3 * tileobject(i).num + 3 - 2)
            ReDim tileobject(i).lineobject2(tileobject(i).num - 1)
            For k = 0 To tileobject(i).num - 1
                tileobject(i).perOpenArea(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                tileobject(i).perOpenAreaUnit(k) = myfile.ReadLine()
                ' The make and model are always read for each tile because of the leading True.
                If True Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
                    tileobject(i).tileMake(k) = myfile.ReadLine()
                    tileobject(i).tileModel(k) = myfile.ReadLine()
                Else
                    tileobject(i).tileMake(k) = "User Defined"
                    tileobject(i).tileModel(k) = "New"
                End If
            Next

            tileobject(i).flag = myfile.ReadLine()
        Next


        myfile.ReadLine()
        ' Each block record carries the fields of all three shapes (cuboid, cylinder and polygon),
        ' and every one of them is read whatever the block's type.
        For i = 0 To block_count - 1

            blockObject(i).name = myfile.ReadLine()
            blockObject(i).loc = myfile.ReadLine()
            blockObject(i).new_loc = myfile.ReadLine()
            ' For dbver below 1.0052, loc values are remapped: 1 and 2 become 1, and 3 becomes 2;
            ' loc = 3 in a version 1.005 file ends as 2. The second If cannot chain off the first,
            ' since the first only produces 1. An unsplit header leaves dbver at 0, which also
            ' takes this path.
            If dbver < 1.0052 Then
                If blockObject(i).loc = 1 Or blockObject(i).loc = 2 Then
                    blockObject(i).loc = 1
                End If
                If blockObject(i).loc = 3 Then
                    blockObject(i).loc = 2
                End If
            End If
            blockObject(i).visibility = True
            blockObject(i).type = myfile.ReadLine()
            blockObject(i).cub.lUnit = myfile.ReadLine()
            blockObject(i).cub.wUnit = myfile.ReadLine()
            blockObject(i).cub.hUnit = myfile.ReadLine()
            blockObject(i).cub.xUnit = myfile.ReadLine()
            blockObject(i).cub.yunit = myfile.ReadLine()
            blockObject(i).cub.zUnit = myfile.ReadLine()
            blockObject(i).cub.length = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).cub.width = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).cub.height = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).cub.Xdist = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).cub.Ydist = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).cub.Zdist = Convert.ToDouble(myfile.ReadLine(), nfi)
            ' The cylinder's vert and plane values are always read because of the leading True.
            If True Or dbver = 1.0052 Or dbver = 1.006 Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
                blockObject(i).cyl.vert = myfile.ReadLine()
                blockObject(i).cyl.plane = myfile.ReadLine()
            Else
                blockObject(i).cyl.vert = True
                blockObject(i).cyl.plane = PLANEd.xy
            End If
            blockObject(i).cyl.rUnit = myfile.ReadLine()
            blockObject(i).cyl.hUnit = myfile.ReadLine()
            blockObject(i).cyl.xUnit = myfile.ReadLine()
            blockObject(i).cyl.yUnit = myfile.ReadLine()
            blockObject(i).cyl.zunit = myfile.ReadLine()
            blockObject(i).cyl.Rad = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).cyl.height = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).cyl.Xcent = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).cyl.Ycent = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).cyl.zcent = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).poly.reg.hUnit = myfile.ReadLine()
            blockObject(i).poly.reg.lUnit = myfile.ReadLine()
            blockObject(i).poly.reg.sXUnit = myfile.ReadLine()
            blockObject(i).poly.reg.sYUnit = myfile.ReadLine()
            blockObject(i).poly.reg.sZUnit = myfile.ReadLine()
            blockObject(i).poly.reg.height = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).poly.reg.length = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).poly.reg.startX = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).poly.reg.StartY = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).poly.reg.startz = Convert.ToDouble(myfile.ReadLine(), nfi)
            ' The regular polygon's num and the polygon type are stored as read. The irregular
            ' count that follows sizes the vertex array.
            blockObject(i).poly.reg.num = myfile.ReadLine()
            blockObject(i).poly.type = myfile.ReadLine()
            blockObject(i).poly.irreg.num = myfile.ReadLine()
            blockObject(i).poly.irreg.height = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).poly.irreg.hunit = myfile.ReadLine()
            ' vert holds exactly num entries, and each vertex reads three coordinates parsed with
            ' nfi followed by three unit lines.
            ReDim blockObject(i).poly.irreg.vert(blockObject(i).poly.irreg.num - 1)
            For k = 0 To blockObject(i).poly.irreg.num - 1
                blockObject(i).poly.irreg.vert(k).x = Convert.ToDouble(myfile.ReadLine(), nfi)
                blockObject(i).poly.irreg.vert(k).y = Convert.ToDouble(myfile.ReadLine(), nfi)
                blockObject(i).poly.irreg.vert(k).z = Convert.ToDouble(myfile.ReadLine(), nfi)
                blockObject(i).poly.irreg.vert(k).xunit = myfile.ReadLine()
                blockObject(i).poly.irreg.vert(k).yunit = myfile.ReadLine()
                blockObject(i).poly.irreg.vert(k).zunit = myfile.ReadLine()
            Next

            blockObject(i).heat = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).heatUnit = myfile.ReadLine()
            blockObject(i).flow = Convert.ToDouble(myfile.ReadLine(), nfi)
            blockObject(i).flowUnit = myfile.ReadLine()
            ' For dbver below 1.009, a block with loc 1 consumes its colour line but uses
            ' Color.Chocolate instead. Every other case decodes the stored ARGB value.
            If dbver < 1.009 Then
                If blockObject(i).loc = 1 Then
                    myfile.ReadLine()
                    blockObject(i).color = Color.Chocolate
                Else
                    blockObject(i).color = Color.FromArgb(myfile.ReadLine())
                End If
            Else
                blockObject(i).color = Color.FromArgb(myfile.ReadLine())
            End If
            blockObject(i).visible = myfile.ReadLine()
            blockObject(i).fill = myfile.ReadLine()
            blockObject(i).flag = myfile.ReadLine()
            ' For a cuboid block with loc 2, Ydist is replaced by the negated plenum height.
            ' PlenumHeight is converted by returnToFeet with RoomPUnit and then by returnUsingUnit
            ' with the block's y unit, so the stored Ydist is ignored for such blocks.
            If blockObject(i).loc = 2 Then
                If blockObject(i).type = [CType].cub Then
                    blockObject(i).cub.Ydist = -returnUsingUnit(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), blockObject(i).cub.yunit)
                End If
            End If
        Next

        myfile.ReadLine()
        ' Each baffle is read into a new BaffleVO and appended to arlBaffleObject, which is not
        ' cleared here. The surface walk later indexes this list by each graphic's Count, so a
        ' baffle's list position must equal its index.
        For i = 0 To baffle_count - 1

            Dim arlB As New BaffleVO
            arlB.name = myfile.ReadLine()
            arlB.loc = myfile.ReadLine()
            arlB.plane = myfile.ReadLine()
            arlB.SxUnit = myfile.ReadLine()
            arlB.ExUnit = myfile.ReadLine()
            arlB.SyUnit = myfile.ReadLine()
            arlB.EyUnit = myfile.ReadLine()
            arlB.SzUnit = myfile.ReadLine()
            arlB.EzUnit = myfile.ReadLine()
            ' The start and end coordinates on all three axes are parsed with nfi after six unit
            ' lines. The flow permission and percent open area with its unit follow.
            arlB.Sx = Convert.ToDouble(myfile.ReadLine(), nfi)
            arlB.Ex = Convert.ToDouble(myfile.ReadLine(), nfi)
            arlB.Sy = Convert.ToDouble(myfile.ReadLine(), nfi)
            arlB.Ey = Convert.ToDouble(myfile.ReadLine(), nfi)
            arlB.Sz = Convert.ToDouble(myfile.ReadLine(), nfi)
            arlB.Ez = Convert.ToDouble(myfile.ReadLine(), nfi)
            arlB.allowFlow = myfile.ReadLine()
            arlB.percentOpenArea = Convert.ToDouble(myfile.ReadLine(), nfi)
            arlB.POAUnit = myfile.ReadLine()
            arlB.Fill = myfile.ReadLine()
            arlB.color = Color.FromArgb(myfile.ReadLine())
            arlB.Visible = myfile.ReadLine()
            arlB.flag = myfile.ReadLine()
            arlB.visibility = True
            arlB.bafflerecObject = Nothing
            arlBaffleObject.Add(arlB)
        Next

        myfile.ReadLine()
        ' Each cable cutout reads its position, size and open value with units, a packed colour
        ' and an edit flag, and is marked visible.
        For i = 0 To cable_count - 1
            cableObject(i).visibility = True
            cableObject(i).name = myfile.ReadLine()
            cableObject(i).xunit = myfile.ReadLine()
            cableObject(i).zunit = myfile.ReadLine()
            cableObject(i).lenunit = myfile.ReadLine()
            cableObject(i).widunit = myfile.ReadLine()
            cableObject(i).x = Convert.ToDouble(myfile.ReadLine(), nfi)
            cableObject(i).z = Convert.ToDouble(myfile.ReadLine(), nfi)
            cableObject(i).len = Convert.ToDouble(myfile.ReadLine(), nfi)
            cableObject(i).wid = Convert.ToDouble(myfile.ReadLine(), nfi)
            cableObject(i).open = Convert.ToDouble(myfile.ReadLine(), nfi)
            cableObject(i).openunit = myfile.ReadLine()
            cableObject(i).clr = Color.FromArgb(myfile.ReadLine())
            cableObject(i).flag = myfile.ReadLine()
        Next
        ' Grille records are always read because of the leading True, after their own separator
        ' line.
        If True Or dbver = 1.009 Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
            myfile.ReadLine()
            For i = 0 To gril_count - 1
                grilobject(i).visibility = True
                grilobject(i).name = myfile.ReadLine()
                grilobject(i).xunit = myfile.ReadLine()
                grilobject(i).zunit = myfile.ReadLine()
                grilobject(i).lunit = myfile.ReadLine()
                grilobject(i).wunit = myfile.ReadLine()
                grilobject(i).xdist = Convert.ToDouble(myfile.ReadLine(), nfi)
                grilobject(i).zdist = Convert.ToDouble(myfile.ReadLine(), nfi)
                grilobject(i).len = Convert.ToDouble(myfile.ReadLine(), nfi)
                grilobject(i).wid = Convert.ToDouble(myfile.ReadLine(), nfi)
                grilobject(i).perOpenArea = Convert.ToDouble(myfile.ReadLine(), nfi)
                grilobject(i).color = Color.FromArgb(myfile.ReadLine())
                grilobject(i).flag = myfile.ReadLine()
                grilobject(i).flag2 = myfile.ReadLine()
                Dim len1, wid1 As Integer
                ' The two line arrays get upper bounds of returntofeetindex of the length and
                ' width minus 2. These are the slots that grilline1 and grilline2 objects are
                ' later written into by num.
                len1 = returntofeetindex(grilobject(i).len, grilobject(i).lunit) - 2
                wid1 = returntofeetindex(grilobject(i).wid, grilobject(i).wunit) - 2
                ReDim grilobject(i).lineobject1(len1)
                ReDim grilobject(i).lineobject2(wid1)
            Next
        End If
        ' Each supplemental-cooler record has a shared header, then geometry that depends on its
        ' make, then num per-unit entries whose fields depend on coolSpec.
        If True Or dbver = 1.113 Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Or dbver = 2.03 Then
            Dim p As Integer
            myfile.ReadLine()
            For i = 0 To SupCool_count - 1
                SupCoolobject(i).name = myfile.ReadLine()
                SupCoolobject(i).num = myfile.ReadLine()
                SupCoolobject(i).make = myfile.ReadLine()
                SupCoolobject(i).model = myfile.ReadLine()
                ' For dbver up to 2.02, an XDV make with model 1 is changed to the XDO make with
                ' model 0 before the geometry is read, so that record's geometry is parsed with
                ' the XDO layout. A dbver of 0 from an unsplit header also meets this test.
                If dbver <= 2.02 Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        If SupCoolobject(i).model = 1 Then
                            SupCoolobject(i).make = SupCoolList.XDO
                            SupCoolobject(i).model = 0
                        End If
                    End If
                End If
                SupCoolobject(i).align = myfile.ReadLine()
                ' flowdir is read here and again after the colour line, and the second value is
                ' the one that remains; both lines are needed for alignment.
                SupCoolobject(i).flowdir = myfile.ReadLine()

                ' lineobject holds exactly num entries, matching the supcoolline objects attached
                ' later by num.
                ReDim SupCoolobject(i).lineobject(SupCoolobject(i).num - 1)
                ' The geometry order depends on the make. XDV reads sx, sy and sz, then their
                ' units and a stacked flag. XDO and the fallback read sx, sz and sy, so swapping
                ' these lines would exchange the y and z values.
                If SupCoolobject(i).make = SupCoolList.XDV Then
                    SupCoolobject(i).XDV.sx = Convert.ToDouble(myfile.ReadLine(), nfi)
                    SupCoolobject(i).XDV.sy = Convert.ToDouble(myfile.ReadLine(), nfi)
                    SupCoolobject(i).XDV.sz = Convert.ToDouble(myfile.ReadLine(), nfi)
                    SupCoolobject(i).XDV.sxunit = myfile.ReadLine()
                    SupCoolobject(i).XDV.syunit = myfile.ReadLine()
                    SupCoolobject(i).XDV.szunit = myfile.ReadLine()
                    SupCoolobject(i).XDV.stacked = myfile.ReadLine()
                Else
                    If SupCoolobject(i).make = SupCoolList.XDO Then
                        ' XDO gets a four-slot line array, indices 0 to 3, matching the xdoline0
                        ' to xdoline3 objects attached after parsing. For other makes this array
                        ' is not sized here.
                        ReDim SupCoolobject(i).XDO.lineobject(3)
                        SupCoolobject(i).XDO.sx = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).XDO.sz = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).XDO.sy = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).XDO.sxunit = myfile.ReadLine()
                        SupCoolobject(i).XDO.szunit = myfile.ReadLine()
                        SupCoolobject(i).XDO.syunit = myfile.ReadLine()
                        SupCoolobject(i).XDO.freq = myfile.ReadLine()
                    Else
                        ' Any make other than XDV and XDO is read with a position, a size and six
                        ' unit lines.
                        SupCoolobject(i).Diff.sx = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).Diff.sz = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).Diff.sy = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).Diff.sxunit = myfile.ReadLine()
                        SupCoolobject(i).Diff.szunit = myfile.ReadLine()
                        SupCoolobject(i).Diff.syunit = myfile.ReadLine()
                        SupCoolobject(i).Diff.len = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).Diff.wid = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).Diff.hgh = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).Diff.lenunit = myfile.ReadLine()
                        SupCoolobject(i).Diff.widunit = myfile.ReadLine()
                        SupCoolobject(i).Diff.hghunit = myfile.ReadLine()
                    End If
                End If
                SupCoolobject(i).color = Color.FromArgb(myfile.ReadLine())
                SupCoolobject(i).flowdir = myfile.ReadLine()
                SupCoolobject(i).inds = myfile.ReadLine()
                SupCoolobject(i).coolSpec = myfile.ReadLine()
                ' The per-unit arrays all get upper bound num. For each unit, the status, fan and
                ' coil flags, the flow rate, the fan and the frequency are read, and every
                ' per-unit graphic reference is cleared before the surface walk.
                ReDim SupCoolobject(i).flowRate(SupCoolobject(i).num)
                ReDim SupCoolobject(i).flowRateUnit(SupCoolobject(i).num)
                ReDim SupCoolobject(i).coolCap(SupCoolobject(i).num)
                ReDim SupCoolobject(i).coolCapUnit(SupCoolobject(i).num)
                ReDim SupCoolobject(i).tempDrop(SupCoolobject(i).num)
                ReDim SupCoolobject(i).tempDropUnit(SupCoolobject(i).num)
                ReDim SupCoolobject(i).supTemp(SupCoolobject(i).num)
                ReDim SupCoolobject(i).supTempUnit(SupCoolobject(i).num)
                ReDim SupCoolobject(i).status(SupCoolobject(i).num)
                ReDim SupCoolobject(i).coilstatus(SupCoolobject(i).num)
                ReDim SupCoolobject(i).fanstatus(SupCoolobject(i).num)
                ReDim SupCoolobject(i).statObject(SupCoolobject(i).num)
                ReDim SupCoolobject(i).cross_statobject(SupCoolobject(i).num)
                ReDim SupCoolobject(i).cross_coilobject(SupCoolobject(i).num)
                ReDim SupCoolobject(i).coilObject(SupCoolobject(i).num)
                ReDim SupCoolobject(i).fan1object(SupCoolobject(i).num)
                ReDim SupCoolobject(i).fan2object(SupCoolobject(i).num)
                ReDim SupCoolobject(i).fan3object(SupCoolobject(i).num)
                ReDim SupCoolobject(i).fan(SupCoolobject(i).num)
                ReDim SupCoolobject(i).freq(SupCoolobject(i).num)
                For k = 0 To SupCoolobject(i).num - 1
                    SupCoolobject(i).status(k) = myfile.ReadLine()
                    ' Fan and coil status are always read because of the leading True.
                    If True Or dbver = 1.114 Or dbver = 2 Or dbver = 2.02 Then
                        SupCoolobject(i).fanstatus(k) = myfile.ReadLine()
                        SupCoolobject(i).coilstatus(k) = myfile.ReadLine()
                    Else
                        SupCoolobject(i).fanstatus(k) = SupCoolobject(i).status(k)
                        SupCoolobject(i).coilstatus(k) = True
                    End If
                    SupCoolobject(i).flowRate(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                    SupCoolobject(i).flowRateUnit(k) = myfile.ReadLine()
                    SupCoolobject(i).fan(k) = myfile.ReadLine()
                    SupCoolobject(i).freq(k) = myfile.ReadLine()
                    SupCoolobject(i).statObject(k) = Nothing
                    SupCoolobject(i).cross_coilobject(k) = Nothing
                    SupCoolobject(i).cross_statobject(k) = Nothing
                    SupCoolobject(i).coilObject(k) = Nothing
                    SupCoolobject(i).fan1object(k) = Nothing
                    SupCoolobject(i).fan2object(k) = Nothing
                    SupCoolobject(i).fan3object(k) = Nothing
                    ' coolSpec decides the value that follows each unit: 0 reads coolCap, 1 reads
                    ' tempDrop, 2 reads a full performance curve, and 3 reads supTemp, each with
                    ' its unit lines. Any other value adds nothing.
                    If SupCoolobject(i).coolSpec = 0 Then
                        SupCoolobject(i).coolCap(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).coolCapUnit(k) = myfile.ReadLine()

                    End If
                    If SupCoolobject(i).coolSpec = 1 Then
                        SupCoolobject(i).tempDrop(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).tempDropUnit(k) = myfile.ReadLine()
                    End If
                    ' With coolSpec 2, the cooler's single pcurve is read inside the per-unit
                    ' loop. Each unit therefore has its own curve block in the file, each block
                    ' replaces the previous arrays, and the curve left in memory belongs to the
                    ' last unit.
                    If SupCoolobject(i).coolSpec = 2 Then
                        SupCoolobject(i).pcurve.flowRate = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).pcurve.flowRateUnit = myfile.ReadLine()
                        SupCoolobject(i).pcurve.method = myfile.ReadLine()
                        SupCoolobject(i).pcurve.num = myfile.ReadLine()
                        SupCoolobject(i).pcurve.tstat = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).pcurve.tstatu = myfile.ReadLine()
                        SupCoolobject(i).pcurve.retu = myfile.ReadLine()
                        SupCoolobject(i).pcurve.tempu = myfile.ReadLine()
                        SupCoolobject(i).pcurve.dropu = myfile.ReadLine()
                        SupCoolobject(i).pcurve.heatu = myfile.ReadLine()
                        ReDim SupCoolobject(i).pcurve.data1(SupCoolobject(i).pcurve.num)
                        ReDim SupCoolobject(i).pcurve.data2(SupCoolobject(i).pcurve.num)
                        ReDim SupCoolobject(i).pcurve.data3(SupCoolobject(i).pcurve.num)
                        ReDim SupCoolobject(i).pcurve.data4(SupCoolobject(i).pcurve.num)
                        ReDim SupCoolobject(i).pcurve.data5(SupCoolobject(i).pcurve.num)
                        ReDim SupCoolobject(i).pcurve.atu(SupCoolobject(i).pcurve.num)
                        ReDim SupCoolobject(i).pcurve.hru(SupCoolobject(i).pcurve.num)
                        ReDim SupCoolobject(i).pcurve.stu(SupCoolobject(i).pcurve.num)
                        ReDim SupCoolobject(i).pcurve.tdu(SupCoolobject(i).pcurve.num)
                        ' Curve points follow the same method-dependent unit-line rule as the CRAC
                        ' curves, except that all five numbers are always read.
                        For p = 0 To SupCoolobject(i).pcurve.num - 1
                            SupCoolobject(i).pcurve.data1(p) = Convert.ToDouble(myfile.ReadLine(), nfi)
                            SupCoolobject(i).pcurve.data2(p) = Convert.ToDouble(myfile.ReadLine(), nfi)
                            SupCoolobject(i).pcurve.data3(p) = Convert.ToDouble(myfile.ReadLine(), nfi)
                            SupCoolobject(i).pcurve.data4(p) = Convert.ToDouble(myfile.ReadLine(), nfi)
                            SupCoolobject(i).pcurve.data5(p) = Convert.ToDouble(myfile.ReadLine(), nfi)
                            SupCoolobject(i).pcurve.atu(p) = myfile.ReadLine()
                            If SupCoolobject(i).pcurve.method = 0 Then
                                SupCoolobject(i).pcurve.hru(p) = myfile.ReadLine()
                            End If
                            If SupCoolobject(i).pcurve.method = 1 Then
                                SupCoolobject(i).pcurve.stu(p) = myfile.ReadLine()
                            End If
                            If SupCoolobject(i).pcurve.method = 2 Then
                                SupCoolobject(i).pcurve.tdu(p) = myfile.ReadLine()

                            End If
                        Next
                    End If
                    If SupCoolobject(i).coolSpec = 3 Then
                        SupCoolobject(i).supTemp(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                        SupCoolobject(i).supTempUnit(k) = myfile.ReadLine()
                    End If
                Next
                SupCoolobject(i).flag = myfile.ReadLine()
                ' A cooler's visibility is taken from the file, whereas the other object kinds
                ' have visibility set to True during loading.
                SupCoolobject(i).visibility = myfile.ReadLine()
            Next
        End If
        ' The density settings are read into the density structure and then copied field by field
        ' into DensityModule, so both hold the same values after loading.
        myfile.ReadLine()
        density.method = myfile.ReadLine()
        density.density = Convert.ToDouble(myfile.ReadLine(), nfi)
        density.denunit = myfile.ReadLine()
        density.height = Convert.ToDouble(myfile.ReadLine(), nfi)
        density.hghunit = myfile.ReadLine()
        DensityModule.method = density.method
        DensityModule.density = density.density
        DensityModule.denunit = density.denunit
        DensityModule.height = density.height
        DensityModule.hghunit = density.hghunit
        myfile.ReadLine()

        ' The display settings cover the default temperature, three direction values and the
        ' temperature and pressure ranges with units. An exception is swallowed, which leaves the
        ' fields assigned so far in place and the stream at whatever line the failing read
        ' reached.
        Try

            DefaultTemprature = myfile.ReadLine()
            ZDirection = myfile.ReadLine()
            YDirection = myfile.ReadLine()
            XDirection = myfile.ReadLine()
            Temprature_Auto = myfile.ReadLine()
            MaxTemprature = Convert.ToDouble(myfile.ReadLine(), nfi)
            MinTemprature = Convert.ToDouble(myfile.ReadLine(), nfi)
            Pressure_Auto = myfile.ReadLine()
            MaxPressure = Convert.ToDouble(myfile.ReadLine(), nfi)
            MinPressure = Convert.ToDouble(myfile.ReadLine(), nfi)
            TempUnit = myfile.ReadLine()
            PressureUnit = myfile.ReadLine()
        Catch ex2 As Exception

        End Try

        ' The description is read outside any Try. At the end of the file, ReadLine returns
        ' Nothing, and that becomes the description.
        description = myfile.ReadLine()

        ' The rack-builder section holds a row count and one skipped line. Then, for each row, it
        ' holds a count of individual racks, each stored as a RackBuilderVO with its servers. Any
        ' parse error silently abandons the rest of this section.
        Try

            Dim RackRowCount As Integer = CInt(myfile.ReadLine())
            Dim RackRowCounter = 0
            Dim IndividualRackCounter = 0
            Dim ServerCounter = 0

            Dim strRackRowName As String
            Dim refrackname() As Object
            myfile.ReadLine()
            For RackRowCounter = 0 To RackRowCount - 1
                Dim IndividualRackCount As Integer = CInt(myfile.ReadLine())
                ' refrackname is sized to exactly IndividualRackCount entries and is appended to
                ' ArrAllRackInfo once its row is complete. ArrAllRackInfo is not cleared here.
                ReDim refrackname(IndividualRackCount - 1)

                For IndividualRackCounter = 0 To IndividualRackCount - 1


                    Dim RackBueilderArr As New RackBuilderVO
                    Dim ArrService As New ArrayList
                    strRackRowName = myfile.ReadLine()

                    ' The first rack row whose name equals the stored name gets RackBuilderFlag =
                    ' 1; if no row matches, nothing is marked.
                    For i = 0 To rack_count - 1
                        If rackObject(i).name = strRackRowName Then
                            rackObject(i).RackBuilderFlag = 1
                            Exit For
                        End If
                    Next


                    ' The values are read into locals in file order and copied into the VO
                    ' afterwards. The order of the ReadLine calls, not the order of the
                    ' assignments, defines the layout.
                    Dim Width As Double = Convert.ToDouble(myfile.ReadLine(), nfi)
                    Dim Height As Double = Convert.ToDouble(myfile.ReadLine(), nfi)
                    Dim Length As Double = Convert.ToDouble(myfile.ReadLine(), nfi)

                    Dim NoOfRacks As String = myfile.ReadLine
                    Dim SizeOfRack As String = myfile.ReadLine


                    Dim TotServers As Integer = CInt(myfile.ReadLine())
                    Dim TotSizeofRack As Integer = CInt(myfile.ReadLine())

                    Dim HeatLoad As Double = Convert.ToDouble(myfile.ReadLine(), nfi)
                    Dim HeatLoadUnit As Double = Convert.ToDouble(myfile.ReadLine(), nfi)

                    Dim FlowRate As Double = Convert.ToDouble(myfile.ReadLine(), nfi)
                    Dim FlowRateUnit As String = (myfile.ReadLine())
                    Dim TempRise As String = (myfile.ReadLine())
                    Dim TempRiseUnit As Integer = CInt(myfile.ReadLine())

                    ' The four unit codes are written straight into the VO between the
                    ' temperature-rise unit and the two flags, and must stay in this position.
                    RackBueilderArr.RackHeatLoadUnit = CInt(myfile.ReadLine())
                    RackBueilderArr.RackFlowRateUnit = CInt(myfile.ReadLine())
                    RackBueilderArr.RackRowHeatLoadUnit = CInt(myfile.ReadLine())
                    RackBueilderArr.RackRowFlowRateUnit = CInt(myfile.ReadLine())

                    Dim IndividualFlag As Integer = CInt(myfile.ReadLine())
                    Dim ThermalSpeciFlag As Integer = CInt(myfile.ReadLine())

                    RackBueilderArr.RackUnitName = strRackRowName


                    RackBueilderArr.RackWidth = Width
                    RackBueilderArr.RackHeight = Height
                    RackBueilderArr.RackLength = Length

                    RackBueilderArr.NoOfRacks = NoOfRacks
                    RackBueilderArr.SizeOfRack = SizeOfRack
                    RackBueilderArr.TotServers = TotServers
                    RackBueilderArr.TotSizeofRack = TotSizeofRack


                    RackBueilderArr.HeatLoad = HeatLoad
                    RackBueilderArr.HeatLoadUnit = HeatLoadUnit
                    RackBueilderArr.FlowRate = FlowRate
                    RackBueilderArr.FlowRateUnit = FlowRateUnit
                    RackBueilderArr.TempRise = TempRise
                    RackBueilderArr.TempRiseUnit = TempRiseUnit

                    RackBueilderArr.IndividualFlag = IndividualFlag
                    RackBueilderArr.ThermalSpeciFlag = ThermalSpeciFlag

                    Dim ServerCountInRack As Integer = CInt(myfile.ReadLine())


                    ' Each server occupies 20 lines. The last one is read into ConsVal and is not
                    ' stored in the ServerVO.
                    For ServerCounter = 0 To ServerCountInRack - 1

                        Dim Server As New ServerVO

                        Server.Make = myfile.ReadLine()
                        Server.Model = myfile.ReadLine()
                        Server.Name = myfile.ReadLine
                        Server.Size = CInt(myfile.ReadLine())
                        Server.ThermalSpec = CInt(myfile.ReadLine())
                        Server.HeatLoad = Convert.ToDouble(myfile.ReadLine(), nfi)
                        Server.HeatLoadUnit = CInt(myfile.ReadLine())
                        Server.DeratedHeatLoad = Convert.ToDouble(myfile.ReadLine(), nfi)
                        ' DeratedPerc goes through CDbl, which follows the current culture rather
                        ' than nfi.
                        Server.DeratedPerc = CDbl(myfile.ReadLine())
                        Server.TempRise = Convert.ToDouble(myfile.ReadLine(), nfi)
                        Server.TempRiseUnit = CInt(myfile.ReadLine())
                        Server.FlowRate = Convert.ToDouble(myfile.ReadLine(), nfi)
                        Server.FlowRateUnit = CInt(myfile.ReadLine())
                        Server.StartLocation = Convert.ToDouble(myfile.ReadLine(), nfi)
                        Server.EndLocation = Convert.ToDouble(myfile.ReadLine(), nfi)
                        Server.y1 = Convert.ToDouble(myfile.ReadLine(), nfi)
                        Server.y2 = Convert.ToDouble(myfile.ReadLine(), nfi)

                        Server.Type = myfile.ReadLine()
                        Server.LastBlockFlag = CInt(myfile.ReadLine())

                        Dim ConsVal As Object = myfile.ReadLine


                        ArrService.Add(Server)


                    Next
                    ' A rack with no servers still has one filler line, which is consumed here to
                    ' keep the next rack aligned.
                    If ServerCountInRack = 0 Then
                        myfile.ReadLine()

                    End If
                    RackBueilderArr.ArrServerInfo = ArrService
                    refrackname(IndividualRackCounter) = RackBueilderArr

                Next
                ArrAllRackInfo.Add(refrackname)
            Next
        Catch ex As Exception

        End Try

        Try

            ' The adaptive-tile data holds four lines per tile (flag, rack name, sensor height and
            ' sensor-height unit) and fills the arrays sized in the tile section; the unit is
            ' parsed as a number with nfi.
            For i = 0 To tile_count - 1
                For k = 0 To tileobject(i).num - 1

                    tileobject(i).AdaptiveTileFlag(k) = myfile.ReadLine()
                    tileobject(i).RackName(k) = myfile.ReadLine()
                    tileobject(i).SensorHeight(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                    tileobject(i).SensorHghUnit(k) = Convert.ToDouble(myfile.ReadLine(), nfi)
                Next

            Next

        Catch ex As Exception

        End Try



        ' The duct section holds a skipped line and a main-duct count. Each main duct then holds
        ' its geometry and flow, its diffusers, its inline CRACs and its sub-ducts, each sub-duct
        ' with its own diffusers. duct_count is reused as the count of each nested list.
        Dim duct_count As Integer
        Dim mainduct_count As Integer
        Try
            myfile.ReadLine()
            mainduct_count = myfile.ReadLine()
            For i = 0 To mainduct_count - 1
                Dim mainDuct As New MainDuctVO
                Dim ArrMainDuct = New ArrayList

                Dim ArrDifftoInlineCrack As New ArrayList
                Dim lstInlineCracInfo As New ArrayList
                mainDuct.Name = myfile.ReadLine()
                mainDuct.Direction = myfile.ReadLine()
                mainDuct.StartY = Convert.ToDouble(myfile.ReadLine(), nfi)
                mainDuct.StartYUnit = myfile.ReadLine()

                mainDuct.MainDuctHgh = Convert.ToDouble(myfile.ReadLine(), nfi)
                mainDuct.HghUnit = myfile.ReadLine()

                mainDuct.MainDuctLen = Convert.ToDouble(myfile.ReadLine(), nfi)
                mainDuct.LenUnit = myfile.ReadLine()
                mainDuct.MainDuctWid = Convert.ToDouble(myfile.ReadLine(), nfi)
                mainDuct.WidUnit = myfile.ReadLine()
                mainDuct.StartX = Convert.ToDouble(myfile.ReadLine(), nfi)
                mainDuct.StartXUnit = myfile.ReadLine()
                mainDuct.Flowrate = Convert.ToDouble(myfile.ReadLine(), nfi)
                mainDuct.MassFlowrate = myfile.ReadLine()
                mainDuct.Temperature = Convert.ToDouble(myfile.ReadLine(), nfi)

                ' DiffuserCountOnMain is stored as read. The loop count comes from the separate
                ' line that follows the skipped one.
                mainDuct.DiffuserCountOnMain = myfile.ReadLine()
                myfile.ReadLine()
                duct_count = myfile.ReadLine()
                For J = 0 To duct_count - 1
                    Dim objArrDiffuser = New DiffuserVO

                    objArrDiffuser.Name = myfile.ReadLine()
                    objArrDiffuser.Height = Convert.ToDouble(myfile.ReadLine(), nfi)
                    objArrDiffuser.HghUnit = myfile.ReadLine()
                    objArrDiffuser.Length = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrDiffuser.LenUnit = myfile.ReadLine()
                    objArrDiffuser.Width = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrDiffuser.WidUnit = myfile.ReadLine()
                    objArrDiffuser.StartX = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrDiffuser.XUnit = myfile.ReadLine()
                    ArrDifftoInlineCrack.Add(objArrDiffuser)
                Next
                mainDuct.ArrDiffOnMain = ArrDifftoInlineCrack
                myfile.ReadLine()
                duct_count = myfile.ReadLine()
                ' Each inline CRAC entry reads its ID, name, sizes, position, room sizes, the
                ' Frist value, and then its temperature and flow rate.
                For k = 0 To duct_count - 1
                    Dim objArrInlineCrackInfo = New InlineCrackInfoVO

                    objArrInlineCrackInfo.CrackID = myfile.ReadLine()
                    objArrInlineCrackInfo.CrackName = myfile.ReadLine()
                    objArrInlineCrackInfo.Height = Convert.ToDouble(myfile.ReadLine(), nfi)
                    objArrInlineCrackInfo.HUnit = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrInlineCrackInfo.Length = myfile.ReadLine
                    objArrInlineCrackInfo.LUnit = myfile.ReadLine()
                    objArrInlineCrackInfo.Width = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrInlineCrackInfo.WUnit = myfile.ReadLine()
                    objArrInlineCrackInfo.StartX = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrInlineCrackInfo.UnitX = myfile.ReadLine
                    objArrInlineCrackInfo.StartZ = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrInlineCrackInfo.UnitZ = myfile.ReadLine
                    objArrInlineCrackInfo.RoomHgh = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrInlineCrackInfo.RoomHghUnit = myfile.ReadLine
                    objArrInlineCrackInfo.RoomLen = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrInlineCrackInfo.RoomLenUnit = myfile.ReadLine
                    objArrInlineCrackInfo.RoomWid = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrInlineCrackInfo.RoomWidUnit = myfile.ReadLine
                    objArrInlineCrackInfo.Frist = myfile.ReadLine

                    objArrInlineCrackInfo.Temprature = Convert.ToDouble(myfile.ReadLine, nfi)
                    objArrInlineCrackInfo.FlowRate = Convert.ToDouble(myfile.ReadLine, nfi)
                    ' A Frist value of 1 makes the entry the duct's FirstCRAC, and 9 makes it
                    ' LasttCRAC; other values only add it to the list. When several entries share
                    ' one of these values, the last one read wins.
                    If objArrInlineCrackInfo.Frist = 1 Then
                        mainDuct.FirstCRAC = objArrInlineCrackInfo
                    End If
                    If objArrInlineCrackInfo.Frist = 9 Then
                        mainDuct.LasttCRAC = objArrInlineCrackInfo
                    End If
                    lstInlineCracInfo.Add(objArrInlineCrackInfo)
                    ' The first model CRAC with the same name gets Ductflag = 1.
                    ' crackObject.Count() counts the whole array, so entries beyond crack_count
                    ' are compared too.
                    For C = 0 To crackObject.Count() - 1
                        If (crackObject(C).name = objArrInlineCrackInfo.CrackName) Then
                            crackObject(C).Ductflag = 1
                            Exit For

                        End If
                    Next
                Next
                mainDuct.ArrInlineCrackInfo = lstInlineCracInfo

                myfile.ReadLine()
                duct_count = myfile.ReadLine()

                ' Each sub-duct reads its name, direction, three sizes and a start x and y, each
                ' with a unit, then its diffuser count and diffusers.
                For subIndex As Integer = 0 To duct_count - 1
                    Dim lstdiff As New ArrayList
                    Dim objArrSubDuct = New SubDuctVO
                    objArrSubDuct.Name = myfile.ReadLine()
                    objArrSubDuct.Direction = myfile.ReadLine()
                    objArrSubDuct.Height = Convert.ToDouble(myfile.ReadLine(), nfi)
                    objArrSubDuct.HghUnit = myfile.ReadLine()
                    objArrSubDuct.Length = Convert.ToDouble(myfile.ReadLine(), nfi)
                    objArrSubDuct.LenUnit = myfile.ReadLine()
                    objArrSubDuct.Width = Convert.ToDouble(myfile.ReadLine(), nfi)
                    objArrSubDuct.WidUnit = myfile.ReadLine()
                    objArrSubDuct.StartX = Convert.ToDouble(myfile.ReadLine(), nfi)
                    objArrSubDuct.StartXUnit = myfile.ReadLine()
                    objArrSubDuct.StartY = Convert.ToDouble(myfile.ReadLine(), nfi)
                    objArrSubDuct.StartYUnit = myfile.ReadLine()
                    objArrSubDuct.NoOfDiffusers = myfile.ReadLine()
                    ' duct_count is overwritten with the current sub-duct's diffuser count. The
                    ' enclosing For fixed its upper bound when it started, so the sub-duct loop
                    ' still runs as many times as the earlier count said.
                    duct_count = myfile.ReadLine()
                    For J = 0 To duct_count - 1
                        Dim objDiff = New DiffuserVO
                        objDiff.Name = myfile.ReadLine()
                        objDiff.Height = Convert.ToDouble(myfile.ReadLine(), nfi)
                        objDiff.HghUnit = myfile.ReadLine()
                        objDiff.Length = Convert.ToDouble(myfile.ReadLine, nfi)
                        objDiff.LenUnit = myfile.ReadLine()
                        objDiff.Width = Convert.ToDouble(myfile.ReadLine, nfi)
                        objDiff.WidUnit = myfile.ReadLine()
                        objDiff.StartX = Convert.ToDouble(myfile.ReadLine, nfi)
                        objDiff.XUnit = myfile.ReadLine()
                        lstdiff.Add(objDiff)

                    Next
                    objArrSubDuct.ArrDiffOnSub = lstdiff
                    ArrMainDuct.Add(objArrSubDuct)
                    ' ArrSubDuct is given the same list on each pass, so it ends up holding all
                    ' sub-ducts. With zero sub-ducts it is never assigned and keeps its initial
                    ' value.
                    mainDuct.ArrSubDuct = ArrMainDuct
                Next

                ArrAllDuctInfo.Add(mainDuct)
                ' A trailing separator follows each main duct and must be consumed before the next
                ' one.
                myfile.ReadLine()



            Next
        Catch ex As Exception

        End Try


        Try


            ' The turning-vane height and unit are read as one pair per CRAC in index order. A
            ' failure leaves the remaining CRACs with their existing values.
            For I = 0 To crack_count - 1
                crackObject(I).TurningVaneHgh = Convert.ToDouble(myfile.ReadLine(), nfi)
                crackObject(I).TurninhVaneHghUnit = myfile.ReadLine
            Next
        Catch ex As Exception

        End Try

        Try
            For I = 0 To crack_count - 1

                ' A CRAC with a turning vane but a zero height gets the plenum height converted by
                ' returnToFeet with RoomPUnit, and its unit code is set to 0 to go with that
                ' value.
                If (crackObject(I).TurningVaneHgh = 0 And crackObject(I).turningVane = True) Then
                    crackObject(I).TurningVaneHgh = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    crackObject(I).TurninhVaneHghUnit = 0

                End If

            Next
        Catch ex As Exception

        End Try

        ' The first parametric-simulation pass reads ParaSimFlag and a count, then for each trial
        ' its name, its parent name and a list of CRAC names. ArrAllParaSim is replaced with a new
        ' list before reading, so earlier trials are dropped even if the section fails partway.
        Try

            Dim lstparmSim As ParaSimVO
            ParaSimFlag = myfile.ReadLine
            Dim ArrCount As Integer = myfile.ReadLine
            ArrAllParaSim = New ArrayList
            For s As Integer = 0 To ArrCount - 1
                lstparmSim = New ParaSimVO
                lstparmSim.TrialSimName = myfile.ReadLine
                lstparmSim.ParentSimName = myfile.ReadLine
                Dim cracksCount As Integer = myfile.ReadLine
                Dim lstcrack As New ArrayList
                For h As Integer = 0 To cracksCount - 1
                    lstcrack.Add(myfile.ReadLine.ToString)
                Next
                lstparmSim.ArrCracks = lstcrack
                ArrAllParaSim.Add(lstparmSim)
            Next

        Catch ex As Exception

        End Try

        ' Two lines are skipped before the Pathlines setting.
        Try
            myfile.ReadLine()
            myfile.ReadLine()
            AdvPostProModule.Pathlines = myfile.ReadLine()


        Catch ex2 As Exception

        End Try
        ' The tile-leakage settings hold two skipped lines, three flags, two flow values parsed
        ' with nfi, and the volumetric unit.
        Try
            myfile.ReadLine()
            myfile.ReadLine()
            objTileLeakage.LeakageFlag = myfile.ReadLine()
            objTileLeakage.FlowrateFlag = myfile.ReadLine()
            objTileLeakage.VolumetricFlowrateFlag = myfile.ReadLine()
            objTileLeakage.Flowrate = Convert.ToDouble(myfile.ReadLine(), nfi)
            objTileLeakage.VolumetricFlowrate = Convert.ToDouble(myfile.ReadLine(), nfi)
            objTileLeakage.VolumetricFlowrateUnit = myfile.ReadLine()


        Catch ex2 As Exception

        End Try
        ' The second parametric-simulation pass re-reads ParaSimFlag and, for each trial s,
        ' updates the object already at ArrAllParaSim(s). It overwrites that object's names and
        ' stores the name list in ArrSup. A count larger than the first pass's makes the indexing
        ' throw, and the Catch ends the section.
        Try

            Dim lstparmSim As ParaSimVO
            ParaSimFlag = myfile.ReadLine
            Dim ArrCount As Integer = myfile.ReadLine


            For s As Integer = 0 To ArrCount - 1
                lstparmSim = New ParaSimVO
                ' The freshly created VO is replaced by the one already in the list, so the update
                ' changes the first-pass object itself.
                lstparmSim = ArrAllParaSim(s)
                lstparmSim.TrialSimName = myfile.ReadLine
                lstparmSim.ParentSimName = myfile.ReadLine
                Dim cracksCount As Integer = myfile.ReadLine
                Dim lstcrack As New ArrayList
                For h As Integer = 0 To cracksCount - 1
                    lstcrack.Add(myfile.ReadLine.ToString)
                Next
                lstparmSim.ArrSup = lstcrack
                ArrAllParaSim(s) = lstparmSim
            Next

        Catch ex As Exception

        End Try
        myfile.Close()
        End Using


        ' For each object kind, flagged objects are counted. If there is at least one, the kind's
        ' name is added to editobjTypeInput unless it is already listed, and the counter is reset
        ' between kinds. This relies on the flags read above, so it must run after parsing.
        Dim crackcheckflag As Integer = 0
        For i = 0 To crack_count - 1
            If crackObject(i).flag Then
                crackcheckflag = crackcheckflag + 1
            End If
        Next

        If crackcheckflag > 0 And Not editobjTypeInput.Items.Contains("CRAC") Then
            editobjTypeInput.Items.Add("CRAC")
        End If
        crackcheckflag = 0
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                crackcheckflag = crackcheckflag + 1
            End If
        Next
        If crackcheckflag > 0 And Not editobjTypeInput.Items.Contains("ROW OF RACK") Then
            editobjTypeInput.Items.Add("ROW OF RACK")
        End If
        crackcheckflag = 0
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag Then
                crackcheckflag = crackcheckflag + 1
            End If
        Next
        If crackcheckflag > 0 And Not editobjTypeInput.Items.Contains("Supplemental Cooling") Then
            editobjTypeInput.Items.Add("Supplemental Cooling")
        End If
        crackcheckflag = 0
        For i = 0 To tile_count - 1
            If tileobject(i).flag Then
                crackcheckflag = crackcheckflag + 1
            End If
        Next
        If crackcheckflag > 0 And Not editobjTypeInput.Items.Contains("VENT TILES") Then
            editobjTypeInput.Items.Add("VENT TILES")
        End If
        crackcheckflag = 0
        For i = 0 To block_count - 1
            If blockObject(i).flag Then
                crackcheckflag = crackcheckflag + 1
            End If
        Next
        If crackcheckflag > 0 And Not editobjTypeInput.Items.Contains("BLOCK") Then
            editobjTypeInput.Items.Add("BLOCK")
        End If
        crackcheckflag = 0
        ' Baffles are counted over the whole arlBaffleObject list rather than over a stored count.
        For i = 0 To arlBaffleObject.Count() - 1
            If arlBaffleObject(i).flag Then
                crackcheckflag = crackcheckflag + 1
            End If
        Next
        If crackcheckflag > 0 And Not editobjTypeInput.Items.Contains("BAFFLE") Then
            editobjTypeInput.Items.Add("BAFFLE")
        End If
        crackcheckflag = 0
        For i = 0 To cable_count - 1
            If cableObject(i).flag Then
                crackcheckflag = crackcheckflag + 1
            End If
        Next
        If crackcheckflag > 0 And Not editobjTypeInput.Items.Contains("CABLE CUTOUT") Then
            editobjTypeInput.Items.Add("CABLE CUTOUT")
        End If
        crackcheckflag = 0
        For i = 0 To gril_count - 1
            If grilobject(i).flag Then
                crackcheckflag = crackcheckflag + 1
            End If
        Next
        If crackcheckflag > 0 And Not editobjTypeInput.Items.Contains("GRILL") Then
            editobjTypeInput.Items.Add("GRILL")
        End If

        ' k1 and col count the rowTex and colTex objects met in the walk and become rowObjectCount
        ' and colObjectCount.
        Dim k1, row, col As Integer
        k1 = 0
        col = 0
        ' The selection lists and rectangles are emptied, so the walk rebuilds them only from
        ' objects now on the surface.
        mselectobject2.Clear()
        mselectedobject.Clear()
        mselectobject3.Clear()
        selectobject2.Clear()
        selectobject3.Clear()
        mselectrect = Nothing
        selectRect = Nothing

        ' The surface walk links each drawing object to its model entry: Count is the owning
        ' entry's index and num the sub-element index, as in rackObject(Count).lineObject(num). It
        ' must run after parsing, since it writes into arrays just created by ReDim. A Count or
        ' num outside those sizes throws here, outside any Try.
        For Each theobject As GraphicObject In DesignSurface1.drawingObjects
            If theobject.Type = "ROOM" Then

                roomGraphicobject = theobject
            End If
            ' SELECT and SELECT2 objects become selectRect and mselectrect. If several exist, the
            ' last one seen is kept.
            If theobject.Type = "SELECT" Then
                selectRect = theobject

            End If
            If theobject.Type = "SELECT2" Then
                mselectrect = theobject

            End If
            If theobject.Name = "arrow1" Then
                arrowObject1 = theobject

            End If
            If theobject.Name = "arrow2" Then
                arrowObject2 = theobject
            End If
            If theobject.Name = "text1" Then
                textObject1 = theobject

            End If
            If theobject.Name = "text2" Then
                textObject2 = theobject

            End If

            ' rgrid objects are appended to arlGridObject1, which is not cleared first.
            If theobject.Name = "rgrid" Then
                arlGridObject1.Add(theobject)
                row = row + 1
            End If
            If theobject.Name = "rowTex" Then
                arlRowObject.Add(theobject)
                k1 = k1 + 1
            End If
            If theobject.Name = "colTex" Then
                arlColObject.Add(theobject)
                col = col + 1
            End If
            ' CRAC parts are matched by Name (status, make text, arrow, both cross lines, status
            ' texts, fan and coil crosses, rectangle) and stored on crackObject(Count).
            If theobject.Name = "statcrack" Then

                Dim line_count As Integer
                line_count = theobject.Count
                crackObject(line_count).statObject = theobject

            End If
            If theobject.Name = "cracmake" Then
                Dim line_count As Integer
                line_count = theobject.Count
                crackObject(line_count).makeText = theobject
            End If
            If theobject.Name = "crackarrow" Then

                Dim line_count As Integer
                line_count = theobject.Count
                crackObject(line_count).dirObject = theobject

            End If
            If theobject.Name = "crosscrack1" Then
                Dim line_count As Integer
                line_count = theobject.Count
                crackObject(line_count).ln1 = theobject
            End If
            If theobject.Name = "status_crac" Then
                Dim line_count As Integer
                line_count = theobject.Count
                crackObject(line_count).text = theobject

            End If
            If theobject.Name = "status_coil" Then
                Dim line_count As Integer
                line_count = theobject.Count
                crackObject(line_count).coilstatObject = theobject

            End If
            If theobject.Name = "cross_fan" Then
                Dim line_count As Integer
                line_count = theobject.Count
                crackObject(line_count).cross_fan = theobject
            End If

            If theobject.Name = "cross_coil" Then
                Dim line_count As Integer
                line_count = theobject.Count
                crackObject(line_count).cross_coil = theobject
            End If
            If theobject.Name = "crackrec" Then
                Dim line_count As Integer
                line_count = theobject.Count
                crackObject(line_count).recObject = theobject
            End If

            ' A supcool object becomes the cooler's main graphic only when its endY is none of
            ' -1000, -500, -975 and -475. Objects with those values are sorted into the selection
            ' lists instead.
            If theobject.Type = "supcool" Then
                If Not theobject.endY = -1000 And Not theobject.endY = -500 And Not theobject.endY = -975 And Not theobject.endY = -475 Then
                    Dim line_count As Integer
                    line_count = theobject.Count
                    SupCoolobject(line_count).SupCoolGraphicobject = theobject
                End If
            End If

            ' Objects are sorted by endY: -1000 goes to mselectobject2, -500 to mselectobject3,
            ' -975 to selectobject2 and -475 to selectobject3. The same mapping is repeated for
            ' the CRAC, CABLE, GRILL, BLOCK, BAFFLE, RACK and TILE types.
            If theobject.Type = "supcool" Then
                If theobject.endY = -1000 Then
                    mselectobject2.Add(theobject)
                End If
                If theobject.endY = -500 Then
                    mselectobject3.Add(theobject)
                End If
                If theobject.endY = -975 Then
                    selectobject2.Add(theobject)
                End If
                If theobject.endY = -475 Then
                    selectobject3.Add(theobject)
                End If
            End If
            If theobject.Name = "crosscrack2" Then
                Dim line_count As Integer
                line_count = theobject.Count
                crackObject(line_count).ln2 = theobject
            End If
            If theobject.Type = "CRAC" Then

                If Not theobject.endY = -1000 And Not theobject.endY = -500 And Not theobject.endY = -975 And Not theobject.endY = -475 Then
                    Dim line_count As Integer
                    line_count = theobject.Count
                    crackObject(line_count).crackGraphicObject = theobject
                End If

            End If
            If theobject.Type = "CRAC" Then
                If theobject.endY = -1000 Then
                    mselectobject2.Add(theobject)
                End If
                If theobject.endY = -500 Then
                    mselectobject3.Add(theobject)
                End If
                If theobject.endY = -975 Then
                    selectobject2.Add(theobject)

                End If
                If theobject.endY = -475 Then
                    selectobject3.Add(theobject)
                End If
            End If
            If theobject.Type = "CABLE" Then
                If Not theobject.endY = -1000 And Not theobject.endY = -500 And Not theobject.endY = -975 And Not theobject.endY = -475 Then
                    Dim line_count As Integer
                    line_count = theobject.Count
                    cableObject(line_count).cablegraphicobject = theobject
                End If

            End If
            If theobject.Type = "CABLE" Then
                If theobject.endY = -1000 Then
                    mselectobject2.Add(theobject)
                End If
                If theobject.endY = -500 Then
                    mselectobject3.Add(theobject)
                End If
                If theobject.endY = -975 Then
                    selectobject2.Add(theobject)
                End If
                If theobject.endY = -475 Then
                    selectobject3.Add(theobject)
                End If
            End If
            If theobject.Type = "GRILL" Then
                If Not theobject.endY = -1000 And Not theobject.endY = -500 And Not theobject.endY = -975 And Not theobject.endY = -475 Then
                    Dim line_count As Integer
                    line_count = theobject.Count
                    grilobject(line_count).grilGraphicobject = theobject
                End If

            End If
            If theobject.Type = "GRILL" Then
                If theobject.endY = -1000 Then
                    mselectobject2.Add(theobject)
                End If
                If theobject.endY = -500 Then
                    mselectobject3.Add(theobject)
                End If
                If theobject.endY = -975 Then
                    selectobject2.Add(theobject)
                End If
                If theobject.endY = -475 Then
                    selectobject3.Add(theobject)
                End If
            End If
            If theobject.Type = "BLOCK" Then
                If Not theobject.endY = -1000 And Not theobject.endY = -500 And Not theobject.endY = -975 And Not theobject.endY = -475 Then
                    Dim line_count As Integer
                    line_count = theobject.Count
                    blockObject(line_count).blockgraphicobject = theobject

                End If
            End If
            If theobject.Type = "BLOCK" Then
                If theobject.endY = -1000 Then
                    mselectobject2.Add(theobject)
                End If
                If theobject.endY = -500 Then
                    mselectobject3.Add(theobject)
                End If
                If theobject.endY = -975 Then
                    selectobject2.Add(theobject)
                End If
                If theobject.endY = -475 Then
                    selectobject3.Add(theobject)
                End If
            End If
            ' Baffle graphics are linked into arlBaffleObject(Count): BAFFLE objects to
            ' bafflerecObject and BGRID objects to baffleGraphicObject. Only BAFFLE objects are
            ' sorted into the selection lists.
            If theobject.Type = "BAFFLE" Then
                If Not theobject.endY = -1000 And Not theobject.endY = -500 And Not theobject.endY = -975 And Not theobject.endY = -475 Then
                    Dim line_count As Integer
                    line_count = theobject.Count
                    arlBaffleObject(line_count).bafflerecObject = theobject
                End If
            End If
            If theobject.Type = "BGRID" Then
                If Not theobject.endY = -1000 And Not theobject.endY = -500 And Not theobject.endY = -975 And Not theobject.endY = -475 Then
                    Dim line_count As Integer
                    line_count = theobject.Count
                    arlBaffleObject(line_count).baffleGraphicObject = theobject
                End If
            End If
            If theobject.Type = "BAFFLE" Then
                If theobject.endY = -1000 Then
                    mselectobject2.Add(theobject)
                End If
                If theobject.endY = -500 Then
                    mselectobject3.Add(theobject)
                End If
                If theobject.endY = -975 Then
                    selectobject2.Add(theobject)
                End If
                If theobject.endY = -475 Then
                    selectobject3.Add(theobject)
                End If
                ' RACKS
            End If
            ' Both RACK and RACKS types are attached as a row's graphic, but only RACK objects
            ' with one of the four endY values are sorted into the selection lists.
            If theobject.Type = "RACK" Or theobject.Type = "RACKS" Then
                If Not theobject.endY = -1000 And Not theobject.endY = -500 And Not theobject.endY = -975 And Not theobject.endY = -475 Then
                    Dim line_count As Integer
                    line_count = theobject.Count
                    rackObject(line_count).rackGraphicobject = theobject
                End If
            End If
            If theobject.Type = "RACK" Then
                If theobject.endY = -1000 Then
                    mselectobject2.Add(theobject)
                End If
                If theobject.endY = -500 Then
                    mselectobject3.Add(theobject)
                End If
                If theobject.endY = -975 Then
                    selectobject2.Add(theobject)
                End If
                If theobject.endY = -475 Then
                    selectobject3.Add(theobject)
                End If
            End If

            ' rackline objects fill lineObject by num, which must stay below the row's rack count
            ' because lineObject has exactly that many entries.
            If theobject.Name = "rackline" Then

                Dim line_count, line_count1 As Integer
                line_count = theobject.Count
                line_count1 = theobject.num
                rackObject(line_count).lineObject(line_count1) = theobject

            End If
            If theobject.Name = "supcoolline" Then
                Dim line_count, line_count1 As Integer
                line_count = theobject.Count
                line_count1 = theobject.num
                SupCoolobject(line_count).lineobject(line_count1) = theobject

            End If
            ' VED and CABLERACK objects go into the duct and cable graphic arrays, which were
            ' sized with upper bound num and cable.num during parsing.
            If theobject.Name = "VED" Then

                Dim line_count, line_count1 As Integer
                line_count = theobject.Count
                line_count1 = theobject.num
                rackObject(line_count).ductGraphicObject(line_count1) = theobject

            End If
            If theobject.Name = "CABLERACK" Then
                Dim line_count, line_count1 As Integer
                line_count = theobject.Count
                line_count1 = theobject.num
                rackObject(line_count).cableGraphicObject(line_count1) = theobject
            End If

            ' xdoline0 to xdoline3 fill the four slots of XDO.lineobject, which parsing sized only
            ' for coolers whose make is XDO.
            If theobject.Name = "xdoline0" Then
                Dim line_count As Integer
                line_count = theobject.Count

                SupCoolobject(line_count).XDO.lineobject(0) = theobject

            End If
            If theobject.Name = "supcooldir" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).arrowobject = theobject
            End If
            If theobject.Name = "xdoline1" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).XDO.lineobject(1) = theobject
            End If
            If theobject.Name = "xdoline2" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).XDO.lineobject(2) = theobject
            End If
            If theobject.Name = "xdoline3" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).XDO.lineobject(3) = theobject
            End If
            ' The per-unit cooler markers are stored at index num of the per-unit arrays sized
            ' with upper bound num in the cooler section.
            If theobject.Name = "status_supcool" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).statObject(theobject.num) = theobject
            End If
            If theobject.Name = "cross_status_supcool" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).cross_statobject(theobject.num) = theobject
            End If

            If theobject.Name = "cross_coil_supcool" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).cross_coilobject(theobject.num) = theobject

            End If
            If theobject.Name = "coil_supcool" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).coilObject(theobject.num) = theobject
            End If
            If theobject.Name = "status_fan1" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).fan1object(theobject.num) = theobject
            End If
            If theobject.Name = "status_fan2" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).fan2object(theobject.num) = theobject
            End If
            If theobject.Name = "status_fan3" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).fan3object(theobject.num) = theobject
            End If
            If theobject.Name = "stacked_supcool" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).XDV.stackobject = theobject
            End If
            If theobject.Name = "supcoolline2" Then
                Dim line_count As Integer
                line_count = theobject.Count
                SupCoolobject(line_count).lnobject = theobject
            End If

            ' The row's direction arrow and label text are linked by Count in the same way as the
            ' CRAC parts.
            If theobject.Name = "rackdir" Then
                Dim line_count As Integer
                line_count = theobject.Count
                rackObject(line_count).dirObject = theobject
            End If
            If theobject.Name = "racktext" Then
                Dim line_count As Integer
                line_count = theobject.Count
                rackObject(line_count).textObject = theobject
                ' TILES
            End If
            If theobject.Type = "TILE" Then
                If Not theobject.endY = -1000 And Not theobject.endY = -500 And Not theobject.endY = -975 And Not theobject.endY = -475 Then
                    Dim line_count As Integer
                    line_count = theobject.Count
                    tileobject(line_count).tileGraphicobject = theobject
                End If
            End If
            If theobject.Type = "TILE" Then
                If theobject.endY = -1000 Then
                    mselectobject2.Add(theobject)
                End If
                If theobject.endY = -500 Then
                    mselectobject3.Add(theobject)
                End If
                If theobject.endY = -975 Then
                    selectobject2.Add(theobject)
                End If
                If theobject.endY = -475 Then
                    selectobject3.Add(theobject)
                End If
            End If
            ' tileline objects go into lineobject, which has 3 * num + 2 slots, and tileline2
            ' objects into lineobject2, which has num slots.
            If theobject.Name = "tileline" Then

                Dim line_count, line_count1 As Integer
                line_count = theobject.Count
                line_count1 = theobject.num
                tileobject(line_count).lineobject(line_count1) = theobject
            End If
            If theobject.Name = "tileline2" Then
                Dim line_count, line_count1 As Integer
                line_count = theobject.Count
                line_count1 = theobject.num
                tileobject(line_count).lineobject2(line_count1) = theobject
            End If

            ' Grille line objects use the arrays sized from returntofeetindex during the grille
            ' section.
            If theobject.Name = "grilline1" Then

                Dim line_count, line_count1 As Integer
                line_count = theobject.Count
                line_count1 = theobject.num
                grilobject(line_count).lineobject1(line_count1) = theobject
            End If
            If theobject.Name = "grilline2" Then
                Dim line_count, line_count1 As Integer
                line_count = theobject.Count
                line_count1 = theobject.num
                grilobject(line_count).lineobject2(line_count1) = theobject
            End If

        Next


        ' The label counts gathered in the walk are published for the rest of the form.
        rowObjectCount = k1
        colObjectCount = col

        Dim i1 As Integer

        ' The objects collected in mselectobject3 and selectobject3 are deleted only after the For
        ' Each has finished, so drawingObjects does not change while it is being walked. Contains
        ' is checked first, so an object already gone is skipped.
        For i1 = 0 To mselectobject3.Count - 1
            If DesignSurface1.drawingObjects.Contains(mselectobject3.Item(i1)) Then
                DesignSurface1.DeleteObject(mselectobject3.Item(i1))
            End If
        Next
        For i1 = 0 To selectobject3.Count - 1
            If DesignSurface1.drawingObjects.Contains(selectobject3.Item(i1)) Then
                DesignSurface1.DeleteObject(selectobject3.Item(i1))
            End If
        Next
        ' Only mselectobject3 is cleared afterwards; selectobject3 keeps its references to the
        ' deleted objects.
        mselectobject3.Clear()

    End Sub


#End Region

End Class
