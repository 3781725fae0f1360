' Handles the File menu's new-session and open commands, and keeps edited dimensions of baffles,
' tiles and racks consistent when their unit selectors change. The new-session path clears every
' object array, count, name box, grid list and design-surface object, then re-runs Form1_Load so
' the form starts from its initial state. Each unit handler reads the surface's selected object
' and writes into the array slot given by Baffle_id, Tile_id or Rack_id, so those indices must
' already point at that object. The tile-number handler draws a highlight over one tile of a tile
' row and loads that tile's stored settings into the edit controls.
Imports GraphicObjects
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Resources
Imports Welvoro.Packaging
Imports Welvoro.Comm
Imports Welvoro.Comm.Base
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Commands
Imports Welvoro.Comm.Interfaces
Imports Welvoro.Comm.Gui
Imports Welvoro.Comm.Enums
Imports Welvoro.CoolSim.Enums
Imports Welvoro.CoolSim.Base
Imports Welvoro.CoolSim.Interfaces

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Resets the whole session only after the user confirms with OK; Cancel leaves every field,
    ''' object and open form untouched.
    ''' </summary>
    Private Sub newMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles newMenu.Click

        Dim start As MsgBoxResult
        start = MsgBox("Are you sure you want to start a new session?", MsgBoxStyle.OkCancel, "Start New Session")

        If start = MsgBoxResult.Ok Then

            ' Restores the advanced post-processing parameters before the rest of the reset, so a
            ' new session does not carry over earlier settings.
            RestoreDefaultToAdvPostProPara()

            editRacktype.Enabled = True

            GroupBox11.Enabled = True
            cableUnderRack.Enabled = True
            GroupBox31.Enabled = True

            ' The duct and parametric-simulation lists get fresh empty lists, but the rack-info
            ' list is set to Nothing, so later code must allow for a missing rack list.
            ArrAllDuctInfo = New ArrayList
            ArrAllRackInfo = Nothing
            ArrAllParaSim = New ArrayList
            btnDuct.Enabled = True
            lblParaSim.Visible = False
            cmbParaSimForCV.Visible = False

            ' These flags return to their start state; move_intersect is the only one turned on,
            ' so a new session starts in move mode rather than create or copy.
            justflag = False
            editmcp = False
            create_intersect = False
            copy_intersect = False
            move_intersect = True

            fname = Nothing
            lname = Nothing
            pname = Nothing
            tName = Nothing

            pan = False
            supcoolOn = False
            DesignSurface1.Cursor = System.Windows.Forms.Cursors.Cross
            ' Each object array is cleared using its current count before the counts are zeroed
            ' below; zeroing first would pass a length of 0 and leave the old objects in place.
            Array.Clear(crackObject, 0, crack_count)
            Array.Clear(rackObject, 0, rack_count)
            Array.Clear(blockObject, 0, block_count)
            Array.Clear(tileobject, 0, tile_count)
            Array.Clear(grilobject, 0, gril_count)
            arlBaffleObject.Clear() 'array containing baffle objects
            Array.Clear(cableObject, 0, cable_count)
            Array.Clear(SupCoolobject, 0, SupCool_count)

            ' Name boxes return to suffix 0, matching the counts reset just below, so the next
            ' objects created are numbered from the start.
            crackName.Text = "CRAC_0" 'resetting the crack name
            rackname.Text = "RackRow_0" 'resetting the Rack name
            tileName.Text = "TileRow_0"
            blockName.Text = "Block_0"
            baffleName.Text = "Baffle_0"
            createCableName.Text = "Cable_0"
            createSupName.Text = "Sup_Cool_0"
            initGril()

            ' Every object counter is zeroed so new objects are stored again from slot 0 of their
            ' arrays.
            room_count = 0
            crack_count = 0 'reinitializing the crack count
            rack_count = 0  'reinitializing the rack count
            tile_count = 0
            block_count = 0
            baffle_count = 0
            cable_count = 0
            gril_count = 0
            SupCool_count = 0
            testing = False
            flag = True

            ' The temporary block preview is removed from the surface and its reference dropped,
            ' so a later preview does not try to delete a shape that no longer exists.
            If (dummyblock IsNot Nothing) Then
                DesignSurface1.DeleteObject(dummyblock)
                dummyblock = Nothing
            End If

            ' The grid, row and column object lists are emptied together with their counters.
            arlGridObject1.Clear()
            arlRowObject.Clear()
            arlColObject.Clear()

            gridObjectCount = 0
            rowObjectCount = 0
            gridObjectCount = 0

            Dim i As Integer

            ' Walks the surface's drawing list and deletes each object whose Type is "DUCT" before
            ' the full clear that follows.
            For i = 0 To DesignSurface1.drawingObjects.Count - 1
                gObject = DesignSurface1.drawingObjects.Item(i)
                If Not (gObject Is Nothing) Then
                    If (gObject.Type = "DUCT") Then
                        DesignSurface1.DeleteObject(gObject)
                    End If
                End If
            Next

            ' Removes every remaining object from the design surface, and the selection is cleared
            ' next so no edit handler still refers to a deleted object.
            DesignSurface1.DeleteAllObjects()

            DesignSurface1.SelectedObject = Nothing
            editobjTypeInput.Items.Clear()
            cmbRacksForAdaptive.Items.Clear()

            ' The edit block radius box is reset to 1.
            editBlockRad.Text = 1

            ' Application.OpenForms.Item returns Nothing when no open form has that name, so the
            ' duct input window is closed and disposed only if it is open.
            Dim ductInputFormExists As Form = New Form
            ductInputFormExists = Application.OpenForms.Item("DuctInputForm")
            If Not (ductInputFormExists Is Nothing) Then
                ductInputFormExists.Close()
                ductInputFormExists.Dispose()
            End If

            If Not (Defaultfrm Is Nothing) Then
                Defaultfrm.Close()
                Defaultfrm.Dispose()
            End If

            ''Set the parametric simulation flag to 0
            ParaSimFlag = 0

            ' The parametric-simulation count is zeroed along with the flag above, then Form1_Load
            ' runs with the same sender and arguments to rebuild the start-up state on the emptied
            ' form.
            ParaSimCount = 0
            Form1_Load(sender, e)

            ' The shared description and the local copy are both emptied so the new session does
            ' not save the previous one's text.
            DescriptionModule.Description = ""
            description = ""
        End If

    End Sub

    ''' <summary>
    ''' Opening a file is passed straight to OLD_openMenu_Click with the same sender and arguments.
    ''' </summary>
    Private Sub openMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles openMenu.Click
        OLD_openMenu_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Converts the stored start X to the newly picked unit. The value goes through
    ''' returntofeetindex with its old unit index, and that result goes through returnUsingUnit with
    ''' the new index. The unit field is written only after the value is converted, because the
    ''' conversion must read the old unit.
    ''' </summary>
    Private Sub editbafflestartXUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbafflestartXUnit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "BAFFLE") Then
                arlBaffleObject(Baffle_id).Sx = returnUsingUnit(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit), editbafflestartXUnit.SelectedIndex)
                arlBaffleObject(Baffle_id).SxUnit = editbafflestartXUnit.SelectedIndex
                ' Only the text box is rounded to 4 places. The stored value keeps full precision,
                ' so switching units back and forth does not build up rounding error.
                editbafflestartX.Text = Math.Round(arlBaffleObject(Baffle_id).Sx, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same conversion as the start-X handler, applied to the baffle's end X and its unit index.
    ''' </summary>
    Private Sub editbaffleendxUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbaffleEndXUnit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "BAFFLE") Then
                arlBaffleObject(Baffle_id).Ex = returnUsingUnit(returntofeetindex(arlBaffleObject(Baffle_id).Ex, arlBaffleObject(Baffle_id).ExUnit), editbaffleEndXUnit.SelectedIndex)
                arlBaffleObject(Baffle_id).ExUnit = editbaffleEndXUnit.SelectedIndex
                editbaffleEndX.Text = Math.Round(arlBaffleObject(Baffle_id).Ex, 4)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same conversion applied to the baffle's start Y. SyUnit is updated after conversion so the
    ''' next change starts from the unit now shown.
    ''' </summary>
    Private Sub editbafflestartyUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbafflestartYUnit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "BAFFLE") Then
                arlBaffleObject(Baffle_id).Sy = returnUsingUnit(returntofeetindex(arlBaffleObject(Baffle_id).Sy, arlBaffleObject(Baffle_id).SyUnit), editbafflestartYUnit.SelectedIndex)
                arlBaffleObject(Baffle_id).SyUnit = editbafflestartYUnit.SelectedIndex
                editbafflestartY.Text = Math.Round(arlBaffleObject(Baffle_id).Sy, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same conversion applied to the baffle's end Y and EyUnit.
    ''' </summary>
    Private Sub editbaffleendyUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbaffleEndYUnit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "BAFFLE") Then
                arlBaffleObject(Baffle_id).Ey = returnUsingUnit(returntofeetindex(arlBaffleObject(Baffle_id).Ey, arlBaffleObject(Baffle_id).EyUnit), editbaffleEndYUnit.SelectedIndex)
                arlBaffleObject(Baffle_id).EyUnit = editbaffleEndYUnit.SelectedIndex
                editbaffleEndY.Text = Math.Round(arlBaffleObject(Baffle_id).Ey, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same conversion applied to the baffle's start Z and SzUnit.
    ''' </summary>
    Private Sub editbafflestartzUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbafflestartZUnit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "BAFFLE") Then
                arlBaffleObject(Baffle_id).Sz = returnUsingUnit(returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit), editbafflestartZUnit.SelectedIndex)
                arlBaffleObject(Baffle_id).SzUnit = editbafflestartZUnit.SelectedIndex
                editbafflestartZ.Text = Math.Round(arlBaffleObject(Baffle_id).Sz, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same conversion applied to the baffle's end Z and EzUnit, then the rounded value is shown.
    ''' </summary>
    Private Sub editbaffleendzUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbaffleEndZUnit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "BAFFLE") Then
                arlBaffleObject(Baffle_id).Ez = returnUsingUnit(returntofeetindex(arlBaffleObject(Baffle_id).Ez, arlBaffleObject(Baffle_id).EzUnit), editbaffleEndZUnit.SelectedIndex)
                arlBaffleObject(Baffle_id).EzUnit = editbaffleEndZUnit.SelectedIndex
                editbaffleEndZ.Text = Math.Round(arlBaffleObject(Baffle_id).Ez, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles a new racks-per-row value for the selected rack row, then applies it through
    ''' updateBttn_Click. CDbl raises an exception if the text is not numeric, and this handler does
    ''' not catch it.
    ''' </summary>
    Private Sub editRackNum_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            Dim numTemp As Integer = rackObject(Rack_id).num

            ' The alignment selector is reloaded from the stored rack row before the update, so
            ' updateBttn_Click works with the row's own alignment.
            editRackAlign.SelectedIndex = rackObject(Rack_id).rackAlign

            If CDbl(editracknum.Text) > 0 Then
                'Set posn number to 0 if decreasing number of racks in row and indsingleton is true
                If (rackObject(Rack_id).inds = True) Then
                    ' When single racks are edited, a position index that would fall outside the
                    ' new count is reset to 0. For example, with 5 racks and position index 4
                    ' selected, changing the count to 3 gives 4 >= 3, so the selection moves to 0.
                    Dim rackNumber As Integer = editRackNumber.SelectedIndex
                    If rackNumber >= CDbl(editracknum.Text) Then
                        editRackNumber.SelectedIndex = 0
                    End If
                End If

                updateBttn_Click(sender, e)
            Else
                ' A count of zero or less is rejected, and the text is restored from the stored
                ' rack count so the invalid value is never applied.
                MsgBox("Number of Racks in a Row of Rack can not be less than or equal to 0", MsgBoxStyle.Information)
                editracknum.Text = rackObject(Rack_id).num
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts the tile row's X distance from its stored unit to the newly selected one, then
    ''' records the new unit index so the next conversion starts from it.
    ''' </summary>
    Private Sub edittileXDistUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editTileXDistUnit.SelectedIndexChanged

        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "TILE") Then
                tileobject(Tile_id).xdist = returnUsingUnit(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit), editTileXDistUnit.SelectedIndex)
                tileobject(Tile_id).xunit = editTileXDistUnit.SelectedIndex
                editTileXDistInput.Text = Math.Round(tileobject(Tile_id).xdist, 4)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same conversion for the tile row's Z distance and zunit. Only the displayed text is rounded.
    ''' </summary>
    Private Sub edittilezDistUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editTileZDistUnit.SelectedIndexChanged

        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "TILE") Then
                tileobject(Tile_id).zdist = returnUsingUnit(returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit), editTileZDistUnit.SelectedIndex)
                tileobject(Tile_id).zunit = editTileZDistUnit.SelectedIndex
                editTileZDistInput.Text = Math.Round(tileobject(Tile_id).zdist, 4)
            End If
        End If

    End Sub


    ''' <summary>
    ''' The rack handlers below follow the same convert-then-record order as the baffle handlers,
    ''' each using the matching unit field of rackObject(Rack_id).
    ''' </summary>
    Private Sub editRackXDistUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackXDistUnit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "RACK") Then
                rackObject(Rack_id).xPos = returnUsingUnit(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), editRackXDistUnit.SelectedIndex)  'obtain the x-distance in feet and then convert to the desired unit
                rackObject(Rack_id).xunit = editRackXDistUnit.SelectedIndex  'assign the index of the current list(which corresponds to the desired unit) to rack's x-distance unit
                editRackXDistInput.Text = Math.Round(rackObject(Rack_id).xPos, 4)
            End If
        End If
    End Sub

    Private Sub editrackzdistunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackZDistUnit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "RACK") Then
                rackObject(Rack_id).zPos = returnUsingUnit(returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit), editRackZDistUnit.SelectedIndex) 'obtain the z-distance in feet and then convert to the desired unit
                rackObject(Rack_id).zunit = editRackZDistUnit.SelectedIndex 'assign the index of the current list(which corresponds to the desired unit) to rack's z-distance unit
                editRackZDistInput.Text = Math.Round(rackObject(Rack_id).zPos, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the rack row's length from lunit to the newly chosen unit.
    ''' </summary>
    Private Sub editracklunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRacklunit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "RACK") Then
                rackObject(Rack_id).length = returnUsingUnit(returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit), editRacklunit.SelectedIndex)
                rackObject(Rack_id).lunit = editRacklunit.SelectedIndex
                editRackLen.Text = Math.Round(rackObject(Rack_id).length, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the rack's VEDLength from VEDLengthunit to the newly chosen unit.
    ''' </summary>
    Private Sub editRackVEDLengthUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackVEDLengthUnit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "RACK") Then
                rackObject(Rack_id).VEDLength = returnUsingUnit(returntofeetindex(rackObject(Rack_id).VEDLength, rackObject(Rack_id).VEDLengthunit), editRackVEDLengthUnit.SelectedIndex)
                rackObject(Rack_id).VEDLengthunit = editRackVEDLengthUnit.SelectedIndex
                editRackVEDLength.Text = Math.Round(rackObject(Rack_id).VEDLength, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the rack row's width from wunit to the newly chosen unit.
    ''' </summary>
    Private Sub editrackwunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackwunit.SelectedIndexChanged
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "RACK") Then
                rackObject(Rack_id).width = returnUsingUnit(returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit), editRackwunit.SelectedIndex)
                rackObject(Rack_id).wunit = editRackwunit.SelectedIndex
                editRackWid.Text = Math.Round(rackObject(Rack_id).width, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the rack row's height from hunit to the newly chosen unit.
    ''' </summary>
    Private Sub editrackhunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackhunit.SelectedIndexChanged

        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then
            If (DesignSurface1.SelectedObject.Type = "RACK") Then
                rackObject(Rack_id).height = returnUsingUnit(returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit), editRackhunit.SelectedIndex)
                rackObject(Rack_id).hunit = editRackhunit.SelectedIndex
                editRackHgh.Text = Math.Round(rackObject(Rack_id).height, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Highlights one tile inside the selected tile row and loads that tile's stored settings. The
    ''' chosen list index serves both as the tile's position in the row and as the index into the
    ''' per-tile arrays.
    ''' </summary>
    Private Sub editTileNumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tileIndex As Integer = editTileNumber.SelectedIndex 'Stores the tile index number which gets selected
        'Erases the dummy tile made to show the tile number
        If (dummytile1 IsNot Nothing) Then
            DesignSurface1.DeleteObject(dummytile1)
            dummytile1 = Nothing
        End If

        'Erases the dummy tile made to show the tile number
        If (dummytile2 IsNot Nothing) Then
            DesignSurface1.DeleteObject(dummytile2)
            dummytile2 = Nothing
        End If

        '' Draw the corresponding tile number image when number selected from the list
        If (Not (DesignSurface1.SelectedObject Is Nothing)) Then

            ' Runs only in individual-tile mode with a tile row selected. Otherwise the old
            ' highlights are still removed above, but nothing new is drawn.
            If (editindividualtile.Checked = True And DesignSurface1.SelectedObject.Type = "TILE") Then

                Dim xpos As Double = DesignSurface1.SelectedObject.X
                Dim ypos As Double = DesignSurface1.SelectedObject.Y
                Dim width As Double = DesignSurface1.SelectedObject.Width
                Dim height As Double = DesignSurface1.SelectedObject.Height

                ' With align 0 the row is split along its width, otherwise along its height. For
                ' example, a width of 120 with num 4 and tileIndex 2 gives a tile width of 30 at
                ' xpos + 60.
                If (tileobject(Tile_id).align = 0) Then
                    width = DesignSurface1.SelectedObject.Width / tileobject(Tile_id).num
                    xpos = xpos + (tileIndex * width)
                Else
                    height = DesignSurface1.SelectedObject.Height / tileobject(Tile_id).num
                    ypos = ypos + (tileIndex * height)
                End If

                ' The highlight rectangle is drawn through drawtile.
                drawtile(xpos, ypos, width, height)

                ' Display tile specifications
                editTileOpenAreaUnit.SelectedIndex = tileobject(Tile_id).perOpenAreaUnit(tileIndex)
                editTileopenAreaInput.Text = tileobject(Tile_id).perOpenArea(tileIndex)
                ' Adaptive settings are loaded only when the tile's flag is 1. Otherwise the box
                ' is unchecked and the rack, sensor height and unit controls keep whatever they
                ' showed before.
                If (tileobject(Tile_id).AdaptiveTileFlag(tileIndex) = 1) Then
                    chkAdaptiveTile.Checked = True
                    cmbRacksForAdaptive.SelectedItem = tileobject(Tile_id).RackName(tileIndex)
                    txtSensorHgh.Text = Math.Round(tileobject(Tile_id).SensorHeight(tileIndex), 3)
                    ' SensorIndex is set to the stored unit before the unit combo is changed, so
                    ' both hold the same index.
                    SensorIndex = tileobject(Tile_id).SensorHghUnit(tileIndex)
                    cmbSensorHghUnit.SelectedIndex = tileobject(Tile_id).SensorHghUnit(tileIndex)
                Else
                    chkAdaptiveTile.Checked = False
                End If

                Dim temp As Object = DesignSurface1.SelectedObject

                DesignSurface1.SelectedObject = Nothing 'Deselecting the tiles from framework to avoid wrong grid in get grideditdata()
                editTileMake.SelectedItem = tileobject(Tile_id).tileMake(tileIndex)
                ' Change types according to selected make
                If (editTileMake.SelectedIndex = 0) Then
                    editTileModel.Items.Clear()
                    editTileModel.Items.Add("GrateAire-24")
                    editTileModel.Items.Add("GrateAire-24-with-damper")
                    editTileModel.Items.Add("Perf800-24")
                    editTileModel.Items.Add("Perf800-24-with-damper")
                    editTileModel.Items.Add("Perf1000-24")
                    editTileModel.Items.Add("Perf1000-24-with-damper")
                    editTileModel.Items.Add("Perf1250-24")
                    editTileModel.Items.Add("Perf1250-24-with-damper")
                    'Disable open area editing for prespecified models
                    editTileopenAreaInput.Enabled = False
                Else
                    editTileModel.Items.Clear()
                    editTileModel.Items.Add("New")
                    'Enable open area editing for other models
                    editTileopenAreaInput.Enabled = True
                End If

                ' The model list must be filled before this line so the tile's stored model can be
                ' found among the items and selected.
                editTileModel.SelectedItem = tileobject(Tile_id).tileModel(tileIndex)

                ' The row saved in temp is selected again, so the surface's selection is the same
                ' after the tile controls have been refilled.
                DesignSurface1.SelectedObject = temp 'set original selected object
            End If
        End If

    End Sub

    ''' <summary>
    ''' Activates the debug spec of the current application with the current package's context and
    ''' False. Both casts raise an exception if the application or package is not of the expected
    ''' type.
    ''' </summary>
    Private Sub debugMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debugMenu.Click
        CType(Welvoro.Comm.Singletons.ApplicationManager.Instance.CurrentApplication, Welvoro.CoolSim.CoolSimApplication).DebugSpec.Activate(CType(m_currentPackage, CommBase).CurrentContext, False)
    End Sub

End Class
