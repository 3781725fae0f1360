' Writes the whole model shown on the main window into a line-oriented .dtc text file, one value
' per line, either to the path given or to a numbered undo snapshot in scratch_dir. It reads the
' form's shared state (global counts, the room object, the per-type object arrays and module
' settings) and writes a header of counts followed by labelled sections in a fixed order. Each
' section is sized by a count written earlier or just before it. Later blocks (rack builder rows,
' adaptive tiles, ducts, turning vanes, parametric simulations, tile leakage) each sit in their
' own Try, so a failure in one leaves earlier lines in place. Any reader has to consume the lines
' in this same order and under the same conditions.
Imports System.Web.UI
Imports System.Windows
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports GDS
Imports GDS_DATA
Imports CFdFaceMesher
Imports System.Math
Imports Welvoro.RSFLib
Imports System.IO
Imports System.Collections
Imports System.Windows.Forms.Form
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Welvoro.CoolSim
Imports Welvoro.Comm
Imports Welvoro.Comm.Graphics.GDS.GFX
Imports System.Runtime.Remoting
Imports System.Runtime.Serialization.Formatters.Binary
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


#Region "save_dtc"

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++/
    '+     Main Function To Save the Entire contains of the Main Screen.	 +/
    '+     It Basically Write the Global Variable and Its Associates		 +/
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++/
    Public Sub SaveTheDtc(Optional ByVal target As String = "")
        ' Numbers passed through System.Convert.ToString with Info always get a period as the
        ' decimal separator, whatever the machine culture, so 21.5 is written "21.5" and never
        ' "21,5". Values handed straight to WriteLine are formatted by the writer itself and do
        ' not get this guarantee.
        Dim Info As New System.Globalization.NumberFormatInfo()
        Info.NumberDecimalSeparator = "."
        Dim i, j As Integer
        Dim scratchPath As String = Directory.GetCurrentDirectory()
        scratchPath = scratchPath & "\GDS_Scratch"
        scratchPath = scratch_dir
        ' Without a target (a saved model's .dtc), the undo counter is the file name prefix. For
        ' example, undo_count 3 writes "3dtcscr.dtc"
        ' in scratch_dir. FileMode.Create replaces any existing file with the same number.
        If target = "" Then target = scratchPath & "\" & undo_count.ToString & "dtcscr.dtc"
        Dim fs_dtc As New FileStream(target, FileMode.Create)
        Dim sr_dtc As New StreamWriter(fs_dtc)
        ' The first line carries the section name and the text 2.03, ahead of the room-temperature
        ' settings.
        sr_dtc.WriteLine("Global Variables,2.03")
        ' Of the four RoomTempModule values, the first three are converted with Info and the wall
        ' resistance unit is written as it is.
        sr_dtc.WriteLine(System.Convert.ToString(RoomTempModule.AdroomTemp, Info))
        sr_dtc.WriteLine(System.Convert.ToString(RoomTempModule.AdroomTempUnit, Info))
        sr_dtc.WriteLine(System.Convert.ToString(RoomTempModule.WallRes, Info))
        sr_dtc.WriteLine(RoomTempModule.wallResUnit)

        ' These counts are written before their sections, and the crack, rack, block, tile,
        ' baffle, cable, grille and supplemental-cooler loops below write exactly that many
        ' records each.
        sr_dtc.WriteLine(room_count)
        sr_dtc.WriteLine(crack_count)
        sr_dtc.WriteLine(rack_count)
        sr_dtc.WriteLine(block_count)
        sr_dtc.WriteLine(tile_count)
        sr_dtc.WriteLine(baffle_count)
        sr_dtc.WriteLine(cable_count)
        ' With a raised floor but no return plenum, any grilles are discarded before gril_count is
        ' written, so both the count and the GRILL section come out empty. This changes the live
        ' model, not only the file. initGril is called after the count is reset to zero.
        If objRoom.RaisedFloor = True Then
            If objRoom.Retplenum = False And gril_count > 0 Then
                gril_count = 0
                Call initGril()
            End If
        End If
        sr_dtc.WriteLine(gril_count)
        ' supcoolOn sits between the grille count and SupCool_count. Only SupCool_count sizes the
        ' supplemental cooling section.
        sr_dtc.WriteLine(supcoolOn)
        sr_dtc.WriteLine(SupCool_count)
        sr_dtc.WriteLine(gridObjectCount)

        ' The drawing scale and origin follow the counts, all written with Info.
        sr_dtc.WriteLine(System.Convert.ToString(convertGraphLength, Info))
        sr_dtc.WriteLine(System.Convert.ToString(Origin_x, Info))
        sr_dtc.WriteLine(System.Convert.ToString(Origin_y, Info))

        sr_dtc.WriteLine(SimName)
        sr_dtc.WriteLine(SimLoc)
        ' The ROOM block holds the single room object. Dimensions use Info, and RaisedFloor and
        ' Retplenum go out as True/False text. The four dimension units follow only after every
        ' dimension and the return plenum fields.
        sr_dtc.WriteLine("ROOM")
        sr_dtc.WriteLine(objRoom.RoomName)
        sr_dtc.WriteLine(System.Convert.ToString(objRoom.RoomLength, Info))
        sr_dtc.WriteLine(System.Convert.ToString(objRoom.RoomWidth, Info))
        sr_dtc.WriteLine(System.Convert.ToString(objRoom.RoomHeight, Info))
        sr_dtc.WriteLine(System.Convert.ToString(objRoom.PlenumHeight, Info))
        sr_dtc.WriteLine(objRoom.RaisedFloor)
        sr_dtc.WriteLine(objRoom.Retplenum)
        sr_dtc.WriteLine(System.Convert.ToString(objRoom.RetPlenumhtinput, Info))
        sr_dtc.WriteLine(objRoom.RetPlenumhtunit)
        sr_dtc.writeline(objRoom.RoomLUnit)
        sr_dtc.writeline(objRoom.RoomWUnit)
        sr_dtc.writeline(objRoom.RoomHUnit)
        sr_dtc.writeline(objRoom.RoomPUnit)
        ' Colors are stored as the signed 32-bit integer from Color.ToArgb, so opaque colors come
        ' out negative. Opaque red (alpha FF, red FF, green 00, blue 00) is written as -65536 and
        ' opaque white as -1.
        sr_dtc.writeline(objRoom.Roomcolor.ToArgb)
        sr_dtc.writeline(objRoom.IsroomFill)
        sr_dtc.writeline(objRoom.IsroomVisibility)
        sr_dtc.writeline(objRoom.RoomLayout)
        sr_dtc.writeline(System.Convert.ToString(objRoom.Tileoffsetx, Info))
        sr_dtc.writeline(objRoom.Tileoffsetxunit)
        sr_dtc.writeline(System.Convert.ToString(objRoom.Tileoffsetz, Info))
        sr_dtc.writeline(objRoom.Tileoffsetzunit)
        ' Seven global unit settings follow, then the tile grid settings: tileszId, TILE_SIZE, the
        ' snap flag and the two grid offsets.
        sr_dtc.WriteLine(cpUnit)
        sr_dtc.WriteLine(frUnit)
        sr_dtc.WriteLine(ldUnit)
        sr_dtc.WriteLine(presUnit)
        sr_dtc.WriteLine(pwUnit)
        sr_dtc.WriteLine(tmUnit)
        sr_dtc.WriteLine(velUnit)
        sr_dtc.WriteLine(tileszId)
        sr_dtc.WriteLine(System.Convert.ToString(TILE_SIZE, Info))
        sr_dtc.WriteLine(DO_TILE_SNAP)
        sr_dtc.WriteLine(System.Convert.ToString(OFF_X, Info))
        sr_dtc.WriteLine(System.Convert.ToString(OFF_Z, Info))


        ' Write Crac information
        sr_dtc.WriteLine("CRAC")
        ' A CRAC record has variable length. The front flow direction, the curve points and the
        ' inlet and outlet offsets each depend on a value written earlier in the same record, so a
        ' reader must decode those fields before it knows how many lines follow.
        For i = 0 To crack_count - 1
            sr_dtc.WriteLine(crackObject(i).name)
            sr_dtc.WriteLine(crackObject(i).remove_ext)
            sr_dtc.WriteLine(crackObject(i).Xunit)
            sr_dtc.WriteLine(crackObject(i).Yunit)
            sr_dtc.WriteLine(crackObject(i).lenUnit)
            sr_dtc.WriteLine(crackObject(i).widUnit)
            sr_dtc.WriteLine(crackObject(i).hghUnit)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).XPos, Info))
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).YPos, Info))
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).Len, Info))
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).Wid, Info))
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).Hgh, Info))
            sr_dtc.WriteLine(crackObject(i).CrackStatus)
            sr_dtc.WriteLine(crackObject(i).coilstat)
            sr_dtc.WriteLine(crackObject(i).turningVane)
            sr_dtc.WriteLine(crackObject(i).FlowDirection)
            sr_dtc.WriteLine(crackObject(i).FlowType)
            ' Frontflowdir is present only for FlowType 1 or 2. For any other FlowType, the line
            ' after FlowType is already airFlow.
            If crackObject(i).FlowType = 1 Or crackObject(i).FlowType = 2 Then
                sr_dtc.WriteLine(crackObject(i).Frontflowdir)
            End If
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).airFlow, Info))
            sr_dtc.WriteLine(crackObject(i).airFlowUnit)
            sr_dtc.WriteLine(crackObject(i).ccSpec)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).heatRejec, Info))
            sr_dtc.WriteLine(crackObject(i).heatRejecUnit)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).tempDrop, Info))
            sr_dtc.WriteLine(crackObject(i).tempDropUnit)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).supTemp, Info))
            sr_dtc.WriteLine(crackObject(i).supTempUnit)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).thermoStat, Info))
            sr_dtc.WriteLine(crackObject(i).thermoStatUnit)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).pCurve.flowRate, Info))
            sr_dtc.WriteLine(crackObject(i).pCurve.flowRateUnit)
            sr_dtc.WriteLine(crackObject(i).pCurve.method)
            ' pCurve.num is written before the curve's unit fields, but it sizes the point loop
            ' that follows them.
            sr_dtc.WriteLine(crackObject(i).pCurve.num)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).pCurve.tstat, Info))
            sr_dtc.WriteLine(crackObject(i).pCurve.tstatu)
            sr_dtc.WriteLine(crackObject(i).pCurve.retu)
            sr_dtc.WriteLine(crackObject(i).pCurve.tempu)
            sr_dtc.WriteLine(crackObject(i).pCurve.dropu)
            sr_dtc.WriteLine(crackObject(i).pCurve.heatu)
            ' Each curve point writes five data values and atu, then one more unit chosen by
            ' method: 0 adds hru, 1 adds stu, 2 adds tdu, and any other method adds none. With num
            ' = 3 and method = 1 the points take 3 × 7 = 21 lines.
            For j = 0 To crackObject(i).pCurve.num - 1
                sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).pCurve.data1(j), Info))
                sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).pCurve.data2(j), Info))
                sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).pCurve.data3(j), Info))
                sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).pCurve.data4(j), Info))
                sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).pCurve.data5(j), Info))
                sr_dtc.WriteLine(crackObject(i).pCurve.atu(j))
                If (crackObject(i).pCurve.method = 0) Then
                    sr_dtc.WriteLine(crackObject(i).pCurve.hru(j))
                End If
                If (crackObject(i).pCurve.method = 1) Then
                    sr_dtc.WriteLine(crackObject(i).pCurve.stu(j))
                ElseIf (crackObject(i).pCurve.method = 2) Then
                    sr_dtc.WriteLine(crackObject(i).pCurve.tdu(j))
                End If
            Next j
            sr_dtc.WriteLine(crackObject(i).loc)
            sr_dtc.WriteLine(crackObject(i).cracLibType)
            sr_dtc.WriteLine(crackObject(i).cracLib)
            sr_dtc.WriteLine(crackObject(i).udef)
            sr_dtc.WriteLine(crackObject(i).color.ToArgb)
            sr_dtc.WriteLine(crackObject(i).Fill)
            sr_dtc.WriteLine(crackObject(i).Visible)
            sr_dtc.WriteLine(crackObject(i).flag)
            ' Inlet and outlet groups share one layout: count, opening length and width each with
            ' a unit, then four offset lines per opening. With inl.num = 2 that gives 5 + 8 = 13
            ' lines.
            sr_dtc.WriteLine(crackObject(i).inl.num)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).inl.len, Info))
            sr_dtc.WriteLine(crackObject(i).inl.lunit)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).inl.wid, Info))
            sr_dtc.WriteLine(crackObject(i).inl.wunit)
            For j = 0 To crackObject(i).inl.num - 1
                sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).inl.offx(j), Info))
                sr_dtc.WriteLine(crackObject(i).inl.offxu(j))
                sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).inl.offz(j), Info))
                sr_dtc.WriteLine(crackObject(i).inl.offzu(j))
            Next j
            sr_dtc.WriteLine(crackObject(i).out.num)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).out.len, Info))
            sr_dtc.WriteLine(crackObject(i).out.lunit)
            sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).out.wid, Info))
            sr_dtc.WriteLine(crackObject(i).out.wunit)
            For j = 0 To crackObject(i).out.num - 1
                sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).out.offx(j), Info))
                sr_dtc.WriteLine(crackObject(i).out.offxu(j))
                sr_dtc.WriteLine(System.Convert.ToString(crackObject(i).out.offz(j), Info))
                sr_dtc.WriteLine(crackObject(i).out.offzu(j))
            Next j
            ' Library selections close the record: four held on the CRAC itself, then three held
            ' on its curve. The CRAC's turning vane height is not here; it is appended near the
            ' end of the file.
            sr_dtc.WriteLine(crackObject(i).libcool)
            sr_dtc.WriteLine(crackObject(i).libtempdrop)
            sr_dtc.WriteLine(crackObject(i).libperform)
            sr_dtc.WriteLine(crackObject(i).libsuptemp)
            sr_dtc.WriteLine(crackObject(i).pCurve.libcool)
            sr_dtc.WriteLine(crackObject(i).pCurve.libtempdrop)
            sr_dtc.WriteLine(crackObject(i).pCurve.libsuptemp)

        Next i
        'write Rack information

        sr_dtc.WriteLine("RACK")
        ' A rack record opens with its cable cutouts: cable.num and three settings, then four
        ' lines per cutout. Position and size fields come after those.
        For i = 0 To rack_count - 1
            sr_dtc.WriteLine(rackObject(i).name)
            sr_dtc.WriteLine(rackObject(i).cable.num)
            sr_dtc.writeline(rackObject(i).cable.indCable)
            sr_dtc.writeline(rackObject(i).cable.lcu)
            sr_dtc.writeline(rackObject(i).cable.wcu)

            For j = 0 To rackObject(i).cable.num - 1
                sr_dtc.writeline(rackObject(i).cable.cable(j))
                sr_dtc.writeline(System.Convert.ToString(rackObject(i).cable.perflow(j), Info))
                sr_dtc.writeline(System.Convert.ToString(rackObject(i).cable.lofcab(j), Info))
                sr_dtc.writeline(System.Convert.ToString(rackObject(i).cable.wofcab(j), Info))
            Next j
            sr_dtc.WriteLine(rackObject(i).xunit)
            sr_dtc.WriteLine(rackObject(i).zunit)
            sr_dtc.WriteLine(rackObject(i).lunit)
            sr_dtc.WriteLine(rackObject(i).wunit)
            sr_dtc.WriteLine(rackObject(i).hunit)
            sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).xPos, Info))
            sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).zPos, Info))
            sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).length, Info))
            sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).width, Info))
            sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).height, Info))
            sr_dtc.WriteLine(rackObject(i).color.ToArgb)
            sr_dtc.WriteLine(rackObject(i).rackAlign)
            ' rackObject(i).num is written here, but it sizes the per-entry loop only after the
            ' VED and thermalCond fields.
            sr_dtc.WriteLine(rackObject(i).num)
            sr_dtc.WriteLine(rackObject(i).type)
            sr_dtc.WriteLine(rackObject(i).flowDir)
            sr_dtc.writeline(rackObject(i).inds)
            sr_dtc.WriteLine(rackObject(i).make)
            sr_dtc.WriteLine(rackObject(i).model)
            sr_dtc.WriteLine(rackObject(i).VED)
            sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).VEDLength, Info))
            sr_dtc.WriteLine(rackObject(i).VEDLengthunit)
            sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).hid, Info))
            sr_dtc.WriteLine(rackObject(i).hidU)
            sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).wid, Info))
            sr_dtc.WriteLine(rackObject(i).widU)
            sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).lid, Info))
            sr_dtc.WriteLine(rackObject(i).lidU)
            sr_dtc.WriteLine(rackObject(i).thermalCond)
            ' Every entry writes its flow rate and unit. thermalCond 0 adds heat load and expected
            ' rise with units (four lines), 1 adds temperature rise with unit (two lines), and
            ' other values add nothing. num = 2 with thermalCond 0 gives 2 × 6 = 12 lines.
            For j = 0 To rackObject(i).num - 1
                sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).flowRate(j), Info))
                sr_dtc.WriteLine(rackObject(i).flowRateUnit(j))
                If (rackObject(i).thermalCond = 0) Then
                    sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).heatload(j), Info))
                    sr_dtc.WriteLine(rackObject(i).heatloadunit(j))
                    sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).expectrise(j), Info))
                    sr_dtc.WriteLine(rackObject(i).expectriseunit(j))
                End If
                If (rackObject(i).thermalCond = 1) Then
                    sr_dtc.WriteLine(System.Convert.ToString(rackObject(i).tempRise(j), Info))
                    sr_dtc.WriteLine(rackObject(i).tempRiseunit(j))
                End If
            Next
            sr_dtc.WriteLine(rackObject(i).flag)
        Next

        ' write Tile information
        sr_dtc.WriteLine("TILE")
        ' A tile record holds num entries of four lines each: open area, its unit, make and model.
        ' The adaptive-tile fields for the same entries are appended near the end of the file, in
        ' the same tile and entry order.
        For i = 0 To tile_count - 1
            sr_dtc.WriteLine(tileobject(i).name)
            sr_dtc.WriteLine(tileobject(i).xunit)
            sr_dtc.WriteLine(tileobject(i).zunit)
            sr_dtc.WriteLine(System.Convert.ToString(tileobject(i).xdist, Info))
            sr_dtc.WriteLine(System.Convert.ToString(tileobject(i).zdist, Info))
            sr_dtc.WriteLine(tileobject(i).color.ToArgb)
            sr_dtc.WriteLine(tileobject(i).align)
            sr_dtc.WriteLine(tileobject(i).num)
            sr_dtc.WriteLine(tileobject(i).inds)
            For j = 0 To tileobject(i).num - 1
                sr_dtc.WriteLine(System.Convert.ToString(tileobject(i).perOpenArea(j), Info))
                sr_dtc.WriteLine(tileobject(i).perOpenAreaUnit(j))
                sr_dtc.WriteLine(tileobject(i).tileMake(j))
                sr_dtc.WriteLine(tileobject(i).tileModel(j))
            Next j
            sr_dtc.WriteLine(tileobject(i).flag)
        Next


        'write blocks info
        sr_dtc.WriteLine("BLOCKS")
        ' Each block record writes the cuboid, cylinder and polygon fields whatever its type, so
        ' the fixed part has the same length for every block. Only the irregular polygon's vertex
        ' list varies, at six lines per vertex.
        For i = 0 To block_count - 1
            sr_dtc.WriteLine(blockObject(i).name)
            sr_dtc.WriteLine(blockObject(i).loc)
            sr_dtc.WriteLine(blockObject(i).new_loc)
            sr_dtc.WriteLine(blockObject(i).type)
            sr_dtc.WriteLine(blockObject(i).cub.lUnit)
            sr_dtc.WriteLine(blockObject(i).cub.wUnit)
            sr_dtc.WriteLine(blockObject(i).cub.hUnit)
            sr_dtc.WriteLine(blockObject(i).cub.xUnit)
            sr_dtc.WriteLine(blockObject(i).cub.yunit)
            sr_dtc.WriteLine(blockObject(i).cub.zUnit)
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cub.length, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cub.width, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cub.height, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cub.Xdist, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cub.Ydist, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cub.Zdist, Info))
            sr_dtc.WriteLine(blockObject(i).cyl.vert)
            sr_dtc.WriteLine(blockObject(i).cyl.plane)
            sr_dtc.WriteLine(blockObject(i).cyl.rUnit)
            sr_dtc.WriteLine(blockObject(i).cyl.hUnit)
            sr_dtc.WriteLine(blockObject(i).cyl.xUnit)
            sr_dtc.WriteLine(blockObject(i).cyl.yUnit)
            sr_dtc.WriteLine(blockObject(i).cyl.zunit)
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cyl.Rad, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cyl.height, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cyl.Xcent, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cyl.Ycent, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).cyl.zcent, Info))
            sr_dtc.WriteLine(blockObject(i).poly.reg.hUnit)
            sr_dtc.WriteLine(blockObject(i).poly.reg.lUnit)
            sr_dtc.WriteLine(blockObject(i).poly.reg.sXUnit)
            sr_dtc.WriteLine(blockObject(i).poly.reg.sYUnit)
            sr_dtc.WriteLine(blockObject(i).poly.reg.sZUnit)
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).poly.reg.height, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).poly.reg.length, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).poly.reg.startX, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).poly.reg.StartY, Info))
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).poly.reg.startz, Info))
            ' reg.num goes through Info, while irreg.num on the next lines is written directly.
            ' Only irreg.num sizes the vertex loop.
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).poly.reg.num, Info))
            sr_dtc.WriteLine(blockObject(i).poly.type)
            sr_dtc.WriteLine(blockObject(i).poly.irreg.num)
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).poly.irreg.height, Info))
            sr_dtc.WriteLine(blockObject(i).poly.irreg.hunit)
            For j = 0 To blockObject(i).poly.irreg.num - 1
                sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).poly.irreg.vert(j).x, Info))
                sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).poly.irreg.vert(j).y, Info))
                sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).poly.irreg.vert(j).z, Info))
                sr_dtc.WriteLine(blockObject(i).poly.irreg.vert(j).xunit)
                sr_dtc.WriteLine(blockObject(i).poly.irreg.vert(j).yunit)
                sr_dtc.WriteLine(blockObject(i).poly.irreg.vert(j).zunit)
            Next
            ' Heat and flow with their units, then color, visibility, fill and flag, close every
            ' block record.
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).heat, Info))
            sr_dtc.WriteLine(blockObject(i).heatUnit)
            sr_dtc.WriteLine(System.Convert.ToString(blockObject(i).flow, Info))
            sr_dtc.WriteLine(blockObject(i).flowUnit)
            sr_dtc.WriteLine(blockObject(i).color.ToArgb)
            sr_dtc.WriteLine(blockObject(i).visible)
            sr_dtc.WriteLine(blockObject(i).fill)
            sr_dtc.WriteLine(blockObject(i).flag)
        Next

        ' Baffles Information
        sr_dtc.WriteLine("BAFFLE")
        ' A baffle record has a fixed 22 lines: six units, the six start and end coordinates, then
        ' flow and display settings.
        For i = 0 To baffle_count - 1
            sr_dtc.WriteLine(arlBaffleObject(i).name)
            sr_dtc.WriteLine(arlBaffleObject(i).loc)
            sr_dtc.WriteLine(arlBaffleObject(i).plane)
            sr_dtc.WriteLine(arlBaffleObject(i).SxUnit)
            sr_dtc.WriteLine(arlBaffleObject(i).ExUnit)
            sr_dtc.WriteLine(arlBaffleObject(i).SyUnit)
            sr_dtc.WriteLine(arlBaffleObject(i).EyUnit)
            sr_dtc.WriteLine(arlBaffleObject(i).SzUnit)
            sr_dtc.WriteLine(arlBaffleObject(i).EzUnit)
            sr_dtc.WriteLine(System.Convert.ToString(arlBaffleObject(i).Sx, Info))
            sr_dtc.WriteLine(System.Convert.ToString(arlBaffleObject(i).Ex, Info))
            sr_dtc.WriteLine(System.Convert.ToString(arlBaffleObject(i).Sy, Info))
            sr_dtc.WriteLine(System.Convert.ToString(arlBaffleObject(i).Ey, Info))
            sr_dtc.WriteLine(System.Convert.ToString(arlBaffleObject(i).Sz, Info))
            sr_dtc.WriteLine(System.Convert.ToString(arlBaffleObject(i).Ez, Info))
            sr_dtc.WriteLine(arlBaffleObject(i).allowFlow)
            ' percentOpenArea goes straight to WriteLine, so any decimal it holds uses the
            ' writer's formatting rather than Info.
            sr_dtc.WriteLine(arlBaffleObject(i).percentOpenArea)
            sr_dtc.WriteLine(arlBaffleObject(i).POAUnit)
            sr_dtc.WriteLine(arlBaffleObject(i).Fill)
            sr_dtc.WriteLine(arlBaffleObject(i).color.ToArgb)
            sr_dtc.WriteLine(arlBaffleObject(i).Visible)
            sr_dtc.WriteLine(arlBaffleObject(i).flag)
        Next

        'write cable computation info
        sr_dtc.WriteLine("CABLE")
        ' A cable record has a fixed 13 lines, with position and size in Info format.
        For i = 0 To cable_count - 1
            sr_dtc.WriteLine(cableObject(i).name)
            sr_dtc.WriteLine(cableObject(i).xunit)
            sr_dtc.WriteLine(cableObject(i).zunit)
            sr_dtc.WriteLine(cableObject(i).lenunit)
            sr_dtc.WriteLine(cableObject(i).widunit)
            sr_dtc.WriteLine(System.Convert.ToString(cableObject(i).x, Info))
            sr_dtc.WriteLine(System.Convert.ToString(cableObject(i).z, Info))
            sr_dtc.WriteLine(System.Convert.ToString(cableObject(i).len, Info))
            sr_dtc.WriteLine(System.Convert.ToString(cableObject(i).wid, Info))
            sr_dtc.WriteLine(System.Convert.ToString(cableObject(i).open, Info))
            sr_dtc.WriteLine(System.Convert.ToString(cableObject(i).openunit, Info))
            sr_dtc.WriteLine(cableObject(i).clr.ToArgb)
            sr_dtc.WriteLine(cableObject(i).flag)
        Next


        'write grill info
        sr_dtc.WriteLine("GRILL")
        ' A grille record has a fixed 13 lines. There are none when the raised-floor check above
        ' cleared the grilles.
        For i = 0 To gril_count - 1
            sr_dtc.WriteLine(grilobject(i).name)
            sr_dtc.WriteLine(grilobject(i).xunit)
            sr_dtc.WriteLine(grilobject(i).zunit)
            sr_dtc.WriteLine(grilobject(i).lunit)
            sr_dtc.WriteLine(grilobject(i).wunit)
            sr_dtc.WriteLine(System.Convert.ToString(grilobject(i).xdist, Info))
            sr_dtc.WriteLine(System.Convert.ToString(grilobject(i).zdist, Info))
            sr_dtc.WriteLine(System.Convert.ToString(grilobject(i).len, Info))
            sr_dtc.WriteLine(System.Convert.ToString(grilobject(i).wid, Info))
            ' The grille's perOpenArea is also written without Info.
            sr_dtc.WriteLine(grilobject(i).perOpenArea)
            sr_dtc.WriteLine(grilobject(i).color.ToArgb)
            sr_dtc.WriteLine(grilobject(i).flag)
            sr_dtc.WriteLine(grilobject(i).flag2)
        Next

        'Write Supplement Cooling information
        sr_dtc.WriteLine("Supplemental Cooling")
        For i = 0 To SupCool_count - 1
            sr_dtc.WriteLine(SupCoolobject(i).name)
            sr_dtc.WriteLine(SupCoolobject(i).num)
            sr_dtc.WriteLine(SupCoolobject(i).make)
            sr_dtc.WriteLine(SupCoolobject(i).model)
            sr_dtc.WriteLine(SupCoolobject(i).align)
            sr_dtc.WriteLine(SupCoolobject(i).flowdir)
            ' The geometry depends on make. XDV writes sx, sy, sz, their units in that order, and
            ' stacked. XDO writes sx, sz, sy, its units in that order, and freq. Any other make
            ' writes the Diff shape in sx, sz, sy order plus length, width and height with units.
            ' A reader must take the same branch to get the coordinate order right.
            If SupCoolobject(i).make = SupCoolList.XDV Then
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).XDV.sx, Info))
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).XDV.sy, Info))
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).XDV.sz, Info))
                sr_dtc.WriteLine(SupCoolobject(i).XDV.sxunit)
                sr_dtc.WriteLine(SupCoolobject(i).XDV.syunit)
                sr_dtc.WriteLine(SupCoolobject(i).XDV.szunit)
                sr_dtc.WriteLine(SupCoolobject(i).XDV.stacked)
            ElseIf SupCoolobject(i).make = SupCoolList.XDO Then
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).XDO.sx, Info))
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).XDO.sz, Info))
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).XDO.sy, Info))
                sr_dtc.WriteLine(SupCoolobject(i).XDO.sxunit)
                sr_dtc.WriteLine(SupCoolobject(i).XDO.szunit)
                sr_dtc.WriteLine(SupCoolobject(i).XDO.syunit)
                sr_dtc.WriteLine(SupCoolobject(i).XDO.freq)

            Else
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).Diff.sx, Info))
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).Diff.sz, Info))
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).Diff.sy, Info))
                sr_dtc.WriteLine(SupCoolobject(i).Diff.sxunit)
                sr_dtc.WriteLine(SupCoolobject(i).Diff.szunit)
                sr_dtc.WriteLine(SupCoolobject(i).Diff.syunit)
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).Diff.len, Info))
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).Diff.wid, Info))
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).Diff.hgh, Info))
                sr_dtc.WriteLine(SupCoolobject(i).Diff.lenunit)
                sr_dtc.WriteLine(SupCoolobject(i).Diff.widunit)
                sr_dtc.WriteLine(SupCoolobject(i).Diff.hghunit)
            End If
            sr_dtc.WriteLine(SupCoolobject(i).color.ToArgb)
            ' flowdir is written again after the color, so each cooler record carries it twice,
            ' once before and once after the geometry.
            sr_dtc.WriteLine(SupCoolobject(i).flowdir)
            sr_dtc.WriteLine(SupCoolobject(i).inds)
            sr_dtc.WriteLine(SupCoolobject(i).coolSpec)

            ' num units per cooler. Each unit writes seven status, flow, fan and frequency lines,
            ' then fields chosen by coolSpec: 0 adds capacity and unit, 1 adds temperature drop
            ' and unit, and 3 adds supply temperature and unit.
            For j = 0 To SupCoolobject(i).num - 1
                sr_dtc.WriteLine(SupCoolobject(i).status(j))
                sr_dtc.WriteLine(SupCoolobject(i).fanstatus(j))
                sr_dtc.WriteLine(SupCoolobject(i).coilstatus(j))
                sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).flowRate(j), Info))
                sr_dtc.WriteLine(SupCoolobject(i).flowRateUnit(j))
                sr_dtc.WriteLine(SupCoolobject(i).fan(j))
                sr_dtc.WriteLine(SupCoolobject(i).freq(j))

                If (SupCoolobject(i).coolSpec = 0) Then
                    sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).coolCap(j), Info))
                    sr_dtc.WriteLine(SupCoolobject(i).coolCapUnit(j))
                End If
                If (SupCoolobject(i).coolSpec = 1) Then
                    sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).tempDrop(j), Info))
                    sr_dtc.WriteLine(SupCoolobject(i).tempDropUnit(j))
                End If
                ' With coolSpec 2, the cooler's single curve is written inside the per-unit loop,
                ' so it is repeated once per unit. For num = 2 and a 3-point curve with method 0,
                ' the ten header lines and 21 point lines appear twice: 62 lines.
                If (SupCoolobject(i).coolSpec = 2) Then
                    sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).pcurve.flowRate, Info))
                    sr_dtc.WriteLine(SupCoolobject(i).pcurve.flowRateUnit)
                    sr_dtc.WriteLine(SupCoolobject(i).pcurve.method)
                    sr_dtc.WriteLine(SupCoolobject(i).pcurve.num)
                    sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).pcurve.tstat, Info))
                    sr_dtc.WriteLine(SupCoolobject(i).pcurve.tstatu)
                    sr_dtc.WriteLine(SupCoolobject(i).pcurve.retu)
                    sr_dtc.WriteLine(SupCoolobject(i).pcurve.tempu)
                    sr_dtc.WriteLine(SupCoolobject(i).pcurve.dropu)
                    sr_dtc.WriteLine(SupCoolobject(i).pcurve.heatu)

                    ' Curve points use the same layout as the CRAC curve: five values, atu, then
                    ' hru, stu or tdu according to method.
                    For Count As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                        sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).pcurve.data1(Count), Info))
                        sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).pcurve.data2(Count), Info))
                        sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).pcurve.data3(Count), Info))
                        sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).pcurve.data4(Count), Info))
                        sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).pcurve.data5(Count), Info))
                        sr_dtc.WriteLine(SupCoolobject(i).pcurve.atu(Count))
                        If (SupCoolobject(i).pcurve.method = 0) Then
                            sr_dtc.WriteLine(SupCoolobject(i).pcurve.hru(Count))
                        End If
                        If (SupCoolobject(i).pcurve.method = 1) Then
                            sr_dtc.WriteLine(SupCoolobject(i).pcurve.stu(Count))
                        ElseIf (SupCoolobject(i).pcurve.method = 2) Then
                            sr_dtc.WriteLine(SupCoolobject(i).pcurve.tdu(Count))
                        End If
                    Next Count
                End If
                If (SupCoolobject(i).coolSpec = 3) Then
                    sr_dtc.WriteLine(System.Convert.ToString(SupCoolobject(i).supTemp(j), Info))
                    sr_dtc.WriteLine(SupCoolobject(i).supTempUnit(j))
                End If
            Next j
            ' flag and visibility close each cooler record after all its units.
            sr_dtc.WriteLine(SupCoolobject(i).flag)
            sr_dtc.WriteLine(SupCoolobject(i).visibility)

        Next

        'Density Specification
        sr_dtc.WriteLine("Density Specifications")
        ' The density block is a single record of five lines under its own header.
        sr_dtc.WriteLine(density.method)
        sr_dtc.WriteLine(System.Convert.ToString(density.density, Info))
        sr_dtc.WriteLine(density.denunit)
        sr_dtc.WriteLine(System.Convert.ToString(density.height, Info))
        sr_dtc.WriteLine(density.hghunit)

        'advanced post processing parameters write here
        sr_dtc.WriteLine("Advanced Post processing Parameters")
        ' The post-processing block mixes directly written flags and directions with
        ' Info-formatted limits. The description line ends the part of the file written outside
        ' any Try.
        sr_dtc.WriteLine(AdvPostProModule.DefaultTemprature)
        sr_dtc.WriteLine(AdvPostProModule.ZDirection)
        sr_dtc.WriteLine(AdvPostProModule.YDirection)
        sr_dtc.WriteLine(AdvPostProModule.XDirection)
        sr_dtc.WriteLine(AdvPostProModule.Temprature_Auto)
        sr_dtc.WriteLine(System.Convert.ToString(AdvPostProModule.MaxTemprature, Info))
        sr_dtc.WriteLine(System.Convert.ToString(AdvPostProModule.MinTemprature, Info))
        sr_dtc.WriteLine(AdvPostProModule.Pressure_Auto)
        sr_dtc.WriteLine(System.Convert.ToString(AdvPostProModule.MaxPressure, Info))
        sr_dtc.WriteLine(System.Convert.ToString(AdvPostProModule.MinPressure, Info))
        sr_dtc.WriteLine(AdvPostProModule.TempUnit)
        sr_dtc.WriteLine(AdvPostProModule.PressureUnit)
        sr_dtc.WriteLine(description)


        ' From here on, each block sits in its own Try with an empty Catch. An exception stops
        ' only that block, the lines it already wrote stay in the file, and the next block is
        ' written straight after them.
        Try

            Dim noOfRacksInRow, noOfRackRowfillauto, noOfServers As Integer
            Dim r As Integer = 0
            Dim rackCount As Integer = 0
            Dim arrAllRacks As ArrayList = New ArrayList()
            ' RackSaveAs supplies the rack-builder rows. Each row is cast to an Object() whose
            ' slots may be Nothing.
            arrAllRacks = RackSaveAs()

            ' The row count is followed by a blank separator line.
            sr_dtc.WriteLine(arrAllRacks.Count)
            sr_dtc.WriteLine()

            For noOfRackRowfillauto = 0 To arrAllRacks.Count - 1
                rackCount = 0

                If (arrAllRacks IsNot Nothing) Then
                    Dim rackbuildervo As RackBuilderVO = New RackBuilderVO()
                    Dim arrServer As New ArrayList()
                    Dim serVO As New ServerVO()
                    Dim racks As Object()

                    racks = CType(arrAllRacks(noOfRackRowfillauto), Object())

                    ' Only non-null slots are counted, and only they are written, so the count
                    ' matches the records that follow. A row holding A, Nothing, B writes 2 and
                    ' then two records.
                    For r = 0 To racks.Count - 1
                        If Not racks(r) Is Nothing Then
                            rackCount = rackCount + 1
                        End If
                    Next

                    sr_dtc.WriteLine(rackCount)

                    rackbuildervo = CType(racks(0), RackBuilderVO)

                    For noOfRacksInRow = 0 To racks.Count - 1
                        If Not racks(noOfRacksInRow) Is Nothing Then
                            rackbuildervo = CType(racks(noOfRacksInRow), RackBuilderVO)
                            arrServer = rackbuildervo.ArrServerInfo
                            ' A rack-builder record has 20 fixed lines, from the unit name to
                            ' ThermalSpeciFlag, before its server list.
                            sr_dtc.WriteLine(rackbuildervo.RackUnitName)
                            sr_dtc.WriteLine(System.Convert.ToString(rackbuildervo.RackWidth, Info))
                            sr_dtc.WriteLine(System.Convert.ToString(rackbuildervo.RackHeight, Info))
                            sr_dtc.WriteLine(System.Convert.ToString(rackbuildervo.RackLength, Info))
                            sr_dtc.WriteLine(rackbuildervo.NoOfRacks)
                            sr_dtc.WriteLine(rackbuildervo.SizeOfRack)
                            sr_dtc.WriteLine(rackbuildervo.TotServers)
                            sr_dtc.WriteLine(rackbuildervo.TotSizeofRack)
                            sr_dtc.WriteLine(System.Convert.ToString(rackbuildervo.HeatLoad, Info))
                            sr_dtc.WriteLine(rackbuildervo.HeatLoadUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(rackbuildervo.FlowRate, Info))
                            sr_dtc.WriteLine(rackbuildervo.FlowRateUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(rackbuildervo.TempRise, Info))
                            sr_dtc.WriteLine(rackbuildervo.TempRiseUnit)
                            sr_dtc.WriteLine(rackbuildervo.RackHeatLoadUnit)
                            sr_dtc.WriteLine(rackbuildervo.RackFlowRateUnit)
                            sr_dtc.WriteLine(rackbuildervo.RackRowHeatLoadUnit)
                            sr_dtc.WriteLine(rackbuildervo.RackRowFlowRateUnit)
                            sr_dtc.WriteLine(rackbuildervo.IndividualFlag)
                            sr_dtc.WriteLine(rackbuildervo.ThermalSpeciFlag)
                            ' The server count is followed by the server records, each ending with
                            ' a blank line. With zero servers, one blank line is written instead,
                            ' so every rack record ends with a blank line.
                            sr_dtc.WriteLine(arrServer.Count)
                            If (arrServer.Count = 0) Then
                                sr_dtc.WriteLine()
                            End If
                            For noOfServers = 0 To arrServer.Count - 1
                                serVO = arrServer(noOfServers)
                                sr_dtc.WriteLine(serVO.Make)
                                sr_dtc.WriteLine(serVO.Model)
                                sr_dtc.WriteLine(serVO.Name)
                                sr_dtc.WriteLine(serVO.Size)
                                sr_dtc.WriteLine(serVO.ThermalSpec)
                                sr_dtc.WriteLine(System.Convert.ToString(serVO.HeatLoad, Info))
                                sr_dtc.WriteLine(serVO.HeatLoadUnit)
                                sr_dtc.WriteLine(System.Convert.ToString(serVO.DeratedHeatLoad, Info))
                                sr_dtc.WriteLine(serVO.DeratedPerc)
                                sr_dtc.WriteLine(System.Convert.ToString(serVO.TempRise, Info))
                                sr_dtc.WriteLine(serVO.TempRiseUnit)
                                sr_dtc.WriteLine(System.Convert.ToString(serVO.FlowRate, Info))
                                sr_dtc.WriteLine(serVO.FlowRateUnit)
                                ' Start and end locations and the y1, y2 values place the server
                                ' in the rack. Type and LastBlockFlag end the 19 data lines of a
                                ' server.
                                sr_dtc.WriteLine(serVO.StartLocation)
                                sr_dtc.WriteLine(serVO.EndLocation)
                                sr_dtc.WriteLine(System.Convert.ToString(serVO.y1, Info))
                                sr_dtc.WriteLine(System.Convert.ToString(serVO.y2, Info))
                                sr_dtc.WriteLine(serVO.Type)
                                sr_dtc.WriteLine(serVO.LastBlockFlag)
                                sr_dtc.WriteLine()
                            Next noOfServers
                        End If
                    Next noOfRacksInRow
                End If
            Next noOfRackRowfillauto
        Catch ex As Exception
        End Try

        Try
            Dim p As Integer

            ' Adaptive-tile data for every tile entry, with no count of its own: a reader sizes it
            ' from tile_count and each tile's num. Each entry writes four lines: flag, rack name
            ' (an empty line when RackName is Nothing), sensor height and its unit.
            For i = 0 To tile_count - 1
                For p = 0 To tileobject(i).num - 1
                    sr_dtc.WriteLine(tileobject(i).AdaptiveTileFlag(p))
                    If tileobject(i).RackName(p) <> Nothing Then
                        sr_dtc.WriteLine(tileobject(i).RackName(p).ToString())
                    Else : sr_dtc.WriteLine("")
                    End If
                    sr_dtc.WriteLine(System.Convert.ToString(tileobject(i).SensorHeight(p), Info))
                    sr_dtc.WriteLine(System.Convert.ToString(tileobject(i).SensorHghUnit(p), Info))
                Next
            Next

        Catch ex As Exception
        End Try

        Try
            Dim n As Integer = 0
            Dim m As Integer = 0
            ' The duct block opens with a blank line and the duct count. If ArrAllDuctInfo is
            ' Nothing, reading Count raises, and the catch drops the rest of the block after that
            ' blank line.
            sr_dtc.WriteLine()
            sr_dtc.WriteLine(ArrAllDuctInfo.Count)
            For n = 0 To ArrAllDuctInfo.Count - 1
                If ArrAllDuctInfo IsNot Nothing Then
                    Dim Sduct As New MainDuctVO
                    Dim arrsubduct As New ArrayList
                    Dim arrdiffuserOnmain As New ArrayList
                    Dim arrinLine As New ArrayList
                    Sduct = ArrAllDuctInfo.Item(n)
                    ' A main-duct header has 16 lines plus a blank line. The diffuser count stored
                    ' on the duct is written here, separately from the list count below.
                    sr_dtc.WriteLine(Sduct.Name)
                    sr_dtc.WriteLine(Sduct.Direction)
                    sr_dtc.WriteLine(System.Convert.ToString(Sduct.StartY, Info))
                    sr_dtc.WriteLine(Sduct.StartYUnit)
                    sr_dtc.WriteLine(System.Convert.ToString(Sduct.MainDuctHgh, Info))
                    sr_dtc.WriteLine(Sduct.HghUnit)
                    sr_dtc.WriteLine(System.Convert.ToString(Sduct.MainDuctLen, Info))
                    sr_dtc.WriteLine(Sduct.LenUnit)
                    sr_dtc.WriteLine(System.Convert.ToString(Sduct.MainDuctWid, Info))
                    sr_dtc.WriteLine(Sduct.WidUnit)
                    sr_dtc.WriteLine(System.Convert.ToString(Sduct.StartX, Info))
                    sr_dtc.WriteLine(Sduct.StartXUnit)
                    sr_dtc.WriteLine(System.Convert.ToString(Sduct.Flowrate, Info))
                    sr_dtc.WriteLine(System.Convert.ToString(Sduct.MassFlowrate, Info))
                    sr_dtc.WriteLine(System.Convert.ToString(Sduct.Temperature, Info))
                    sr_dtc.WriteLine(Sduct.DiffuserCountOnMain)
                    sr_dtc.WriteLine()

                    ' Each duct then has three lists, each prefixed by its count and followed by a
                    ' blank line: main-duct diffusers (nine lines each), inline CRACs (21 lines
                    ' each) and sub-ducts. A list that is Nothing writes "0" in place of its
                    ' count.
                    arrdiffuserOnmain = Sduct.ArrDiffOnMain
                    Dim stDiffuser As New DiffuserVO
                    Dim stInline As InlineCrackInfoVO
                    Dim stsubduct As SubDuctVO
                    If Not arrdiffuserOnmain Is Nothing Then
                        sr_dtc.WriteLine(arrdiffuserOnmain.Count)
                        For j = 0 To arrdiffuserOnmain.Count - 1
                            stDiffuser = arrdiffuserOnmain.Item(j)
                            sr_dtc.WriteLine(stDiffuser.Name)
                            sr_dtc.WriteLine(System.Convert.ToString(stDiffuser.Height, Info))
                            sr_dtc.WriteLine(stDiffuser.HghUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stDiffuser.Length, Info))
                            sr_dtc.WriteLine(stDiffuser.LenUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stDiffuser.Width, Info))
                            sr_dtc.WriteLine(stDiffuser.WidUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stDiffuser.StartX, Info))
                            sr_dtc.WriteLine(stDiffuser.XUnit)
                        Next
                    Else
                        sr_dtc.WriteLine("0")
                    End If
                    sr_dtc.WriteLine()

                    arrinLine = Sduct.ArrInlineCrackInfo
                    stInline = New InlineCrackInfoVO
                    If Not arrinLine Is Nothing Then
                        sr_dtc.WriteLine(arrinLine.Count)
                        For j = 0 To arrinLine.Count - 1
                            stInline = arrinLine.Item(j)
                            ' An inline CRAC record has 21 lines: its ID and name, its size and
                            ' start position with units, the room size with units, then Frist,
                            ' temperature and flow rate.
                            sr_dtc.WriteLine(stInline.CrackID)
                            sr_dtc.WriteLine(stInline.CrackName)
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.Height, Info))
                            sr_dtc.WriteLine(stInline.HUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.Length, Info))
                            sr_dtc.WriteLine(stInline.LUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.Width, Info))
                            sr_dtc.WriteLine(stInline.WUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.StartX, Info))
                            sr_dtc.WriteLine(stInline.UnitX)
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.StartZ, Info))
                            sr_dtc.WriteLine(stInline.UnitZ)
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.RoomHgh, Info))
                            sr_dtc.WriteLine(stInline.RoomHghUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.RoomLen, Info))
                            sr_dtc.WriteLine(stInline.RoomLenUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.RoomWid, Info))
                            sr_dtc.WriteLine(stInline.RoomWidUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.Frist, Info))
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.Temprature, Info))
                            sr_dtc.WriteLine(System.Convert.ToString(stInline.FlowRate, Info))
                        Next 'j
                    Else
                        sr_dtc.WriteLine("0")
                    End If
                    sr_dtc.WriteLine()

                    ' Sub-duct records have no blank line between them; the single blank line
                    ' comes after the whole sub-duct list.
                    arrsubduct = Sduct.ArrSubDuct
                    stsubduct = New SubDuctVO
                    If Not arrsubduct Is Nothing Then
                        sr_dtc.WriteLine(arrsubduct.Count)
                        For m = 0 To arrsubduct.Count - 1
                            stsubduct = arrsubduct.Item(m)
                            sr_dtc.WriteLine(stsubduct.Name)
                            sr_dtc.WriteLine(stsubduct.Direction)
                            sr_dtc.WriteLine(System.Convert.ToString(stsubduct.Height, Info))
                            sr_dtc.WriteLine(stsubduct.HghUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stsubduct.Length, Info))
                            sr_dtc.WriteLine(stsubduct.LenUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stsubduct.Width, Info))
                            sr_dtc.WriteLine(stsubduct.WidUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stsubduct.StartX, Info))
                            sr_dtc.WriteLine(stsubduct.StartXUnit)
                            sr_dtc.WriteLine(System.Convert.ToString(stsubduct.StartY, Info))
                            sr_dtc.WriteLine(stsubduct.StartYUnit)
                            sr_dtc.WriteLine(stsubduct.NoOfDiffusers)
                            ' A sub-duct's own diffusers follow NoOfDiffusers in the same
                            ' nine-line layout. arrdiffuserOnmain and stDiffuser are reused to
                            ' hold them.
                            arrdiffuserOnmain = stsubduct.ArrDiffOnSub
                            If Not arrdiffuserOnmain Is Nothing Then
                                sr_dtc.WriteLine(arrdiffuserOnmain.Count)
                                For j = 0 To arrdiffuserOnmain.Count - 1
                                    stDiffuser = arrdiffuserOnmain.Item(j)
                                    sr_dtc.WriteLine(stDiffuser.Name)
                                    sr_dtc.WriteLine(System.Convert.ToString(stDiffuser.Height, Info))
                                    sr_dtc.WriteLine(stDiffuser.HghUnit)
                                    sr_dtc.WriteLine(System.Convert.ToString(stDiffuser.Length, Info))
                                    sr_dtc.WriteLine(stDiffuser.LenUnit)
                                    sr_dtc.WriteLine(System.Convert.ToString(stDiffuser.Width, Info))
                                    sr_dtc.WriteLine(stDiffuser.WidUnit)
                                    sr_dtc.WriteLine(System.Convert.ToString(stDiffuser.StartX, Info))
                                    sr_dtc.WriteLine(stDiffuser.XUnit)
                                Next 'j Diffuser Info End
                            Else
                                sr_dtc.WriteLine("0")
                            End If
                        Next 'subduct
                    Else
                        sr_dtc.WriteLine("0")
                    End If
                    sr_dtc.WriteLine()
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            Dim n As Integer = 0
            ' Turning vane heights are two lines per CRAC, in CRAC section order and without a
            ' count, so a reader pairs them using crack_count from the header.
            For n = 0 To crack_count - 1
                sr_dtc.WriteLine(crackObject(n).TurningVaneHgh)
                sr_dtc.WriteLine(crackObject(n).TurninhVaneHghUnit)
            Next
        Catch ex As Exception
        End Try

        Try
            ' The parametric-simulation block is written only when ArrAllParaSim exists; otherwise
            ' not even ParaSimFlag appears. A Nothing entry writes no lines even though it is
            ' counted. A simulation whose ArrCracks is Nothing writes its two names and no count.
            If Not ArrAllParaSim Is Nothing Then
                sr_dtc.WriteLine(ParaSimFlag)
                sr_dtc.WriteLine(ArrAllParaSim.Count)
                For i = 0 To ArrAllParaSim.Count - 1
                    Dim paraSim As New ParaSimVO()
                    paraSim = ArrAllParaSim.Item(i)
                    If Not paraSim Is Nothing Then
                        sr_dtc.WriteLine(paraSim.TrialSimName)
                        sr_dtc.WriteLine(paraSim.ParentSimName)
                        If Not paraSim.ArrCracks Is Nothing Then
                            sr_dtc.WriteLine(paraSim.ArrCracks.Count)
                            For j = 0 To paraSim.ArrCracks.Count - 1
                                ' Each listed CRAC item is written through its ToString.
                                sr_dtc.WriteLine(paraSim.ArrCracks.Item(j).ToString())
                            Next
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        Try
            sr_dtc.WriteLine()
            ' A blank line and a header of its own precede the pathline setting.
            sr_dtc.WriteLine("Advanced Post processing Para")
            sr_dtc.WriteLine(AdvPostProModule.Pathlines)
        Catch ex As Exception
        End Try

        ' For Tile Leakage 
        Try
            ' Tile leakage flags and unit are written through WriteLine directly; flow rates use Info.
            sr_dtc.WriteLine()
            ' If objTileLeakage is Nothing, the first property read raises, and the block ends
            ' after its header.
            sr_dtc.WriteLine("Tile Leakage Parameters")
            sr_dtc.WriteLine(objTileLeakage.LeakageFlag)
            sr_dtc.WriteLine(objTileLeakage.FlowrateFlag)
            sr_dtc.WriteLine(objTileLeakage.VolumetricFlowrateFlag)
            sr_dtc.WriteLine(System.Convert.ToString(objTileLeakage.Flowrate, Info))
            sr_dtc.WriteLine(System.Convert.ToString(objTileLeakage.VolumetricFlowrate, Info))
            sr_dtc.WriteLine(objTileLeakage.VolumetricFlowrateUnit)
        Catch ex As Exception
        End Try

        Try
            ' The same parametric-simulation layout is written a second time, repeating
            ' ParaSimFlag and the count, but listing each simulation's ArrSup items instead of
            ' ArrCracks.
            If Not ArrAllParaSim Is Nothing Then
                sr_dtc.WriteLine(ParaSimFlag)
                sr_dtc.WriteLine(ArrAllParaSim.Count)
                For i = 0 To ArrAllParaSim.Count - 1
                    Dim paraSim As New ParaSimVO()
                    paraSim = ArrAllParaSim.Item(i)
                    If Not paraSim Is Nothing Then
                        sr_dtc.WriteLine(paraSim.TrialSimName)
                        sr_dtc.WriteLine(paraSim.ParentSimName)
                        If Not paraSim.ArrSup Is Nothing Then
                            sr_dtc.WriteLine(paraSim.ArrSup.Count)
                            For j = 0 To paraSim.ArrSup.Count - 1
                                sr_dtc.WriteLine(paraSim.ArrSup.Item(j).ToString())
                            Next
                        End If
                    End If
                Next
            End If

        Catch ex As Exception

        End Try
        ' Closing the writer flushes its buffered text into the file stream, which is then closed.
        sr_dtc.Close()
        fs_dtc.Close()

    End Sub

#End Region

End Class
