' Handles the main window's commands for units, mesh density, tile size and launching an external
' viewer, plus the unit drop-downs on the object edit panels. The units dialog saves its choices
' to a definitions file. Each changed unit is then pushed through its conversion routine, the tile
' size is re-applied where the display mode allows, and the earlier selection is restored. The
' three mesh items act as one exclusive group: each fills the shared grid settings with coarser or
' finer cell sizes and then passes a level number to setMeshParam. Each unit drop-down converts
' the selected object's stored value from its old unit to feet and then to the new unit, so the
' physical size stays the same and only the unit changes.
Option Strict Off
Option Explicit On

Imports System.io
Imports System.IO.File
Imports System.Math
Imports System.Data.OleDb
Imports PriroLio.EnumGlobals
Imports PriroLio.CFDsim
Imports PriroLio.WelvoroCFDSimVariables
Imports PriroLio.adHocEnumGlobals
Imports PriroLio.CrackObject
Imports PriroLio.Sourceobject
Imports PriroLio.GraphicObjects
Imports PriroLio.CustomButtonControl
Imports System.Windows.Forms.Control

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the unit globals before the dialog opens and compares them with the globals after OK,
    ''' to decide which conversions and tile-size changes to run. A change is only detected if the
    ''' dialog writes those same globals.
    ''' </summary>
    Private Sub MenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem24.Click
        Dim unitdialog As New DefaultUnitsForm
        ' Selects the first quantity and the current length unit, so the dialog opens on the
        ' length setting as it now stands.
        unitdialog.ListBox1.SelectedIndex = 0
        unitdialog.ListBox2.SelectedIndex = ldUnit
        Dim sGO As GraphicObject
        ' Keeps the selected object here because the tile-size handlers called later clear the
        ' selection and hide the edit panel.
        If DesignSurface1.SelectedObject IsNot Nothing Then
            sGO = DesignSurface1.SelectedObject
        Else
            sGO = Nothing
        End If
        Dim index As Integer = idQuant
        Dim ldUnit1 As Integer = ldUnit
        Dim wdUnit1 As Integer = ldUnit
        Dim htUnit1 As Integer = ldUnit
        Dim tm1 As Integer = tmUnit
        Dim fr1 As Integer = frUnit
        Dim cp1 As Integer = cpUnit
        Dim tileId1 As Integer = tileszId
        Dim pw1 As Integer = pwUnit
        If unitdialog.ShowDialog() = DialogResult.OK Then
            ' FileMode.Create truncates any existing Units.def, so the file holds exactly these
            ' eight integers, one per line. Code that reads it back must expect this order:
            ' length, capacity, flow, pressure, power, tile size id, temperature, velocity.
            Dim filewritestr4 As New FileStream(getUserWorkingDir() + "\CoolSim_Files\CoolSim_Def\Units.def", FileMode.Create)
            Dim sw4 As New StreamWriter(filewritestr4)
            sw4.WriteLine(ldUnit)
            sw4.WriteLine(cpUnit)
            sw4.WriteLine(frUnit)
            sw4.WriteLine(presUnit)
            sw4.WriteLine(pwUnit)
            sw4.WriteLine(tileszId)
            sw4.WriteLine(tmUnit)
            sw4.WriteLine(velUnit)
            sw4.Close()
            filewritestr4.Close()
            ' Length, width and height all use the length unit, so a change of the length unit
            ' converts all three room dimensions together.
            If ldUnit1 <> ldUnit Then
                changetheLengthUnit(ldUnit)
                changetheWidthUnit(ldUnit)
                changetheHeightUnit(ldUnit)
            End If
            If tm1 <> tmUnit Then
                changetheTempUnit(tmUnit)
            End If
            If fr1 <> frUnit Then
                changetheFlowUnit(frUnit)
            End If
            If cp1 <> cpUnit Then
                changetheCCapUnit(cpUnit)
            End If
            If pw1 <> pwUnit Then
                changethePowUnit(pwUnit)
            End If
            ' The tile size is re-applied in two cases: both display modes are 0, or mode 1 is 1.
            ' In any other display mode a changed tile id is still written to the file but is not
            ' applied here.
            If dis_mode1 = 0 Then
                If dis_mode2 = 0 Then
                    If tileId1 <> tileszId Then
                        ' Tile id 0 calls ftTile_Click and any other id calls mmTile_Click. Each
                        ' handler does work only when its menu item is unchecked, so a call for
                        ' the size already shown changes nothing.
                        If tileszId = 0 Then
                            ftTile_Click(sender, e)
                        Else
                            mmTile_Click(sender, e)
                        End If
                    End If
                End If
            End If
            If dis_mode1 = 1 Then
                If tileId1 <> tileszId Then
                    If tileszId = 0 Then
                        ftTile_Click(sender, e)
                    Else
                        mmTile_Click(sender, e)
                    End If
                End If
            End If
            ' Puts back the selection that the tile handlers may have cleared. The edit panel is
            ' then shown with every tab hidden, and only the tab for the object's type is made
            ' visible.
            DesignSurface1.SelectedObject = sGO
            If CObj(sGO) IsNot Nothing Then
                editPanel.Visible = True
                editRoomTabControl.Visible = False
                editCrackTabControl.Visible = False
                editRackTabControl.Visible = False
                editTileTabControl.Visible = False
                editblockTabControl.Visible = False
                editbaffleTabControl.Visible = False
                editGrilTabcontrol.Visible = False
                editSupCoolTabControl.Visible = False
                ' Type strings are compared exactly, so "supcool" matches only in lower case. In
                ' each case the selection is set again to the stored object at that type's current
                ' id, and that type's update routine refills the fields in the new units.
                Select Case sGO.Type
                    Case "ROOM"
                        DesignSurface1.SelectedObject = roomGraphicobject
                        editRoomTabControl.Visible = True
                        editobjTypeInput.SelectedItem = "ROOM"
                        ' Only the room branch also runs updateBttn_Click after its field refresh.
                        editroomupdate()
                        updateBttn_Click(sender, e)

                    Case "CRAC"
                        editCrackTabControl.Visible = True
                        DesignSurface1.SelectedObject = crackObject(Crac_id).crackGraphicObject
                        editobjTypeInput.SelectedItem = "CRAC"
                        editCrackUpdate()
                    Case "TILE"
                        editTileTabControl.Visible = True
                        DesignSurface1.SelectedObject = tileobject(Tile_id).tileGraphicobject
                        editobjTypeInput.SelectedItem = "VENT TILES"
                        editTileUpdate()
                    Case "RACK"
                        editRackTabControl.Visible = True
                        DesignSurface1.SelectedObject = rackObject(Rack_id).rackGraphicobject
                        editobjTypeInput.SelectedItem = "ROW OF RACK"
                        editrackUpdate()
                    Case "supcool"
                        editSupCoolTabControl.Visible = True
                        DesignSurface1.SelectedObject = SupCoolobject(SupCool_id).SupCoolGraphicobject
                        editobjTypeInput.SelectedItem = "Supplemental Cooling"
                        editSupCoolUpdate()
                    Case "BAFFLE"
                        editbaffleTabControl.Visible = True
                        DesignSurface1.SelectedObject = arlBaffleObject(Baffle_id).baffleGraphicObject
                        editobjTypeInput.SelectedItem = "BAFFLE"
                        editBaffleupdate()
                    Case "BLOCK"
                        editblockTabControl.Visible = True
                        DesignSurface1.SelectedObject = blockObject(Block_id).blockgraphicobject
                        editobjTypeInput.SelectedItem = "BLOCK"
                        editblockupdate()
                    Case "GRILL"
                        editGrilTabcontrol.Visible = True
                        DesignSurface1.SelectedObject = grilobject(Gril_id).grilGraphicobject
                        editobjTypeInput.SelectedItem = "GRILL"
                        editGrilUpdate()
                    Case "CABLE"
                        editCableTabcontrol.Visible = True
                        DesignSurface1.SelectedObject = cableObject(Cable_id).cablegraphicobject
                        editobjTypeInput.SelectedItem = "CABLE CUTOUT"
                        editcableUpdate()

                End Select
            End If
        End If
        ' When nothing was selected before the dialog, the handler ends with the room selected
        ' and its edit fields refreshed.
        If CObj(sGO) Is Nothing Then
            DesignSurface1.SelectedObject = roomGraphicobject
            editroomupdate()
            updateBttn_Click(sender, e)
        End If

    End Sub


    ''' <summary>
    ''' Does nothing if the item is already checked. Otherwise it checks itself and unchecks the
    ''' other two, so exactly one mesh level shows as chosen.
    ''' </summary>
    Private Sub coarseMesh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coarseMesh.Click

        If Not coarseMesh.Checked Then
            coarseMesh.Checked = True
            medMesh.Checked = False
            fineMesh.Checked = False


            ' Turns on automatic, per-object gridding and enables a fixed cell size on all three
            ' axes. The size values below then take effect.
            grid.grid_auto = "auto"
            grid.grid_perobject = 1
            grid.grid_usesize_x = 1
            grid.grid_usesize_y = 1
            grid.grid_usesize_z = 1
            Dim xlen As Double = objRoom.RoomLength
            Dim ywid As Double = objRoom.RoomWidth
            Dim zhgt As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
            ' Horizontal cells are a twentieth of the room: x from the length and z from the
            ' width, each passed through returntoMeter. A room length of 40 gives a 2-unit x cell
            ' before conversion. The vertical y cell is a fixed 2 units, the largest of the three
            ' levels.
            grid.grid_size_x = returntoMeter(CDbl(xlen / 20))
            grid.grid_size_y = returntoMeter(2)
            grid.grid_size_z = returntoMeter(CDbl(ywid / 20))

            grid.no_group_ogrids = 0
            grid.plate_join_tolerance = 0
            grid.cartesian = 0
            grid.min_cylinder_face = 2
            grid.max_ratio = 6
            grid.no_ogrids = 0
            grid.height_max = 0
            grid.min_elements_gap = 2
            grid.min_triangle_face = 2
            grid.ignore_globals = 0
            grid.ignore_perobject = 1
            grid.max_ogrid = 0.0001
            grid.min_elements_block = 1
            ' Counts the supplemental cooling objects whose flag is set. If there is at least one,
            ' the coarse level lowers max_ratio from 6 to 4.
            Dim i As Integer, sptcount As Integer
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    sptcount = sptcount + 1
                End If
            Next
            If sptcount > 0 Then
                grid.job_ttol = returntoMeter(1 / 12)
                grid.max_ratio = 4
            Else
                grid.job_ttol = returntoMeter(1 / 4)
            End If
            grid.job_ttol = 0.001
            ' Level 0 tells setMeshParam that coarse settings were chosen. Medium passes 1 and
            ' fine passes 2.
            setMeshParam(0)

        Else

        End If

    End Sub


    ''' <summary>
    ''' Same guard and exclusive checking as the coarse item. This level divides length and width by
    ''' 25, so a 50-unit length gives a 2-unit x cell, with a 1-unit vertical cell. It also raises
    ''' the minimum faces and elements per block to 2 and 3 and stops ignoring per-object settings.
    ''' </summary>
    Private Sub medMesh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles medMesh.Click

        If Not medMesh.Checked Then
            medMesh.Checked = True
            coarseMesh.Checked = False
            fineMesh.Checked = False
            grid.grid_auto = "auto"
            grid.grid_perobject = 1
            grid.grid_usesize_x = 1
            grid.grid_usesize_y = 1
            grid.grid_usesize_z = 1
            Dim xlen As Double = objRoom.RoomLength
            Dim ywid As Double = objRoom.RoomWidth
            Dim zhgt As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
            ' With the same room, medium cells are 20/25 of the coarse size. A 100-unit length
            ' gives 4 units here against 5 at coarse.
            grid.grid_size_x = returntoMeter(CDbl(xlen / 25))
            grid.grid_size_z = returntoMeter(CDbl(ywid / 25))
            grid.grid_size_y = returntoMeter(1)
            grid.no_group_ogrids = 0
            grid.plate_join_tolerance = 0
            grid.cartesian = 0
            grid.min_cylinder_face = 3
            grid.o_groupht = 0.0001
            grid.max_ratio = 2
            grid.no_ogrids = 0
            grid.height_max = 0
            grid.min_elements_gap = 2
            grid.min_triangle_face = 3
            grid.ignore_globals = 0
            grid.ignore_perobject = 0
            grid.max_ogrid = 0.0001
            grid.min_elements_block = 2
            Dim i As Integer, sptcount As Integer
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    sptcount = sptcount + 1
                End If
            Next
            If sptcount > 0 Then
                grid.job_ttol = 0.001
            Else
                grid.job_ttol = 0.001
            End If
            setMeshParam(1)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The finest level divides length and width by 30 and halves the vertical cell to 1/2 unit. A
    ''' 60-unit length gives a 2-unit x cell. The other counts match the medium level, except that
    ''' max_ratio is 4 and o_groupht is 0.001.
    ''' </summary>
    Private Sub fineMesh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fineMesh.Click

        If Not fineMesh.Checked Then

            fineMesh.Checked = True
            coarseMesh.Checked = False
            medMesh.Checked = False
            grid.grid_auto = "auto"
            grid.grid_perobject = 1
            grid.grid_usesize_x = 1
            grid.grid_usesize_y = 1
            grid.grid_usesize_z = 1
            Dim xlen As Double = objRoom.RoomLength
            Dim ywid As Double = objRoom.RoomWidth
            Dim zhgt As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
            grid.grid_size_x = returntoMeter(CDbl(xlen / 30))
            grid.grid_size_z = returntoMeter(CDbl(ywid / 30))
            grid.grid_size_y = returntoMeter(1 / 2)
            grid.no_group_ogrids = 0
            grid.plate_join_tolerance = 0
            grid.cartesian = 0
            grid.min_cylinder_face = 3
            grid.max_ratio = 4
            grid.no_ogrids = 0
            grid.height_max = 0
            grid.min_elements_gap = 2
            grid.min_triangle_face = 3
            grid.ignore_globals = 0
            grid.ignore_perobject = 0
            grid.max_ogrid = 0.0001
            grid.min_elements_block = 2
            grid.o_groupht = 0.001
            Dim i As Integer, sptcount As Integer
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    sptcount = sptcount + 1
                End If
            Next
            If sptcount > 0 Then

                grid.job_ttol = returntoMeter(1 / 12)
            Else
                grid.job_ttol = returntoMeter(1 / 4)
            End If
            grid.job_ttol = 0.001
            setMeshParam(2)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' The export needs a saved project name. With no name, Save As runs first. If there is still
    ''' no name afterwards, for example because the user cancelled, the handler stops before
    ''' exporting or launching anything.
    ''' </summary>
    Private Sub loadinAirPak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles loadinAirPak.Click

        If fname = "" Then
            saveAsMenu_Click(sender, e)
        End If

        If fname <> "" Then

            ' CreateDirectory does nothing when Export already exists. airPakName gets that folder
            ' path with a trailing backslash. view_mode is true only while airpakMod_Click runs,
            ' so that export sees view mode and later code does not.
            System.IO.Directory.CreateDirectory(System.IO.Directory.GetCurrentDirectory().ToString() & "\Export")
            airPakName = System.IO.Directory.GetCurrentDirectory().ToString() & "\Export\"
            view_mode = True
            airpakMod_Click(sender, e)
            view_mode = False
        Else
            Exit Sub
        End If
        Dim am As New System.Diagnostics.ProcessStartInfo
        Dim amRun As New System.Diagnostics.Process
        ' Saves the current value of the root environment variable, points it at the viewer folder
        ' under AppDir so the started process inherits it, and restores the saved value after the
        ' start attempt. The restore runs after the Try block, so it happens on failure as well.
        Dim ap_root As String = Environment.GetEnvironmentVariable("AIRPAK_ROOT")
        SetEnvironmentVariable("AIRPAK_ROOT", AppDir & "\Fluent.Inc\Viewer")

        am.FileName = AppDir & "\Fluent.Inc\Viewer\bin.win40\airpak.exe"
        am.WorkingDirectory = Directory.GetCurrentDirectory()
        ' The working directory is the current directory, so the relative argument "Export" names
        ' the folder that was just written. The process window starts hidden.
        am.Arguments = "-viewer Export"
        am.WindowStyle = ProcessWindowStyle.Hidden


        Try
            amRun = System.Diagnostics.Process.Start(am)
            ' Keeps the started process's id in airId. If Start throws, airId keeps its earlier
            ' value.
            airId = amRun.Id
        Catch ex As Exception
            ' A failed start shows the full exception text in a message box instead of passing the
            ' error on.
            MsgBox(ex.ToString)
        End Try
        SetEnvironmentVariable("AIRPAK_ROOT", ap_root)

    End Sub

    ''' <summary>
    ''' All of the snap handling is done by setTheSnapOptions.
    ''' </summary>
    Private Sub snapValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles snapValue.Click

        setTheSnapOptions()

    End Sub

    ''' <summary>
    ''' Acts only when not already checked. It sets TILE_SIZE to 2, then selects the room, refreshes
    ''' its fields and runs updateBttn_Click so the room takes the new tile size. Finally it hides
    ''' the edit panel and clears the selection.
    ''' </summary>
    Private Sub ftTile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ftTile.Click
        If Not ftTile.Checked Then

            ftTile.Checked = True
            mmTile.Checked = False
            TILE_SIZE = 2
            DesignSurface1.SelectedObject = roomGraphicobject
            editroomupdate()
            updateBttn_Click(sender, e)
            editPanel.Visible = False
            DesignSurface1.SelectedObject = Nothing

        Else

        End If
    End Sub

    Private Sub mmTile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmTile.Click
        If Not mmTile.Checked Then
            ftTile.Checked = False
            mmTile.Checked = True
            ' TILE_SIZE here is 600 converted by returntofeetindex with unit index 4. The rest
            ' matches ftTile_Click: refresh the room, apply it, then hide the panel and clear the
            ' selection.
            TILE_SIZE = returntofeetindex(600, 4)
            DesignSurface1.SelectedObject = roomGraphicobject
            editroomupdate()
            updateBttn_Click(sender, e)
            editPanel.Visible = False
            DesignSurface1.SelectedObject = Nothing

        Else

        End If
    End Sub

    ''' <summary>
    ''' All unit handlers below follow one pattern. They read the value in its old unit index,
    ''' convert it to feet, convert that to the newly chosen index, and only then store the new
    ''' index. Reversing the last two steps would convert the next change from the wrong unit. The
    ''' type check makes sure SupCool_id refers to a supplemental cooling object.
    ''' </summary>
    Private Sub editXDVStartXunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDVStartXunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "supcool" Then
            SupCoolobject(SupCool_id).XDV.sx = returnUsingUnit(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), editXDVStartXunit.SelectedIndex)
            SupCoolobject(SupCool_id).XDV.sxunit = editXDVStartXunit.SelectedIndex
            ' Only the text box is rounded, to 2 decimals; the stored value keeps full precision.
            ' For example, 1.23456 is shown as "1.23" but stays 1.23456.
            editXDVStartX.Text = CStr(Math.Round(SupCoolobject(SupCool_id).XDV.sx, 2))
        End If
    End Sub

    ''' <summary>
    ''' Same conversion as the XDV start X handler, applied to the XDO start X value and its own
    ''' unit index.
    ''' </summary>
    Private Sub editXDOStartXunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDOStartXunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "supcool" Then
            SupCoolobject(SupCool_id).XDO.sx = returnUsingUnit(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), editXDOStartXunit.SelectedIndex)
            SupCoolobject(SupCool_id).XDO.sxunit = editXDOStartXunit.SelectedIndex
            editXDOStartX.Text = CStr(Math.Round(SupCoolobject(SupCool_id).XDO.sx, 2))
        End If
    End Sub

    ''' <summary>
    ''' Converts the XDV start Z value and updates its unit index, with the display again rounded to
    ''' 2 decimals.
    ''' </summary>
    Private Sub editXDVStartZunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDVStartZunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "supcool" Then
            SupCoolobject(SupCool_id).XDV.sz = returnUsingUnit(returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit), editXDVStartZunit.SelectedIndex)
            SupCoolobject(SupCool_id).XDV.szunit = editXDVStartZunit.SelectedIndex
            editXDVStartZ.Text = CStr(Math.Round(SupCoolobject(SupCool_id).XDV.sz, 2))
        End If
    End Sub

    ''' <summary>
    ''' Converts the XDO start Z value from its previous unit to the new one via feet.
    ''' </summary>
    Private Sub editXDOStartZunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDOStartZunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "supcool" Then
            SupCoolobject(SupCool_id).XDO.sz = returnUsingUnit(returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit), editXDOStartZunit.SelectedIndex)
            SupCoolobject(SupCool_id).XDO.szunit = editXDOStartZunit.SelectedIndex
            editXDOStartZ.Text = CStr(Math.Round(SupCoolobject(SupCool_id).XDO.sz, 2))
        End If
    End Sub

    ''' <summary>
    ''' Converts the XDV start Y value. Each axis keeps its own unit index, so the axes can use
    ''' different units.
    ''' </summary>
    Private Sub editXDVStartYunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDVStartYunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "supcool" Then
            SupCoolobject(SupCool_id).XDV.sy = returnUsingUnit(returntofeetindex(SupCoolobject(SupCool_id).XDV.sy, SupCoolobject(SupCool_id).XDV.syunit), editXDVStartYunit.SelectedIndex)
            SupCoolobject(SupCool_id).XDV.syunit = editXDVStartYunit.SelectedIndex
            editXDVStartY.Text = CStr(Math.Round(SupCoolobject(SupCool_id).XDV.sy, 2))
        End If
    End Sub

    ''' <summary>
    ''' Converts the XDO start Y value, the last of the six supplemental cooling start-point unit
    ''' handlers.
    ''' </summary>
    Private Sub editXDOStartYunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDOStartYunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "supcool" Then
            SupCoolobject(SupCool_id).XDO.sy = returnUsingUnit(returntofeetindex(SupCoolobject(SupCool_id).XDO.sy, SupCoolobject(SupCool_id).XDO.syunit), editXDOStartYunit.SelectedIndex)
            SupCoolobject(SupCool_id).XDO.syunit = editXDOStartYunit.SelectedIndex
            editXDOStartY.Text = CStr(Math.Round(SupCoolobject(SupCool_id).XDO.sy, 2))
        End If
    End Sub

    ''' <summary>
    ''' Grill values are shown rounded to 4 decimals rather than 2. For example, 1.23456 is shown as
    ''' "1.2346".
    ''' </summary>
    Private Sub editGrilStartXunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editGrilStartXunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "GRILL" Then
            grilobject(Gril_id).xdist = returnUsingUnit(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), editGrilStartXunit.SelectedIndex)
            grilobject(Gril_id).xunit = editGrilStartXunit.SelectedIndex
            editGrilStartX.Text = CStr(Math.Round(grilobject(Gril_id).xdist, 4))
        End If
    End Sub

    ''' <summary>
    ''' Converts the grill's Z distance using its own zunit, independent of the X distance unit.
    ''' </summary>
    Private Sub editGrilStartZunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editGrilStartZunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "GRILL" Then
            grilobject(Gril_id).zdist = returnUsingUnit(returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit), editGrilStartZunit.SelectedIndex)
            grilobject(Gril_id).zunit = editGrilStartZunit.SelectedIndex
            editGrilStartZ.Text = CStr(Math.Round(grilobject(Gril_id).zdist, 4))
        End If
    End Sub

    ''' <summary>
    ''' Converts the grill length from lunit to the new index and shows it rounded to 4 decimals.
    ''' </summary>
    Private Sub editGrillunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editGrillunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "GRILL" Then
            grilobject(Gril_id).len = returnUsingUnit(returntofeetindex(grilobject(Gril_id).len, grilobject(Gril_id).lunit), editGrillunit.SelectedIndex)
            grilobject(Gril_id).lunit = editGrillunit.SelectedIndex
            editGrilLen.Text = CStr(Math.Round(grilobject(Gril_id).len, 4))
        End If
    End Sub

    ''' <summary>
    ''' Converts the grill width from wunit in the same way as the length.
    ''' </summary>
    Private Sub editGrilwunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editGrilwunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "GRILL" Then
            grilobject(Gril_id).wid = returnUsingUnit(returntofeetindex(grilobject(Gril_id).wid, grilobject(Gril_id).wunit), editGrilwunit.SelectedIndex)
            grilobject(Gril_id).wunit = editGrilwunit.SelectedIndex
            editGrilWid.Text = CStr(Math.Round(grilobject(Gril_id).wid, 4))
        End If
    End Sub


    ''' <summary>
    ''' Runs only while the room is selected. It converts the return plenum height to the new unit.
    ''' </summary>
    Private Sub returnPlenhtunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles returnPlenhtunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "ROOM" Then
            objRoom.RetPlenumhtinput = returnUsingUnit(returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), returnPlenhtunit.SelectedIndex)
            objRoom.RetPlenumhtunit = returnPlenhtunit.SelectedIndex
            returnPlenht.Text = CStr(Math.Round(objRoom.RetPlenumhtinput, 4))
            ' A non-raised floor with room return forces the plenum height to 0, in both the text
            ' box and the stored value, whatever unit was chosen.
            If nonRaisedFloor.Checked And roomReturn.Checked Then
                returnPlenht.Text = CStr(0)
                objRoom.RetPlenumhtinput = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the cylinder radius of the current block and then calls editblockupdate. The X
    ''' centre, Z centre and height handlers do not make that call.
    ''' </summary>
    Private Sub editBlockRadUnit_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockRadUnit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "BLOCK" Then
            blockObject(Block_id).cyl.Rad = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit), editBlockRadUnit.SelectedIndex)
            blockObject(Block_id).cyl.rUnit = editBlockRadUnit.SelectedIndex
            editBlockRad.Text = CStr(Math.Round(blockObject(Block_id).cyl.Rad, 4))
            editblockupdate()
        End If
    End Sub

    ''' <summary>
    ''' Converts the cylinder X centre using xUnit. The field is refreshed but editblockupdate is
    ''' not called.
    ''' </summary>
    Private Sub editBlockXcentUnit_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockXcentUnit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "BLOCK" Then
            blockObject(Block_id).cyl.Xcent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), editBlockXcentUnit.SelectedIndex)
            blockObject(Block_id).cyl.xUnit = editBlockXcentUnit.SelectedIndex
            editBlockXcent.Text = CStr(Math.Round(blockObject(Block_id).cyl.Xcent, 4))
        End If
    End Sub

    ''' <summary>
    ''' Converts the cylinder Z centre using zunit and shows it rounded to 4 decimals.
    ''' </summary>
    Private Sub editBlockZcentUnit_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockZcentUnit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "BLOCK" Then
            blockObject(Block_id).cyl.zcent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit), editBlockZcentUnit.SelectedIndex)
            blockObject(Block_id).cyl.zunit = editBlockZcentUnit.SelectedIndex
            editBlockZcent.Text = CStr(Math.Round(blockObject(Block_id).cyl.zcent, 4))
        End If
    End Sub

    ''' <summary>
    ''' Converts the cylinder Y centre and, like the radius handler, then calls editblockupdate.
    ''' </summary>
    Private Sub editBlockYcentUnit_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockYcentUnit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "BLOCK" Then
            blockObject(Block_id).cyl.Ycent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Ycent, blockObject(Block_id).cyl.yUnit), editBlockYcentUnit.SelectedIndex)
            blockObject(Block_id).cyl.yUnit = editBlockYcentUnit.SelectedIndex
            editBlockYcent.Text = CStr(Math.Round(blockObject(Block_id).cyl.Ycent, 4))
            editblockupdate()
        End If
    End Sub

    ''' <summary>
    ''' Converts the cylinder height using hUnit and updates only the height text box.
    ''' </summary>
    Private Sub editBlockHghCylUnit_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockHghCylUnit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "BLOCK" Then
            blockObject(Block_id).cyl.height = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.height, blockObject(Block_id).cyl.hUnit), editBlockHghCylUnit.SelectedIndex)
            blockObject(Block_id).cyl.hUnit = editBlockHghCylUnit.SelectedIndex
            editBlockHgh.Text = CStr(Math.Round(blockObject(Block_id).cyl.height, 4))
        End If
    End Sub


    ''' <summary>
    ''' A second control for the cylinder radius. It converts the same Rad and rUnit as
    ''' editBlockRadUnit but writes to editcylyzplanerinput. Because both controls share rUnit, each
    ''' conversion starts from whichever unit either control set last.
    ''' </summary>
    Private Sub editcylyzplanerunit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylyzplanerunit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If DesignSurface1.SelectedObject.Type = "BLOCK" Then
            blockObject(Block_id).cyl.Rad = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit), editcylyzplanerunit.SelectedIndex)
            blockObject(Block_id).cyl.rUnit = editcylyzplanerunit.SelectedIndex
            editcylyzplanerinput.Text = CStr(Math.Round(blockObject(Block_id).cyl.Rad, 4))
            editblockupdate()
        End If
    End Sub

End Class
