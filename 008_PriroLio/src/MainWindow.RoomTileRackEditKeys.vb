' Handles the edit panels for the room, tiles and racks of the design window. Unit combo changes
' convert the shown or stored room sizes. The Enter key in the name, count, position, size and
' airflow boxes checks the typed value; bad input gets a message box and the old value back. Good
' input removes the preview dummy objects from DesignSurface1 and goes to updateBttn_Click, which
' is the one commit point. The handlers share the selected object, the Tile_id/Rack_id indexes
' into tileobject/rackObject, and the dummy previews, and each does nothing while no object is
' selected. With Option Strict Off, comparisons such as Text <= 0 convert the box text to a number
' at run time, so non-numeric text throws instead of showing a message.
Option Strict Off
Option Explicit On

Imports PriroLio.GraphicObjects
Imports PriroLio.MyMath
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Resources
Imports System.Runtime.Serialization.Formatters.Soap

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
#Region "UserCode"

    ''' <summary>
    ''' Commits the edit panel to the model, based on dis_mode1 and dis_mode2. When both are 0 it
    ''' commits at once: SaveTheScratch, updating_obj, then GenrateDuctAll. When dis_mode1 is 0 and
    ''' dis_mode2 is not, it asks before going on. When dis_mode1 is 1 only the final block runs.
    ''' Any other dis_mode1 value commits nothing.
    ''' </summary>
    Private Sub updateBttn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles updateBttn.Click
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If dis_mode1 = 0 Then
                If dis_mode2 = 0 Then
                    SaveTheScratch()
                    updating_obj()
                    GenrateDuctAll()
                Else
                    Dim opn As Integer
                    opn = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                    ' MsgBox returns MsgBoxResult.Ok when OK is chosen. Any other answer
                    ' takes the Else branch, which applies nothing and only returns to the room
                    ' view.
                    If opn = MsgBoxResult.Ok Then
                        SaveTheScratch()

                        ' Both modes are changed before the commit and the save-as. dis_mode1 = 1
                        ' stays unless the file name changes below, so the final dis_mode1 check
                        ' in this method then commits a second time.
                        dis_mode2 = 2
                        dis_mode1 = 1

                        updating_obj()
                        Dim fn As String
                        GenrateDuctAll()
                        ' fname is captured before saveAsMenu_Click, so a changed name afterwards
                        ' can be detected by the comparison further down.
                        fn = fname
                        ' The selection is cleared for the save-as and set back to
                        ' roomGraphicobject right after it.
                        DesignSurface1.SelectedObject = Nothing

                        ' SimName and SimLoc are blanked before the save-as dialog runs.
                        SimName = ""
                        SimLoc = ""

                        Call saveAsMenu_Click(eventSender, eventArgs)

                        DesignSurface1.SelectedObject = roomGraphicobject

                        ' Only the room tab stays visible, and editroomupdate refills it, so the
                        ' panel ends on the room whatever object was being edited.
                        editCrackTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editbaffleTabControl.Visible = False
                        editTileTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editRoomTabControl.Visible = True
                        editroomupdate()

                        editPanel.Visible = False

                        ' A new file name resets both modes to 0 and blanks SimName and SimLoc
                        ' again. That also skips the second commit at the end of the method.
                        If fn <> fname Then
                            dis_mode2 = 0
                            dis_mode1 = 0
                            SimName = ""
                            SimLoc = ""
                        End If
                    Else
                        ' On Cancel the typed edits are not committed. The panel goes back to the
                        ' room view, dis_mode2 becomes 1, and any dummyblock preview is removed
                        ' from the surface.
                        DesignSurface1.SelectedObject = roomGraphicobject
                        editCrackTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editbaffleTabControl.Visible = False
                        editTileTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editRoomTabControl.Visible = True
                        editroomupdate()
                        dis_mode2 = 1

                        If Not dummyblock Is Nothing Then
                            DesignSurface1.DeleteObject(dummyblock)
                            dummyblock = Nothing
                        End If
                    End If
                End If
            End If
            ' Also reached after the OK path above when the file name did not change, since that
            ' path set dis_mode1 to 1.
            If dis_mode1 = 1 Then
                Call SaveTheScratch()
                updating_obj()
                GenrateDuctAll()
            End If
        End If
    End Sub

    'for Room
    Private Sub editroomlenUnit_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles editroomlenUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then
                ' RoomLength goes to returnUsingUnit directly, without returnToFeet, and the
                ' stored length is left unchanged. Only the shown text (rounded to 3 places) and
                ' RoomLUnit change.
                editroomlen.Text = Math.Round(returnUsingUnit(objRoom.RoomLength, editroomlenUnit.SelectedIndex), 3)
                objRoom.RoomLUnit = editroomlenUnit.SelectedItem
            End If
        End If
    End Sub
    Private Sub editroomHghUnit_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles editroomHghUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then
                ' Height is stored in its own unit, so it is first turned to feet with the old
                ' RoomHUnit and then into the newly picked unit. RoomHUnit must be updated only
                ' after this line, or the old value would be read in the wrong unit.
                objRoom.RoomHeight = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit), editroomHghUnit.SelectedIndex)
                objRoom.RoomHUnit = editroomHghUnit.SelectedItem
                editroomHgh.Text = Math.Round(objRoom.RoomHeight, 3)
            End If
        End If
    End Sub
    Private Sub editroomptUnit_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles editroomptUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then
                ' Same order as for room height: convert with the old RoomPUnit first, then store
                ' the new unit.
                objRoom.PlenumHeight = returnUsingUnit(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), editroomptUnit.SelectedIndex)
                objRoom.RoomPUnit = editroomptUnit.SelectedItem
                editroompt.Text = Math.Round(objRoom.PlenumHeight, 3)
            End If
        End If
    End Sub
    Private Sub editroomWidUnit_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles editroomWidUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then
                ' Like length, width is only converted for display; the stored RoomWidth keeps its
                ' value and only RoomWUnit changes.
                editroomWid.Text = Math.Round(returnUsingUnit(objRoom.RoomWidth, editroomWidUnit.SelectedIndex), 3)
                objRoom.RoomWUnit = editroomWidUnit.SelectedItem
            End If
        End If
    End Sub

    'for Tiles
    Private Sub editdummytilename_Keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles editdummyTileName.KeyDown
        ' The text is copied on every key, but the shared handler acts only on Enter, so both name
        ' boxes follow one path.
        editTileName.Text = editdummyTileName.Text
        edittilename_Keydown(sender, e)
    End Sub

    Private Sub edittilename_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editTileName.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim i As Integer
                ' Length is compared with Nothing, which is 0 for an Integer, so this is a
                ' non-empty test.
                If editTileName.Text.Length <> Nothing Then
                    ' The loop includes the tile being edited, so pressing Enter on its unchanged
                    ' name reports a duplicate and restores it. The match reads the text's spaces
                    ' as the underscores they become.
                    For i = 0 To tile_count - 1
                        ' Example: typing "Tile 2" when a tile named "Tile_2" exists counts as a
                        ' duplicate.
                        If editTileName.Text.Replace(" ", "_") = tileobject(i).name Then
                            MsgBox("This name is already associated with other Tile object", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                            ' The box gets back the current tile's stored name, and nothing is
                            ' renamed.
                            editTileName.Text = tileobject(Tile_id).name
                            Return
                        End If
                    Next

                    ' Spaces become underscores before the name is shown and committed.
                    editTileName.Text = editTileName.Text.Replace(" ", "_")

                    ' The old entry is removed from the object list and the new name is added at
                    ' the end, then selected. So a renamed tile moves to the end of the list.
                    editsubobjInput.Items.Remove(editsubobjInput.SelectedItem)
                    editsubobjInput.Items.Add(editTileName.Text)
                    editsubobjInput.SelectedItem = editTileName.Text

                    ' Both tile previews are removed from the surface before the commit.
                    If Not dummytile1 Is Nothing Then
                        DesignSurface1.DeleteObject(dummytile1)
                        dummytile1 = Nothing
                    End If

                    If Not dummytile2 Is Nothing Then
                        DesignSurface1.DeleteObject(dummytile2)
                        dummytile2 = Nothing
                    End If
                    updateBttn_Click(sender, e)
                Else
                    MsgBox("Name of Tile can not be empty, hence name is not changed", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    editTileName.Text = tileobject(Tile_id).name
                End If
            End If
        End If
    End Sub
    Private Sub edittilenum_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' A count of 0 or less is rejected; editTileUpdate reloads the tile fields from
                ' the model.
                If editTileNum.Text <= 0 Then
                    MsgBox("Number of Tiles in a row can not be less than or equal to 0", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    Call editTileUpdate()
                Else
                    ' A row of exactly one tile ticks editindividualtile before the commit.
                    If editTileNum.Text = 1 Then
                        editindividualtile.Checked = True
                    End If

                    updateBttn_Click(sender, e)
                End If
            Else
            End If
        Else
        End If
    End Sub

    Private Sub edittilexdistinput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editTileXDistInput.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' Only negative values are rejected; 0 is accepted as an X position.
                If editTileXDistInput.Text < 0 Then
                    MsgBox("The input value for X Position of a Tile can not be negative", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    Call editTileUpdate()
                Else
                    If Not dummytile1 Is Nothing Then
                        DesignSurface1.DeleteObject(dummytile1)
                        dummytile1 = Nothing
                    End If

                    If Not dummytile2 Is Nothing Then
                        DesignSurface1.DeleteObject(dummytile2)
                        dummytile2 = Nothing
                    End If
                    updateBttn_Click(sender, e)
                End If
            Else
            End If
        Else
        End If
    End Sub
    Private Sub edittilezdistinput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editTileZDistInput.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' Same rule as X: negative rejected, 0 accepted.
                If editTileZDistInput.Text < 0 Then
                    MsgBox("The input value for Z Position of a Tile can not be negative", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    Call editTileUpdate()
                Else
                    If Not dummytile1 Is Nothing Then
                        DesignSurface1.DeleteObject(dummytile1)
                        dummytile1 = Nothing
                    End If

                    If Not dummytile2 Is Nothing Then
                        DesignSurface1.DeleteObject(dummytile2)
                        dummytile2 = Nothing
                    End If
                    updateBttn_Click(sender, e)

                End If
            Else
            End If
        Else
        End If
    End Sub

    'for Racks
    Private Sub editdummyrackname_Keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        ' Copies the text into the real rack name box on every key; the shared handler acts only
        ' on Enter.
        editRackName.Text = editdummyRackName.Text
        editrackname_Keydown(sender, e)
    End Sub

    Private Sub editrackname_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackName.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then

            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim i As Integer
                ' Same rules as for tile names: non-empty text, the loop covers the rack being
                ' edited, and the match reads spaces as the underscores they become.
                If editRackName.Text.Length <> Nothing Then
                    For i = 0 To rack_count - 1
                        If editRackName.Text.Replace(" ", "_") = rackObject(i).name Then
                            MsgBox("This name is already associated with other Rack object", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                            editRackName.Text = rackObject(Rack_id).name
                            Return
                        End If
                    Next

                    editRackName.Text = editRackName.Text.Replace(" ", "_")

                    ' The old name is kept so the same entry can be removed from both
                    ' editsubobjInput and cmbRacksForAdaptive. Both lists then get the new name at
                    ' the end.
                    Dim oldName As Object = editsubobjInput.SelectedItem
                    editsubobjInput.Items.Remove(oldName)
                    editsubobjInput.Items.Add(editRackName.Text)

                    cmbRacksForAdaptive.Items.Remove(oldName)
                    cmbRacksForAdaptive.Items.Add(editRackName.Text)

                    ' Selection is set only after both lists hold the new name.
                    editsubobjInput.SelectedItem = editRackName.Text

                    If Not dummyrack1 Is Nothing Then
                        DesignSurface1.DeleteObject(dummyrack1)
                        dummyrack1 = Nothing
                    End If

                    If Not dummyrack2 Is Nothing Then
                        DesignSurface1.DeleteObject(dummyrack2)
                        dummyrack2 = Nothing
                    End If
                    updateBttn_Click(sender, e)
                Else
                    MsgBox("Name of Rack can not be empty, hence name is not changed", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    editRackName.Text = rackObject(Rack_id).name
                End If
            End If
        End If
    End Sub
    Private Sub editracknum_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editracknum.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim tempRow = rackObject(Rack_id).num
                If editracknum.Text > 0 Then
                    ' For a row of individually set racks, the selected rack index must stay below
                    ' the new count. Example: count lowered from 5 to 3 with index 3 or 4
                    ' selected, so k >= 3 and the selection resets to 0.
                    If rackObject(Rack_id).inds = True Then
                        Dim k = editRackNumber.SelectedIndex
                        If k >= editracknum.Text Then
                            editRackNumber.SelectedIndex = 0
                        End If
                    End If
                    updateBttn_Click(sender, e)
                Else
                    MsgBox("Number of Racks in a Row of Rack can not be less than or equal to 0", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    ' The box gets back the stored count.
                    editracknum.Text = rackObject(Rack_id).num
                End If
            End If
        End If
    End Sub

    Private Sub editrackxdistinput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackXDistInput.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim tempX = rackObject(Rack_id).xPos
                Dim tempXUnit = rackObject(Rack_id).xunit

                ' Negative X is rejected and editrackUpdate reloads the rack fields; 0 is
                ' accepted.
                If editRackXDistInput.Text < 0 Then
                    MsgBox("The input value for X Position of a Rack can not be negative", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    Call editrackUpdate()
                Else
                    If Not dummyrack1 Is Nothing Then
                        DesignSurface1.DeleteObject(dummyrack1)
                        dummyrack1 = Nothing
                    End If

                    If Not dummyrack2 Is Nothing Then
                        DesignSurface1.DeleteObject(dummyrack2)
                        dummyrack2 = Nothing
                    End If
                    updateBttn_Click(sender, e)
                End If
            Else
            End If
        Else
        End If
    End Sub
    Private Sub editrackzdistinput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackZDistInput.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim tempZ = rackObject(Rack_id).zPos
                Dim tempZUnit = rackObject(Rack_id).zunit

                ' Same rule as for rack X.
                If editRackZDistInput.Text < 0 Then
                    MsgBox("The input value for Z Position of a Rack can not be negative", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    Call editrackUpdate()
                Else
                    If Not dummyrack1 Is Nothing Then
                        DesignSurface1.DeleteObject(dummyrack1)
                        dummyrack1 = Nothing
                    End If

                    If Not dummyrack2 Is Nothing Then
                        DesignSurface1.DeleteObject(dummyrack2)
                        dummyrack2 = Nothing
                    End If

                    updateBttn_Click(sender, e)
                End If
            Else
            End If
        Else
        End If
    End Sub

#End Region

#Region "User Code for Specific Objects"
    Private Sub edittileopenareainput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editTileopenAreaInput.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim index As Integer
                ' Accepted values run from 10 up to but not including 100. A value of 0 or less
                ' gets the stored value back for the selected tile and stops.
                If editTileopenAreaInput.Text <= 0 Then
                    MsgBox("Percent open area should be at least 10%", MsgBoxStyle.OkOnly)
                    editTileopenAreaInput.Text = tileobject(Tile_id).perOpenArea(editTileNumber.SelectedIndex)
                    Return
                ElseIf editTileopenAreaInput.Text < 10 Then
                    MsgBox("Percent open area should be at least 10%", MsgBoxStyle.OkOnly)
                    editTileopenAreaInput.Text = 10
                End If
                ' A value of 100 or more gets the stored value back and stops without a commit.
                If editTileopenAreaInput.Text >= 100 Then
                    MsgBox("Percent open area can not be greater than 100", MsgBoxStyle.OkOnly)
                    editTileopenAreaInput.Text = tileobject(Tile_id).perOpenArea(editTileNumber.SelectedIndex)
                    Return
                End If
                ' The selected tile index is saved before the commit and set back after it, so the
                ' same tile stays selected if the commit changes the combo.
                index = editTileNumber.SelectedIndex
                updateBttn_Click(sender, e)
                editTileNumber.SelectedIndex = index
            End If
        End If
    End Sub
    Private Sub editrackairflowinput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackAirFlowInput.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim index As Integer
                ' Same index save and restore as for tiles, around the commit of the new airflow.
                index = editRackNumber.SelectedIndex
                updateBttn_Click(sender, e)
                editRackNumber.SelectedIndex = index
            End If
        End If
    End Sub
    Private Sub editrackheatloadinput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackHeatLoadInput.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim index As Integer
                index = editRackNumber.SelectedIndex
                updateBttn_Click(sender, e)
                editRackNumber.SelectedIndex = index
                ' After the heat load is committed, estimateCFMforRack_Click recomputes airflow.
                ' The rack index is set back after each call.
                Call estimateCFMforRack_Click(sender, e)
                editRackNumber.SelectedIndex = index
            End If
        End If
    End Sub
    Private Sub editracktempriseinput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackTempRiseInput.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim index As Integer
                index = editRackNumber.SelectedIndex
                updateBttn_Click(sender, e)
                editRackNumber.SelectedIndex = index
            End If
        End If
    End Sub
    Private Sub editracklen_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackLen.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then

                ' Here the rack previews are removed before the value is checked, so they are gone
                ' even when the input is rejected.
                If Not dummyrack1 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack1)
                    dummyrack1 = Nothing
                End If

                If Not dummyrack2 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack2)
                    dummyrack2 = Nothing
                End If

                Dim tempLen = rackObject(Rack_id).length
                Dim tempLUnit = rackObject(Rack_id).lunit

                ' A length of 0 or less is rejected and the fields are reloaded from the rack.
                If editRackLen.Text <= 0 Then
                    MsgBox("The input value for length of a Rack can not be less than or equal to 0.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CoolSim")
                    Call editrackUpdate()
                Else
                    updateBttn_Click(sender, e)
                End If
            Else
            End If
        Else
        End If
    End Sub
    Private Sub editrackvedlength_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackVEDLength.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                If Not dummyrack1 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack1)
                    dummyrack1 = Nothing
                End If

                If Not dummyrack2 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack2)
                    dummyrack2 = Nothing
                End If
                ' The duct length may not be more than the room height minus the rack height. Both
                ' heights are turned to feet first: room height by its stored unit name, rack
                ' height by its unit index.
                Dim h3 As Double
                If editRackVEDLength.Text <= 0 Then
                    MsgBox("The input value for length of VED of Rack can not be less than or equal to 0.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CoolSim")
                    editrackUpdate()
                Else

                    Dim s As Double
                    Dim h1 As Double
                    Dim h2 As Double

                    h1 = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                    h3 = returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit)
                    h2 = h1 - h3
                    s = returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex)
                    ' Example: room 10 ft, rack 7 ft, so h2 is 3. Typing 4 ft clamps s to 3 and
                    ' writes 3 back in the picked unit. The 0.0001 margin keeps a value that
                    ' equals the gap except for rounding.
                    If s - h2 > 0.0001 Then
                        s = h2
                        editRackVEDLength.Text = returnUsingUnit(s, editRackVEDLengthUnit.SelectedIndex)
                    End If
                    ' The length is read again from the box, which may have just been clamped, and
                    ' converted with unit index 1 for the next check.
                    s = returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex)
                    s = returnUsingUnit(s, 1)

                    ' A length over 59 in that unit only shows a message; the commit still goes
                    ' ahead.
                    If s > 59 Then
                        MsgBox("For the following cabinet, Vertical Exhaust Duct length exceeds standard specifications:" & vbLf & vbCr & rackObject(Rack_id).name, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CoolSim")
                    End If

                    updateBttn_Click(sender, e)
                End If
            Else
            End If
        Else
        End If
    End Sub

    Private Sub editrackwid_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackWid.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                If Not dummyrack1 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack1)
                    dummyrack1 = Nothing
                End If

                If Not dummyrack2 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack2)
                    dummyrack2 = Nothing
                End If

                Dim tempWid = rackObject(Rack_id).width
                Dim tempWUnit = rackObject(Rack_id).wunit

                ' A width of 0 or less is rejected and the fields are reloaded.
                If editRackWid.Text <= 0 Then
                    MsgBox("The input value for width of a Rack can not be less than or equal to 0.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CoolSim")
                    editrackUpdate()
                Else
                    updateBttn_Click(sender, e)
                End If
            Else
            End If
        Else
        End If
    End Sub
    Private Sub editrackhgh_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackHgh.KeyDown
        If e.KeyValue() = Windows.Forms.Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                If Not dummyrack1 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack1)
                    dummyrack1 = Nothing
                End If

                If Not dummyrack2 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack2)
                    dummyrack2 = Nothing
                End If
                Dim tempHgh = rackObject(Rack_id).height
                Dim tempHUnit = rackObject(Rack_id).hunit

                ' A height of 0 or less is rejected; otherwise the height is committed first, and
                ' then the duct length is worked out from it.
                If editRackHgh.Text <= 0 Then
                    MsgBox("The input value for height of a Rack can not be less than or equal to 0.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    editrackUpdate()
                Else
                    updateBttn_Click(sender, e)

                    ' With a vertical duct, its length is recomputed from the new height. With
                    ' celReturn checked it fills the whole gap above the rack; otherwise it is 1.5
                    ' ft shorter. Example: room 12 ft and rack 7 ft give 5 ft or 3.5 ft. The
                    ' result is shown in UnitModule.ldUnit.
                    If editRackVED.Checked Then
                        If celReturn.Checked Then
                            Dim tempLength = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit)
                            editRackVEDLengthUnit.SelectedIndex = UnitModule.ldUnit
                            editRackVEDLength.Text = returnUsingUnit(tempLength, UnitModule.ldUnit)
                            ' The over-59 warning is given only when the first make is selected.
                            ' For every make, a length of 0 or less unchecks the duct.
                            If editRackMake.SelectedIndex = 0 Then
                                If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) > 59 Then
                                    MsgBox("For the following cabinet, Vertical Exhaust Duct length exceeds standard specifications:" & vbLf & vbCr & rackObject(Rack_id).name, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CoolSim")
                                End If
                                If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) <= 0 Then
                                    MsgBox("Room height is too short to place vertical exhaust duct. Please change the height of the rack or height of the room.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CoolSim")
                                    editRackVED.Checked = False
                                End If
                            Else
                                If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) <= 0 Then
                                    MsgBox("Room height is too short to place vertical exhaust duct. Please change the height of the rack or height of the room.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CoolSim")
                                    editRackVED.Checked = False
                                End If
                            End If
                        Else
                            ' Same as the branch above, but with 1.5 ft taken off the gap.
                            Dim tempLength = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit) - 1.5
                            editRackVEDLengthUnit.SelectedIndex = UnitModule.ldUnit
                            editRackVEDLength.Text = returnUsingUnit(tempLength, UnitModule.ldUnit)
                            If editRackMake.SelectedIndex = 0 Then
                                If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) > 59 Then
                                    MsgBox("For the following cabinet, Vertical Exhaust Duct length exceeds standard specifications:" & vbLf & vbCr & rackObject(Rack_id).name, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CoolSim")
                                End If
                                If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) <= 0 Then
                                    MsgBox("Room height is too short to place vertical exhaust duct. Please change the height of the rack or height of the room.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CoolSim")
                                    editRackVED.Checked = False
                                End If
                            Else
                                If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) <= 0 Then
                                    MsgBox("Room height is too short to place vertical exhaust duct. Please change the height of the rack or height of the room.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CoolSim")
                                    editRackVED.Checked = False
                                End If
                            End If
                        End If
                        ' The length and unit are written straight to the rack after the commit,
                        ' whether or not the duct was just unchecked.
                        rackObject(Rack_id).VEDLength = editRackVEDLength.Text
                        rackObject(Rack_id).VEDLengthunit = editRackVEDLengthUnit.SelectedIndex
                    End If
                End If
            Else
            End If
        Else
        End If
    End Sub

    Private Sub editdummybafflename_Keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles editdummybaffleName.KeyDown
        ' Copies the text into the real baffle name box on every key and passes the key on to its
        ' handler.
        editbaffleName.Text = editdummybaffleName.Text
        editbafflename_Keydown(sender, e)
    End Sub
#End Region

End Class
