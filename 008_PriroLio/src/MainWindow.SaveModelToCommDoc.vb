Imports Welvoro.Comm.Base
Imports Welvoro.CoolSim.Legacy

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the whole cooling model into m_coolSimCommDoc through
    ''' ConverterUtils.ExecConvertLine, one call per value, in a fixed order. The arguments are
    ''' the variable name, the direction "out", the entry kind ("assignment", "unit_assignment",
    ''' "list", "object" or "unknown"), a display label, the value, a comma-separated path
    ''' starting at Root, and, for unit entries, the name of the value that unit belongs to.
    ''' Everything up to the rack builder section runs outside any Try. An exception there, such
    ''' as an index past the end of an object array, leaves this method with the document only
    ''' partly filled. Each later section has its own Try with an empty Catch, so a failure
    ''' there silently stops that section only, and the sections after it still run.
    ''' </summary>
    Public Sub save2file()
        ' The current directory is read and then replaced straight away by scratch_dir, so
        ' strCurDir holds scratch_dir from here on.
        Dim strCurDir As String = IO.Directory.GetCurrentDirectory()
        strCurDir = scratch_dir
        ' The undo counters are cleared at the start of every save, before any data is
        ' written.
        undo_level = 0
        undo_count = 0
        ' strPath holds one popped directory prefix at a time. The two scratch file names are
        ' appended to it on each pass of the deletion loop below.
        Dim strPath As String
        Dim k, i As Integer
        Dim nfi As Globalization.NumberFormatInfo
        ' The For bound is evaluated once, before the first pass, so popping inside the loop
        ' removes exactly the entries present at the start. For example, with three queued
        ' paths the bound is 2, Pop runs three times, and the stack ends empty. An empty stack
        ' gives a bound of -1, and the loop body never runs.
        For k = 0 To sfname.Count - 1
            ' Pop returns the most recently pushed entry first, so queued directories are cleared
            ' newest first. The entry leaves the stack before any delete runs. If a delete then
            ' throws, that entry is gone, while every entry still below it stays queued for a
            ' later save.
            strPath = CStr(sfname.Pop())
            ' The file names are joined to the popped value with no separator, so every entry
            ' in sfname must already end with a directory separator. File.Delete throws no
            ' exception when the file is absent, but it does throw when the directory part
            ' does not exist. That exception is not caught here.
            IO.File.Delete(strPath & "scratch.gds")
            ' This delete runs only if the one above it returned. An exception from the first
            ' delete therefore also skips this file and ends the loop, which leaves the rest of
            ' the stack untouched.
            IO.File.Delete(strPath & "dtcscr.dtc")
        Next
        nfi = New Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."
        ' The model goes into a document only when one was made for it (File > Import). A design
        ' made here is saved by save3file alone.
        If m_coolSimCommDoc Is Nothing Then Exit Sub
        ' Container entries such as this one are written with the literal string "null" as
        ' their value. The field entries that follow use the container's path as their prefix.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "GlobalVariables", "out", "assignment", "Global Variables", "null", "Root,GlobalVariables", "")
        ' Each AtStartOfObject in this method is matched by a later AtEndOfBlock. This pair
        ' encloses the room wall entries, and the counts after the closing call sit outside it.
        ConverterUtils.AtStartOfObject()
        ' The room wall module is written as a container with the value "null". The two values and
        ' two units after it carry the prefix Root,RoomTempModule in their paths.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "RoomTempModule", "out", "assignment", "Room Wall Thermal Module", "null", "Root,RoomTempModule", "")
        ' The variable name string given first is the same text that the unit entry on the next
        ' line passes as its last argument. That shared text is what ties the two entries
        ' together, so both strings must be kept identical if either is renamed.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "RoomTempModule.AdroomTemp", "out", "assignment", "Adjacent Room Temp", RoomTempModule.AdroomTemp, "Root,RoomTempModule,AdroomTemp", "")
        ' For unit entries, the last argument names the value the unit belongs to. Here that
        ' value is the adjacent room temperature written on the line above.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "RoomTempModule.AdroomTempUnit", "out", "unit_assignment", "Adjacent Room Temp Unit", RoomTempModule.AdroomTempUnit, "Root,RoomTempModule,AdroomTempUnit", "RoomTempModule.AdroomTemp")
        ' The wall coefficient is written before its unit, which again names it by the exact
        ' string "RoomTempModule.WallRes".
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "RoomTempModule.WallRes", "out", "assignment", "Wall Heat Trans Coeff", RoomTempModule.WallRes, "Root,RoomTempModule,WallRes", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "RoomTempModule.wallResUnit", "out", "unit_assignment", "Wall Heat Trans Coeff Unit", RoomTempModule.wallResUnit, "Root,RoomTempModule,wallResUnit", "RoomTempModule.WallRes")
        ' This closes the bracket opened just before the room wall module. The totals that follow
        ' are written directly under Root, as their paths show.
        ConverterUtils.AtEndOfBlock()
        ' These totals are the same counters that bound the object loops below. Each written
        ' count therefore matches the number of objects written for that kind, the grille
        ' count included.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "room_count", "out", "assignment", "Room Count Total", room_count, "Root,room_count", "")
        ' Each total is written as a plain assignment with its own name as the last path segment.
        ' All of them are written before any object data.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crack_count", "out", "assignment", "Crack Count Total", crack_count, "Root,crack_count", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rack_count", "out", "assignment", "Rack Count Total", rack_count, "Root,rack_count", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "block_count", "out", "assignment", "Block Count Total", block_count, "Root,block_count", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tile_count", "out", "assignment", "Tile Count Total", tile_count, "Root,tile_count", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "baffle_count", "out", "assignment", "Baffle Count Total", baffle_count, "Root,baffle_count", "")
        ' cable_count is written here and later bounds the cable cutout loop. baffle_count is
        ' written just above but bounds nothing in this method.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cable_count", "out", "assignment", "Cable Count Total", cable_count, "Root,cable_count", "")
        ' This step changes the live model, not just the saved copy. When the floor is raised
        ' and there is no return plenum, every ceiling grille is dropped and initGril runs. It
        ' sits before gril_count is written, so in that case both the saved count and the
        ' grille loop further down see zero. When RaisedFloor is false, grilles are kept
        ' whatever Retplenum holds.
        If objRoom.RaisedFloor Then
            ' Not binds more tightly than And, so this reads as (Not Retplenum) And (gril_count >
            ' 0). And does not short-circuit, so both sides are evaluated, but neither has side
            ' effects. For example, with RaisedFloor true, Retplenum false and three grilles, the
            ' count drops to zero. With Retplenum true, the three grilles stay.
            If Not objRoom.Retplenum And gril_count > 0 Then
                ' The count is zeroed before initGril is called, so initGril runs with the count
                ' already at zero.
                gril_count = 0
                initGril()
            End If
        End If
        ' gril_count is written only after the raised-floor check above, so it already
        ' reflects any grilles dropped there.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "gril_count", "out", "assignment", "Gril Count Total", gril_count, "Root,gril_count", "")
        ' The supplemental cooling flag and count are written side by side. Only the count bounds
        ' the supplemental cooling loop further down.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "supcoolOn", "out", "assignment", "Supcool On Flag", supcoolOn, "Root,supcoolOn", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCool_count", "out", "assignment", "SupCool Count Total", SupCool_count, "Root,SupCool_count", "")
        ' These grid and graphics values are written exactly as stored, each under its own name at
        ' the root.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "gridObjectCount", "out", "assignment", "Grid Object Count", gridObjectCount, "Root,gridObjectCount", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "convertGraphLength", "out", "assignment", "Convert Graphics Length", convertGraphLength, "Root,convertGraphLength", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "Origin_x", "out", "assignment", "Origin_x", Origin_x, "Root,Origin_x", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "Origin_y", "out", "assignment", "Origin_y", Origin_y, "Root,Origin_y", "")
        ' This pair of bracket calls encloses the simulation user module and its two fields, the
        ' name and the location.
        ConverterUtils.AtStartOfObject()
        ' The user module is another "null" container. Its name and location entries carry the
        ' prefix Root,SimUserModule in their paths.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SimUserModule", "out", "assignment", "Simulation User Module", "null", "Root,SimUserModule", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SimUserModule.SimName", "out", "assignment", "Simulation Name", SimUserModule.SimName, "Root,SimUserModule,SimName", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SimUserModule.SimLoc", "out", "assignment", "Simulation Location", SimUserModule.SimLoc, "Root,SimUserModule,SimLoc", "")
        ConverterUtils.AtEndOfBlock()
        ' This bracket stays open across the room fields and the nested unit module. It is closed
        ' by the second of the two AtEndOfBlock calls after TILE_SIZE.
        ConverterUtils.AtStartOfObject()
        ' Unlike the other top-level containers, the room entry passes the objRoom object itself
        ' as its value, not the string "null".
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom", "out", "assignment", "Room Module", objRoom, "Root,objRoom", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RoomName", "out", "assignment", "Room Name", objRoom.RoomName, "Root,objRoom,RoomName", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RoomLength", "out", "assignment", "Room Length", objRoom.RoomLength, "Root,objRoom,RoomLength", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RoomWidth", "out", "assignment", "Room Width", objRoom.RoomWidth, "Root,objRoom,RoomWidth", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RoomHeight", "out", "assignment", "Room Height", objRoom.RoomHeight, "Root,objRoom,RoomHeight", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.PlenumHeight", "out", "assignment", "Supply Plenum Height", objRoom.PlenumHeight, "Root,objRoom,PlenumHeight", "")
        ' This is the same flag that decided the grille reset above. Because it is written after
        ' that step, the saved flag matches the grille count already written.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RaisedFloor", "out", "assignment", "Raised Floor Flag", objRoom.RaisedFloor, "Root,objRoom,RaisedFloor", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.Retplenum", "out", "assignment", "Room Retplenum flag", objRoom.Retplenum, "Root,objRoom,Retplenum", "")
        ' This entry uses the kind "unknown" rather than "assignment". The height unit written
        ' next has no linked value name.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RetPlenumhtinput", "out", "unknown", "Ceiling Return Height", objRoom.RetPlenumhtinput, "Root,objRoom,RetPlenumhtinput", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RetPlenumhtunit", "out", "assignment", "Ceiling Return Height Unit", objRoom.RetPlenumhtunit, "Root,objRoom,RetPlenumhtunit", "")
        ' The four room unit entries come after the values they name, which is the opposite order
        ' to the CRAC and rack sections further down.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RoomLUnit", "out", "unit_assignment", "Room Length Unit", objRoom.RoomLUnit, "Root,objRoom,RoomLUnit", "objRoom.RoomLength")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RoomWUnit", "out", "unit_assignment", "Room Width Unit", objRoom.RoomWUnit, "Root,objRoom,RoomWUnit", "objRoom.RoomWidth")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RoomHUnit", "out", "unit_assignment", "Room Height Unit", objRoom.RoomHUnit, "Root,objRoom,RoomHUnit", "objRoom.RoomHeight")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RoomPUnit", "out", "unit_assignment", "Room Plenum Height Unit", objRoom.RoomPUnit, "Root,objRoom,RoomPUnit", "objRoom.PlenumHeight")
        ' The colour, fill and visibility settings are written as stored, with no unit entries.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.Roomcolor", "out", "assignment", "Room Color", objRoom.Roomcolor, "Root,objRoom,Roomcolor", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.IsroomFill", "out", "assignment", "IsroomFill", objRoom.IsroomFill, "Root,objRoom,IsroomFill", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.IsroomVisibility", "out", "assignment", "Room Visibility flag", objRoom.IsroomVisibility, "Root,objRoom,IsroomVisibility", "")
        ' RoomLayout is written as a plain assignment, with nothing else in the method depending
        ' on it.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.RoomLayout", "out", "assignment", "RoomLayout", objRoom.RoomLayout, "Root,objRoom,RoomLayout", "")
        ' The room's tile offsets are written here with their units. A second pair of tile
        ' offsets, OFF_X and OFF_Z, is written at the root a few lines down. Both pairs are
        ' saved.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.Tileoffsetx", "out", "assignment", "Tile Offset X", objRoom.Tileoffsetx, "Root,objRoom,Tileoffsetx", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.Tileoffsetxunit", "out", "unit_assignment", "Tile Offset X Unit", objRoom.Tileoffsetxunit, "Root,objRoom,Tileoffsetxunit", "objRoom.Tileoffsetx")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.Tileoffsetz", "out", "assignment", "Tile Offset Z", objRoom.Tileoffsetz, "Root,objRoom,Tileoffsetz", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objRoom.Tileoffsetzunit", "out", "unit_assignment", "Tile Offset Z Unit", objRoom.Tileoffsetzunit, "Root,objRoom,Tileoffsetzunit", "objRoom.Tileoffsetz")
        ' This bracket is nested inside the room bracket, so the unit module and TILE_SIZE sit one
        ' level below the room entries.
        ConverterUtils.AtStartOfObject()
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "UnitModule", "out", "assignment", "UnitModule", "null", "Root,UnitModule", "")
        ' The tile size type is stored under the unit module. TILE_SIZE, written next, has a root
        ' path even though it sits inside the same bracket.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "UnitModule.tileszId", "out", "assignment", "Tile Size Type", UnitModule.tileszId, "Root,UnitModule,tileszId", "")
        ' The tile size is stored twice: as the size type in UnitModule and as TILE_SIZE at
        ' the root.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TILE_SIZE", "out", "assignment", "Floor Tile Size", TILE_SIZE, "Root,TILE_SIZE", "")
        ConverterUtils.AtEndOfBlock()
        ' The second close ends the room bracket. DO_TILE_SNAP and the root tile offsets after it
        ' sit outside both brackets.
        ConverterUtils.AtEndOfBlock()
        ' The tile snap flag is written at the root next to OFF_X and OFF_Z, which are separate
        ' from the room's own tile offsets.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "DO_TILE_SNAP", "out", "assignment", "Tile Snap flag", DO_TILE_SNAP, "Root,DO_TILE_SNAP", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "OFF_X", "out", "assignment", "Tile Offset X", OFF_X, "Root,OFF_X", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "OFF_Z", "out", "assignment", "Tile Offset Z", OFF_Z, "Root,OFF_Z", "")
        ' dts is the point index for both performance curve loops, and l is the opening index for
        ' both CRAC inlet and outlet loops. Declaring them once here lets each loop reuse them.
        Dim dts, l As Integer
        ' crack_count bounds this loop, not the length of crackObject. The array must hold at
        ' least crack_count entries. A count of zero or less writes no CRAC entries at all.
        ConverterUtils.AtStartOfArrayContainer(m_coolSimCommDoc, "Crac Container")
        ' Each CRAC is written as one iteration. AtStartOfIteration here is matched by the
        ' AtEndOfBlock that ends the loop body.
        For i = 0 To crack_count - 1
            ' The iteration call gets both the current index and the total. For example, with
            ' crack_count = 2 it is called with (0, 2) and then (1, 2).
            ConverterUtils.AtStartOfIteration(i, crack_count)
            ' The entry for the whole CRAC uses the path prefix Root,crackObject. The field
            ' entries below use Root,CRAC Object Container. Both carry the same index i.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i)", "out", "list", "crackObject(i)", crackObject(i), "Root,crackObject," & i.ToString(), "")
            ' From here on, every CRAC field path is built as the container prefix, the index i
            ' and the field name. For i = 1 and name, that gives "Root,CRAC Object
            ' Container,1,name".
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).name", "out", "assignment", "Crac Name", crackObject(i).name, "Root,CRAC Object Container," & i.ToString() & ",name", "")
            ' The ceiling extension flag is written right after the name, before any units or
            ' positions.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).remove_ext", "out", "assignment", "CRAC Ceiling Extensions Flag", crackObject(i).remove_ext, "Root,CRAC Object Container," & i.ToString() & ",remove_ext", "")
            ' Within each CRAC, the unit entries come before the values they name. Each unit
            ' is tied to its value by the name given as the last argument.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).Xunit", "out", "unit_assignment", "CRAC Start X Units", crackObject(i).Xunit, "Root,CRAC Object Container," & i.ToString() & ",Xunit", "crackObject(i).XPos")
            ' Each unit entry names its value with an "(i)" placeholder in the text, while the
            ' path carries the real index.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).Yunit", "out", "unit_assignment", "CRAC Start Y Units", crackObject(i).Yunit, "Root,CRAC Object Container," & i.ToString() & ",Yunit", "crackObject(i).YPos")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).lenUnit", "out", "unit_assignment", "CRAC Length Units", crackObject(i).lenUnit, "Root,CRAC Object Container," & i.ToString() & ",lenUnit", "crackObject(i).Len")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).widUnit", "out", "unit_assignment", "CRAC Width Units", crackObject(i).widUnit, "Root,CRAC Object Container," & i.ToString() & ",widUnit", "crackObject(i).Wid")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).hghUnit", "out", "unit_assignment", "CRAC Height Units", crackObject(i).hghUnit, "Root,CRAC Object Container," & i.ToString() & ",hghUnit", "crackObject(i).Hgh")
            ' The start position follows its units. XPos and YPos then pair with the Xunit and
            ' Yunit entries above.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).XPos", "out", "assignment", "CRAC Start X Position", crackObject(i).XPos, "Root,CRAC Object Container," & i.ToString() & ",XPos", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).YPos", "out", "assignment", "CRAC Start Y (Z) Units", crackObject(i).YPos, "Root,CRAC Object Container," & i.ToString() & ",YPos", "")
            ' Length and width pass "convert" as their last argument. Every other CRAC assignment
            ' in this loop passes an empty string there.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).Len", "out", "assignment", "CRAC Length", crackObject(i).Len, "Root,CRAC Object Container," & i.ToString() & ",Len", "convert")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).Wid", "out", "assignment", "CRAC Width", crackObject(i).Wid, "Root,CRAC Object Container," & i.ToString() & ",Wid", "convert")
            ' Height passes an empty last argument, unlike length and width just above.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).Hgh", "out", "assignment", "CRAC Height", crackObject(i).Hgh, "Root,CRAC Object Container," & i.ToString() & ",Hgh", "")
            ' The fan status and the coil status are written as two separate flags.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).CrackStatus", "out", "assignment", "CRAC Fan On or Off Status", crackObject(i).CrackStatus, "Root,CRAC Object Container," & i.ToString() & ",CrackStatus", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).coilstat", "out", "assignment", "CRAC Coil On or Off Status", crackObject(i).coilstat, "Root,CRAC Object Container," & i.ToString() & ",coilstat", "")
            ' Only the yes-or-no turning vane flag is written here. Its height and unit are
            ' written in a separate pass near the end of this method.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).turningVane", "out", "assignment", "CRAC Turning Vane Yes or No Flag", crackObject(i).turningVane, "Root,CRAC Object Container," & i.ToString() & ",turningVane", "")
            ' FlowDirection and FlowType are both written. FlowType is also read by the condition
            ' below that decides whether Frontflowdir is saved.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).FlowDirection", "out", "assignment", "CRAC Flow Direction (Name)", crackObject(i).FlowDirection, "Root,CRAC Object Container," & i.ToString() & ",FlowDirection", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).FlowType", "out", "assignment", "CRAC Flow Direction (Type)", crackObject(i).FlowType, "Root,CRAC Object Container," & i.ToString() & ",FlowType", "")
            ' Frontflowdir is written only for flow types 1 and 2. For any other FlowType the
            ' field is absent from the document.
            If crackObject(i).FlowType = 1 Or crackObject(i).FlowType = 2 Then ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).Frontflowdir", "out", "assignment", "Frontflow CRAC Direction", crackObject(i).Frontflowdir, "Root,CRAC Object Container," & i.ToString() & ",Frontflowdir", "")
            ' The flow rate comes first and its unit after, so here the unit follows the value it
            ' names.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).airFlow", "out", "assignment", "CRAC Flowrate", crackObject(i).airFlow, "Root,CRAC Object Container," & i.ToString() & ",airFlow", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).airFlowUnit", "out", "unit_assignment", "CRAC Flowrate Units", crackObject(i).airFlowUnit, "Root,CRAC Object Container," & i.ToString() & ",airFlowUnit", "crackObject(i).airFlow")
            ' The cooling method, capacity, temperature drop and supply temperature are all
            ' written for every CRAC, whatever ccSpec holds. The supplemental cooler section, by
            ' contrast, picks one input by its coolSpec.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).ccSpec", "out", "assignment", "CRAC Cooling Method", crackObject(i).ccSpec, "Root,CRAC Object Container," & i.ToString() & ",ccSpec", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).heatRejec", "out", "assignment", "CRAC Cooling Capacity", crackObject(i).heatRejec, "Root,CRAC Object Container," & i.ToString() & ",heatRejec", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).heatRejecUnit", "out", "unit_assignment", "CRAC Cooling Capacity Units", crackObject(i).heatRejecUnit, "Root,CRAC Object Container," & i.ToString() & ",heatRejecUnit", "crackObject(i).heatRejec")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).tempDrop", "out", "assignment", "CRAC Temperature Drop", crackObject(i).tempDrop, "Root,CRAC Object Container," & i.ToString() & ",tempDrop", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).tempDropUnit", "out", "unit_assignment", "CRAC Temperature Drop Units", crackObject(i).tempDropUnit, "Root,CRAC Object Container," & i.ToString() & ",tempDropUnit", "crackObject(i).tempDrop")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).supTemp", "out", "assignment", "CRAC Supply Temperature", crackObject(i).supTemp, "Root,CRAC Object Container," & i.ToString() & ",supTemp", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).supTempUnit", "out", "unit_assignment", "CRAC Supply Temperature Units", crackObject(i).supTempUnit, "Root,CRAC Object Container," & i.ToString() & ",supTempUnit", "crackObject(i).supTemp")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).thermoStat", "out", "assignment", "CRAC Thermostat Temperature", crackObject(i).thermoStat, "Root,CRAC Object Container," & i.ToString() & ",thermoStat", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).thermoStatUnit", "out", "unit_assignment", "CRAC Thermostat Temperature Units", crackObject(i).thermoStatUnit, "Root,CRAC Object Container," & i.ToString() & ",thermoStatUnit", "crackObject(i).thermoStat")
            ' This bracket encloses the performance curve header and all of its points. It is
            ' closed just after the point loop.
            ConverterUtils.AtStartOfObject()
            ' The curve object is written with the kind "object", which only nested modules in
            ' this method use.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve", "out", "object", "CRAC Performance Curve Module", crackObject(i).pCurve, "Root,CRAC Object Container," & i.ToString() & ",pCurve", "")
            ' The curve flow rate is written with a unit entry that names it.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.flowRate", "out", "assignment", "CRAC PCurve Flowrate", crackObject(i).pCurve.flowRate, "Root,CRAC Object Container," & i.ToString() & ",pCurve,flowRate", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.flowRateUnit", "out", "unit_assignment", "CRAC PCurve Flowrate Units", crackObject(i).pCurve.flowRateUnit, "Root,CRAC Object Container," & i.ToString() & ",pCurve,flowRateUnit", "crackObject(i).pCurve.flowRate")
            ' The method value written here is the same one tested inside the point loop to choose
            ' which of hru, stu or tdu is saved.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.method", "out", "assignment", "CRAC PCurve Method", crackObject(i).pCurve.method, "Root,CRAC Object Container," & i.ToString() & ",pCurve,method", "")
            ' pCurve.num bounds the point loop below. data1 through data5, atu, and whichever
            ' of hru, stu or tdu the method selects must each hold at least num entries. For
            ' example, num = 4 writes points 0 to 3, and num = 0 writes the curve header with
            ' no points.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.num", "out", "assignment", "CRAC PCurve Number of Points", crackObject(i).pCurve.num, "Root,CRAC Object Container," & i.ToString() & ",pCurve,num", "")
            ' The thermostat setting and its unit are part of the curve header, written once per
            ' CRAC, not once per point.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.tstat", "out", "assignment", "CRAC PCurve Thermostat Temp", crackObject(i).pCurve.tstat, "Root,CRAC Object Container," & i.ToString() & ",pCurve,tstat", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.tstatu", "out", "unit_assignment", "CRAC PCurve Thermostat Temp Units", crackObject(i).pCurve.tstatu, "Root,CRAC Object Container," & i.ToString() & ",pCurve,tstatu", "crackObject(i).pCurve.tstat")
            ' dts is shared with the supplemental cooler curve loop further down. Each loop
            ' resets it at its start.
            For dts = 0 To crackObject(i).pCurve.num - 1
                ' Each point opens an array element labelled "Data", matched by the AtEndOfBlock
                ' at the end of the point.
                ConverterUtils.AtStartOfArray(dts, crackObject(i).pCurve.num, "Data")
                ' The five data columns are written with paths such as "PCurve Data1" followed by
                ' the point index. For dts = 2 on CRAC 0, that gives "Root,CRAC Object
                ' Container,0,pCurve,PCurve Data1,2".
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.data1(dts)", "out", "assignment", "PCurve Data1(dts)", crackObject(i).pCurve.data1(dts), "Root,CRAC Object Container," & i.ToString() & ",pCurve,PCurve Data1," & dts.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.data2(dts)", "out", "assignment", "PCurve Data2(dts)", crackObject(i).pCurve.data2(dts), "Root,CRAC Object Container," & i.ToString() & ",pCurve,PCurve Data2," & dts.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.data3(dts)", "out", "assignment", "PCurve Data3(dts)", crackObject(i).pCurve.data3(dts), "Root,CRAC Object Container," & i.ToString() & ",pCurve,PCurve Data3," & dts.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.data4(dts)", "out", "assignment", "PCurve Data4(dts)", crackObject(i).pCurve.data4(dts), "Root,CRAC Object Container," & i.ToString() & ",pCurve,PCurve Data4," & dts.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.data5(dts)", "out", "assignment", "PCurve Data5(dts)", crackObject(i).pCurve.data5(dts), "Root,CRAC Object Container," & i.ToString() & ",pCurve,PCurve Data5," & dts.ToString(), "")
                ' atu is written for every point, whatever the method.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.atu(dts)", "out", "assignment", "atu(dts)", crackObject(i).pCurve.atu(dts), "Root,CRAC Object Container," & i.ToString() & ",pCurve,atu," & dts.ToString(), "")
                ' Only one of hru, stu and tdu is written per point, chosen by method: 0 gives
                ' hru, 1 gives stu, 2 gives tdu. Any other method value writes none of the
                ' three, while data1 to data5 and atu are still written.
                If crackObject(i).pCurve.method = 0 Then ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.hru(dts)", "out", "assignment", "hru(dts)", crackObject(i).pCurve.hru(dts), "Root,CRAC Object Container," & i.ToString() & ",pCurve,hru," & dts.ToString(), "")
                If crackObject(i).pCurve.method = 1 Then ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.stu(dts)", "out", "assignment", "stu(dts)", crackObject(i).pCurve.stu(dts), "Root,CRAC Object Container," & i.ToString() & ",pCurve,stu," & dts.ToString(), "")
                If crackObject(i).pCurve.method = 2 Then ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.tdu(dts)", "out", "assignment", "tdu(dts)", crackObject(i).pCurve.tdu(dts), "Root,CRAC Object Container," & i.ToString() & ",pCurve,tdu," & dts.ToString(), "")
                ' This closes the array element opened at the start of this point.
                ConverterUtils.AtEndOfBlock()
            Next
            ' This closes the curve bracket opened before pCurve. The location and library fields
            ' that follow belong to the CRAC itself.
            ConverterUtils.AtEndOfBlock()
            ' The location is written after the curve, followed by the library type and name.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).loc", "out", "assignment", "CRAC Location", crackObject(i).loc, "Root,CRAC Object Container," & i.ToString() & ",loc", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).cracLibType", "out", "assignment", "CRAC Library Type", crackObject(i).cracLibType, "Root,CRAC Object Container," & i.ToString() & ",cracLibType", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).cracLib", "out", "assignment", "CRAC Library Name", crackObject(i).cracLib, "Root,CRAC Object Container," & i.ToString() & ",cracLib", "")
            ' The user-defined flag sits between the library name and the display settings.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).udef", "out", "assignment", "CRAC User-defined Flag", crackObject(i).udef, "Root,CRAC Object Container," & i.ToString() & ",udef", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).color", "out", "assignment", "CRAC Color", crackObject(i).color, "Root,CRAC Object Container," & i.ToString() & ",color", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).Fill", "out", "assignment", "CRAC Fill", crackObject(i).Fill, "Root,CRAC Object Container," & i.ToString() & ",Fill", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).Visible", "out", "assignment", "CRAC Visibility Flag", crackObject(i).Visible, "Root,CRAC Object Container," & i.ToString() & ",Visible", "")
            ' The active flag is the last plain field before the inlet and outlet modules.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).flag", "out", "assignment", "CRAC Active Flag", crackObject(i).flag, "Root,CRAC Object Container," & i.ToString() & ",flag", "")
            ' The inlet bracket is closed by the second of two AtEndOfBlock calls after the inlet
            ' loop. The first closes the "Returns" container.
            ConverterUtils.AtStartOfObject()
            ' The inlet object entry has the path Root,inl, with no CRAC index. Its fields below
            ' carry the indexed prefix.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).inl", "out", "object", "inl", crackObject(i).inl, "Root,inl", "")
            ' Inlet size and its units are written once per CRAC. The per-opening offsets
            ' follow in the loop below.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).inl.num", "out", "assignment", "num", crackObject(i).inl.num, "Root,CRAC Object Container," & i.ToString() & ",inl,num", "")
            ' Length and width each come before their own unit entry.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).inl.len", "out", "assignment", "len", crackObject(i).inl.len, "Root,CRAC Object Container," & i.ToString() & ",inl,len", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).inl.lunit", "out", "unit_assignment", "lunit", crackObject(i).inl.lunit, "Root,CRAC Object Container," & i.ToString() & ",inl,lunit", "crackObject(i).inl.len")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).inl.wid", "out", "assignment", "wid", crackObject(i).inl.wid, "Root,CRAC Object Container," & i.ToString() & ",inl,wid", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).inl.wunit", "out", "unit_assignment", "wunit", crackObject(i).inl.wunit, "Root,CRAC Object Container," & i.ToString() & ",inl,wunit", "crackObject(i).inl.wid")
            ' inl.num bounds the inlet offset loop. offx, offxu, offz and offzu must each hold
            ' at least num entries.
            ConverterUtils.InsertContainer("Returns")
            For l = 0 To crackObject(i).inl.num - 1
                ' Each opening is labelled with its own index as text, not with "Data" as in the
                ' curve and rack loops.
                ConverterUtils.AtStartOfArray(l, crackObject(i).inl.num, l.ToString())
                ' Each offset and its unit are written as plain assignments, with no linked value
                ' name.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).inl.offx(l)", "out", "assignment", "offx(l)", crackObject(i).inl.offx(l), "Root,CRAC Object Container," & i.ToString() & ",inl,offx," & l.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).inl.offxu(l)", "out", "assignment", "offxu(l)", crackObject(i).inl.offxu(l), "Root,CRAC Object Container," & i.ToString() & ",inl,offxu," & l.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).inl.offz(l)", "out", "assignment", "offz(l)", crackObject(i).inl.offz(l), "Root,CRAC Object Container," & i.ToString() & ",inl,offz," & l.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).inl.offzu(l)", "out", "assignment", "offzu(l)", crackObject(i).inl.offzu(l), "Root,CRAC Object Container," & i.ToString() & ",inl,offzu," & l.ToString(), "")
                ConverterUtils.AtEndOfBlock()
            Next
            ' This closes the "Returns" container inserted before the loop.
            ConverterUtils.AtEndOfBlock()
            ' This closes the inlet bracket, so the outlet module opens at the same level as the
            ' inlet.
            ConverterUtils.AtEndOfBlock()
            ' The outlet bracket is closed in the same two-step way as the inlet bracket.
            ConverterUtils.AtStartOfObject()
            ' As with the inlet, the outlet object entry has the path Root,out, while its fields
            ' carry the CRAC index.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).out", "out", "object", "out", crackObject(i).out, "Root,out", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).out.num", "out", "assignment", "num", crackObject(i).out.num, "Root,CRAC Object Container," & i.ToString() & ",out,num", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).out.len", "out", "assignment", "len", crackObject(i).out.len, "Root,CRAC Object Container," & i.ToString() & ",out,len", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).out.lunit", "out", "unit_assignment", "lunit", crackObject(i).out.lunit, "Root,CRAC Object Container," & i.ToString() & ",out,lunit", "crackObject(i).out.len")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).out.wid", "out", "assignment", "wid", crackObject(i).out.wid, "Root,CRAC Object Container," & i.ToString() & ",out,wid", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).out.wunit", "out", "unit_assignment", "wunit", crackObject(i).out.wunit, "Root,CRAC Object Container," & i.ToString() & ",out,wunit", "crackObject(i).out.wid")
            ' The outlet list follows the same layout as the inlet list above. out.num bounds
            ' it, and the four offset arrays must each hold at least num entries.
            ConverterUtils.InsertContainer("Supplies")
            ' The outlet count is read once as the loop bound. For example, out.num = 2 writes
            ' openings 0 and 1.
            For l = 0 To crackObject(i).out.num - 1
                ConverterUtils.AtStartOfArray(l, crackObject(i).out.num, l.ToString())
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).out.offx(l)", "out", "assignment", "offx(l)", crackObject(i).out.offx(l), "Root,CRAC Object Container," & i.ToString() & ",out,offx," & l.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).out.offxu(l)", "out", "assignment", "offxu(l)", crackObject(i).out.offxu(l), "Root,CRAC Object Container," & i.ToString() & ",out,offxu," & l.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).out.offz(l)", "out", "assignment", "offz(l)", crackObject(i).out.offz(l), "Root,CRAC Object Container," & i.ToString() & ",out,offz," & l.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).out.offzu(l)", "out", "assignment", "offzu(l)", crackObject(i).out.offzu(l), "Root,CRAC Object Container," & i.ToString() & ",out,offzu," & l.ToString(), "")
                ConverterUtils.AtEndOfBlock()
            Next
            ' This closes the "Supplies" container.
            ConverterUtils.AtEndOfBlock()
            ' This closes the outlet bracket.
            ConverterUtils.AtEndOfBlock()
            ' These four flags record whether the performance curve, cooling capacity,
            ' temperature drop and supply temperature come from the CRAC library.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).libperform", "out", "assignment", "CRAC Library Performance Curve Flag", crackObject(i).libperform, "Root,CRAC Object Container," & i.ToString() & ",libperform", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.libcool", "out", "assignment", "CRAC Library Cooling Capacity Flag", crackObject(i).libcool, "Root,CRAC Object Container," & i.ToString() & ",libcool", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.libtempdrop", "out", "assignment", "CRAC Library Temp Drop Flag", crackObject(i).libtempdrop, "Root,CRAC Object Container," & i.ToString() & ",libtempdrop", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).pCurve.libsuptemp", "out", "assignment", "CRAC Library Supply Temp Flag", crackObject(i).libsuptemp, "Root,CRAC Object Container," & i.ToString() & ",libsuptemp", "")
            ' This closes the iteration opened for this CRAC by AtStartOfIteration.
            ConverterUtils.AtEndOfBlock()
        Next
        ' This closes the Crac Container opened before the loop, so the rack container starts at
        ' the same level.
        ConverterUtils.AtEndOfBlock()
        ' dtsi indexes rack cable cutouts. j is the per-unit index reused by the rack, tile,
        ' supplemental cooling and adaptive tile loops.
        Dim dtsi, j As Integer
        ' Rack rows are written under their own array container, one iteration per row.
        ConverterUtils.AtStartOfArrayContainer(m_coolSimCommDoc, "Rack Container")
        ' rack_count bounds this loop, so rackObject must hold at least rack_count entries. A
        ' count of zero or less writes an empty container.
        For i = 0 To rack_count - 1
            ' The iteration call receives the row index and the total row count.
            ConverterUtils.AtStartOfIteration(i, rack_count)
            ' Each rack row writes its size and position first, then its cable cutouts, then
            ' its per-rack values.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i)", "out", "assignment", "Rack Object Module", rackObject(i), "Root,Rack Object Module," & i.ToString(), "")
            ' Every rack field path is the prefix Root,Rack Object Module, followed by the row
            ' index and then the field.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).name", "out", "assignment", "Rack Name", rackObject(i).name, "Root,Rack Object Module," & i.ToString() & ",name", "")
            ' This bracket encloses the cable cutout module and its loop. It is closed right after
            ' that loop.
            ConverterUtils.AtStartOfObject()
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).cable", "out", "object", "Rack Cable Cutouts Module", rackObject(i).cable, "Root,Rack Object Module," & i.ToString() & ",cable", "")
            ' cable.num bounds the cutout loop below. cable, perflow, lofcab and wofcab must
            ' each hold at least num entries.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).cable.num", "out", "assignment", "Number of Rack Cable Cutouts", rackObject(i).cable.num, "Root,Rack Object Module," & i.ToString() & ",cable,num", "")
            ' The individual cutout flag is written before the cutout loop.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).cable.indCable", "out", "assignment", "Rack Individual Cable Cutouts Flag", rackObject(i).cable.indCable, "Root,Rack Object Module," & i.ToString() & ",cable,indCable", "")
            ' One array element labelled "DTSI" is written per cutout, each matched by the
            ' AtEndOfBlock at its end.
            For dtsi = 0 To rackObject(i).cable.num - 1
                ConverterUtils.AtStartOfArray(dtsi, rackObject(i).cable.num, "DTSI")
                ' The cutout flag, flow rate, length and width have label-based paths, each ending
                ' with the cutout index.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).cable.cable(dtsi)", "out", "assignment", "Rack Cable Cutout Flag", rackObject(i).cable.cable(dtsi), "Root,Rack Object Module," & i.ToString() & ",cable,Rack Cable Cutout Flag," & dtsi.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).cable.perflow(dtsi)", "out", "assignment", "Rack Cable Cutout Flowrate(dtsi)", rackObject(i).cable.perflow(dtsi), "Root,Rack Object Module," & i.ToString() & ",cable,Rack Cable Cutout Flowrate," & dtsi.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).cable.lofcab(dtsi)", "out", "assignment", "Rack Cable Cutout Length(dtsi)", rackObject(i).cable.lofcab(dtsi), "Root,Rack Object Module," & i.ToString() & ",cable,Rack Cable Cutout Length," & dtsi.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).cable.wofcab(dtsi)", "out", "assignment", "Rack Cable Cutout Width(dtsi)", rackObject(i).cable.wofcab(dtsi), "Root,Rack Object Module," & i.ToString() & ",cable,Rack Cable Cutout Width," & dtsi.ToString(), "")
                ConverterUtils.AtEndOfBlock()
            Next
            ' This closes the cable bracket. The units and positions after it belong to the rack
            ' row.
            ConverterUtils.AtEndOfBlock()
            ' As in the CRAC section, the five rack units come before the values they name.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).xunit", "out", "unit_assignment", "Rack Start X Units", rackObject(i).xunit, "Root,Rack Object Module," & i.ToString() & ",xunit", "rackObject(i).xPos")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).zunit", "out", "unit_assignment", "Rack Start Z Units", rackObject(i).zunit, "Root,Rack Object Module," & i.ToString() & ",zunit", "rackObject(i).zPos")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).lunit", "out", "unit_assignment", "Rack Length Units", rackObject(i).lunit, "Root,Rack Object Module," & i.ToString() & ",lunit", "rackObject(i).length")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).wunit", "out", "unit_assignment", "Rack Width Units", rackObject(i).wunit, "Root,Rack Object Module," & i.ToString() & ",wunit", "rackObject(i).width")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).hunit", "out", "unit_assignment", "Rack Height Units", rackObject(i).hunit, "Root,Rack Object Module," & i.ToString() & ",hunit", "rackObject(i).height")
            ' The start position values follow their units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).xPos", "out", "assignment", "Rack Start X", rackObject(i).xPos, "Root,Rack Object Module," & i.ToString() & ",xPos", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).zPos", "out", "assignment", "Rack Start X", rackObject(i).zPos, "Root,Rack Object Module," & i.ToString() & ",zPos", "")
            ' Length, width and height are each tied to their unit entries above by name.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).length", "out", "assignment", "Rack Length", rackObject(i).length, "Root,Rack Object Module," & i.ToString() & ",length", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).width", "out", "assignment", "Rack Width", rackObject(i).width, "Root,Rack Object Module," & i.ToString() & ",width", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).height", "out", "assignment", "Rack Height", rackObject(i).height, "Root,Rack Object Module," & i.ToString() & ",height", "")
            ' The colour and alignment direction are written as stored.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).color", "out", "assignment", "Rack Color", rackObject(i).color, "Root,Rack Object Module," & i.ToString() & ",color", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).rackAlign", "out", "assignment", "Rack Row Alignment Direction", rackObject(i).rackAlign, "Root,Rack Object Module," & i.ToString() & ",rackAlign", "")
            ' This count bounds the per-rack loop further down.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).num", "out", "assignment", "Number of Racks in Row", rackObject(i).num, "Root,Rack Object Module," & i.ToString() & ",num", "")
            ' The flow type and flow direction are written after the rack count.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).type", "out", "assignment", "Rack Flow Type", rackObject(i).type, "Root,Rack Object Module," & i.ToString() & ",type", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).flowDir", "out", "assignment", "Rack Flow Direction", rackObject(i).flowDir, "Root,Rack Object Module," & i.ToString() & ",flowDir", "")
            ' The individual heat load flag is written as a plain assignment.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).inds", "out", "assignment", "Rack Individual  Heat Load Flag", rackObject(i).inds, "Root,Rack Object Module," & i.ToString() & ",inds", "")
            ' Make and model are written as plain text fields.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).make", "out", "assignment", "Rack Make", rackObject(i).make, "Root,Rack Object Module," & i.ToString() & ",make", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).model", "out", "assignment", "Rack Model", rackObject(i).model, "Root,Rack Object Module," & i.ToString() & ",model", "")
            ' The VED flag, its length and the length unit are written together.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).VED", "out", "assignment", "Rack VED Flag", rackObject(i).VED, "Root,Rack Object Module," & i.ToString() & ",VED", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).VEDLength", "out", "assignment", "Rack VED Length", rackObject(i).VEDLength, "Root,Rack Object Module," & i.ToString() & ",VEDLength", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).VEDLengthunit", "out", "unit_assignment", "Rack VED Length Units", rackObject(i).VEDLengthunit, "Root,Rack Object Module," & i.ToString() & ",VEDLengthunit", "rackObject(i).VEDLength")
            ' hid, wid and lid are each written just before their own unit entry.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).hid", "out", "assignment", "hid", rackObject(i).hid, "Root,Rack Object Module," & i.ToString() & ",hid", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).hidU", "out", "unit_assignment", "hidU", rackObject(i).hidU, "Root,Rack Object Module," & i.ToString() & ",hidU", "rackObject(i).hid")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).wid", "out", "assignment", "wid", rackObject(i).wid, "Root,Rack Object Module," & i.ToString() & ",wid", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).widU", "out", "unit_assignment", "widU", rackObject(i).widU, "Root,Rack Object Module," & i.ToString() & ",widU", "rackObject(i).wid")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).lid", "out", "assignment", "lid", rackObject(i).lid, "Root,Rack Object Module," & i.ToString() & ",lid", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).lidU", "out", "unit_assignment", "lidU", rackObject(i).lidU, "Root,Rack Object Module," & i.ToString() & ",lidU", "rackObject(i).lid")
            ' The thermal condition written here is the value the per-rack loop below tests.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).thermalCond", "out", "assignment", "Rack Thermal Condition", rackObject(i).thermalCond, "Root,Rack Object Module," & i.ToString() & ",thermalCond", "")
            ' rackObject(i).num is the number of racks in the row. Every per-rack array
            ' indexed by j must hold at least that many entries. Flow rate is written for
            ' every rack. thermalCond 0 adds heat load and expected rise, 1 adds a set
            ' temperature rise, and any other value adds neither.
            ConverterUtils.InsertContainer("Rack Data")
            For j = 0 To rackObject(i).num - 1
                ' Each rack in the row opens an array element labelled "Data", matched by the
                ' AtEndOfBlock at its end.
                ConverterUtils.AtStartOfArray(j, rackObject(i).num, "Data")
                ' The flow rate and its unit are written for every rack in the row, before the
                ' thermal fields that depend on thermalCond.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).flowRate(j)", "out", "assignment", "Rack Flow Rate(j)", rackObject(i).flowRate(j), "Root,Rack Object Module," & i.ToString() & ",Rack Flow Rate," & j.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).flowRateUnit(j)", "out", "unit_assignment", "Rack Flow Rate Units(j)", rackObject(i).flowRateUnit(j), "Root,Rack Object Module," & i.ToString() & ",Rack Flow Rate Units," & j.ToString(), "rackObject(i).flowRate(j)")
                ' With thermalCond = 0, each rack gains four entries: the heat load, the expected
                ' rise and their two units.
                If rackObject(i).thermalCond = 0 Then
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).heatload(j)", "out", "assignment", "Rack Heat Load(j)", rackObject(i).heatload(j), "Root,Rack Object Module," & i.ToString() & ",Rack Heat Load," & j.ToString(), "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).heatloadunit(j)", "out", "unit_assignment", "Rack Heat Load Units(j)", rackObject(i).heatloadunit(j), "Root,Rack Object Module," & i.ToString() & ",Rack Heat Load Units," & j.ToString(), "rackObject(i).heatload(j)")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).expectrise(j)", "out", "assignment", "Rack Temp Rise Expected(j)", rackObject(i).expectrise(j), "Root,Rack Object Module," & i.ToString() & ",Rack Temp Rise Expected," & j.ToString(), "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).expectriseunit(j)", "out", "unit_assignment", "Rack Temp Rise Expected Units(j)", rackObject(i).expectriseunit(j), "Root,Rack Object Module," & i.ToString() & ",Rack Temp Rise Expected Units," & j.ToString(), "rackObject(i).expectrise(j)")
                End If
                ' With thermalCond = 1, each rack gains the set temperature rise and its unit.
                If rackObject(i).thermalCond = 1 Then
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).tempRise(j)", "out", "assignment", "Rack Temp Rise Set(j)", rackObject(i).tempRise(j), "Root,Rack Object Module," & i.ToString() & ",Rack Temp Rise Set," & j.ToString(), "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).tempRiseunit(j)", "out", "assignment", "Rack Temp Rise Set Units(j)", rackObject(i).tempRiseunit(j), "Root,Rack Object Module," & i.ToString() & ",Rack Temp Rise Set Units," & j.ToString(), "")
                End If
                ' This closes the array element for this rack.
                ConverterUtils.AtEndOfBlock()
            Next
            ' This closes the "Rack Data" container.
            ConverterUtils.AtEndOfBlock()
            ' The existence and visibility flags close out each rack row.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).flag", "out", "assignment", "Rack Existence Flag", rackObject(i).flag, "Root,Rack Object Module," & i.ToString() & ",flag", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "rackObject(i).visibility", "out", "assignment", "Rack Visibility Flag", rackObject(i).visibility, "Root,Rack Object Module," & i.ToString() & ",visibility", "")
            ' This closes the iteration for this rack row.
            ConverterUtils.AtEndOfBlock()
        Next
        ' This closes the Rack Container.
        ConverterUtils.AtEndOfBlock()
        ' tile_count bounds this loop, so tileobject must hold at least that many entries.
        ConverterUtils.AtStartOfArrayContainer(m_coolSimCommDoc, "Tile Container")
        For i = 0 To tile_count - 1
            ' The iteration call gets the tile row index and tile_count.
            ConverterUtils.AtStartOfIteration(i, tile_count)
            ' The tile row entry passes the tileobject element itself as its value.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i)", "out", "assignment", "Tile Object Module", tileobject(i), "Root,Tile Object Module," & i.ToString(), "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).name", "out", "assignment", "Tile Name", tileobject(i).name, "Root,Tile Object Module," & i.ToString() & ",name", "")
            ' The tile position units come before the positions, tied by name.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).xunit", "out", "unit_assignment", "Tile X Units", tileobject(i).xunit, "Root,Tile Object Module," & i.ToString() & ",xunit", "tileobject(i).xdist")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).zunit", "out", "unit_assignment", "Tile Z Units", tileobject(i).zunit, "Root,Tile Object Module," & i.ToString() & ",zunit", "tileobject(i).zdist")
            ' The start positions follow their units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).xdist", "out", "assignment", "Tile Start X Position", tileobject(i).xdist, "Root,Tile Object Module," & i.ToString() & ",xdist", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).zdist", "out", "assignment", "Tile Start Z Position", tileobject(i).zdist, "Root,Tile Object Module," & i.ToString() & ",zdist", "")
            ' The colour and row alignment are written as stored.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).color", "out", "assignment", "Tile Color", tileobject(i).color, "Root,Tile Object Module," & i.ToString() & ",color", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).align", "out", "assignment", "Tile Row Alignment Direction", tileobject(i).align, "Root,Tile Object Module," & i.ToString() & ",align", "")
            ' The tile count in the row is written just before the loop it bounds.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).num", "out", "assignment", "Number of Tiles in Row", tileobject(i).num, "Root,Tile Object Module," & i.ToString() & ",num", "")
            ' The individual specification flag comes before the per-tile data.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).inds", "out", "assignment", "Tile Individual Specification Flag", tileobject(i).inds, "Root,Tile Object Module," & i.ToString() & ",inds", "")
            ' tileobject(i).num is the number of tiles in the row. perOpenArea,
            ' perOpenAreaUnit, tileMake and tileModel must each hold at least num entries.
            ConverterUtils.InsertContainer("Parameters")
            For j = 0 To tileobject(i).num - 1
                ' Each tile opens an array element labelled "Data".
                ConverterUtils.AtStartOfArray(j, tileobject(i).num, "Data")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).perOpenArea(jj)", "out", "assignment", "Tile Percent Open Area(j)", tileobject(i).perOpenArea(j), "Root,Tile Object Module," & i.ToString() & ",Tile Percent Open Area," & j.ToString(), "")
                ' The open-area unit is written as a plain assignment for each tile.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).perOpenAreaUnit(j)", "out", "assignment", "Tile Percent Open Area Units(j)", tileobject(i).perOpenAreaUnit(j), "Root,Tile Object Module," & i.ToString() & ",Tile Percent Open Area Units," & j.ToString(), "")
                ' Make and model are written for each tile in the row.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).tileMake(jj)", "out", "assignment", "Tile Make", tileobject(i).tileMake(j), "Root,Tile Object Module," & i.ToString() & ",Tile Make," & j.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).tileModel(jj)", "out", "assignment", "Tile Model", tileobject(i).tileModel(j), "Root,Tile Object Module," & i.ToString() & ",Tile Model," & j.ToString(), "")
                ' This closes the array element for this tile.
                ConverterUtils.AtEndOfBlock()
            Next
            ' This closes the "Parameters" container inserted before the loop.
            ConverterUtils.AtEndOfBlock()
            ' The existence and visibility flags end each tile row.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).flag", "out", "assignment", "Tile Existence Flag", tileobject(i).flag, "Root,Tile Object Module," & i.ToString() & ",flag", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).visibility", "out", "assignment", "Tile Visibility Flag", tileobject(i).visibility, "Root,Tile Object Module," & i.ToString() & ",visibility", "")
            ' This closes the iteration for this tile row.
            ConverterUtils.AtEndOfBlock()
        Next
        ' This closes the Tile Container.
        ConverterUtils.AtEndOfBlock()
        ' t is the vertex index in the polygon loop. It is reused by the failure-analysis loops
        ' near the end.
        Dim t As Integer
        ' The rectangular, cylindrical and polygon shapes are all written for every block,
        ' whatever blockObject(i).type holds. Each block must therefore carry cub, cyl and
        ' poly values, including poly.reg and poly.irreg, even when only one shape is in use.
        ConverterUtils.AtStartOfArrayContainer(m_coolSimCommDoc, "Block Container")
        ' block_count bounds this loop, so blockObject must hold at least block_count entries.
        For i = 0 To block_count - 1
            ConverterUtils.AtStartOfIteration(i, block_count)
            ' The block entry passes the object itself, and each field path carries the block
            ' index.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i)", "out", "assignment", "Block Object Module(i)", blockObject(i), "Root,Block Object Module," & i.ToString(), "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).name", "out", "assignment", "Block Name", blockObject(i).name, "Root,Block Object Module," & i.ToString() & ",name", "")
            ' Both loc and new_loc are written, one after the other.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).loc", "out", "assignment", "Block Location", blockObject(i).loc, "Root,Block Object Module," & i.ToString() & ",loc", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).new_loc", "out", "assignment", "new_loc", blockObject(i).new_loc, "Root,Block Object Module," & i.ToString() & ",new_loc", "")
            ' The block type is saved as data only. It does not change which shape modules follow.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).type", "out", "assignment", "Block Type", blockObject(i).type, "Root,Block Object Module," & i.ToString() & ",type", "")
            ' This bracket encloses the rectangular shape entries.
            ConverterUtils.AtStartOfObject()
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub", "out", "object", "Rectangular Block Module", blockObject(i).cub, "Root,Block Object Module," & i.ToString() & ",cub", "")
            ' The six rectangular units come first, each naming its value.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.lUnit", "out", "unit_assignment", "Rect Block Length Units", blockObject(i).cub.lUnit, "Root,Block Object Module," & i.ToString() & ",cub,lUnit", "blockObject(i).cub.length")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.wUnit", "out", "unit_assignment", "Rect Block Width Units", blockObject(i).cub.wUnit, "Root,Block Object Module," & i.ToString() & ",cub,wUnit", "blockObject(i).cub.width")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.hUnit", "out", "unit_assignment", "Rect Block Height Units", blockObject(i).cub.hUnit, "Root,Block Object Module," & i.ToString() & ",cub,hUnit", "blockObject(i).cub.height")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.xUnit", "out", "unit_assignment", "Rect Block Start X Units", blockObject(i).cub.xUnit, "Root,Block Object Module," & i.ToString() & ",cub,xUnit", "blockObject(i).cub.Xdist")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.yunit", "out", "unit_assignment", "Rect Block Start Y Units", blockObject(i).cub.yunit, "Root,Block Object Module," & i.ToString() & ",cub,yunit", "blockObject(i).cub.Ydist")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.zUnit", "out", "unit_assignment", "Rect Block Start Z Units", blockObject(i).cub.zUnit, "Root,Block Object Module," & i.ToString() & ",cub,zUnit", "blockObject(i).cub.Zdist")
            ' The dimensions and start positions follow their units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.length", "out", "assignment", "Rect Block Length", blockObject(i).cub.length, "Root,Block Object Module," & i.ToString() & ",cub,length", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.width", "out", "assignment", "Rect Block Width", blockObject(i).cub.width, "Root,Block Object Module," & i.ToString() & ",cub,width", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.height", "out", "assignment", "Rect Block Height", blockObject(i).cub.height, "Root,Block Object Module," & i.ToString() & ",cub,height", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.Xdist", "out", "assignment", "Rect Block Start X", blockObject(i).cub.Xdist, "Root,Block Object Module," & i.ToString() & ",cub,Xdist", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.Ydist", "out", "assignment", "Rect Block Start Y", blockObject(i).cub.Ydist, "Root,Block Object Module," & i.ToString() & ",cub,Ydist", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cub.Zdist", "out", "assignment", "Rect Block Start Z", blockObject(i).cub.Zdist, "Root,Block Object Module," & i.ToString() & ",cub,Zdist", "")
            ' This closes the rectangular bracket.
            ConverterUtils.AtEndOfBlock()
            ' This bracket encloses the cylindrical shape entries.
            ConverterUtils.AtStartOfObject()
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl", "out", "object", "Cylindrical Block Module", blockObject(i).cyl, "Root,Block Object Module," & i.ToString() & ",cyl", "")
            ' The vertical flag and normal plane are written before the cylinder units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.vert", "out", "assignment", "Cylinder Vertical Flag", blockObject(i).cyl.vert, "Root,Block Object Module," & i.ToString() & ",cyl,vert", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.plane", "out", "assignment", "Cylinder Normal Plane", blockObject(i).cyl.plane, "Root,Block Object Module," & i.ToString() & ",cyl,plane", "")
            ' The cylinder units name the radius, height and centre values that follow.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.rUnit", "out", "unit_assignment", "Cylinder Radius Units", blockObject(i).cyl.rUnit, "Root,Block Object Module," & i.ToString() & ",cyl,rUnit", "blockObject(i).cyl.Rad")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.hUnit", "out", "unit_assignment", "Cylinder Height Units", blockObject(i).cyl.hUnit, "Root,Block Object Module," & i.ToString() & ",cyl,hUnit", "blockObject(i).cyl.height")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.xUnit", "out", "unit_assignment", "Cylinder X Start Units", blockObject(i).cyl.xUnit, "Root,Block Object Module," & i.ToString() & ",cyl,xUnit", "blockObject(i).cyl.Xcent")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.yUnit", "out", "unit_assignment", "Cylinder Y Start Units", blockObject(i).cyl.yUnit, "Root,Block Object Module," & i.ToString() & ",cyl,yUnit", "blockObject(i).cyl.Ycent")
            ' Visual Basic names are not case-sensitive, so zunit here and zUnit in the name
            ' string refer to the same member.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.zUnit", "out", "unit_assignment", "Cylinder Z Start Units", blockObject(i).cyl.zunit, "Root,Block Object Module," & i.ToString() & ",cyl,zUnit", "blockObject(i).cyl.Zcent")
            ' The radius and height are written after the units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.Rad", "out", "assignment", "Cylinder Radius", blockObject(i).cyl.Rad, "Root,Block Object Module," & i.ToString() & ",cyl,Rad", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.height", "out", "assignment", "Cylinder Height", blockObject(i).cyl.height, "Root,Block Object Module," & i.ToString() & ",cyl,height", "")
            ' The centre coordinates close out the cylinder module.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.Xcent", "out", "assignment", "Cylinder X Center Position", blockObject(i).cyl.Xcent, "Root,Block Object Module," & i.ToString() & ",cyl,Xcent", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.Ycent", "out", "assignment", "Cylinder Y Center Position", blockObject(i).cyl.Ycent, "Root,Block Object Module," & i.ToString() & ",cyl,Ycent", "")
            ' zcent and Zcent are the same member, because Visual Basic ignores case in
            ' identifiers.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).cyl.Zcent", "out", "assignment", "Cylinder Z Center Position", blockObject(i).cyl.zcent, "Root,Block Object Module," & i.ToString() & ",cyl,Zcent", "")
            ' This closes the cylinder bracket.
            ConverterUtils.AtEndOfBlock()
            ' The polygon bracket holds two nested brackets, one for the regular polygon and one
            ' for the irregular polygon, with poly.type between them.
            ConverterUtils.AtStartOfObject()
            ' The polygon entry is an "object" whose children are the reg and irreg modules.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly", "out", "object", "Polygon Block Module", blockObject(i).poly, "Root,Block Object Module," & i.ToString() & ",poly", "")
            ' This nested bracket encloses the regular polygon fields only.
            ConverterUtils.AtStartOfObject()
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg", "out", "object", "Regular Polygon Module", blockObject(i).poly.reg, "Root,Block Object Module," & i.ToString() & ",poly,reg", "")
            ' The regular polygon units come first, each naming its value by path-free text.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.hUnit", "out", "unit_assignment", "Reg Polygon Height Units", blockObject(i).poly.reg.hUnit, "Root,Block Object Module," & i.ToString() & ",poly,reg,hUnit", "blockObject(i).poly.reg.height")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.lUnit", "out", "unit_assignment", "Reg Polygon Length Units", blockObject(i).poly.reg.lUnit, "Root,Block Object Module," & i.ToString() & ",poly,reg,lUnit", "blockObject(i).poly.reg.length")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.sXUnit", "out", "unit_assignment", "Reg Polygon Start X Units", blockObject(i).poly.reg.sXUnit, "Root,Block Object Module," & i.ToString() & ",poly,reg,sXUnit", "blockObject(i).poly.reg.startX")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.sYUnit", "out", "unit_assignment", "Reg Polygon Start Y Units", blockObject(i).poly.reg.sYUnit, "Root,Block Object Module," & i.ToString() & ",poly,reg,sYUnit", "blockObject(i).poly.reg.StartY")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.sZUnit", "out", "unit_assignment", "Reg PolygonStart Z Units", blockObject(i).poly.reg.sZUnit, "Root,Block Object Module," & i.ToString() & ",poly,reg,sZUnit", "blockObject(i).poly.reg.startz")
            ' The height, edge length and start coordinates follow their units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.height", "out", "assignment", "Reg Polygon Height", blockObject(i).poly.reg.height, "Root,Block Object Module," & i.ToString() & ",poly,reg,height", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.length", "out", "assignment", "Reg Polygon Edge Length", blockObject(i).poly.reg.length, "Root,Block Object Module," & i.ToString() & ",poly,reg,length", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.startX", "out", "assignment", "Reg Polygon Start X", blockObject(i).poly.reg.startX, "Root,Block Object Module," & i.ToString() & ",poly,reg,startX", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.StartY", "out", "assignment", "Reg Polygon Start Y", blockObject(i).poly.reg.StartY, "Root,Block Object Module," & i.ToString() & ",poly,reg,StartY", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.startz", "out", "assignment", "Reg Polygon Start Z", blockObject(i).poly.reg.startz, "Root,Block Object Module," & i.ToString() & ",poly,reg,startz", "")
            ' The regular vertex count is written as data only. No loop here reads it.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.reg.num", "out", "assignment", "Reg Polygon Number of Vertices", blockObject(i).poly.reg.num, "Root,Block Object Module," & i.ToString() & ",poly,reg,num", "")
            ' This closes the regular polygon bracket, leaving the polygon bracket open.
            ConverterUtils.AtEndOfBlock()
            ' The polygon type sits between the regular and irregular modules, inside the polygon
            ' bracket.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.type", "out", "assignment", "Polygon type", blockObject(i).poly.type, "Root,Block Object Module," & i.ToString() & ",poly,type", "")
            ' This nested bracket encloses the irregular polygon header and its vertices.
            ConverterUtils.AtStartOfObject()
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg", "out", "object", "Irregular Polygon Block Module", blockObject(i).poly.irreg, "Root,Block Object Module," & i.ToString() & ",poly,irreg", "")
            ' The irregular vertex count is written before the loop it bounds.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg.num", "out", "assignment", "Irreg Polygon Number of Vertices", blockObject(i).poly.irreg.num, "Root,Block Object Module," & i.ToString() & ",poly,irreg,num", "")
            ' The height is followed by its unit entry.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg.height", "out", "assignment", "Irreg Polygon Height", blockObject(i).poly.irreg.height, "Root,Block Object Module," & i.ToString() & ",poly,irreg,height", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg.hunit", "out", "unit_assignment", "Irreg Polygon Height Units", blockObject(i).poly.irreg.hunit, "Root,Block Object Module," & i.ToString() & ",poly,irreg,hunit", "blockObject(i).poly.irreg.height")
            ' irreg.num bounds the vertex loop, so vert must hold at least num entries. Each
            ' vertex writes x, y and z, followed by their three units.
            For t = 0 To blockObject(i).poly.irreg.num - 1
                ' Unlike the other arrays, the vertices are not wrapped in AtStartOfArray and
                ' AtEndOfBlock calls. Each vertex starts with a "list" entry.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg.vert(t)", "out", "list", "Irreg Polygon Vertices(t)", blockObject(i).poly.irreg.vert(t), "Root,Block Object Module," & i.ToString() & ",poly,irreg,Irreg Polygon Vertices," & t.ToString(), "")
                ' Vertex paths end with the vertex index and the coordinate name. For t = 1 on
                ' block 0, that gives "Root,Block Object Module,0,poly,irreg,Irreg Polygon
                ' Vertices,1,x".
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg.vert(t).x", "out", "assignment", "Irreg Polygon Vertex X Value", blockObject(i).poly.irreg.vert(t).x, "Root,Block Object Module," & i.ToString() & ",poly,irreg,Irreg Polygon Vertices," & t.ToString() & ",x", "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg.vert(t).y", "out", "assignment", "Irreg Polygon Vertex Y Value", blockObject(i).poly.irreg.vert(t).y, "Root,Block Object Module," & i.ToString() & ",poly,irreg,Irreg Polygon Vertices," & t.ToString() & ",y", "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg.vert(t).z", "out", "assignment", "Irreg Polygon Vertex Z Value", blockObject(i).poly.irreg.vert(t).z, "Root,Block Object Module," & i.ToString() & ",poly,irreg,Irreg Polygon Vertices," & t.ToString() & ",z", "")
                ' Each vertex unit names its coordinate by the "(t)" placeholder text, while the
                ' path holds the real index.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg.vert(t).xunit", "out", "unit_assignment", "Irr Poly Vertex X Units", blockObject(i).poly.irreg.vert(t).xunit, "Root,Block Object Module," & i.ToString() & ",poly,irreg,Irreg Polygon Vertices," & t.ToString() & ",xunit", "blockObject(i).poly.irreg.vert(t).x")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg.vert(t).yunit", "out", "unit_assignment", "Irr Poly Vertex Y Units", blockObject(i).poly.irreg.vert(t).yunit, "Root,Block Object Module," & i.ToString() & ",poly,irreg,Irreg Polygon Vertices," & t.ToString() & ",yunit", "blockObject(i).poly.irreg.vert(t).y")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).poly.irreg.vert(t).zunit", "out", "unit_assignment", "Irr Poly Vertex Z Units", blockObject(i).poly.irreg.vert(t).zunit, "Root,Block Object Module," & i.ToString() & ",poly,irreg,Irreg Polygon Vertices," & t.ToString() & ",zunit", "blockObject(i).poly.irreg.vert(t).z")
            Next
            ' This closes the irregular polygon bracket.
            ConverterUtils.AtEndOfBlock()
            ' This closes the polygon bracket. The heat and flow values after it belong to the
            ' block.
            ConverterUtils.AtEndOfBlock()
            ' The heat load is written before its unit entry.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).heat", "out", "assignment", "Block (PDU) Heat Load", blockObject(i).heat, "Root,Block Object Module," & i.ToString() & ",heat", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).heatUnit", "out", "unit_assignment", "Block (PDU) Heat Load Units", blockObject(i).heatUnit, "Root,Block Object Module," & i.ToString() & ",heatUnit", "blockObject(i).heat")
            ' The flow rate is written before its unit entry.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).flow", "out", "assignment", "Block (PDU) Flowrate", blockObject(i).flow, "Root,Block Object Module," & i.ToString() & ",flow", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).flowUnit", "out", "unit_assignment", "Block (PDU) Flowrate Units", blockObject(i).flowUnit, "Root,Block Object Module," & i.ToString() & ",flowUnit", "blockObject(i).flow")
            ' The display flags and the existence flag close out each block.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).color", "out", "assignment", "Block Color", blockObject(i).color, "Root,Block Object Module," & i.ToString() & ",color", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).visible", "out", "assignment", "Block Visibility Flag", blockObject(i).visible, "Root,Block Object Module," & i.ToString() & ",visible", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).fill", "out", "assignment", "Block Fill Flag", blockObject(i).fill, "Root,Block Object Module," & i.ToString() & ",fill", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "blockObject(i).flag", "out", "assignment", "Block Existence Flag", blockObject(i).flag, "Root,Block Object Module," & i.ToString() & ",flag", "")
            ' This closes the iteration for this block.
            ConverterUtils.AtEndOfBlock()
        Next
        ' This closes the Block Container.
        ConverterUtils.AtEndOfBlock()
        ' Baffles get their own array container, like the other object kinds.
        ConverterUtils.AtStartOfArrayContainer(m_coolSimCommDoc, "Baffle Container")
        ' This loop is bounded by the list's own Count, unlike the other object loops, which
        ' use a stored count. The baffle_count written near the top is a separate value, and
        ' nothing in this method ties the two together.
        For i = 0 To arlBaffleObject.Count - 1
            ' Count is read again for each iteration call. Nothing in the loop changes the list,
            ' so the total stays the same.
            ConverterUtils.AtStartOfIteration(i, arlBaffleObject.Count)
            ' Every baffle uses the same name prefix, tempBaffleObject, in its name strings. Only
            ' the path carries the index i that separates one baffle from the next.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject", "out", "assignment", "Baffle Object Module", arlBaffleObject(i), "Root,Baffle Object Module," & i.ToString(), "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.name", "out", "assignment", "Baffle Name", arlBaffleObject(i).name, "Root,Baffle Object Module," & i.ToString() & ",name", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.loc", "out", "assignment", "Baffle Location", arlBaffleObject(i).loc, "Root,Baffle Object Module," & i.ToString() & ",loc", "")
            ' The plane is written before the six start and end units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.plane", "out", "assignment", "Baffle Plane", arlBaffleObject(i).plane, "Root,Baffle Object Module," & i.ToString() & ",plane", "")
            ' The start and end units for x, y and z come first, each naming its value through the
            ' tempBaffleObject prefix.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.SxUnit", "out", "unit_assignment", "Baffle Start X Units", arlBaffleObject(i).SxUnit, "Root,Baffle Object Module," & i.ToString() & ",SxUnit", "tempBaffleObject.Sx")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.ExUnit", "out", "unit_assignment", "Baffle End X Units", arlBaffleObject(i).ExUnit, "Root,Baffle Object Module," & i.ToString() & ",ExUnit", "tempBaffleObject.Ex")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.SyUnit", "out", "unit_assignment", "Baffle Start Y Units", arlBaffleObject(i).SyUnit, "Root,Baffle Object Module," & i.ToString() & ",SyUnit", "tempBaffleObject.Sy")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.EyUnit", "out", "unit_assignment", "Baffle End Y Units", arlBaffleObject(i).EyUnit, "Root,Baffle Object Module," & i.ToString() & ",EyUnit", "tempBaffleObject.Ey")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.SzUnit", "out", "unit_assignment", "Baffle Start Z Units", arlBaffleObject(i).SzUnit, "Root,Baffle Object Module," & i.ToString() & ",SzUnit", "tempBaffleObject.Sz")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.EzUnit", "out", "unit_assignment", "Baffle End Z Units", arlBaffleObject(i).EzUnit, "Root,Baffle Object Module," & i.ToString() & ",EzUnit", "tempBaffleObject.Ez")
            ' The start and end coordinates follow their units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.Sx", "out", "assignment", "Baffle Start X", arlBaffleObject(i).Sx, "Root,Baffle Object Module," & i.ToString() & ",Sx", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.Ex", "out", "assignment", "Baffle End X", arlBaffleObject(i).Ex, "Root,Baffle Object Module," & i.ToString() & ",Ex", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.Sy", "out", "assignment", "Baffle Start Y", arlBaffleObject(i).Sy, "Root,Baffle Object Module," & i.ToString() & ",Sy", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.Ey", "out", "assignment", "Baffle End Y", arlBaffleObject(i).Ey, "Root,Baffle Object Module," & i.ToString() & ",Ey", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.Sz", "out", "assignment", "Baffle Start Z", arlBaffleObject(i).Sz, "Root,Baffle Object Module," & i.ToString() & ",Sz", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.Ez", "out", "assignment", "Baffle End Z", arlBaffleObject(i).Ez, "Root,Baffle Object Module," & i.ToString() & ",Ez", "")
            ' The flow permission flag and percent open area are written next, then the open-area
            ' unit.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.allowFlow", "out", "assignment", "Baffle Allow Flow Flag", arlBaffleObject(i).allowFlow, "Root,Baffle Object Module," & i.ToString() & ",allowFlow", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.percentOpenArea", "out", "assignment", "Baffle Percent Open Area", arlBaffleObject(i).percentOpenArea, "Root,Baffle Object Module," & i.ToString() & ",percentOpenArea", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.POAUnit", "out", "unit_assignment", "Baffle Percent Open Area Units", arlBaffleObject(i).POAUnit, "Root,Baffle Object Module," & i.ToString() & ",POAUnit", "")
            ' The fill, colour, visibility and existence flags end each baffle.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.Fill", "out", "assignment", "Baffle Fill", arlBaffleObject(i).Fill, "Root,Baffle Object Module," & i.ToString() & ",Fill", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.color", "out", "assignment", "Baffle Color", arlBaffleObject(i).color, "Root,Baffle Object Module," & i.ToString() & ",color", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.Visible", "out", "assignment", "Baffle Visibility Flag", arlBaffleObject(i).Visible, "Root,Baffle Object Module," & i.ToString() & ",Visible", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tempBaffleObject.flag", "out", "assignment", "Baffle Existence Flag", arlBaffleObject(i).flag, "Root,Baffle Object Module," & i.ToString() & ",flag", "")
            ' This closes the iteration for this baffle.
            ConverterUtils.AtEndOfBlock()
        Next
        ' This closes the Baffle Container.
        ConverterUtils.AtEndOfBlock()
        ' cable_count bounds this loop, so cableObject must hold at least cable_count entries.
        ConverterUtils.AtStartOfArrayContainer(m_coolSimCommDoc, "Cable Container")
        For i = 0 To cable_count - 1
            ' The iteration call gets the index and cable_count.
            ConverterUtils.AtStartOfIteration(i, cable_count)
            ' The cutout entry passes the object itself.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i)", "out", "assignment", "Cable Cutout Object Module(i)", cableObject(i), "Root,Cable Cutout Object Module," & i.ToString(), "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).name", "out", "assignment", "Cable Cutout Name", cableObject(i).name, "Root,Cable Cutout Object Module," & i.ToString() & ",name", "")
            ' The four cutout units come before the position and size values.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).xunit", "out", "unit_assignment", "Cable Cutout X Start Units", cableObject(i).xunit, "Root,Cable Cutout Object Module," & i.ToString() & ",xunit", "cableObject(i).x")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).zunit", "out", "unit_assignment", "Cable Cutout Z Start Units", cableObject(i).zunit, "Root,Cable Cutout Object Module," & i.ToString() & ",zunit", "cableObject(i).z")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).lenunit", "out", "unit_assignment", "Cable Cutout Length Units", cableObject(i).lenunit, "Root,Cable Cutout Object Module," & i.ToString() & ",lenunit", "cableObject(i).len")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).widunit", "out", "unit_assignment", "Cable Cutout Width Units", cableObject(i).widunit, "Root,Cable Cutout Object Module," & i.ToString() & ",widunit", "cableObject(i).wid")
            ' The start positions and size follow their units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).x", "out", "assignment", "Cable Cutout Start X", cableObject(i).x, "Root,Cable Cutout Object Module," & i.ToString() & ",x", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).z", "out", "assignment", "Cable Cutout Start Z", cableObject(i).z, "Root,Cable Cutout Object Module," & i.ToString() & ",z", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).len", "out", "assignment", "Cable Cutout Length", cableObject(i).len, "Root,Cable Cutout Object Module," & i.ToString() & ",len", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).wid", "out", "assignment", "Cable Cutout Width", cableObject(i).wid, "Root,Cable Cutout Object Module," & i.ToString() & ",wid", "")
            ' The percent open area is written before its unit.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).open", "out", "assignment", "Cable Cutout Percent Open Area", cableObject(i).open, "Root,Cable Cutout Object Module," & i.ToString() & ",open", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).openunit", "out", "unit_assignment", "Cable Cutout Percent Open Area Units", cableObject(i).openunit, "Root,Cable Cutout Object Module," & i.ToString() & ",openunit", "cableObject(i).open")
            ' The colour, existence and visibility flags end each cutout.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).clr", "out", "assignment", "Cable Cutout Color", cableObject(i).clr, "Root,Cable Cutout Object Module," & i.ToString() & ",clr", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).flag", "out", "assignment", "Cable Cutout Existence Flag", cableObject(i).flag, "Root,Cable Cutout Object Module," & i.ToString() & ",flag", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "cableObject(i).visibility", "out", "assignment", "Cable Cutout Visibility Flag", cableObject(i).visibility, "Root,Cable Cutout Object Module," & i.ToString() & ",visibility", "")
            ' This closes the iteration for this cutout.
            ConverterUtils.AtEndOfBlock()
        Next
        ' This closes the Cable Container.
        ConverterUtils.AtEndOfBlock()
        ' If the raised-floor check near the top reset gril_count, this loop writes no
        ' grilles.
        ConverterUtils.AtStartOfArrayContainer(m_coolSimCommDoc, "Grill Container")
        ' gril_count bounds this loop, so grilobject must hold at least gril_count entries.
        For i = 0 To gril_count - 1
            ' The iteration call gets the index and gril_count, after any reset done earlier in
            ' this method.
            ConverterUtils.AtStartOfIteration(i, gril_count)
            ' The grille entry passes the object itself.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i)", "out", "assignment", "Ceiling Grill Object Module(i)", grilobject(i), "Root,Ceiling Grill Object Module," & i.ToString(), "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).name", "out", "assignment", "Grill Name", grilobject(i).name, "Root,Ceiling Grill Object Module," & i.ToString() & ",name", "")
            ' The four grille units come before the positions and size.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).xunit", "out", "unit_assignment", "Grill X Start Units", grilobject(i).xunit, "Root,Ceiling Grill Object Module," & i.ToString() & ",xunit", "grilobject(i).xdist")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).zunit", "out", "unit_assignment", "Grill Z Start Units", grilobject(i).zunit, "Root,Ceiling Grill Object Module," & i.ToString() & ",zunit", "grilobject(i).zdist")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).lunit", "out", "unit_assignment", "Grill Length Units", grilobject(i).lunit, "Root,Ceiling Grill Object Module," & i.ToString() & ",lunit", "grilobject(i).len")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).wunit", "out", "unit_assignment", "Grill Width Units", grilobject(i).wunit, "Root,Ceiling Grill Object Module," & i.ToString() & ",wunit", "grilobject(i).wid")
            ' The start positions follow their units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).xdist", "out", "assignment", "Grill X Start Position", grilobject(i).xdist, "Root,Ceiling Grill Object Module," & i.ToString() & ",xdist", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).zdist", "out", "assignment", "Grill Z Start Position", grilobject(i).zdist, "Root,Ceiling Grill Object Module," & i.ToString() & ",zdist", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).len", "out", "assignment", "Grill Length", grilobject(i).len, "Root,Ceiling Grill Object Module," & i.ToString() & ",len", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).wid", "out", "assignment", "Grill Width", grilobject(i).wid, "Root,Ceiling Grill Object Module," & i.ToString() & ",wid", "")
            ' The percent open area is written with no unit entry.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).perOpenArea", "out", "assignment", "Grill Percent Open Area", grilobject(i).perOpenArea, "Root,Ceiling Grill Object Module," & i.ToString() & ",perOpenArea", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).color", "out", "assignment", "Grill Color", grilobject(i).color, "Root,Ceiling Grill Object Module," & i.ToString() & ",color", "")
            ' Two existence flags, flag and flag2, are both written for each grille.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).flag", "out", "assignment", "Grill Existence Flag", grilobject(i).flag, "Root,Ceiling Grill Object Module," & i.ToString() & ",flag", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "grilobject(i).flag2", "out", "assignment", "Grill Existence Flag (2)", grilobject(i).flag2, "Root,Ceiling Grill Object Module," & i.ToString() & ",flag2", "")
            ' This closes the iteration for this grille.
            ConverterUtils.AtEndOfBlock()
        Next
        ' This closes the Grill Container.
        ConverterUtils.AtEndOfBlock()
        ' SupCool_count bounds this loop, so SupCoolobject must hold at least that many
        ' entries. The supcoolOn flag written at the top does not affect it.
        ConverterUtils.AtStartOfArrayContainer(m_coolSimCommDoc, "Supplemental Cooling Container")
        For i = 0 To SupCool_count - 1
            ' The iteration call gets the index and SupCool_count.
            ConverterUtils.AtStartOfIteration(i, SupCool_count)
            ' The row entry uses the kind "list" and the path prefix Root,SupCoolobject. The
            ' fields below use Root,Supplemental Cooling Object Module.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i)", "out", "list", "SupCoolobject(i)", SupCoolobject(i), "Root,SupCoolobject," & i.ToString(), "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).name", "out", "assignment", "SupCool Name", SupCoolobject(i).name, "Root,Supplemental Cooling Object Module," & i.ToString() & ",name", "")
            ' The number of units in the row is written here and bounds the per-unit loop below.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).num", "out", "assignment", "Number of SupCool Units in Row", SupCoolobject(i).num, "Root,Supplemental Cooling Object Module," & i.ToString() & ",num", "")
            ' The make value written here also picks the position block below.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).make", "out", "assignment", "SupCool Make", SupCoolobject(i).make, "Root,Supplemental Cooling Object Module," & i.ToString() & ",make", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).model", "out", "assignment", "SupCool Model", SupCoolobject(i).model, "Root,Supplemental Cooling Object Module," & i.ToString() & ",model", "")
            ' The alignment direction is written before the position block.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).align", "out", "assignment", "SupCool Alignment Direction", SupCoolobject(i).align, "Root,Supplemental Cooling Object Module," & i.ToString() & ",align", "")
            ' The make value selects which position block is written. 0 writes XDV, 1 writes
            ' XDO, and every other value, including negative ones, writes the diffuser block
            ' Diff. Only one of the three is ever written for a given row.
            If SupCoolobject(i).make = SupCoolList.XDV Then
                ' Each of the three branches opens and closes its own bracket, so each row gets
                ' one position bracket.
                ConverterUtils.AtStartOfObject()
                ' The XDV module is written as an "object" entry.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDV", "out", "object", "XDV Module", SupCoolobject(i).XDV, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDV", "")
                ' XDV start coordinates come first, then their three units.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDV.sx", "out", "assignment", "XDV Start X", SupCoolobject(i).XDV.sx, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDV,sx", "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDV.sy", "out", "assignment", "XDV Start Y", SupCoolobject(i).XDV.sy, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDV,sy", "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDV.sz", "out", "assignment", "XDV Start Z", SupCoolobject(i).XDV.sz, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDV,sz", "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDV.sxunit", "out", "unit_assignment", "XDV Start X Units", SupCoolobject(i).XDV.sxunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDV,sxunit", "SupCoolobject(i).XDV.sx")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDV.syunit", "out", "unit_assignment", "XDV Start Y Units", SupCoolobject(i).XDV.syunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDV,syunit", "SupCoolobject(i).XDV.sy")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDV.szunit", "out", "unit_assignment", "XDV Start Z Units", SupCoolobject(i).XDV.szunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDV,szunit", "SupCoolobject(i).XDV.sz")
                ' The stacked flag is written only in the XDV block.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDV.stacked", "out", "assignment", "XDV Stacked Flag", SupCoolobject(i).XDV.stacked, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDV,stacked", "")
                ConverterUtils.AtEndOfBlock()
            Else
                ' This is reached only when make is not XDV.
                If SupCoolobject(i).make = SupCoolList.XDO Then
                    ConverterUtils.AtStartOfObject()
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDO", "out", "object", "XDO Module", SupCoolobject(i).XDO, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDO", "")
                    ' XDO writes its coordinates in the order x, z, y. Its units follow in the
                    ' same order.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDO.sx", "out", "assignment", "XDO Start X", SupCoolobject(i).XDO.sx, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDO,sx", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDO.sz", "out", "assignment", "XDO Start Z", SupCoolobject(i).XDO.sz, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDO,sz", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDO.sy", "out", "assignment", "XDO Start Y", SupCoolobject(i).XDO.sy, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDO,sy", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDO.sxunit", "out", "unit_assignment", "XDO Start X Units", SupCoolobject(i).XDO.sxunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDO,sxunit", "SupCoolobject(i).XDO.sx")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDO.szunit", "out", "unit_assignment", "XDO Start Z Units", SupCoolobject(i).XDO.szunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDO,szunit", "SupCoolobject(i).XDO.sz")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDO.syunit", "out", "unit_assignment", "XDO Start Y Units", SupCoolobject(i).XDO.syunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDO,syunit", "SupCoolobject(i).XDO.sy")
                    ' The frequency field is written only in the XDO block.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).XDO.freq", "out", "assignment", "XDO Frequency", SupCoolobject(i).XDO.freq, "Root,Supplemental Cooling Object Module," & i.ToString() & ",XDO,freq", "")
                    ConverterUtils.AtEndOfBlock()
                Else
                    ' This branch runs for any make that is neither XDV nor XDO.
                    ConverterUtils.AtStartOfObject()
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff", "out", "object", "SupCool Diffuser Module", SupCoolobject(i).Diff, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff", "")
                    ' The diffuser start coordinates are written in the order x, z, y, followed by
                    ' their units.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.sx", "out", "assignment", "SupCool Diffuser Start X", SupCoolobject(i).Diff.sx, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,sx", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.sz", "out", "assignment", "SupCool Diffuser Start Z", SupCoolobject(i).Diff.sz, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,sz", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.sy", "out", "assignment", "SupCoolDiffuser Start Y", SupCoolobject(i).Diff.sy, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,sy", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.sxunit", "out", "unit_assignment", "SupCool Diffuser Start X Units", SupCoolobject(i).Diff.sxunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,sxunit", "SupCoolobject(i).Diff.sx")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.szunit", "out", "unit_assignment", "SupCool Diffuser Start Z Units", SupCoolobject(i).Diff.szunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,szunit", "SupCoolobject(i).Diff.sz")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.syunit", "out", "unit_assignment", "SupCool Diffuser Start Y Units", SupCoolobject(i).Diff.syunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,syunit", "SupCoolobject(i).Diff.sy")
                    ' Only the diffuser block carries a length, width and height.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.len", "out", "assignment", "SupCool Diffuser Length", SupCoolobject(i).Diff.len, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,len", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.wid", "out", "assignment", "SupCool Diffuser Width", SupCoolobject(i).Diff.wid, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,wid", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.hgh", "out", "assignment", "SupCool Diffuser Height", SupCoolobject(i).Diff.hgh, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,hgh", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.lenunit", "out", "unit_assignment", "SupCool Diffuser Length Units", SupCoolobject(i).Diff.lenunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,lenunit", "SupCoolobject(i).Diff.len")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.widunit", "out", "unit_assignment", "SupCool Diffuser Width Units", SupCoolobject(i).Diff.widunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,widunit", "SupCoolobject(i).Diff.wid")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).Diff.hghunit", "out", "unit_assignment", "SupCool Diffuser Height Units", SupCoolobject(i).Diff.hghunit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",Diff,hghunit", "SupCoolobject(i).Diff.hgh")
                    ' This closes the diffuser bracket.
                    ConverterUtils.AtEndOfBlock()
                End If
            End If
            ' The colour is written after the position block for every row.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).color", "out", "assignment", "SupCool Color", SupCoolobject(i).color, "Root,Supplemental Cooling Object Module," & i.ToString() & ",color", "")
            ' The flow direction is written as stored.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).flowdir", "out", "assignment", "SupCool Flow Direction", SupCoolobject(i).flowdir, "Root,Supplemental Cooling Object Module," & i.ToString() & ",flowdir", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).inds", "out", "assignment", "SupCool Individual Specification Flag", SupCoolobject(i).inds, "Root,Supplemental Cooling Object Module," & i.ToString() & ",inds", "")
            ' The cooling specification written here is the value tested for each unit in the loop
            ' below.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).coolSpec", "out", "assignment", "SupCool Cooling Specification Method", SupCoolobject(i).coolSpec, "Root,Supplemental Cooling Object Module," & i.ToString() & ",coolSpec", "")
            ' SupCoolobject(i).num is the number of units in the row. status, fanstatus,
            ' coilstatus, flowRate, flowRateUnit, fan and freq are written for every unit, so
            ' each must hold at least num entries.
            For j = 0 To SupCoolobject(i).num - 1
                ' Per-unit entries have no AtStartOfArray wrapper. Each path ends with the unit
                ' index j.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).status(jjj)", "out", "assignment", "SupCool Status Flag(j)", SupCoolobject(i).status(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Status Flag," & j.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).fanstatus(jjj)", "out", "assignment", "SupCool Fan Status Flag", SupCoolobject(i).fanstatus(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Fan Status Flag," & j.ToString(), "")
                ' The coil status is written alongside the status and fan status for each unit.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).coilstatus(j)", "out", "assignment", "SupCool Coil Status Flag", SupCoolobject(i).coilstatus(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Coil Status Flag," & j.ToString(), "")
                ' The flow rate and its unit are written as plain assignments, with no linked
                ' value name.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).flowRate(jjj)", "out", "assignment", "SupCool Flowrate", SupCoolobject(i).flowRate(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Flowrate," & j.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).flowRateUnit(jjj)", "out", "assignment", "SupCool Flowrate Units", SupCoolobject(i).flowRateUnit(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Flowrate Units," & j.ToString(), "")
                ' The fan count and frequency are written for every unit in the row.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).fan(jjj)", "out", "assignment", "SupCool Number of Fans", SupCoolobject(i).fan(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Number of Fans," & j.ToString(), "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).freq(jjj)", "out", "assignment", "SupCool Frequency", SupCoolobject(i).freq(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Frequency," & j.ToString(), "")
                ' coolSpec picks the cooling input written for each unit: 0 gives capacity, 1
                ' gives temperature drop, 2 gives the performance curve, and 3 gives supply
                ' temperature. Any other value writes none of them.
                If SupCoolobject(i).coolSpec = 0 Then
                    ' With coolSpec = 0, each unit gets a capacity entry and a unit entry.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).coolCap(jjj)", "out", "assignment", "SupCool Cooling Capacity", SupCoolobject(i).coolCap(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Cooling Capacity," & j.ToString(), "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).coolCapUnit(jjj)", "out", "assignment", "SupCool Cooling Capacity Units", SupCoolobject(i).coolCapUnit(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Cooling Capacity Units," & j.ToString(), "")
                End If
                If SupCoolobject(i).coolSpec = 1 Then
                    ' With coolSpec = 1, each unit gets a temperature drop and its unit.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).tempDrop(jjj)", "out", "assignment", "SupCool Temperature Drop", SupCoolobject(i).tempDrop(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Temperature Drop," & j.ToString(), "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).tempDropUnit(jjj)", "out", "assignment", "SupCool Temperature Drop Units", SupCoolobject(i).tempDropUnit(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",SupCool Temperature Drop Units," & j.ToString(), "")
                End If
                ' This branch sits inside the per-unit loop but writes the row's single pcurve. A
                ' row with three units and coolSpec = 2 therefore writes the curve three times.
                If SupCoolobject(i).coolSpec = 2 Then
                    ' The curve bracket opens here and closes after the point loop.
                    ConverterUtils.AtStartOfObject()
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve", "out", "object", "SupCool Performance Curve Module", SupCoolobject(i).pcurve, "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve", "")
                    ' The curve flow rate is written with a linked unit entry.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve.flowRate", "out", "assignment", "SupCool Perfomance Curve Flowrate", SupCoolobject(i).pcurve.flowRate, "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,flowRate", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve.flowRateUnit", "out", "unit_assignment", "SupCool Perfomance Curve Flowrate Units", SupCoolobject(i).pcurve.flowRateUnit, "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,flowRateUnit", "SupCoolobject(i).pcurve.flowRate")
                    ' The method written here is tested at each point to choose hru, stu or tdu.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve.method", "out", "assignment", "SupCool Perfomance Curve Method", SupCoolobject(i).pcurve.method, "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,method", "")
                    ' The point count written here bounds the point loop below.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve.num", "out", "assignment", "Number of Perfomance Curve", SupCoolobject(i).pcurve.num, "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,num", "")
                    ' The thermostat setting and its unit complete the curve header.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve.tstat", "out", "assignment", "SupCool Perfomance Curve Thermostat Setting", SupCoolobject(i).pcurve.tstat, "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,tstat", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve.tstatu", "out", "unit_assignment", "SupCool Perfomance Curve Thermostat Setting Units", SupCoolobject(i).pcurve.tstatu, "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,tstatu", "SupCoolobject(i).pcurve.tstat")
                    ' Reuses dts from the CRAC curve loop. The two loops never overlap, so
                    ' sharing the variable is harmless. pcurve.num bounds this loop in the
                    ' same way as the CRAC curve.
                    For dts = 0 To SupCoolobject(i).pcurve.num - 1
                        ' Unlike the CRAC curve, these points have no AtStartOfArray wrapper.
                        ' Paths end with the column name and the point index.
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pCurve.data1(dts)", "out", "assignment", "data1(dts)", SupCoolobject(i).pcurve.data1(dts), "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,data1," & dts.ToString(), "")
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pCurve.data2(dts)", "out", "assignment", "data2(dts)", SupCoolobject(i).pcurve.data2(dts), "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,data2," & dts.ToString(), "")
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pCurve.data3(dts)", "out", "assignment", "data3(dts)", SupCoolobject(i).pcurve.data3(dts), "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,data3," & dts.ToString(), "")
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pCurve.data4(dts)", "out", "assignment", "data4(dts)", SupCoolobject(i).pcurve.data4(dts), "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,data4," & dts.ToString(), "")
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pCurve.data5(dts)", "out", "assignment", "data5(dts)", SupCoolobject(i).pcurve.data5(dts), "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,data5," & dts.ToString(), "")
                        ' atu is written for every point, whatever the method.
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve.atu(dts)", "out", "assignment", "atu(dts)", SupCoolobject(i).pcurve.atu(dts), "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,atu," & dts.ToString(), "")
                        ' As with the CRAC curve, only one of hru, stu and tdu is written per
                        ' point, chosen by method values 0, 1 and 2.
                        If SupCoolobject(i).pcurve.method = 0 Then ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve.hru(dts)", "out", "assignment", "hru(dts)", SupCoolobject(i).pcurve.hru(dts), "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,hru," & dts.ToString(), "")
                        If SupCoolobject(i).pcurve.method = 1 Then ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve.stu(dts)", "out", "assignment", "stu(dts)", SupCoolobject(i).pcurve.stu(dts), "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,stu," & dts.ToString(), "")
                        If SupCoolobject(i).pcurve.method = 2 Then ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).pcurve.tdu(dts)", "out", "assignment", "tdu(dts)", SupCoolobject(i).pcurve.tdu(dts), "Root,Supplemental Cooling Object Module," & i.ToString() & ",pcurve,tdu," & dts.ToString(), "")
                    Next
                    ' This closes the curve bracket opened inside this coolSpec = 2 branch.
                    ConverterUtils.AtEndOfBlock()
                End If
                If SupCoolobject(i).coolSpec = 3 Then
                    ' With coolSpec = 3, each unit gets a supply temperature and its unit.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).supTemp(jjj)", "out", "assignment", "Supcool Supply Temperature", SupCoolobject(i).supTemp(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",Supcool Supply Temperature," & j.ToString(), "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).supTempUnit(jjj)", "out", "assignment", "Supcool Supply Temperature Units", SupCoolobject(i).supTempUnit(j), "Root,Supplemental Cooling Object Module," & i.ToString() & ",Supcool Supply Temperature Units," & j.ToString(), "")
                End If
            Next
            ' The existence and visibility flags end each row, after all its units.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).flag", "out", "assignment", "SupCool Existence Flag", SupCoolobject(i).flag, "Root,Supplemental Cooling Object Module," & i.ToString() & ",flag", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "SupCoolobject(i).visibility", "out", "assignment", "SupCool Visibility Flag", SupCoolobject(i).visibility, "Root,Supplemental Cooling Object Module," & i.ToString() & ",visibility", "")
            ' This closes the iteration for this row.
            ConverterUtils.AtEndOfBlock()
        Next
        ' This closes the Supplemental Cooling Container.
        ConverterUtils.AtEndOfBlock()
        ' Air density settings: the specification method, the density value with its unit, and
        ' the altitude with its unit.
        ConverterUtils.AtStartOfObject()
        ' The density entry passes the density object itself, not "null".
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "DensityModule", "out", "assignment", "Density Module", density, "Root,density", "")
        ' The specification method comes before the density value and the altitude.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "DensityModule.method", "out", "assignment", "Density Specification Method", density.method, "Root,density,method", "")
        ' The density value is followed by its unit entry.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "DensityModule.density", "out", "assignment", "Density", density.density, "Root,density,density", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "DensityModule.denunit", "out", "unit_assignment", "Density Units", density.denunit, "Root,density,denunit", "DensityModule.density")
        ' The altitude is followed by its unit entry.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "DensityModule.height", "out", "assignment", "Altitude from Sea Level", density.height, "Root,density,height", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "DensityModule.hghunit", "out", "unit_assignment", "hghunit", density.hghunit, "Root,density,hghunit", "DensityModule.height")
        ' This closes the density bracket.
        ConverterUtils.AtEndOfBlock()
        ' Post-processing options. The temperature and pressure ranges are written together
        ' with their auto-range flags.
        ConverterUtils.AtStartOfObject()
        ' The post-processing module is a "null" container with its own bracket.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule", "out", "assignment", "Advanced Postprocessing Module", "null", "Root,AdvPostProModule", "")
        ' The default temperature range flag is written first.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.DefaultTemprature", "out", "assignment", "DefaultTemprature Range (Auto Scale) Flag", AdvPostProModule.DefaultTemprature, "Root,AdvPostProModule,DefaultTemprature", "")
        ' The three animation direction flags are written in the order Z, Y, X.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.ZDirection", "out", "assignment", "Animations in Z-Direction Flag", AdvPostProModule.ZDirection, "Root,AdvPostProModule,ZDirection", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.YDirection", "out", "assignment", "Animations in Y-Direction Flag", AdvPostProModule.YDirection, "Root,AdvPostProModule,YDirection", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.XDirection", "out", "assignment", "Animations in X-Direction Flag", AdvPostProModule.XDirection, "Root,AdvPostProModule,XDirection", "")
        ' The temperature auto-range flag is followed by the maximum and the minimum.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.Temprature_Auto", "out", "assignment", "Temprature AutoRange Flag", AdvPostProModule.Temprature_Auto, "Root,AdvPostProModule,Temprature_Auto", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.MaxTemprature", "out", "assignment", "Maximum Temprature Value", AdvPostProModule.MaxTemprature, "Root,AdvPostProModule,MaxTemprature", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.MinTemprature", "out", "assignment", "Minimun Temprature Value", AdvPostProModule.MinTemprature, "Root,AdvPostProModule,MinTemprature", "")
        ' The pressure auto-range flag is followed by the maximum and the minimum.
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.Pressure_Auto", "out", "assignment", "Pressure AutoRange Flag", AdvPostProModule.Pressure_Auto, "Root,AdvPostProModule,Pressure_Auto", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.MaxPressure", "out", "assignment", "Maximum Pressure", AdvPostProModule.MaxPressure, "Root,AdvPostProModule,MaxPressure", "")
        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.MinPressure", "out", "assignment", "Minimum Pressure", AdvPostProModule.MinPressure, "Root,AdvPostProModule,MinPressure", "")
        ' This closes the post-processing bracket. Pathlines is written later, in its own Try.
        ConverterUtils.AtEndOfBlock()
        ' Rack builder data. An empty Catch ends this section at the first exception, and
        ' nothing reports it. Entries written before the failure stay in the document, and any
        ' racks after it are not written.
        ConverterUtils.AtStartOfObject()
        ' The bracket opened just above stays open if this Try fails. It is closed after End Try.
        Try
            ' rbIndex walks every slot of one rack builder array.
            Dim rbIndex As Integer = 0
            ' The whole rack builder array is written once, before RackSaveAs is called.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "ArrAllRackInfo", "out", "assignment", "Rack Builder Information Array", ArrAllRackInfo, "Root,ArrAllRackInfo", "")
            ' These indices live inside the Try, so they start from zero on each save.
            Dim rackIndex As Integer = 0
            Dim serverIndex As Integer = 0
            Dim itemIndex As Integer = 0
            Dim arrRackInfo As New ArrayList
            ' The ArrayList created on the line above is replaced by the result of RackSaveAs.
            ' The whole section depends on that result: a Nothing result fails on the Count
            ' read two lines down and ends the section.
            arrRackInfo = RackSaveAs()
            ' The list returned by RackSaveAs is written as one entry before its count.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "RackInfo", "out", "assignment", "RackInfo", arrRackInfo, "Root,RackInfo", "")
            ' The number of rack builder entries is written before the per-rack data, and the
            ' loop below runs over exactly that many.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "t_AllRackcount", "out", "assignment", "Count", arrRackInfo.Count, "Root,RackInfo,Count", "")
            ' One outer pass is made per element returned by RackSaveAs.
            For rackIndex = 0 To arrRackInfo.Count - 1
                ' The occupied slot counter starts at zero for each rack.
                Dim rackUnitCount As Integer = 0
                If arrRackInfo IsNot Nothing Then
                    Dim objRackArr As Object()
                    ' A fresh builder object is created for each rack, written as a container
                    ' entry, then replaced by the real slot data.
                    Dim TempRackBuilder As New RackBuilderVO
                    ' A fresh RackBuilderVO and ServerVO are written as container entries once
                    ' per rack, before any slot or server fields.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder", "out", "assignment", "RackBuilder Object Module", TempRackBuilder, "Root,TempRackBuilder", "")
                    ' A fresh list and a fresh server are made for each rack. Both are replaced
                    ' before use.
                    Dim TempServersInRack As New ArrayList
                    Dim TempServer As New ServerVO
                    ' The empty server entry is written once per rack, before any server fields.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer", "out", "assignment", "Server Object Module", TempServer, "Root,TempServer", "")
                    ' Each element returned by RackSaveAs must be an Object array. Any other
                    ' element type throws InvalidCastException here, which the Catch swallows.
                    objRackArr = CType(arrRackInfo(rackIndex), Object())
                    ' Counts the occupied slots of one rack builder array. For example, slots
                    ' {rb, Nothing, rb} give 2. The loop below writes one field group per
                    ' occupied slot, so the count written next always equals the number of
                    ' groups that follow for this rack.
                    For itemIndex = 0 To objRackArr.Count() - 1
                        If objRackArr(itemIndex) IsNot Nothing Then rackUnitCount += 1
                    Next
                    ' This count entry and the server count written later share the path
                    ' Root,Count.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "Count", "out", "assignment", "Rack units count in one RBT", rackUnitCount, "Root,Count", "")
                    ' Reads slot 0, so the array must have at least one slot. An empty array
                    ' throws here, and the Catch below then skips every remaining rack. If
                    ' slot 0 is Nothing, the cast yields Nothing without an error.
                    TempRackBuilder = CType(objRackArr(0), RackBuilderVO)
                    ' Every slot is visited, and Nothing slots are skipped, so only occupied slots
                    ' produce field groups.
                    For rbIndex = 0 To objRackArr.Count() - 1
                        If objRackArr(rbIndex) IsNot Nothing Then
                            ' Each occupied slot must hold a RackBuilderVO, or the cast throws and
                            ' the Catch ends the section.
                            TempRackBuilder = CType(objRackArr(rbIndex), RackBuilderVO)
                            ' ArrServerInfo is used for its Count further down, so it must not
                            ' be Nothing for any occupied slot. Otherwise the section ends
                            ' through the Catch.
                            TempServersInRack = TempRackBuilder.ArrServerInfo
                            ' The builder fields are written once per occupied slot, each under
                            ' Root,TempRackBuilder.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.RackUnitName", "out", "assignment", "Rack Unit Name", TempRackBuilder.RackUnitName, "Root,TempRackBuilder,RackUnitName", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.RackWidth", "out", "assignment", "Rack Width", TempRackBuilder.RackWidth, "Root,TempRackBuilder,RackWidth", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.RackHeight", "out", "assignment", "Rack Height", TempRackBuilder.RackHeight, "Root,TempRackBuilder,RackHeight", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.RackLength", "out", "assignment", "Rack Length", TempRackBuilder.RackLength, "Root,TempRackBuilder,RackLength", "")
                            ' The row count, the size in Us and the server totals come after the
                            ' dimensions.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.NoOfRacks", "out", "assignment", "Number of Racks in Row", TempRackBuilder.NoOfRacks, "Root,TempRackBuilder,NoOfRacks", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.SizeOfRack", "out", "assignment", "Number of Us in Rack", TempRackBuilder.SizeOfRack, "Root,TempRackBuilder,SizeOfRack", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.TotServers", "out", "assignment", "Total Number of Servers in Rack", TempRackBuilder.TotServers, "Root,TempRackBuilder,TotServers", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.TotSizeofRack", "out", "assignment", "Total Size of Rack in Us", TempRackBuilder.TotSizeofRack, "Root,TempRackBuilder,TotSizeofRack", "")
                            ' The heat load is followed by its unit entry.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.Heatload", "out", "assignment", "Rack Heat Load", TempRackBuilder.HeatLoad, "Root,TempRackBuilder,Heatload", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.HeatLoadUnit", "out", "unit_assignment", "Rack Heat Load Units (2)", TempRackBuilder.HeatLoadUnit, "Root,TempRackBuilder,HeatLoadUnit", "TempRackBuilder.Heatload")
                            ' The flow rate and temperature rise each have a linked unit entry.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.FlowRate", "out", "assignment", "Rack Flow Rate", TempRackBuilder.FlowRate, "Root,TempRackBuilder,FlowRate", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.FlowRateUnit", "out", "unit_assignment", "Rack Flow Rate Units (2)", TempRackBuilder.FlowRateUnit, "Root,TempRackBuilder,FlowRateUnit", "TempRackBuilder.FlowRate")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.TempRise", "out", "assignment", "Rack Temperature Rise", TempRackBuilder.TempRise, "Root,TempRackBuilder,TempRise", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.TempRiseUnit", "out", "unit_assignment", "Rack Temperature Rise Units", TempRackBuilder.TempRiseUnit, "Root,TempRackBuilder,TempRiseUnit", "TempRackBuilder.TempRise")
                            ' The individual and thermal specification flags end each builder
                            ' group.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.IndividualFlag", "out", "assignment", "Rack Individual Specification Flag", TempRackBuilder.IndividualFlag, "Root,TempRackBuilder,IndividualFlag", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempRackBuilder.ThermalSpeciFlag", "out", "assignment", "Rack Thermal Specification Method Flag", TempRackBuilder.ThermalSpeciFlag, "Root,TempRackBuilder,ThermalSpeciFlag", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServersInRack", "out", "object", "TempServersInRack", TempServersInRack, "Root,TempServersInRack", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServersInRack", "out", "object", "TempServersInRack", TempServersInRack, "Root,TempServersInRack", "")
                            ' The server count for each occupied slot is written just before
                            ' that slot's servers.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServersInRack.Count", "out", "assignment", "Count", TempServersInRack.Count, "Root,Count", "")
                            ' One group of server fields is written per element of ArrServerInfo.
                            For serverIndex = 0 To TempServersInRack.Count - 1
                                ' Every element of ArrServerInfo must be a ServerVO. Any other
                                ' type makes CType throw, which ends the whole rack builder
                                ' section.
                                TempServer = CType(TempServersInRack(serverIndex), ServerVO)
                                ' Make, model and name open each server group.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.Make", "out", "assignment", "Server Make", TempServer.Make, "Root,TempServer,Make", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.Model", "out", "assignment", "Server Model", TempServer.Model, "Root,TempServer,Model", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.Name", "out", "assignment", "Server Name", TempServer.Name, "Root,TempServer,Name", "")
                                ' The size and thermal specification method come before the heat
                                ' load.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.Size", "out", "assignment", "Server Size", TempServer.Size, "Root,TempServer,Size", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.ThermalSpec", "out", "assignment", "Server Thermal Specification Method", TempServer.ThermalSpec, "Root,TempServer,ThermalSpec", "")
                                ' The heat load is followed by its unit entry.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.HeatLoad", "out", "assignment", "Server Heat Load", TempServer.HeatLoad, "Root,TempServer,HeatLoad", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.HeatLoadUnit", "out", "unit_assignment", "Server Heat Load Units", TempServer.HeatLoadUnit, "Root,TempServer,HeatLoadUnit", "TempServer.HeatLoad")
                                ' The derated heat load and derated percentage are written as
                                ' plain values.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.DeratedHeatLoad", "out", "assignment", "Server Derated Heat Load", TempServer.DeratedHeatLoad, "Root,TempServer,DeratedHeatLoad", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.DeratedPerc", "out", "assignment", "Server Derated Percentage", TempServer.DeratedPerc, "Root,TempServer,DeratedPerc", "")
                                ' The temperature rise is followed by its unit.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.TempRise", "out", "assignment", "Server Temperature Rise", TempServer.TempRise, "Root,TempServer,TempRise", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.TempRiseUnit", "out", "unit_assignment", "Server Temperature Rise Units", TempServer.TempRiseUnit, "Root,TempServer,TempRiseUnit", "TempServer.TempRise")
                                ' The flow rate passes "FlowRate" as its last argument, and its
                                ' unit follows as a plain assignment.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.FlowRate", "out", "assignment", "Server Flow Rate", TempServer.FlowRate, "Root,TempServer,FlowRate", "FlowRate")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.FlowRateUnit", "out", "assignment", "Server FLow rate unit", TempServer.FlowRateUnit, "Root,TempServer,FlowRateUnit", "")
                                ' The start and end locations are given as U-values.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.StartLocation", "out", "assignment", "Server Start Location (U-Value)", TempServer.StartLocation, "Root,TempServer,StartLocation", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.EndLocation", "out", "assignment", "Server End Location (U-Value)", TempServer.EndLocation, "Root,TempServer,EndLocation", "")
                                ' y1 and y2 are written as stored.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.y1", "out", "assignment", "y1", TempServer.y1, "Root,TempServer,y1", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.y2", "out", "assignment", "y2", TempServer.y2, "Root,TempServer,y2", "")
                                ' The type and the last-block marker end each server group.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.Type", "out", "assignment", "Server Type", TempServer.Type, "Root,TempServer,Type", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempServer.LastBlockFlag", "out", "assignment", "Server Last Block Marker", TempServer.LastBlockFlag, "Root,TempServer,LastBlockFlag", "")
                            Next
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
        ' This runs after End Try, so the rack builder bracket is closed even when the section
        ' failed.
        ConverterUtils.AtEndOfBlock()
        ' A failure here leaves all earlier sections in place. The sections after this one run
        ' regardless.
        Try
            ' Adaptive tile fields are written in a separate pass with its own Try. The tile
            ' data written earlier therefore stays in place even if this pass fails partway
            ' through.
            For i = 0 To tile_count - 1
                ' The inner loop runs once per tile in the row, and j is used only to index
                ' RackName.
                For j = 0 To tileobject(i).num - 1
                    ' These adaptive tile fields are written once for each tile in the row.
                    ' Their paths carry only the row index i, not the tile index j.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).AdaptiveTileFlag", "out", "list", "Adaptive Tile Flag", tileobject(i).AdaptiveTileFlag, "Root,Tile Object Module," & i.ToString() & ",AdaptiveTileFlag", "")
                    ' RackName is saved only when element j compares unequal to Nothing. When it
                    ' is saved, the whole RackName array is passed, not element j.
                    If tileobject(i).RackName(j) <> Nothing Then ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).RackName", "out", "list", "Adptv Tile Rack Row", tileobject(i).RackName, "Root,Tile Object Module," & i.ToString() & ",RackName", "")
                    ' The sensor height is written as a list for each tile in the row.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).SensorHeight", "out", "list", "Adptv Tile Sensor Height", tileobject(i).SensorHeight, "Root,Tile Object Module," & i.ToString() & ",SensorHeight", "")
                    ' The sensor height unit names the sensor height value.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "tileobject(i).SensorHghUnit", "out", "unit_assignment", "Adptv Tile Sensor Height Units", tileobject(i).SensorHghUnit, "Root,Tile Object Module," & i.ToString() & ",SensorHghUnit", "tileobject(i).SensorHeight")
                Next
            Next
        Catch ex As Exception
        End Try
        ' Duct systems. Any exception ends this section through the empty Catch, and anything
        ' already written stays in the document.
        Try
            ' ductIndex, diffIndex, crackIndex and subIndex start at zero each time this section
            ' runs.
            Dim ductIndex As Integer = 0
            ' The whole duct list is written as one entry before its count and contents.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "ArrAllDuctInfo", "out", "assignment", "Duct Information Array", ArrAllDuctInfo, "Root,ArrAllDuctInfo", "")
            Dim diffIndex As Integer = 0
            Dim crackIndex As Integer = 0
            Dim subIndex As Integer = 0
            ' ArrAllDuctInfo.Count is read here, before the loop. A Nothing list therefore
            ' ends this section at this line through the Catch, and no duct entries are
            ' written.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "ArrAllDuctInfo.Count", "out", "assignment", "Duct Count Total", ArrAllDuctInfo.Count, "Root,ArrAllDuctInfo,Count", "")
            ' One pass is made per main duct in ArrAllDuctInfo.
            For ductIndex = 0 To ArrAllDuctInfo.Count - 1
                Dim ductCount As Integer = 0
                If ArrAllDuctInfo IsNot Nothing Then
                    ' A fresh main duct object is created for its container entry before the real
                    ' one is cast from the list.
                    Dim TempObjDuct As New MainDuctVO
                    ' The container entries in this block are written with freshly built empty
                    ' objects. Only then are the real main duct and its lists taken from
                    ' ArrAllDuctInfo.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct", "out", "assignment", "Duct System (Main Duct) Object Module", TempObjDuct, "Root,TempObjDuct", "")
                    Dim TempArrSubDuct As New ArrayList
                    ' The empty sub-duct, diffuser and inline CRAC lists are written as container
                    ' entries before any real data.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempArrSubDuct", "out", "assignment", "Sub Duct Information Array", TempArrSubDuct, "Root,TempArrSubDuct", "")
                    Dim TempArrDiff As New ArrayList
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempArrDiff", "out", "assignment", "Sub Duct Diffuser Information Array", TempArrDiff, "Root,TempArrDiff", "")
                    Dim TempArrInlineCrac As New ArrayList
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempArrInlineCrac", "out", "assignment", "Inline CRAC Information Array", TempArrInlineCrac, "Root,TempArrInlineCrac", "")
                    ' Every element of ArrAllDuctInfo must be a MainDuctVO, or the cast throws
                    ' and ends the duct section.
                    TempObjDuct = CType(ArrAllDuctInfo(ductIndex), MainDuctVO)
                    ' Main duct fields are written under Root,TempObjDuct, with no duct index in
                    ' the path.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.Name", "out", "assignment", "Main Duct Name", TempObjDuct.Name, "Root,TempObjDuct,Name", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.Direction", "out", "assignment", "Main Duct Direction", TempObjDuct.Direction, "Root,TempObjDuct,Direction", "")
                    ' The start height is followed by its unit.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.StartY", "out", "assignment", "Main Duct Start Y", TempObjDuct.StartY, "Root,TempObjDuct,StartY", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.StartYUnit", "out", "unit_assignment", "Main Duct Start Y Units", TempObjDuct.StartYUnit, "Root,TempObjDuct,StartYUnit", "TempObjDuct.StartY")
                    ' The height, length and width each come before their unit.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.MainDuctHgh", "out", "assignment", "Main Duct Height", TempObjDuct.MainDuctHgh, "Root,TempObjDuct,MainDuctHgh", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.HghUnit", "out", "unit_assignment", "Main Duct Height Units", TempObjDuct.HghUnit, "Root,TempObjDuct,HghUnit", "TempObjDuct.MainDuctHgh")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.MainDuctLen", "out", "assignment", "Main Duct Length", TempObjDuct.MainDuctLen, "Root,TempObjDuct,MainDuctLen", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.LenUnit", "out", "unit_assignment", "Main Duct Length Units", TempObjDuct.LenUnit, "Root,TempObjDuct,LenUnit", "TempObjDuct.MainDuctLen")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.MainDuctWid", "out", "assignment", "Main Duct Width", TempObjDuct.MainDuctWid, "Root,TempObjDuct,MainDuctWid", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.WidUnit", "out", "unit_assignment", "Main Duct Width Units", TempObjDuct.WidUnit, "Root,TempObjDuct,WidUnit", "TempObjDuct.MainDuctWid")
                    ' The start X position is followed by its unit.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.StartX", "out", "assignment", "Main Duct Start X", TempObjDuct.StartX, "Root,TempObjDuct,StartX", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.StartXUnit", "out", "unit_assignment", "Main Duct Start X Units", TempObjDuct.StartXUnit, "Root,TempObjDuct,StartXUnit", "TempObjDuct.StartX")
                    ' The total flow rate, total mass flow rate and temperature are written as
                    ' plain values.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.Flowrate", "out", "assignment", "Duct System Total Flowrate", TempObjDuct.Flowrate, "Root,TempObjDuct,Flowrate", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.MassFlowrate", "out", "assignment", "Duct System Total Mass Flowrate", TempObjDuct.MassFlowrate, "Root,TempObjDuct,MassFlowrate", "")
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.Temperature", "out", "assignment", "Duct System Temperature", TempObjDuct.Temperature, "Root,TempObjDuct,Temperature", "")
                    ' The diffuser count is written as stored on the main duct. It is not
                    ' recounted from ArrDiffOnMain.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDuct.DiffuserCountOnMain", "out", "assignment", "Main Duct Diffuser Count", TempObjDuct.DiffuserCountOnMain, "Root,TempObjDuct,DiffuserCountOnMain", "")
                    ' The main duct's diffuser list may be Nothing, which the check below handles.
                    TempArrDiff = TempObjDuct.ArrDiffOnMain
                    Dim TempObjDiff As New DiffuserVO
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff", "out", "assignment", "TempObjDiff", TempObjDiff, DirectCast(CObj(CType(m_coolSimCommDoc, CommBase).GetChildByName("TempObjDiff")), String), "")
                    ' The inline CRAC variable is assigned a fresh object after the diffuser
                    ' block.
                    Dim TempObjInLineCRAC As InlineCrackInfoVO
                    ' A main duct with no diffuser list is skipped here, not treated as an
                    ' error.
                    If TempArrDiff IsNot Nothing Then
                        ' One group is written per diffuser on the main duct.
                        For diffIndex = 0 To TempArrDiff.Count - 1
                            ' Each main duct diffuser must be a DiffuserVO, or the cast throws and
                            ' ends the duct section.
                            TempObjDiff = CType(TempArrDiff(diffIndex), DiffuserVO)
                            ' Each main duct diffuser is written as an object entry, followed by
                            ' its unit entries.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff", "out", "assignment", "Main Duct Diffuser Object", TempObjDiff, "Root,TempObjDiff", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff.HghUnit", "out", "unit_assignment", "Diffuser Height Units", TempObjDiff.HghUnit, "Root,TempObjDiff,HghUnit", "TempObjDiff.Height")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff.LenUnit", "out", "unit_assignment", "Diffuser Length Units", TempObjDiff.LenUnit, "Root,TempObjDiff,LenUnit", "TempObjDiff.Length")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff.WidUnit", "out", "unit_assignment", "WidUnit", TempObjDiff.WidUnit, "Root,TempObjDiff,WidUnit", "TempObjDiff.Width")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff.XUnit", "out", "unit_assignment", "Diffuser Start Position Units", TempObjDiff.XUnit, "Root,TempObjDiff,XUnit", "TempObjDiff.StartX")
                        Next
                    End If
                    ' Inline CRAC units attached to this main duct. Every element must be an
                    ' InlineCrackInfoVO.
                    TempArrInlineCrac = TempObjDuct.ArrInlineCrackInfo
                    ' A fresh object backs the inline CRAC container entry before the real
                    ' elements are cast.
                    TempObjInLineCRAC = New InlineCrackInfoVO
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC", "out", "assignment", "Inline CRAC Object Module", TempObjInLineCRAC, "Root,TempObjInLineCRAC", "")
                    ' A main duct with no inline CRAC list is skipped in the same way.
                    If TempArrInlineCrac IsNot Nothing Then
                        ' One group of fields is written per inline CRAC.
                        For crackIndex = 0 To TempArrInlineCrac.Count - 1
                            TempObjInLineCRAC = CType(TempArrInlineCrac(crackIndex), InlineCrackInfoVO)
                            ' The ID and name open each inline CRAC group.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.CrackID", "out", "assignment", "Inline CRAC ID", TempObjInLineCRAC.CrackID, "Root,TempObjInLineCRAC,CrackID", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.CrackName", "out", "assignment", "Inline CRAC Name", TempObjInLineCRAC.CrackName, "Root,TempObjInLineCRAC,CrackName", "")
                            ' The height, length and width each come before their unit.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.Height", "out", "assignment", "Inline CRAC Height", TempObjInLineCRAC.Height, "Root,TempObjInLineCRAC,Height", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.HUnit", "out", "unit_assignment", "Inline CRAC Height Units", TempObjInLineCRAC.HUnit, "Root,TempObjInLineCRAC,HUnit", "TempObjInLineCRAC.Height")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.Length", "out", "assignment", "Inline CRAC Length", TempObjInLineCRAC.Length, "Root,TempObjInLineCRAC,Length", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.LUnit", "out", "unit_assignment", "Inline CRAC Length Units", TempObjInLineCRAC.LUnit, "Root,TempObjInLineCRAC,LUnit", "TempObjInLineCRAC.Length")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.Width", "out", "assignment", "Inline CRAC Width", TempObjInLineCRAC.Width, "Root,TempObjInLineCRAC,Width", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.WUnit", "out", "unit_assignment", "Inline CRAC Width Units", TempObjInLineCRAC.WUnit, "Root,TempObjInLineCRAC,WUnit", "TempObjInLineCRAC.Width")
                            ' The start positions and their units are written as plain
                            ' assignments.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.StartX", "out", "assignment", "Inline CRAC Start X", TempObjInLineCRAC.StartX, "Root,TempObjInLineCRAC,StartX", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.UnitX", "out", "assignment", "Inline CRAC Start X Units", TempObjInLineCRAC.UnitX, "Root,TempObjInLineCRAC,UnitX", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.StartZ", "out", "assignment", "Inline CRAC Start Z", TempObjInLineCRAC.StartZ, "Root,TempObjInLineCRAC,StartZ", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.UnitZ", "out", "assignment", "Inline CRAC Start Z Units", TempObjInLineCRAC.UnitZ, "Root,TempObjInLineCRAC,UnitZ", "")
                            ' The room dimensions stored on each inline CRAC are written with
                            ' their units.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.RoomHgh", "out", "assignment", "Room Height", TempObjInLineCRAC.RoomHgh, "Root,TempObjInLineCRAC,RoomHgh", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.RoomHghUnit", "out", "unit_assignment", "Room Height Units", TempObjInLineCRAC.RoomHghUnit, "Root,TempObjInLineCRAC,RoomHghUnit", "TempObjInLineCRAC.RoomHgh")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.RoomLen", "out", "assignment", "Room Length", TempObjInLineCRAC.RoomLen, "Root,TempObjInLineCRAC,RoomLen", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.RoomLenUnit", "out", "unit_assignment", "Room Length Units", TempObjInLineCRAC.RoomLenUnit, "Root,TempObjInLineCRAC,RoomLenUnit", "TempObjInLineCRAC.RoomLen")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.RoomWid", "out", "assignment", "Room Width", TempObjInLineCRAC.RoomWid, "Root,TempObjInLineCRAC,RoomWid", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.RoomWidUnit", "out", "unit_assignment", "Room Width Units", TempObjInLineCRAC.RoomWidUnit, "Root,TempObjInLineCRAC,RoomWidUnit", "TempObjInLineCRAC.RoomWid")
                            ' The Frist value, the temperature and the flow rate end each inline
                            ' CRAC group.
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.Frist", "out", "assignment", "Frist Inline CRAC", TempObjInLineCRAC.Frist, "Root,TempObjInLineCRAC,Frist", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.Temprature", "out", "assignment", "Inline CRAC Temprature", TempObjInLineCRAC.Temprature, "Root,TempObjInLineCRAC,Temprature", "")
                            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjInLineCRAC.FlowRate", "out", "assignment", "Inline CRAC Flow Rate", TempObjInLineCRAC.FlowRate, "Root,TempObjInLineCRAC,FlowRate", "")
                        Next
                    End If
                    ' The sub-duct list is read from the main duct, and it may be Nothing.
                    TempArrSubDuct = TempObjDuct.ArrSubDuct
                    ' A main duct with no sub-ducts writes no sub-duct entries.
                    If TempArrSubDuct IsNot Nothing Then
                        ' Every sub-duct element must be a SubDuctVO, or the cast below throws
                        ' and ends the duct section.
                        Dim TempObjSub As New SubDuctVO
                        ' A fresh sub-duct object backs its container entry, written once per main
                        ' duct that has sub-ducts.
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub", "out", "assignment", "Sub Duct Object Module", TempObjSub, "Root,TempObjSub", "")
                        If TempArrSubDuct IsNot Nothing Then
                            ' One group is written per sub-duct.
                            For subIndex = 0 To TempArrSubDuct.Count - 1
                                TempObjSub = CType(TempArrSubDuct(subIndex), SubDuctVO)
                                ' The name and direction open each sub-duct group.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.Name", "out", "assignment", "Sub Duct Name", TempObjSub.Name, "Root,TempObjSub,Name", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.Direction", "out", "assignment", "Sub Duct Direction", TempObjSub.Direction, "Root,TempObjSub,Direction", "")
                                ' The height, length and width each come before their unit.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.Height", "out", "assignment", "Sub Duct Height", TempObjSub.Height, "Root,TempObjSub,Height", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.HghUnit", "out", "unit_assignment", "Sub Duct Height Units", TempObjSub.HghUnit, "Root,TempObjSub,HghUnit", "TempObjSub.Height")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.Length", "out", "assignment", "Sub Duct Length", TempObjSub.Length, "Root,TempObjSub,Length", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.LenUnit", "out", "unit_assignment", "Sub Duct Length Units", TempObjSub.LenUnit, "Root,TempObjSub,LenUnit", "TempObjSub.Length")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.Width", "out", "assignment", "Sub Duct Width", TempObjSub.Width, "Root,TempObjSub,Width", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.WidUnit", "out", "unit_assignment", "Sub Duct Width Units", TempObjSub.WidUnit, "Root,TempObjSub,WidUnit", "TempObjSub.Width")
                                ' The start position along X or Z and its unit come next, then Y
                                ' and its unit.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.StartX", "out", "assignment", "Sub Duct Start X (or Z)", TempObjSub.StartX, "Root,TempObjSub,StartX", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.StartXUnit", "out", "unit_assignment", "Sub Duct Start X (or Z) Units", TempObjSub.StartXUnit, "Root,TempObjSub,StartXUnit", "TempObjSub.StartX")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.StartY", "out", "assignment", "Sub Duct Start Y", TempObjSub.StartY, "Root,TempObjSub,StartY", "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.StartYUnit", "out", "unit_assignment", "Sub Duct Start Y Units", TempObjSub.StartYUnit, "Root,TempObjSub,StartYUnit", "TempObjSub.StartY")
                                ' The diffuser count is written as stored on the sub-duct.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjSub.NoOfDiffusers", "out", "assignment", "Number of Diffusers on Sub Duct", TempObjSub.NoOfDiffusers, "Root,TempObjSub,NoOfDiffusers", "")
                                ' TempArrDiff is reused for each sub-duct's diffusers. The
                                ' main duct's diffusers were already written above, so
                                ' overwriting the reference loses nothing.
                                TempArrDiff = TempObjSub.ArrDiffOnSub
                                ' A fresh diffuser object backs the container entry for each
                                ' sub-duct's diffusers.
                                Dim TempObjDiff1 As New DiffuserVO
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff1", "out", "assignment", "Sub Duct Diffuser Object Module", TempObjDiff1, "Root,TempObjDiff1", "")
                                ' A sub-duct with no diffuser list writes its own fields only.
                                If TempArrDiff IsNot Nothing Then
                                    ' One group is written per diffuser on this sub-duct.
                                    For diffIndex = 0 To TempArrDiff.Count - 1
                                        TempObjDiff1 = CType(TempArrDiff(diffIndex), DiffuserVO)
                                        ' Each diffuser on a sub-duct must be a DiffuserVO, or the
                                        ' cast throws and ends the section.
                                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff1.Name", "out", "assignment", "Diffuser Name", TempObjDiff1.Name, "Root,TempObjDiff1,Name", "")
                                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff1.Height", "out", "assignment", "Diffuser Height Units", TempObjDiff1.Height, "Root,TempObjDiff1,Height", "")
                                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff1.HghUnit", "out", "unit_assignment", "Diffuser Height Units", TempObjDiff1.HghUnit, "Root,TempObjDiff1,HghUnit", "TempObjDiff1.Height")
                                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff1.Length", "out", "assignment", "Diffuser Length", TempObjDiff1.Length, "Root,TempObjDiff1,Length", "")
                                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff1.LenUnit", "out", "unit_assignment", "Diffuser Length Units", TempObjDiff1.LenUnit, "Root,TempObjDiff1,LenUnit", "TempObjDiff1.Length")
                                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff1.Width", "out", "assignment", "Diffuser Width", TempObjDiff1.Width, "Root,TempObjDiff1,Width", "")
                                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff1.WidUnit", "out", "unit_assignment", "Diffuser Width Units", TempObjDiff1.WidUnit, "Root,TempObjDiff1,WidUnit", "TempObjDiff1.Width")
                                        ' The start position is followed by its unit, which closes
                                        ' out each diffuser group.
                                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff1.StartX", "out", "assignment", "Diffuser Start Position", TempObjDiff1.StartX, "Root,TempObjDiff1,StartX", "")
                                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjDiff1.XUnit", "out", "unit_assignment", "Diffuser Start Position Units", TempObjDiff1.XUnit, "Root,TempObjDiff1,XUnit", "TempObjDiff1.StartX")
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        ' Turning vane heights are written in a separate pass after the duct data. Their paths
        ' still sit under CRAC Object Container and index i, so they attach to the same CRAC
        ' entries written in the main CRAC loop.
        Try
            ' crack_count bounds this pass as it did the main CRAC loop, so the same array length
            ' rule applies.
            For i = 0 To crack_count - 1
                ' The vane height is written with a linked unit entry on the next line.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).TurningVaneHgh", "out", "assignment", "CRAC Turning Vane Height", crackObject(i).TurningVaneHgh, "Root,CRAC Object Container," & i.ToString() & ",TurningVaneHgh", "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "crackObject(i).TurninhVaneHghUnit", "out", "unit_assignment", "CRAC Turning Vane Height Units", crackObject(i).TurninhVaneHghUnit, "Root,CRAC Object Container," & i.ToString() & ",TurninhVaneHghUnit", "crackObject(i).TurningVaneHgh")
            Next
        Catch ex As Exception
        End Try
        ' Failure-analysis trials are written only when ArrAllParaSim exists. In that case the
        ' flag and ParaCnt are always written, even when the list is empty. ParaCnt is written
        ' as it stands and is not taken from the list's Count.
        Try
            ' When the list is Nothing, nothing from failure analysis is written in this section.
            If ArrAllParaSim IsNot Nothing Then
                ' The flag and the trial count are written before any trial.
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "ParaSimFlag", "out", "assignment", "CRAC Failure Analysis Flag", ParaSimFlag, "Root,ParaSimFlag", "")
                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "paracnt", "out", "assignment", "CRAC Failure Analysis Trials Count", ParaCnt, "Root,paracnt", "")
                ' Every non-Nothing element of ArrAllParaSim must be a ParaSimVO, or the cast
                ' throws and ends this section.
                For i = 0 To ArrAllParaSim.Count - 1
                    ' The fresh ParaSimVO is replaced by the cast on the next line. A Nothing
                    ' element therefore leaves the variable Nothing.
                    Dim TempObjParaSim As New ParaSimVO
                    TempObjParaSim = CType(ArrAllParaSim(i), ParaSimVO)
                    ' This container entry is written before the Nothing check below. A
                    ' Nothing element in ArrAllParaSim therefore still produces an entry with
                    ' a Nothing value, but no name fields.
                    ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjParaSim", "out", "assignment", "CRAC Failure Analysis Object Module", TempObjParaSim, "Root,TempObjParaSim", "")
                    ' Name fields are written only for non-Nothing trials.
                    If TempObjParaSim IsNot Nothing Then
                        ' The trial name and the parent simulation name are written for each trial
                        ' that exists.
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjParaSim.TrialSimName", "out", "assignment", "TrialSimName", TempObjParaSim.TrialSimName, "Root,TempObjParaSim,TrialSimName", "")
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjParaSim.ParentSimName", "out", "assignment", "ParentSimName", TempObjParaSim.ParentSimName, "Root,TempObjParaSim,ParentSimName", "")
                        ' A trial with no ArrCracks list writes only its two names.
                        If TempObjParaSim.ArrCracks IsNot Nothing Then
                            For t = 0 To TempObjParaSim.ArrCracks.Count - 1
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjParaSim.ArrCracks", "out", "assignment", "CFA CRAC On_Off Information Array", TempObjParaSim.ArrCracks, "Root,TempObjParaSim,ArrCracks", "")
                            Next
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        ' Pathlines is kept in its own Try. A failure here cannot affect the post-processing
        ' values already written above.
        Try
            ' The pathline density belongs to the post-processing module but is written here,
            ' outside that module's bracket.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "AdvPostProModule.Pathlines", "out", "assignment", "Pathline Density", AdvPostProModule.Pathlines, "Root,AdvPostProModule,Pathlines", "")
        Catch ex As Exception
        End Try
        ' If objTileLeakage is Nothing, the container entry is still written, and reading
        ' LeakageFlag then throws. The Catch stops the section there.
        ConverterUtils.AtStartOfObject()
        Try
            ' The bracket opened just above encloses the tile leakage module. It is closed after
            ' End Try whether or not this block fails.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objTileLeakage", "out", "object", "Tile Leakage object Module", objTileLeakage, "Root,objTileLeakage", "")
            ' The leakage flag and the two flowrate flags come before the flow values.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objTileLeakage.LeakageFlag", "out", "assignment", "Tile Leakage Flag", objTileLeakage.LeakageFlag, "Root,objTileLeakage,LeakageFlag", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objTileLeakage.FlowrateFlag", "out", "assignment", "Tile Leakage Flowrate Flag", objTileLeakage.FlowrateFlag, "Root,objTileLeakage,FlowrateFlag", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objTileLeakage.VolumetricFlowrateFlag", "out", "assignment", "Tile Leakage Volumetric Flowrate Flag", objTileLeakage.VolumetricFlowrateFlag, "Root,objTileLeakage,VolumetricFlowrateFlag", "")
            ' The mass and volumetric flowrates are written, with the volumetric unit as a plain
            ' assignment.
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objTileLeakage.Flowrate", "out", "assignment", "Tile Leakage Flowrate", objTileLeakage.Flowrate, "Root,objTileLeakage,Flowrate", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objTileLeakage.VolumetricFlowrate", "out", "assignment", "Tile Leakage Volumetric Flowrate", objTileLeakage.VolumetricFlowrate, "Root,objTileLeakage,VolumetricFlowrate", "")
            ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "objTileLeakage.VolumetricFlowrateUnit", "out", "assignment", "Tile Leakage Volumetric Flowrate Unit", objTileLeakage.VolumetricFlowrateUnit, "Root,objTileLeakage,VolumetricFlowrateUnit", "")
        Catch ex As Exception
        End Try
        ' Because this runs after End Try, the leakage bracket is closed even when a field read
        ' above threw.
        ConverterUtils.AtEndOfBlock()
        ' This is a second pass over the failure-analysis trials. It writes each trial's names
        ' again, followed by its ArrSup entries. Nothing elements are skipped, and so is a
        ' trial whose ArrSup is Nothing.
        Try
            ' When the list is Nothing, this pass writes nothing.
            If ArrAllParaSim IsNot Nothing Then
                For i = 0 To ArrAllParaSim.Count - 1
                    Dim TempObjParaSim As New ParaSimVO
                    ' The same cast rule as the first pass applies: each non-Nothing element must
                    ' be a ParaSimVO.
                    TempObjParaSim = CType(ArrAllParaSim(i), ParaSimVO)
                    If TempObjParaSim IsNot Nothing Then
                        ' The trial and parent names are written a second time here, ahead of the
                        ' ArrSup entries.
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjParaSim.TrialSimName", "out", "assignment", "TrialSimName", TempObjParaSim.TrialSimName, "Root,TempObjParaSim,TrialSimName", "")
                        ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjParaSim.ParentSimName", "out", "assignment", "ParentSimName", TempObjParaSim.ParentSimName, "Root,TempObjParaSim,ParentSimName", "")
                        ' The ArrSup check is separate from the ArrCracks check in the first pass,
                        ' so a trial can have one list without the other.
                        If TempObjParaSim.ArrSup IsNot Nothing Then
                            For t = 0 To TempObjParaSim.ArrSup.Count - 1
                                ' Each ArrSup element gets its own indexed path, from 0 up to
                                ' ArrSup.Count - 1.
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjParaSim.ArrSup(t)", "out", "assignment", "CFA CRAC On_Off Information Array", TempObjParaSim.ArrSup(t), "Root,TempObjParaSim,CFA CRAC On_Off Information Array," & t.ToString(), "")
                                ConverterUtils.ExecConvertLine(m_coolSimCommDoc, "TempObjParaSim.ArrSup", "out", "assignment", "Count", TempObjParaSim.ArrSup, "Root,TempObjParaSim,ArrSup", "")
                            Next
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
